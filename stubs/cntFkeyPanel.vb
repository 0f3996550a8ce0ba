' Stand-in for the maker's shared control library cntFkeyPanel: the function-key panel at the foot of
' each form (12 key buttons showing F1-F12 or the Shift set 13-24, a message line and a progress bar).
Namespace cntFkeyPanel

    ''' <summary>
    ''' Function-key panel. The caller fills the arrays 0..24 (key n: F-key n, or Shift+F(n-12) for n above
    ''' 12) and shows them with cntsubFP_Disp. A key or a click raises cntFkey_Down only for an enabled key.
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

#Region "公開変数"
        Public mcntFPintF_FUNC(24) As Boolean                   '使用可否
        Public mcntFPstrL_NAME(24) As String                    'キー名 (F1 等)
        Public mcntFPstrB_NAME(24) As String                    'ボタン名称
        Public mcntFPcolBColor(24) As Color                     '背景色
        Public mcntFPcolFColor(24) As Color                     '文字色
        Public mcntFPstrMsg As String = ""                      'メッセージ
        ''' <summary>(0) maximum, (1) value of the progress bar.</summary>
        Public mcntFPintPbar(1) As Integer

        Public Event cntFkey_Down(ByVal e As Integer)
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)
#End Region

        Private mbtnF(12) As Button                             '1..12
        Private mlblMsg As New Label
        Private mpbrFP As New ProgressBar
        Private mintShift As Integer                            '表示中のセット 0:通常 12:シフト

        Public Sub New()
            Dim intI As Integer
            Me.Size = New Size(1012, 100)
            mlblMsg.Name = "lblMsg"
            mlblMsg.SetBounds(8, 2, 690, 24)
            mlblMsg.Font = New Font("MS UI Gothic", 12.0!, FontStyle.Bold)
            mlblMsg.ForeColor = Color.Blue
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mpbrFP.Name = "pbrFP"
            mpbrFP.SetBounds(704, 4, 300, 20)
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbrFP)
            For intI = 1 To 12
                mbtnF(intI) = New Button
                With mbtnF(intI)
                    .Name = "btnF" & intI
                    .Tag = intI
                    .TabStop = False
                    .Font = New Font("MS UI Gothic", 11.25!, FontStyle.Bold)
                    ' 4 keys a group, 3 groups with a gap between them
                    .SetBounds(10 + (intI - 1) * 80 + ((intI - 1) \ 4) * 16, 30, 78, 66)
                End With
                AddHandler mbtnF(intI).Click, AddressOf subButton_Click
                AddHandler mbtnF(intI).MouseEnter, AddressOf subButton_MouseEnter
                AddHandler mbtnF(intI).MouseLeave, AddressOf subButton_MouseLeave
                Me.Controls.Add(mbtnF(intI))
            Next
            mcntFP_Init()
        End Sub

        ''' <summary>Clears every key (disabled, no name), the message and the progress bar.</summary>
        Public Sub mcntFP_Init()
            Dim intI As Integer
            For intI = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = Color.Black
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
            cntsubFP_Disp(1)
            cntsubFP_Disp(5)
            cntsubFP_Disp(6)
        End Sub

        ''' <summary>1: the keys 1-12; 2: the Shift keys 13-24; 5: the message; 6: the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim intI As Integer
            Dim intK As Integer
            Select Case intMode
                Case 1, 2
                    mintShift = If(intMode = 2, 12, 0)
                    For intI = 1 To 12
                        intK = intI + mintShift
                        With mbtnF(intI)
                            .Text = mcntFPstrL_NAME(intK) & vbLf & mcntFPstrB_NAME(intK)
                            .BackColor = mcntFPcolBColor(intK)
                            .ForeColor = mcntFPcolFColor(intK)
                            .Enabled = mcntFPintF_FUNC(intK)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Update()
                Case 6
                    mpbrFP.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbrFP.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrFP.Maximum)
                    mpbrFP.Update()
            End Select
        End Sub

        ''' <summary>Key n pressed: n + 12 while Shift is held (n up to 12); raises cntFkey_Down when enabled.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey <= 12 AndAlso (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then intKey += 12
            subFkey_Raise(intKey)
        End Sub

        ''' <summary>Puts the focus on the button of key n (n or n - 12).</summary>
        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
            mbtnF((intKey - 1) Mod 12 + 1).Focus()
        End Sub

        Private Sub subFkey_Raise(ByVal intKey As Integer)
            If intKey < 1 OrElse intKey > 24 Then Exit Sub
            If mcntFPintF_FUNC(intKey) = False Then Exit Sub
            RaiseEvent cntFkey_Down(intKey)
        End Sub

        ' A click does what the key of the set shown does.
        Private Sub subButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            subFkey_Raise(CInt(CType(sender, Button).Tag) + mintShift)
        End Sub

        Private Sub subButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(True, CInt(CType(sender, Button).Tag) + mintShift)
        End Sub

        Private Sub subButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Mouse(False, CInt(CType(sender, Button).Tag) + mintShift)
        End Sub
    End Class

End Namespace
