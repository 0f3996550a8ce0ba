''' <summary>
''' Output of the error report RptOT6103_Out, opened by F5/F6/F7 after gintPrintType is set:
''' 1 shows it in the viewer until the user closes the form (Esc or F1), 2 prints it on
''' gstrPrinterNm (the machine's default printer when empty) and closes, 3 writes it as PDF to
''' gobjCommDB.mstrCSV_Write_File_Name and closes. The module's gcntFP sits at the bottom of the
''' form and shows the report's progress while it fetches.
''' </summary>
Public Class mFrmRptPrint

    ''' <summary>The report of this output; its Document holds the drawn pages once it has run.</summary>
    Friend mrptOut As RptOT6103_Out

#Region "フォーム"
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' gcntFP is shared by the module, so it is borrowed here and given back when the form closes.
        gcntFP.Dock = DockStyle.Bottom
        Me.Controls.Add(gcntFP)
        gcntFP.mcntFP_Init()                                                    'ファンクションキーパネル初期処理

        ' --- ファンクション設定 ---
        gcntFP.mcntFPintF_FUNC(0) = True                                        '常に表示
        gcntFP.mcntFPintF_FUNC(1) = True                                        'F1      -->終了
        gcntFP.mcntFPstrL_NAME(1) = "F1"
        gcntFP.mcntFPstrB_NAME(1) = "終了"
        gcntFP.mcntFPcolBColor(1) = Color.LightCoral
        gcntFP.mcntFPcolFColor(1) = Color.Black
        AddHandler gcntFP.cntFkey_Down, AddressOf gcntFP_cntFkey_Down

    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Me.Refresh()

        ' The report reads gdtbDATA when it is created, so it is created only now.
        mrptOut = New RptOT6103_Out
        mrptOut.Run()

        Select Case gintPrintType
            Case 1
                '表示
                arvMain.Document = mrptOut.Document
                gcntFP.cntsubFP_Disp(1)
                arvMain.Focus()
            Case 2
                '印字
                mrptOut.Document.Print(gstrPrinterNm)
                Close()
            Case 3
                'ＰＤＦ
                Dim objPDF As New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                objPDF.Export(mrptOut.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Close()
        End Select

    End Sub

    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            gcntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        End If
    End Sub

    Private Sub gcntFP_cntFkey_Down(ByVal e As Integer)
        If e = C_終了 Then Close()
    End Sub

    Private Sub mFrmRptPrint_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        RemoveHandler gcntFP.cntFkey_Down, AddressOf gcntFP_cntFkey_Down
        Me.Controls.Remove(gcntFP)
    End Sub
#End Region

End Class
