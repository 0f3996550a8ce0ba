' Stand-in for the maker's master picker frmMASTER_GET: lists a master of the company (master 14 =
' the persons, table TANTO) and returns the chosen code. Built in code, no designer file.
Namespace frmMASTER_GET

    ''' <summary>
    ''' Set mobjCmn, mintInMaster and mintInKaisya, then ShowDialog. Enter or a double-click returns
    ''' the chosen code (mblnOutFlag True, mlngOutCD); Esc closes with mblnOutFlag False.
    ''' </summary>
    Public Class mfrmMASTER_GET
        Inherits Form

        Public mobjCmn As clsCommDB.mclsCommDB
        Public mcnnMate As System.Data.OracleClient.OracleConnection
        Public mblnInCond1_Flag As Boolean
        Public mstrInCond1_Name As String
        Public mlngInCond1_From As Long
        Public mlngInCond1_To As Long
        Public mblnInCond2_Flag As Boolean
        Public mstrInCond2_Name As String
        Public mlngInCond2_From As Long
        Public mlngInCond2_To As Long
        Public mintInMaster As Integer
        Public mintInKaisya As Integer
        Public mblnOutFlag As Boolean
        Public mlngOutCD As Long

        Private WithEvents lvwMaster As New ListView

        Public Sub New()
            Text = "マスター選択"
            ClientSize = New Size(360, 400)
            StartPosition = FormStartPosition.CenterParent
            With lvwMaster
                .Name = "lvwMaster"
                .Dock = DockStyle.Fill
                .View = View.Details
                .FullRowSelect = True
                .MultiSelect = False
                .HideSelection = False
                .Columns.Add("コード", 90, HorizontalAlignment.Right)
                .Columns.Add("名称", 240)
            End With
            Controls.Add(lvwMaster)
        End Sub

        Private Sub mfrmMASTER_GET_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            mblnOutFlag = False
            lvwMaster.Items.Clear()
            If mintInMaster = 14 Then                       '担当者マスター
                For Each dtrRow As DataRow In clsMaster.FncKaisya_Rows(mobjCmn, "TANTO", mintInKaisya)
                    lvwMaster.Items.Add(clsMaster.FncNum(dtrRow("CD")).ToString).SubItems.Add(dtrRow("NAME").ToString)
                Next
            End If
            If lvwMaster.Items.Count > 0 Then
                lvwMaster.Items(0).Selected = True
                lvwMaster.Items(0).Focused = True
            End If
            ActiveControl = lvwMaster
        End Sub

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Enter
                    subSelect()
                    Return True
                Case Keys.Escape
                    Close()
                    Return True
            End Select
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Sub lvwMaster_DoubleClick(sender As Object, e As EventArgs) Handles lvwMaster.DoubleClick
            subSelect()
        End Sub

        ''' <summary>Returns the selected code and closes; nothing happens when no row is selected.</summary>
        Private Sub subSelect()
            If lvwMaster.SelectedItems.Count = 0 Then Return
            mlngOutCD = CLng(lvwMaster.SelectedItems(0).Text)
            mblnOutFlag = True
            Close()
        End Sub
    End Class

End Namespace
