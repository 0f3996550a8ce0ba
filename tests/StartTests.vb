''' <summary>Start: settings, database, system row, master tables, header and keys, old OK files.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_LoadsMastersAndRemovesOnlyOKFilesPastTheDayCount()
        RunUI(Sub()
                  SubKit_Lay()
                  ' The OK row keeps 30 days: today's and exactly 30 days old stay, 31 days old goes.
                  Dim strOK = Function(intDays As Integer) Kit("READ_OK_FILE", "NYUUKA_OK_File_" & Format(Now.AddDays(-intDays), "yyyyMMdd") & ".csv")
                  ' This writes three OK files, each named by its yyyyMMdd date: one for today,
                  ' one for 30 days back and one for 31 days back.
                  For Each intDays In {0, 30, 31}
                      File.WriteAllText(strOK(intDays), "正常更新")
                  Next

                  ' The old files are removed while the form starts, so they are checked right
                  ' after start.
                  Dim frmMain = FncForm_Start()

                  Assert.True(File.Exists(strOK(0)))
                  Assert.True(File.Exists(strOK(30)))
                  Assert.False(File.Exists(strOK(31)))
                  ' Each of the three master tables must hold three rows after start.
                  Assert.Equal(3, gdtbTenpo.Rows.Count)
                  Assert.Equal(3, gdtbTanto.Rows.Count)
                  Assert.Equal(3, gdtbSiire.Rows.Count)
                  ' mintHasu is private, so it is read by reflection on the form instance.
                  Assert.Equal(1, frmMain.GetType().GetField("mintHasu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frmMain))
                  Assert.Equal("入荷CSV取込処理", frmMain.CntHP.mcntHP_NAME(0))
                  Assert.Equal("1", frmMain.CntHP.mcntHP_NAME(8))
                  Assert.Equal("山田 太郎", frmMain.CntHP.mcntHP_NAME(9))
                  Assert.Equal(Kit("READ_FILE") & "\NYUUKA_File.CSV", frmMain.txtRead_File.Text)
                  ' At start, F10 is enabled and F12 is not.
                  Assert.True(frmMain.CntFP.mcntFPintF_FUNC(10))
                  Assert.False(frmMain.CntFP.mcntFPintF_FUNC(12))
              End Sub)
    End Sub

    <Fact>
    Public Sub Start_EndsWithAMessageWhenTheDefinitionIsDamaged()
        RunUI(Sub()
                  SubKit_Lay()
                  ' This overwrites the screen definition laid by SubKit_Lay with XML that is cut
                  ' off inside an element.
                  File.WriteAllText(Path.Combine(Application.StartupPath, "INI", "OT6103_入荷CSV取込.xml"), "<XmlData><Xml名称>")
                  Dim strMsg As String = Nothing
                  ' The message answer is queued before start because the message box opens while
                  ' the form loads.
                  SubAnswer_Msg(Sub(s) strMsg = s)
                  Dim frmMain = FncForm_Start()

                  Assert.Equal("画面定義ファイル(XML)が読めません。処理を終了します。", strMsg)
                  Assert.True(frmMain.IsDisposed)
              End Sub)
    End Sub

End Class
