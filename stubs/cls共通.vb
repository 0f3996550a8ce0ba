' Stand-in for the maker's shared library cls共通: its password dialog (mFrmPassWord) and its JAN
' lookup class (mClsＪＡＮ管理, only created and released by OT6103).
Namespace cls共通

    ''' <summary>
    ''' Modal password box. Enter sets mintPassWord from what was typed (0 when not a number) and closes;
    ''' Esc closes with 0. The box is cleared each time it is shown.
    ''' </summary>
    Public Class mFrmPassWord
        Inherits Form

        Public mintPassWord As Integer

        Private WithEvents txtPassWord As New TextBox

        Public Sub New()
            Dim lblPassWord As New Label
            Me.Text = "パスワード入力"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(300, 70)
            Me.Font = New Font("MS UI Gothic", 12.0!)
            lblPassWord.Text = "パスワード"
            lblPassWord.SetBounds(12, 22, 90, 24)
            txtPassWord.Name = "txtPassWord"
            txtPassWord.PasswordChar = "*"c
            txtPassWord.SetBounds(108, 20, 176, 24)
            Me.Controls.Add(lblPassWord)
            Me.Controls.Add(txtPassWord)
            Me.ActiveControl = txtPassWord
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            If Me.Visible Then
                mintPassWord = 0
                txtPassWord.Clear()
                Me.ActiveControl = txtPassWord
            End If
            MyBase.OnVisibleChanged(e)
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Enter
                    If Integer.TryParse(txtPassWord.Text.Trim, mintPassWord) = False Then mintPassWord = 0
                    Me.DialogResult = DialogResult.OK
                    Return True
                Case Keys.Escape
                    mintPassWord = 0
                    Me.DialogResult = DialogResult.Cancel
                    Return True
            End Select
            Return MyBase.ProcessDialogKey(keyData)
        End Function
    End Class

    ''' <summary>The maker's JAN lookup; OT6103 only creates and releases it.</summary>
    Public Class mClsＪＡＮ管理
    End Class

End Namespace
