''' <summary>The F-key panel by keyboard and mouse, and Shift+F1 person through the picker and the password.</summary>
Public Class KeyPanelTests

    ''' <summary>
    ''' F12 with nothing read is disabled and inserts nothing. Clicking the F10 button reads the one
    ''' line, which turns F12 on and F5 to F8 and F10 off. A second F10 key press is then dropped,
    ''' so the read count stays at 1.
    ''' </summary>
    <Fact>
    Public Sub FKeys_FollowTheReadAndADisabledKeyDoesNothing()
        RunUI(Sub()
                  SubKit_Lay()
                  SubRead_Write("a.txt", "1,1001,20261215,100,1,4900000000016,5")
                  Dim frmMain = FncForm_Start()
                  ' The panel names its twelve buttons btnF1 to btnF12, so this lookup works only
                  ' for n from 1 to 12.
                  Dim btnF = Function(intKey As Integer) FncControl(Of Button)(frmMain.CntFP, "btnF" & intKey)

                  SubKey(frmMain, Keys.F12)
                  Assert.Empty(FncDB_Rows("SITZ_T"))
                  Assert.False(btnF(12).Enabled)

                  ' PerformClick runs subButton_Click, which adds the offset of the set shown (0
                  ' here) to the Tag, so the click acts as the F10 key.
                  btnF(10).PerformClick()
                  Assert.Equal("1", frmMain.lblOK_Co.Text)
                  Assert.True(btnF(12).Enabled)
                  Assert.True({5, 6, 7, 8, 10}.All(Function(intKey) Not btnF(intKey).Enabled))
                  ' F10 is disabled now, so subFkey_Raise drops the press and no second read
                  ' happens.
                  SubKey(frmMain, Keys.F10)
                  Assert.Equal("1", frmMain.lblRead_Co.Text)

                  btnF(12).PerformClick()
                  Assert.Single(FncDB_Rows("SITZ_T"))
              End Sub)
    End Sub

    ''' <summary>Answers the next person picker with the person strCD, or closes it with Esc when strCD is Nothing.</summary>
    Private Shared Sub SubPick(ByVal strCD As String)
        ' The answer is set before the action that opens the picker. Single throws when the code
        ' is not listed, or is listed twice.
        SubAnswer(Of frmMASTER_GET.mfrmMASTER_GET)(Sub(frm)
                                                      ' Enter then reaches subSelect, which returns the
                                                      ' selected code; Esc leaves mblnOutFlag False.
                                                      If strCD IsNot Nothing Then FncControl(Of ListView)(frm, "lvwMaster").Items.Cast(Of ListViewItem)().Single(Function(itm) itm.Text = strCD).Selected = True
                                                      SubPress(frm, If(strCD Is Nothing, Keys.Escape, Keys.Enter))
                                                  End Sub)
    End Sub

    ''' <summary>Answers the next password dialog with strPassWord.</summary>
    Private Shared Sub SubPassWord(ByVal strPassWord As String)
        ' Enter makes ProcessDialogKey parse the trimmed text into mintPassWord (0 when not a
        ' number) and close with OK.
        SubAnswer(Of cls共通.mFrmPassWord)(Sub(frm)
                                             FncControl(Of TextBox)(frm, "txtPassWord").Text = strPassWord
                                             SubPress(frm, Keys.Enter)
                                         End Sub)
    End Sub

    <Fact>
    Public Sub Person_IsPickedAndAPasswordIsAskedWhenThePersonHasOne()
        RunUI(Sub()
                  SubKit_Lay()
                  Dim frmMain = FncForm_Start()

                  ' Person 3 is answered with the picker alone, so no password dialog opens for
                  ' that person. The header shows the code padded to five digits, then the name.
                  SubPick("3")
                  SubKey_Shift(frmMain, 1)
                  Assert.Equal({"00003", "佐藤 次郎"}, {frmMain.CntHP.mcntHP_NAME(8), frmMain.CntHP.mcntHP_NAME(9)})

                  ' A wrong password, then the picker closed: the person stays the last confirmed one.
                  Dim strMsg As String = Nothing
                  ' Answers follow the order the dialogs open: picker, password, refusal message,
                  ' then the picker again. Esc closes that second picker, so the header keeps
                  ' person 3.
                  SubPick("2")
                  SubPassWord("1111")
                  SubAnswer_Msg(Sub(s) strMsg = s)
                  SubPick(Nothing)
                  SubKey_Shift(frmMain, 1)
                  Assert.Equal("パスワードが違います。担当者入力できません", strMsg)
                  Assert.Equal({"00003", "佐藤 次郎"}, {frmMain.CntHP.mcntHP_NAME(8), frmMain.CntHP.mcntHP_NAME(9)})

                  ' The same refusal, then person 2 again with 1234 confirms person 2 in the
                  ' header and in glngIni担当者.
                  strMsg = Nothing
                  SubPick("2")
                  SubPassWord("1111")
                  SubAnswer_Msg(Sub(s) strMsg = s)
                  SubPick("2")
                  SubPassWord("1234")
                  SubKey_Shift(frmMain, 1)
                  Assert.Equal("パスワードが違います。担当者入力できません", strMsg)
                  Assert.Equal({"00002", "鈴木 花子"}, {frmMain.CntHP.mcntHP_NAME(8), frmMain.CntHP.mcntHP_NAME(9)})
                  Assert.Equal(2L, glngIni担当者)
              End Sub)
    End Sub

    ''' <summary>
    ''' With the saved person 0, the picker opens at start. Esc brings it back, and person 3 settles
    ''' the header.
    ''' </summary>
    <Fact>
    Public Sub Person_IsAskedAtStartWhenTheSavedOneIs0()
        RunUI(Sub()
                  SubKit_Lay()
                  SubIni_Replace("初期設定.xml", "<Xml担当者>1</Xml担当者>", "<Xml担当者>0</Xml担当者>")
                  SubPick(Nothing)
                  SubPick("3")
                  Dim frmMain = FncForm_Start()

                  Assert.Equal({"00003", "佐藤 次郎"}, {frmMain.CntHP.mcntHP_NAME(8), frmMain.CntHP.mcntHP_NAME(9)})
              End Sub)
    End Sub

End Class
