<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What every test needs: one UI thread for all forms, the run kit laid beside the running program with its
''' folders in a fresh temporary root, the module state reset as a new start of the program has it, and answers
''' to the dialogs that the program opens.
''' </summary>
Friend Module TestKit

#Region "UI thread"
    Private mthrUI As Threading.Thread
    Private ReadOnly mqueWork As New Concurrent.BlockingCollection(Of Action)
    Private mexcUI As Exception

    ''' <summary>Runs the body on the one UI thread and rethrows what it threw.</summary>
    Friend Sub RunUI(ByVal body As Action)
        If mthrUI Is Nothing Then
            mthrUI = New Threading.Thread(Sub()
                                              ' What a form's event throws fails the test instead of opening the exception dialog.
                                              AddHandler Application.ThreadException, Sub(sender, e) mexcUI = e.Exception
                                              For Each work In mqueWork.GetConsumingEnumerable()
                                                  work()
                                              Next
                                          End Sub)
            mthrUI.IsBackground = True
            mthrUI.SetApartmentState(Threading.ApartmentState.STA)
            mthrUI.Start()
        End If
        Dim errBody As Exception = Nothing
        Dim evtDone As New Threading.ManualResetEventSlim
        mqueWork.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             errBody = ex
                         Finally
                             SubForm_Close()
                             mlstAnswer.Clear()
                             evtDone.Set()
                         End Try
                     End Sub)
        evtDone.Wait()
        If errBody Is Nothing Then errBody = mexcUI
        mexcUI = Nothing
        If errBody IsNot Nothing Then Throw New Exception(errBody.Message, errBody)
    End Sub
#End Region

#Region "Run kit"
    Friend mstrRoot As String

    ''' <summary>
    ''' Lays INI/ and DB/ of stubs/ into strAppDir with every /tmp/OT6103 folder moved to a fresh temporary root,
    ''' and creates those folders.
    ''' </summary>
    Friend Sub SubKit_Lay(Optional ByVal strAppDir As String = Nothing)
        If strAppDir Is Nothing Then strAppDir = Application.StartupPath
        mstrRoot = Path.Combine(Path.GetTempPath(), "OT6103_" & Guid.NewGuid().ToString("N"))
        For Each strDir In {"READ_FILE", "READ_OK_FILE", "READ_NG_FILE", "LOG", "CSV", "PDF"}
            Directory.CreateDirectory(Path.Combine(mstrRoot, strDir))
        Next
        Dim strKit = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "kit")
        For Each strSub In {"INI", "DB"}
            Directory.CreateDirectory(Path.Combine(strAppDir, strSub))
            For Each strFile In Directory.GetFiles(Path.Combine(strKit, strSub))
                Dim encFile = If(strSub = "INI", Encoding.GetEncoding("Shift_JIS"), Encoding.Default)
                File.WriteAllText(Path.Combine(strAppDir, strSub, Path.GetFileName(strFile)),
                                  File.ReadAllText(strFile, encFile).Replace("/tmp/OT6103", mstrRoot), encFile)
            Next
        Next
    End Sub

    ''' <summary>The text of a settings file (Shift_JIS) in INI/ beside the running program.</summary>
    Friend Function FncIni_Read(ByVal strName As String) As String
        Return File.ReadAllText(Path.Combine(Application.StartupPath, "INI", strName), Encoding.GetEncoding("Shift_JIS"))
    End Function

    ''' <summary>Replaces a text in a settings file in INI/ beside the running program.</summary>
    Friend Sub SubIni_Replace(ByVal strName As String, ByVal strOld As String, ByVal strNew As String)
        File.WriteAllText(Path.Combine(Application.StartupPath, "INI", strName), FncIni_Read(strName).Replace(strOld, strNew), Encoding.GetEncoding("Shift_JIS"))
    End Sub

    ''' <summary>A file of the kit root, e.g. Kit("READ_FILE", "a.txt").</summary>
    Friend Function Kit(ParamArray strParts() As String) As String
        Return Path.Combine({mstrRoot}.Concat(strParts).ToArray())
    End Function

    ''' <summary>The rows of a stand-in database table beside the running program, header line left out.</summary>
    Friend Function FncDB_Rows(ByVal strTable As String) As String()
        Return File.ReadAllLines(Path.Combine(Application.StartupPath, "DB", strTable & ".csv"), Encoding.Default).Skip(1).ToArray()
    End Function
#End Region

#Region "Program"
    ''' <summary>Resets the module state as a new start of the program has it, then shows the main form.</summary>
    Friend Function FncForm_Start() As mFrmOT6103
        gobjCommDB = New clsCommDB.mclsCommDB
        mcnnMate = New OracleClient.OracleConnection
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjTanto = New clsTANTO.mclsTANTO
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjSIIRE = New clsSIIRE.mclsSIIRE
        gobjSyohn = New clsSYOHN.mclsSYOHN
        gobjSITZ = New clsSITZ.ClsSITZ
        gobjPassWord = New cls共通.mFrmPassWord
        gobjJan = New cls共通.mClsＪＡＮ管理
        gdtbTenpo = New DataTable
        gdtbTanto = New DataTable
        gdtbSiire = New DataTable
        gdtbDATA = New DataTable
        gcntFP = New cntFkeyPanel.cntFkeyPanel
        gblnAutoRun = False
        gintSYOHN_Co = 0
        gintMax_colam = 0
        Dim frmMain = OT6103.My.MyProject.Forms.mFrmOT6103
        frmMain.Show()
        Application.DoEvents()
        Return frmMain
    End Function

    ''' <summary>Presses a key on a form as the keyboard does: its KeyDown handler gets the key.</summary>
    Friend Sub SubKey(ByVal frmMain As Form, ByVal keyCode As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frmMain, {New KeyEventArgs(keyCode)})
        Application.DoEvents()
    End Sub

    ''' <summary>Presses Shift+F(intKey) as a user does with the mouse: Shift shows the Shift set, then a click on the key.</summary>
    Friend Sub SubKey_Shift(ByVal frm As Form, ByVal intKey As Integer)
        SubKey(frm, Keys.ShiftKey)
        FncControl(Of Button)(FncControl(Of Control)(frm, "CntFP"), "btnF" & intKey).PerformClick()
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(Keys.ShiftKey)})
        Application.DoEvents()
    End Sub

    ''' <summary>Presses a key on a dialog as the keyboard does (its command key, then its dialog key).</summary>
    Friend Sub SubPress(ByVal frm As Form, ByVal keyData As Keys)
        Dim flgAll = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        If Not CBool(GetType(Control).GetMethod("ProcessCmdKey", flgAll).Invoke(frm, {New Message(), keyData})) Then
            GetType(Control).GetMethod("ProcessDialogKey", flgAll).Invoke(frm, {keyData})
        End If
    End Sub

    ''' <summary>A control of a form by name.</summary>
    Friend Function FncControl(Of T As Control)(ByVal frm As Control, ByVal strName As String) As T
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    Private Sub SubForm_Close()
        For Each frmOpen In Application.OpenForms.Cast(Of Form)().ToList()
            frmOpen.Close()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Writes a read-folder file of the kit in the program's CSV encoding.</summary>
    Friend Sub SubRead_Write(ByVal strName As String, ParamArray strLines() As String)
        File.WriteAllLines(Kit("READ_FILE", strName), strLines, Encoding.Default)
    End Sub
#End Region

#Region "Dialogs"
    Private ReadOnly mlstAnswer As New List(Of Func(Of Form, Boolean))
    Private mtmrAnswer As Timer

    ''' <summary>Answers the next modal form of type T that opens with act.</summary>
    Friend Sub SubAnswer(Of T As Form)(ByVal act As Action(Of T))
        SubAnswer_Form(Function(frm)
                           If Not TypeOf frm Is T Then Return False
                           act(CType(frm, T))
                           Return True
                       End Function)
    End Sub

    ''' <summary>Answers the next message box: hands its text to act and closes it.</summary>
    Friend Sub SubAnswer_Msg(ByVal act As Action(Of String))
        SubAnswer_Form(Function(frm)
                           If Not frm.GetType().FullName.EndsWith("MessageBoxForm") Then Return False
                           act(CStr(frm.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)))
                           frm.Close()
                           Return True
                       End Function)
    End Sub

    ''' <summary>Answers the next save dialog with strFile.</summary>
    Friend Sub SubAnswer_Save(ByVal strFile As String)
        SubAnswer_Form(Function(frm)
                           If Not frm.GetType().FullName.EndsWith("DialogForm") Then Return False
                           Dim cboName = frm.Controls.OfType(Of ComboBox)().First(Function(cbo) cbo.DropDownStyle = ComboBoxStyle.DropDown AndAlso cbo.GetType() Is GetType(ComboBox))
                           cboName.Text = strFile
                           frm.Controls.OfType(Of Button)().First(Function(btn) btn.Text = "Save").PerformClick()
                           Return True
                       End Function)
    End Sub

    Private Sub SubAnswer_Form(ByVal fncAnswer As Func(Of Form, Boolean))
        mlstAnswer.Add(fncAnswer)
        If mtmrAnswer Is Nothing Then
            mtmrAnswer = New Timer With {.Interval = 100}
            AddHandler mtmrAnswer.Tick, Sub()
                                            If mlstAnswer.Count = 0 Then Exit Sub
                                            Dim frmTop = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(frm) frm.Visible)
                                            If frmTop IsNot Nothing AndAlso mlstAnswer(0)(frmTop) Then mlstAnswer.RemoveAt(0)
                                        End Sub
            mtmrAnswer.Start()
        End If
    End Sub
#End Region

End Module
