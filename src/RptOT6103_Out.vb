' Prints an error list for the rows of the shared gdtbDATA table as an ActiveReports report, one
' detail band per row. The constructor loads the embedded OT6103.RptOT6103_Out.rpx layout and
' binds controls by position. DataInitialize then sets header fields, captions and the progress
' maximum. FetchData walks the table with mintI, hiding rows whose ERR code is "O" and turning the
' other codes into messages. Detail_Format alternates row backgrounds, and each fetch updates the
' shared progress panel gcntFP. Because the row count is taken at construction, gdtbDATA must be
' filled before the report is created.
Imports System.Drawing.Printing
Imports Microsoft.Win32

Public Class RptOT6103_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Index of the next gdtbDATA row for FetchData, advanced by one per fetch.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Row-colour counter; DataInitialize resets it to 0 before the first row.
    ''' </summary>
    Private i As Integer = 1
    Private mintDataMax As Integer '不要？
    ''' <summary>
    ''' Fixed when the instance is created, so rows added to gdtbDATA afterwards are never fetched.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbDATA.Rows.Count

    ''' <summary>
    ''' Row being printed; reassigned on every fetch.
    ''' </summary>
    Private Row_M As DataRow

    Private Sub RptOT6103_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' With gintIniTotalPage 1, txtPage and Label5 are hidden, Label6 moves to 9.66 and
        ' txtTotalPage summarises over the whole report; any other value keeps the designed
        ' layout.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If

        SubHead_set()

        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("LINE")
        Me.Fields.Add("TENPO")
        Me.Fields.Add("SIIRE")
        Me.Fields.Add("SDATE")
        Me.Fields.Add("DENP")
        Me.Fields.Add("GYO")
        Me.Fields.Add("SYOHN")
        Me.Fields.Add("KOSU")
        Me.Fields.Add("ERRNAME")
        Me.Fields.Add("ERR")
        ' Reset so the first formatted detail sees i = 0 and gets a white background.
        i = 0

        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The "#######0" format always prints at least one digit, so a sequence of 0 prints as
        ' "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        Me.Fields("TITLE").Value = gHeaderTitle & "(エラー)"
        ' The progress maximum is the full row count, hidden "O" rows included.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    Private Sub RptOT6103_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        Dim strERR As String

        ' Ends the report once every row has been fetched; with an empty table the first call ends
        ' it before any detail.
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        Row_M = gdtbDATA.Rows.Item(mintI)

        ' Rows with ERR "O" are still fetched and counted in progress, but their detail band is
        ' hidden. A DBNull in ERR or in any column read below makes CType throw.
        If CType(Row_M("ERR"), String) = "O" Then
            Me.Detail.Visible = False
        Else
            Me.Detail.Visible = True
            ' LINE is read as Decimal and printed without decimals, so 12 prints as "12".
            Me.Fields("LINE").Value = Format(CType(Row_M("LINE"), Decimal), "#0")
            Me.Fields("TENPO").Value = CType(Row_M("zTENPO"), String)
            Me.Fields("SIIRE").Value = CType(Row_M("zSIIRE"), String)
            Me.Fields("SDATE").Value = CType(Row_M("zSDATE"), String)
            Me.Fields("DENP").Value = CType(Row_M("zDENP"), String)
            Me.Fields("GYO").Value = CType(Row_M("zGYO"), String)
            Me.Fields("SYOHN").Value = CType(Row_M("zSYOHN"), String)
            Me.Fields("KOSU").Value = CType(Row_M("zKOSU"), String)

            Me.Fields("ERRNAME").Value = CType(Row_M("ERRNAME"), String)

            strERR = CType(Row_M("ERR"), String)
            ' Maps the one-letter codes X, U, N, Z, B and M to their printed messages.
            Select Case strERR
                Case "X"
                    Me.Fields("ERR").Value = "項目数が足りません。"
                Case "U"
                    Me.Fields("ERR").Value = "データーがありません。"
                Case "N"
                    Me.Fields("ERR").Value = "数字ではありません。"
                Case "Z"
                    Me.Fields("ERR").Value = "０です。"
                Case "B"
                    Me.Fields("ERR").Value = "長さが大きすぎます。"
                Case "M"
                    Me.Fields("ERR").Value = "マスターにありません。"
            End Select


        End If

        ' Advanced for hidden and visible rows alike, so the progress count ends at the table's
        ' row count.
        mintI += 1

        eArgs.EOF = False

        ' Current position for the shared progress panel, redrawn through cntsubFP_Disp(6) after
        ' every fetch.
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

    End Sub

    Private Sub Detail_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Detail.Format


        ' Even i gives White and odd gives WhiteSmoke, so after the reset the first printed row is
        ' white and the second light grey.
        If i Mod 2 = 0 Then
            Detail.BackColor = System.Drawing.Color.White
        Else
            Detail.BackColor = System.Drawing.Color.WhiteSmoke
        End If

        i += 1

    End Sub

    Private Sub SubHead_set()

        ' This local i hides the field i, so filling the header never disturbs the row-colour
        ' counter; entry 1 is always the one read.
        Dim i As Integer = 1

        lblH01.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm1
        lblH02.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm2
        lblH03.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm3
        lblH04.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm4
        lblH05.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm5
        lblH06.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm6
        lblH07.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm7
        lblH08.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm8
        lblH09.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm10

    End Sub

    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

#Region "ActiveReports Designer で生成されたコード"

    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing

    Public Overloads Sub InitializeReport()
        ' Controls are bound by their position in the loaded layout, not by name, so reordering
        ' controls in the .rpx changes what each variable points to. Note that lblH09 and lblH10
        ' sit at positions 16 and 17, ahead of lblH03.
        Me.LoadLayout(Me.GetType, "OT6103.RptOT6103_Out.rpx")
        Me.PageHeader = Me.Sections("PageHeader")
        Me.Detail = Me.Sections("Detail")
        Me.PageFooter = Me.Sections("PageFooter")
        Me.txtHead = Me.PageHeader.Controls(0)
        Me.lblDATE = Me.PageHeader.Controls(1)
        Me.Label1 = Me.PageHeader.Controls(2)
        Me.Label3 = Me.PageHeader.Controls(3)
        Me.Label4 = Me.PageHeader.Controls(4)
        Me.txtPGMID = Me.PageHeader.Controls(5)
        Me.txtVer = Me.PageHeader.Controls(6)
        Me.txtSEQ = Me.PageHeader.Controls(7)
        Me.txtPage = Me.PageHeader.Controls(8)
        Me.txtTotalPage = Me.PageHeader.Controls(9)
        Me.Label5 = Me.PageHeader.Controls(10)
        Me.Label6 = Me.PageHeader.Controls(11)
        Me.Line1 = Me.PageHeader.Controls(12)
        Me.LineHead = Me.PageHeader.Controls(13)
        Me.lblH01 = Me.PageHeader.Controls(14)
        Me.lblH02 = Me.PageHeader.Controls(15)
        Me.lblH09 = Me.PageHeader.Controls(16)
        Me.lblH10 = Me.PageHeader.Controls(17)
        Me.lblH03 = Me.PageHeader.Controls(18)
        Me.lblH04 = Me.PageHeader.Controls(19)
        Me.lblH05 = Me.PageHeader.Controls(20)
        Me.lblH06 = Me.PageHeader.Controls(21)
        Me.lblH07 = Me.PageHeader.Controls(22)
        Me.lblH08 = Me.PageHeader.Controls(23)
        Me.lblLine = Me.Detail.Controls(0)
        Me.lblTENPO = Me.Detail.Controls(1)
        Me.lblERRNAME = Me.Detail.Controls(2)
        Me.lblERR = Me.Detail.Controls(3)
        Me.lblSIIRE = Me.Detail.Controls(4)
        Me.lblSDATE = Me.Detail.Controls(5)
        Me.lblDENP = Me.Detail.Controls(6)
        Me.lblGYO = Me.Detail.Controls(7)
        Me.lblSYOHN = Me.Detail.Controls(8)
        Me.lblKOSU = Me.Detail.Controls(9)
    End Sub

    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lblH01 As DataDynamics.ActiveReports.Label
    Private lblH02 As DataDynamics.ActiveReports.Label
    Private lblH09 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH03 As DataDynamics.ActiveReports.Label
    Private lblH04 As DataDynamics.ActiveReports.Label
    Private lblH05 As DataDynamics.ActiveReports.Label
    Private lblH06 As DataDynamics.ActiveReports.Label
    Private lblH07 As DataDynamics.ActiveReports.Label
    Private lblH08 As DataDynamics.ActiveReports.Label
    Private lblLine As DataDynamics.ActiveReports.Label
    Private lblTENPO As DataDynamics.ActiveReports.Label
    Private lblERRNAME As DataDynamics.ActiveReports.Label
    Private lblERR As DataDynamics.ActiveReports.Label
    Private lblSIIRE As DataDynamics.ActiveReports.Label
    Private lblSDATE As DataDynamics.ActiveReports.Label
    Private lblDENP As DataDynamics.ActiveReports.Label
    Private lblGYO As DataDynamics.ActiveReports.Label
    Private lblSYOHN As DataDynamics.ActiveReports.Label
    Private lblKOSU As DataDynamics.ActiveReports.Label
#End Region

End Class
