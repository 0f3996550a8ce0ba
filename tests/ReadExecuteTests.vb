''' <summary>F10 read, F12 execute, the unattended run, F8 CSV of errors and F1 close, with the check rules.</summary>
Public Class ReadExecuteTests

    ''' <summary>
    ''' Fields follow the error list header: store, supplier, date, voucher number, line number,
    ''' product code, quantity. A1 and A2 share store, supplier, date and voucher 100, so they are
    ''' one voucher.
    ''' </summary>
    Private Const 正常A1 As String = "1,1001,20261215,100,1,4900000000016,5"
    Private Const 正常A2 As String = "1,1001,20261215,100,2,4900000000023,2.5"
    Private Const 正常B1 As String = "2,1002,20261215,200,1,4900000000030,3"

    ''' <summary>The check result (ERR, ERRNAME) of each line of the last read, in line order.</summary>
    Private Function FncResults() As String()
        ' Sorting by LINE gives read order whatever the table order. ERRNAME is trimmed, so a
        ' passing line shows as "O:".
        Return gdtbDATA.Select("", "LINE").Select(Function(dtr) CStr(dtr("ERR")) & ":" & dtr("ERRNAME").ToString.Trim).ToArray()
    End Function

    ''' <summary>
    ''' Five lines over two files: the store 9 line fails, and the rest make three vouchers of four
    ''' lines.
    ''' </summary>
    <Fact>
    Public Sub ReadThenExecute_InsertsVouchersAndWritesOKAndErrorFiles()
        RunUI(Sub()
                  SubKit_Lay()
                  ' Supplier 1002 uses voucher number 100 on the same day and store as supplier 1001.
                  SubRead_Write("a.txt", 正常A1, "1,1002,20261215,100,1,4900000000030,4", "9,1001,20261215,100,3,4900000000016,1")
                  SubRead_Write("b.txt", 正常A2, 正常B1)
                  Dim frmMain = FncForm_Start()

                  SubKey(frmMain, Keys.F10)
                  ' 3 lines in a.txt plus 2 in b.txt make 5; only the store 9 line is NG.
                  Assert.Equal("5", frmMain.lblRead_Co.Text)
                  Assert.Equal("4", frmMain.lblOK_Co.Text)
                  Assert.Equal("1", frmMain.lblNG_Co.Text)
                  ' After a read, F5 to F8 and F12 are on and F10 is off until the read ends.
                  Assert.True({5, 6, 7, 8, 12}.All(Function(intKey) frmMain.CntFP.mcntFPintF_FUNC(intKey)))
                  Assert.False(frmMain.CntFP.mcntFPintF_FUNC(10))

                  SubKey(frmMain, Keys.F12)
                  Dim strT = FncDB_Rows("SITZ_T")
                  Assert.Equal(3, strT.Length)
                  ' A1 5 plus A2 2.5 gives 7.5 over 2 lines. Supplier 1002's voucher 100 stays a
                  ' separate voucher with 4 over 1 line.
                  Assert.StartsWith("1,20261215,1,1,1001,20261215,100,7.5,2,1,1,OT6103,", strT.First(Function(s) s.Contains(",1001,20261215,100,")))
                  Assert.StartsWith("1,20261215,1,1,1002,20261215,100,4,1,1,1,OT6103,", strT.First(Function(s) s.Contains(",1002,20261215,100,")))
                  Assert.StartsWith("1,20261215,2,1,1002,20261215,200,3,1,1,1,OT6103,", strT.First(Function(s) s.Contains(",200,")))
                  Dim strM = FncDB_Rows("SITZ_M")
                  ' Four detail rows, one per OK line: A1, A2, supplier 1002's line and B1.
                  Assert.Equal(4, strM.Length)
                  Assert.Contains(strM, Function(s) s.StartsWith("1,20261215,1,1,1001,20261215,100,2,4900000000023,2.5,"))
                  Dim strOK = File.ReadAllLines(gstrOKFile)
                  Assert.Equal(4, strOK.Length)
                  ' One OK line per inserted line.
                  Assert.All(strOK, Sub(s) Assert.Matches("^正常更新,\d{8},\d{1,6},\d", s))
                  ' The NG line is "エラー", the place, the code, then the source fields as read.
                  Assert.Equal({"エラー,店舗,M,9,1001,20261215,100,3,4900000000016,1"}, File.ReadAllLines(gstrNGFile))
                  ' After a successful execute, the merged read file is gone and the read folder
                  ' is empty.
                  Assert.False(File.Exists(gstrReadFile))
                  Assert.Empty(Directory.GetFiles(Kit("READ_FILE")))
                  Assert.False(frmMain.CntFP.mcntFPintF_FUNC(12))
              End Sub)
    End Sub

    ''' <summary>
    ''' With argument 1 the program imports, writes its log and exits with code 0. The two-field
    ''' line fails as X on 全体.
    ''' </summary>
    <Fact>
    Public Sub UnattendedRun_ImportsLogsAndExits()
        Dim strApp = AppDomain.CurrentDomain.BaseDirectory
        SubKit_Lay(strApp)
        SubRead_Write("a.txt", 正常A1, 正常B1, "1,1001")
        Dim prc = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(strApp, "OT6103.exe") & """ 1") With {.UseShellExecute = False})
        prc.WaitForExit()

        Assert.Equal(0, prc.ExitCode)
        ' The file holds one line besides the two inserted rows, hence the minus 1.
        Assert.Equal(2, File.ReadAllLines(Path.Combine(strApp, "DB", "SITZ_T.csv")).Length - 1)
        Assert.Equal(2, File.ReadAllLines(Directory.GetFiles(Kit("READ_OK_FILE")).Single()).Length)
        Assert.Equal({"エラー,全体,X,1,1001"}, File.ReadAllLines(Kit("READ_NG_FILE", "NYUUKA_NG_File.csv")))
        Assert.Empty(Directory.GetFiles(Kit("READ_FILE")))
        Dim strLog = File.ReadAllText(Directory.GetFiles(Kit("LOG")).First(Function(s) Path.GetFileName(s).StartsWith("LOG_")))
        Assert.Contains("自動実行開始しました。", strLog)
        Assert.Contains("自動実行終了しました。", strLog)

        ' A run with no OK line inserts nothing and leaves the read folder as it found it.
        SubRead_Write("b.txt", "9,1001,20261215,100,1,4900000000016,1")
        Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(strApp, "OT6103.exe") & """ 1") With {.UseShellExecute = False}).WaitForExit()
        Assert.Equal({Kit("READ_FILE", "b.txt")}, Directory.GetFiles(Kit("READ_FILE")))
        Assert.False(File.GetAttributes(Kit("READ_FILE", "b.txt")).HasFlag(FileAttributes.ReadOnly))
    End Sub

    <Fact>
    Public Sub CSVOfErrors_WritesTitleHeaderAndOneLinePerErrorRow()
        RunUI(Sub()
                  SubKit_Lay()
                  SubRead_Write("a.txt", 正常A1, "1,ABC,20261215,100,1,4900000000016,5", "1,1001,20261215,100,1,4900000000016,0")
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)

                  ' The save dialog is answered before F8 opens it.
                  SubAnswer_Save(Kit("CSV", "err.csv"))
                  SubKey(frmMain, Keys.F8)

                  ' Title, a blank line and the header come first. Each error row gives its read
                  ' line number, place and message before the source fields, and every row ends
                  ' with a comma.
                  Assert.Equal({"入荷CSV取込処理エラーリスト(OT6103)", "",
                                "行,ｴﾗｰ場所,エラー内容,店舗,仕入先,入荷日付,伝票番号,行番号,商品コード,数量,",
                                "2,仕入先,数字ではありません。,1,ABC,20261215,100,1,4900000000016,5,",
                                "3,数量,０です。,1,1001,20261215,100,1,4900000000016,0,"}, File.ReadAllLines(Kit("CSV", "err.csv")))
                  Assert.Equal("ＣＳＶファイルを書出しました。", frmMain.CntFP.mcntFPstrMsg)
              End Sub)
    End Sub

    ''' <summary>
    ''' F1 after a read removes the merged read file. It saves the person and the folder of the last
    ''' CSV save to 初期設定.xml.
    ''' </summary>
    <Fact>
    Public Sub Close_RollsBackTheReadAndSavesPersonAndLastExportFolder()
        RunUI(Sub()
                  SubKit_Lay()
                  SubRead_Write("a.txt", 正常A1, "1,ABC,20261215,100,1,4900000000016,5")
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)
                  Assert.True(File.Exists(gstrReadFile))
                  Directory.CreateDirectory(Kit("CSV", "last"))
                  SubAnswer_Save(Kit("CSV", "last", "err.csv"))
                  SubKey(frmMain, Keys.F8)

                  SubKey(frmMain, Keys.F1)

                  Assert.False(File.Exists(gstrReadFile))
                  ' The source is left without the read-only attribute.
                  Assert.False(File.GetAttributes(Kit("READ_FILE", "a.txt")).HasFlag(FileAttributes.ReadOnly))
                  Dim strIni = FncIni_Read("初期設定.xml")
                  Assert.Contains("<Xml担当者>1</Xml担当者>", strIni)
                  Assert.Contains("<XmlCSV_WRITE_PATHLast>" & Kit("CSV", "last") & "</XmlCSV_WRITE_PATHLast>", strIni)
              End Sub)
    End Sub

    ''' <summary>
    ''' Each line fails one check: too few fields (X), empty store (U), supplier not a number (N),
    ''' quantity 0 (Z), an over-long voucher (B). Then unknown supplier, month 13 and unknown
    ''' product (M). The last three lines use products allowed per store.
    ''' </summary>
    <Fact>
    Public Sub Read_MarksEachErrorCodeWithItsColumn()
        RunUI(Sub()
                  SubKit_Lay()
                  SubRead_Write("a.txt", "1,1001,20261215",
                                ",1001,20261215,100,1,4900000000016,5",
                                "1,ABC,20261215,100,1,4900000000016,5",
                                "1,1001,20261215,100,1,4900000000016,0",
                                "1,1001,20261215,123456789,1,4900000000016,5",
                                "1,1009,20261215,100,1,4900000000016,5",
                                "1,1001,20261301,100,1,4900000000016,5",
                                "1,1001,20261215,100,1,4900000000099,5",
                                正常A1,
                                "2,1002,20261214,900,1,4900000000054,3",
                                "3,2001,20261215,901,1,4900000000054,1")
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)

                  ' Product 4900000000054 is store 2's alone: it passes on a store-2 line only.
                  Assert.Equal({"X:全体", "U:店舗", "N:仕入先", "Z:数量", "B:伝票番号", "M:仕入先", "M:入荷日付", "M:商品", "O:", "O:", "M:商品"}, FncResults())
              End Sub)
    End Sub

    ''' <summary>
    ''' In the layout row, the last field of 行番号 goes from 0001 to 0000.
    ''' </summary>
    <Fact>
    Public Sub Read_EmptyFieldIsAcceptedOnlyWithoutTheNullFlag()
        RunUI(Sub()
                  SubKit_Lay()
                  ' 行番号 without the NULL flag, 伝票番号 with it (as shipped).
                  SubIni_Replace("OT6103_入荷CSV取込.xml", "行番号,0001,005,00000,001,0000,0003,0001,", "行番号,0001,005,00000,001,0000,0003,0000,")
                  SubRead_Write("a.txt", "1,1001,20261215,100,,4900000000016,5", "1,1001,20261215,,1,4900000000016,5")
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)

                  ' The empty 行番号 passes without the flag; the empty 伝票番号 fails as U.
                  Assert.Equal({"O:", "U:伝票番号"}, FncResults())
                  ' The first line's empty 行番号 is stored as 0.
                  Assert.Equal(0, gdtbDATA.Rows.Find(1)("GYO"))
              End Sub)
    End Sub

    <Fact>
    Public Sub Execute_SplitsAVoucherOfMoreThan999Lines()
        RunUI(Sub()
                  SubKit_Lay()
                  ' intI Mod 999 + 1 keeps each 行番号 within 1 to 999, so all 1000 lines pass and
                  ' form one voucher 300.
                  SubRead_Write("a.txt", Enumerable.Range(1, 1000).Select(Function(intI) "1,1001,20261215,300," & (intI Mod 999 + 1) & ",4900000000016,1").ToArray())
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)
                  SubKey(frmMain, Keys.F12)

                  ' The rows with SEQ 1 give SEQGYO 999 and 1: 1000 lines split into 999 plus 1.
                  Dim dtrEnd = gdtbDATA.Select("SEQ = 1")
                  Assert.Equal({999, 1}, dtrEnd.Select(Function(dtr) CInt(dtr("SEQGYO"))).ToArray())
                  ' Both parts carry the same voucher key: the first is inserted, the key refuses the second.
                  Assert.Single(FncDB_Rows("SITZ_T"))
                  ' Only the first part's 999 detail rows are inserted.
                  Assert.Equal(999, FncDB_Rows("SITZ_M").Length)
              End Sub)
    End Sub

    ''' <summary>
    ''' Locking the second source file stops F10 with a message. The read is rolled back: F10 stays
    ''' on, F12 off, and no read file remains.
    ''' </summary>
    <Fact>
    Public Sub Read_StopsAndRollsBackWhenASourceFileIsInUse()
        RunUI(Sub()
                  SubKit_Lay()
                  SubRead_Write("a.txt", 正常A1)
                  SubRead_Write("b.txt", 正常B1)
                  Dim strMsg As String = Nothing
                  Dim frmMain = FncForm_Start()
                  ' The file that the merge takes second is in use, so the first is merged before the stop.
                  Dim strFiles = Directory.GetFiles(Kit("READ_FILE"), "*.txt")
                  Using fsLock = File.Open(strFiles(1), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                      SubAnswer_Msg(Sub(s) strMsg = s)
                      SubKey(frmMain, Keys.F10)

                      Assert.Equal("読込ファイルは使用中です。", strMsg)
                      ' The file already merged is left without the read-only attribute.
                      Assert.False(File.GetAttributes(strFiles(0)).HasFlag(FileAttributes.ReadOnly))
                      Assert.True(frmMain.CntFP.mcntFPintF_FUNC(10))
                      Assert.False(frmMain.CntFP.mcntFPintF_FUNC(12))
                      Assert.False(File.Exists(gstrReadFile))
                  End Using
                  ' Once the lock is released, both files read.
                  SubKey(frmMain, Keys.F10)
                  Assert.Equal("2", frmMain.lblRead_Co.Text)
              End Sub)
    End Sub

    ''' <summary>
    ''' Missing read folders give the nothing-to-process message. A locked error file stops the read
    ''' and releases it, so the next F10 works.
    ''' </summary>
    <Fact>
    Public Sub Read_ReportsMissingFoldersAndReleasesTheReadWhenTheErrorFileIsInUse()
        RunUI(Sub()
                  SubKit_Lay()
                  Directory.Delete(Kit("READ_FILE"))
                  Directory.Delete(Kit("READ_OK_FILE"))
                  Dim frmMain = FncForm_Start()
                  Dim strMsg As String = Nothing
                  SubAnswer_Msg(Sub(s) strMsg = s)
                  SubKey(frmMain, Keys.F10)
                  Assert.Equal("処理対象はありませんでした。", strMsg)

                  Directory.CreateDirectory(Kit("READ_FILE"))
                  SubRead_Write("a.txt", 正常A1)
                  ' The empty file exists only so that it can be locked.
                  File.WriteAllText(gstrNGFile, "")
                  Using fsLock = File.Open(gstrNGFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                      SubAnswer_Msg(Sub(s) strMsg = s)
                      SubKey(frmMain, Keys.F10)
                      Assert.Equal("エラーファイルは使用中です。", strMsg)
                  End Using
                  Assert.False(File.Exists(gstrReadFile))
                  SubKey(frmMain, Keys.F10)
                  Assert.Equal("1", frmMain.lblOK_Co.Text)
              End Sub)
    End Sub

    ''' <summary>
    ''' A refused insert writes no OK file and keeps the source. A missing error folder gives the
    ''' result-file message and leaves the source in place and writable.
    ''' </summary>
    <Fact>
    Public Sub Execute_KeepsTheSourcesWhenAnInsertOrAResultFileFails()
        RunUI(Sub()
                  ' B1's voucher already stands in the database: its insert is refused.
                  SubKit_Lay()
                  ' This row matches the SITZ_T row expected for B1 in the first test, so B1's
                  ' insert meets an existing key.
                  File.AppendAllText(Path.Combine(Application.StartupPath, "DB", "SITZ_T.csv"), "1,20261215,2,1,1002,20261215,200,3,1,1,1,OT6103,20261215,120000" & vbCrLf, Encoding.Default)
                  SubRead_Write("a.txt", 正常A1, 正常B1)
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)
                  SubKey(frmMain, Keys.F12)
                  Assert.Equal("更新処理に失敗しました。", frmMain.CntFP.mcntFPstrMsg)
                  Assert.False(File.Exists(gstrOKFile))
                  Assert.True(File.Exists(Kit("READ_FILE", "a.txt")))
                  SubKey(frmMain, Keys.F1)

                  ' The error folder is missing: the error line can't be written.
                  SubKit_Lay()
                  ' The read itself still works; only writing the NG line fails at F12.
                  Directory.Delete(Kit("READ_NG_FILE"))
                  SubRead_Write("a.txt", 正常A1, "9,1001,20261215,100,3,4900000000016,1")
                  frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)
                  Dim strMsg As String = Nothing
                  SubAnswer_Msg(Sub(s) strMsg = s)
                  SubKey(frmMain, Keys.F12)
                  Assert.Equal("正常・エラーファイルに書込めませんでした。", strMsg)
                  Assert.Equal({Kit("READ_FILE", "a.txt")}, Directory.GetFiles(Kit("READ_FILE")))
                  Assert.False(File.GetAttributes(Kit("READ_FILE", "a.txt")).HasFlag(FileAttributes.ReadOnly))
              End Sub)
    End Sub

End Class
