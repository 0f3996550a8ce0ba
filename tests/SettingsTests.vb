''' <summary>Shift+F5 settings: OK saves and shows the new folders and printer, cancel changes nothing.</summary>
Public Class SettingsTests

    <Fact>
    Public Sub Settings_OKSavesAndShowsTheNewValuesAndCancelChangesNothing()
        RunUI(Sub()
                  SubKit_Lay()
                  Dim frmMain = FncForm_Start()
                  Dim strNew = Kit("NEW_READ")
                  ' This queues the answer for the settings dialog and then opens the dialog with
                  ' Shift+F5. The answer types the folder and a printer name built from it, then
                  ' presses keyCode. It must be queued first because the dialog is modal.
                  Dim subSet = Sub(strFolder As String, keyCode As Keys)
                                   SubAnswer(Of FrmOT6103_設定)(Sub(frm)
                                                                  FncControl(Of TextBox)(frm, "txtRead_Folder").Text = strFolder
                                                                  FncControl(Of TextBox)(frm, "txtPrinter").Text = strFolder & "PRN"
                                                                  SubKey(frm, keyCode)
                                                              End Sub)
                                   SubKey_Shift(frmMain, 5)
                               End Sub

                  subSet(strNew, Keys.F12)
                  Dim strSaved = FncIni_Read("OT6103_入荷CSV取込.xml")
                  ' The read file is the new folder joined with NYUUKA_File.CSV, both in the text
                  ' box and in the module value.
                  Assert.Equal(strNew & "\NYUUKA_File.CSV", frmMain.txtRead_File.Text)
                  Assert.Equal(strNew & "\NYUUKA_File.CSV", gstrReadFile)
                  Assert.Equal(strNew & "PRN", gstrPrinterNm)
                  Assert.Contains("<Xml読込ファイル>" & strNew & ",NYUUKA_File,0000,", strSaved)
                  Assert.Contains("<Xmlプリンター>" & strNew & "PRN</Xmlプリンター>", strSaved)

                  ' F1 leaves the dialog, so both values and the whole saved file text must stay
                  ' as they were after the F12 save.
                  subSet("/elsewhere", Keys.F1)
                  Assert.Equal(strNew & "\NYUUKA_File.CSV", frmMain.txtRead_File.Text)
                  Assert.Equal(strNew & "PRN", gstrPrinterNm)
                  Assert.Equal(strSaved, FncIni_Read("OT6103_入荷CSV取込.xml"))
              End Sub)
    End Sub

End Class
