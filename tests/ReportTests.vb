''' <summary>The error report: F5 in the viewer, F7 as PDF, and the page-count-only setting.</summary>
Public Class ReportTests

    Private Const 正常 As String = "1,1001,20261215,100,1,4900000000016,5"
    Private Const 店舗エラー As String = "9,1001,20261215,100,2,4900000000023,1"
    Private Const 数量エラー As String = "1,1001,20261215,100,3,4900000000030,0"

    ''' <summary>Opens F5 after a read and hands back the texts of each page that the viewer shows.</summary>
    Private Function FncShown_Pages(ByVal frmMain As mFrmOT6103) As List(Of List(Of String))
        Dim lstPages As List(Of List(Of String)) = Nothing
        ' The answer is queued before F5 is pressed because the viewer opens modally and SubKey
        ' only returns after it closes; the kit's timer hands the open viewer to this lambda.
        SubAnswer(Of mFrmRptPrint)(Sub(frm)
                                       ' Messages are pumped until the viewer's Document is set;
                                       ' if no viewer ever opens, lstPages stays Nothing.
                                       Do While frm.arvMain.Document Is Nothing
                                           Application.DoEvents()
                                       Loop
                                       lstPages = frm.arvMain.Document.Pages.Select(Function(pg) pg.Texts).ToList()
                                       ' Escape closes the viewer, which ends the modal loop so
                                       ' that SubKey at F5 can return.
                                       SubKey(frm, Keys.Escape)
                                   End Sub)
        SubKey(frmMain, Keys.F5)
        Return lstPages
    End Function

    <Fact>
    Public Sub ShowErrors_ViewerShowsTheHeaderAndOneRowPerErrorLine()
        RunUI(Sub()
                  SubKit_Lay()
                  ' Of the four lines, the second breaks on 店舗 and the fourth has 0 as its last
                  ' field. The first and third share barcode 4900000000016, which must not be
                  ' listed.
                  SubRead_Write("a.txt", 正常, 店舗エラー, 正常.Replace(",1,4900", ",4,4900"), 数量エラー)
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)

                  ' Single fails the test unless the viewer shows exactly one page.
                  Dim strTexts = FncShown_Pages(frmMain).Single()

                  Assert.Contains("入荷CSV取込処理(エラー)", strTexts)
                  Assert.Contains("OT6103", strTexts)
                  Assert.Contains(strTexts, Function(s) s.StartsWith("印字日時 : "))
                  Assert.Contains("/", strTexts)
                  Assert.Equal({"2", "9", "店舗", "マスターにありません。", "1001", "20261215", "100", "2", "4900000000023", "1"},
                               strTexts.Skip(strTexts.IndexOf("マスターにありません。") - 3).Take(10))
                  Assert.Contains("０です。", strTexts)
                  Assert.DoesNotContain("4900000000016", strTexts)
              End Sub)
    End Sub

    <Fact>
    Public Sub ShowErrors_PageCountOnlySettingHidesThePageNumberAndItsLabel()
        RunUI(Sub()
                  SubKit_Lay()
                  ' The setting is changed after SubKit_Lay lays a fresh copy and before the form
                  ' starts.
                  SubIni_Replace("初期設定.xml", "<XmlTotalPage>0<", "<XmlTotalPage>1<")
                  SubRead_Write("a.txt", 店舗エラー)
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)

                  Dim strTexts = FncShown_Pages(frmMain).Single()

                  Assert.DoesNotContain("/", strTexts)
                  Assert.Contains("頁", strTexts)
              End Sub)
    End Sub

    <Fact>
    Public Sub PDFOfErrors_WritesOnePageForEachPageOfErrorRows()
        RunUI(Sub()
                  SubKit_Lay()
                  ' 35 error lines fill two pages; the 30 OK lines among them are not listed.
                  SubRead_Write("a.txt", Enumerable.Repeat(数量エラー, 35).Concat(Enumerable.Repeat(正常, 30)).ToArray())
                  Dim frmMain = FncForm_Start()
                  SubKey(frmMain, Keys.F10)

                  ' The save answer is queued first because F7 opens the save dialog modally.
                  SubAnswer_Save(Kit("PDF", "err.pdf"))
                  SubKey(frmMain, Keys.F7)

                  Dim strPDF = File.ReadAllText(Kit("PDF", "err.pdf"), Encoding.ASCII)
                  Assert.StartsWith("%PDF", strPDF)
                  ' The \b keeps /Pages from matching, so only single page objects are counted.
                  Assert.Equal(2, Text.RegularExpressions.Regex.Matches(strPDF, "/Type\s*/Page\b").Count)
                  Assert.Equal("ＰＤＦファイルを出力します。", frmMain.CntFP.mcntFPstrMsg)
              End Sub)
    End Sub

End Class
