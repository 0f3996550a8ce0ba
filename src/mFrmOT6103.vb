' Imports incoming-goods text files. Every .txt file in the configured folder is merged into one
' read file, and each line is split into seven fields and checked against per-column rules and
' master tables. Valid lines are posted in slip groups through gobjSITZ. Shown loads the
' definition XML, sets file paths, forces an operator choice and builds the DataTables. F10 merges
' and validates into gdtbDATA, keyed by line number; F12 sorts, groups and posts; post-processing
' writes each line to the OK or error file and deletes the sources. SubRead_File_Roolback undoes a
' read, and auto-run reads, posts and closes unattended.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Text
Imports frmMASTER_GET

Public Class mFrmOT6103
    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed closes the connection only in
    ''' that case, so a connection that was already open is left open.
    ''' </summary>
    Dim mblnDBOpen As Boolean                                   'DBオープンフラグ
    ''' <summary>
    ''' Filled in Shown before the definition is read. subXml_to_項目Data splits it on commas, and a
    ''' first field of "1" turns on auto-run.
    ''' </summary>
    Dim mstrCommand As String                                   'コマンドライン

    '-- コマンド実行用
    Dim mtrnOracle As OracleClient.OracleTransaction

#Region "共通変数"
    '共通変数
    Dim Fkey(24) As Boolean
    ''' <summary>
    ''' While True, subTANTO_Get skips validating the operator code. It is set before the master
    ''' picker opens and cleared again at the end of subTANTO_Get.
    ''' </summary>
    Dim mblnChk_Cancel As Boolean
    ''' <summary>
    ''' Set True at the start of subTANTO_Get and cleared only by subTANTO_OK, so it is False only
    ''' after an operator has been accepted.
    ''' </summary>
    Dim mblnERR_On As Boolean
    Dim mblnFButton_On As Boolean
    ''' <summary>
    ''' Holds the control that was active when subTextBox_Leave last ran.
    ''' </summary>
    Dim mconCONTROL As New Control
    Dim mlbl処理区分 As New Label

    Dim mintBumon As Integer                                    '部門
    Dim mintTaxKubn As Integer                                  '消費税区分
    Dim mintTaxNo As Integer                                    '消費税NO
    ''' <summary>
    ''' Rounding setting read from the system master in Load; it stays 0 when no system row is
    ''' found.
    ''' </summary>
    Dim mintHasu As Integer                                     '端数処理
#End Region

#Region "Xml定義変数"
    ''' <summary>
    ''' Each member holds one comma-separated definition row as text. The serializer maps the
    ''' structure to the screen definition XML, and subXml_to_項目Data splits the rows into gudt項目Data
    ''' and the report header tables.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim xmlTITLE As String
        Dim Xml店舗 As String
        Dim Xml仕入先 As String
        Dim Xml入荷日付 As String
        Dim Xml伝票番号 As String
        Dim Xml行番号 As String
        Dim Xml商品 As String
        Dim xml数量 As String

        Dim Xml読込ファイル As String
        Dim Xml正常ファイル As String
        Dim Xmlエラーファイル As String

        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String

        Dim Xmlプリンター As String
    End Structure
    Public mXml画面定義 As New XmlData

    ''' <summary>
    ''' Relative to the application start path; subXml_画面定義_Read prefixes gstrAPL_PATH to build
    ''' mstrXml画面定義_File.
    ''' </summary>
    Public mstr画面定義_File As String = "\INI\OT6103_入荷CSV取込.xml"
    Public mstrXml画面定義_File As String
    ''' <summary>
    ''' The same Shift_JIS encoding is used to read and to write the definition file, so the
    ''' Japanese names in it round-trip unchanged.
    ''' </summary>
    Public Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' A single serializer for XmlData, used both to read the definition and to write the default
    ''' one when no file exists.
    ''' </summary>
    Public serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
#End Region

#Region "フォーム　イベント"
    ''' <summary>
    ''' Runs before Shown. It connects to the database, hands the shared connection to the master
    ''' helpers and copies the initial settings into globals that the rest of the form reads.
    ''' </summary>
    Private Sub mFrmOT6103_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' --- プログラム開始 ---
        If gobjCommDB.pfc共通開始() = False Then
            ' End stops the whole process at once, so no later handler such as FormClosed runs
            ' after a failed start.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' --- データベース接続チェック ---
        If (mcnnMate.State = ConnectionState.Closed) Then
            ' When the shared connection is still closed this form opens it and takes ownership,
            ' which mblnDBOpen records for FormClosed.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            Else
                mcnnMate = gobjCommDB.mcnnMate                  'コマンドライン用のコネクト（クローズできないから）
                mblnDBOpen = True
            End If
        Else
            ' An already-open connection is reused and not owned here, so FormClosed leaves it
            ' open.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        'クラスのコネクション設定
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every master helper gets the same connection and common DB object, so all master lookups
        ' in this form run on one connection.
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSIIRE.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSITZ.mcnnMate = gobjCommDB.mcnnMate
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSIIRE.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSITZ.mobjcommDB = gobjCommDB

        ' The date and time come from the database's system table, not the local clock;
        ' gintSTART_Date and gintSTART_Time keep the values at start-up.
        gobjCommDB.pfcGetSysdate()          'システムテーブル参照してシステム時刻等を取得
        gintSTART_Date = gobjCommDB.mintSYSDATE             '開始時の実行日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time        '開始時の実行時刻
        ' Settings copied here are read as globals from now on. FormClosed writes the operator,
        ' operator level and both last-used CSV paths back into Xml初期設定 before psb共通終了.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH                 'CSVファイルREADパス
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast         'CSVファイルREADパス前回
        ' A value of 1 means the last-used folder is offered. subＣＳＶ書出処理 checks the write
        ' counterpart gintIniCSV_WRITE_Last the same way.
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last                 'CSVファイルRead前回 1でスタート

        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH               'CSVファイルWriteパス
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast       'CSVファイルWriteパス前回
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last               'CSVファイルWrite前回 1でスタート

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH                       'エクセルファイルパス
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH                           'PDFファイルパス
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH       'ログファイルパス
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG       'ログ

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level         '端末レベル
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level         '担当レベル
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode       'メンテナンスモード
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック       '実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        '--- システムマスタフィールド初期値 --- 
        mintHasu = 0

        ' The system row is looked up by company only. mintHasu is replaced only when fncシステム_get
        ' finds a row; otherwise it keeps the 0 set just above.
        With gobjSystm
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            If .fncシステム_get() = True Then
                mintHasu = .mudtSYSTM(0).mintHASU
            End If
        End With
    End Sub

    Private Sub FrmOT6103_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        Dim intI As Integer

        ' Clears the 81 product validity flags, indexes 0 to 80, before any product check can run.
        For intI = 0 To 80
            gobjSyohn.mbln有効(intI) = False
        Next

        'コマンドライン取得
        mstrCommand = Command()

        ' The definition must be read first: the header title comes from definition row 1 and the
        ' file paths from rows 51 to 53. If reading failed, the routine has already closed the
        ' form, which the IsDisposed check catches.
        subXml_画面定義_Read()                            'XMLファイル読み込み
        If Me.IsDisposed Then Exit Sub                    '定義が読めずに閉じた場合

        gHeaderTitle = gudt項目Data(1).strName
        ' Paths are built from the definition rows just read; the OK file name takes today's date
        ' at this moment.
        subFile_Path_Set()

        ' --- フォームヘッダー初期化 ---
        CntHP.mcntHP_Init()                                                     '初期処理
        CntFP.mcntFP_Init()                                                     'ファンクションキーパネル初期処理

        ' Header slots 0 to 8 hold title, caller, version and the labelled store, terminal and
        ' operator numbers; slot 9 later receives the operator name from subTANTO_OK.
        CntHP.mcntHP_NAME(0) = gHeaderTitle                             '画面名称
        CntHP.mcntHP_NAME(1) = gstrName                                 '起動元
        CntHP.mcntHP_NAME(2) = gstrVER                             'プログラムバージョン
        CntHP.mcntHP_NAME(3) = "店舗番号:"

        CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")                          '店舗番号
        CntHP.mcntHP_NAME(5) = "端末番号:"
        CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")                          '端末番号

        CntHP.mcntHP_NAME(7) = "担当者:"
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")                          '担当者No
        CntHP.mcntHP_Disp()

        ' --- ファンクション設定 ---
        CntFP.mcntFPintF_FUNC(0) = True
        '常に表示
        CntFP.mcntFPintF_FUNC(1) = True                      'F1      -->終了
        ' Slots 1 to 12 are the plain F-keys. Slots 13 to 24 are the shifted layer, as the labels
        ' show: 13 is "F1 ", 17 is "F5 " and 21 is "F9 ", so slot n+12 is Shift+Fn.
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "終了"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black


        ' F3 cancel starts disabled, and the read step keeps it disabled.
        CntFP.mcntFPintF_FUNC(3) = False                      'F3      -->中止
        CntFP.mcntFPstrL_NAME(3) = "F3"
        CntFP.mcntFPstrB_NAME(3) = "中止"
        CntFP.mcntFPcolBColor(3) = Color.LightPink
        CntFP.mcntFPcolFColor(3) = Color.Red

        ' The error output keys F5 to F8 start disabled; the read step enables all four together
        ' only when at least one error row was found.
        CntFP.mcntFPintF_FUNC(5) = False
        CntFP.mcntFPstrL_NAME(5) = "F5"
        CntFP.mcntFPstrB_NAME(5) = "ｴﾗｰ表示"
        CntFP.mcntFPcolBColor(5) = gcolBフリー
        CntFP.mcntFPcolFColor(5) = gcolFフリー

        CntFP.mcntFPintF_FUNC(6) = False
        CntFP.mcntFPstrL_NAME(6) = "F6"
        CntFP.mcntFPstrB_NAME(6) = "ｴﾗｰ印字"
        CntFP.mcntFPcolBColor(6) = gcolB新規
        CntFP.mcntFPcolFColor(6) = gcolF新規

        CntFP.mcntFPintF_FUNC(7) = False
        CntFP.mcntFPstrL_NAME(7) = "F7"
        CntFP.mcntFPstrB_NAME(7) = "ｴﾗｰＰＤＦ"
        CntFP.mcntFPcolBColor(7) = gcolB変更
        CntFP.mcntFPcolFColor(7) = gcolF変更

        CntFP.mcntFPintF_FUNC(8) = False
        CntFP.mcntFPstrL_NAME(8) = "F8"
        CntFP.mcntFPstrB_NAME(8) = "ｴﾗｰＣＳＶ"
        CntFP.mcntFPcolBColor(8) = gcolB削除
        CntFP.mcntFPcolFColor(8) = gcolF削除

        CntFP.mcntFPintF_FUNC(9) = False
        CntFP.mcntFPstrL_NAME(9) = "F9"
        CntFP.mcntFPstrB_NAME(9) = "定義確認"
        CntFP.mcntFPcolBColor(9) = gcolB印字
        CntFP.mcntFPcolFColor(9) = gcolF印字

        ' F10 read is the only processing key enabled at start. A successful read disables it and
        ' enables F12 execute instead.
        CntFP.mcntFPintF_FUNC(10) = True
        CntFP.mcntFPstrL_NAME(10) = "F10"
        CntFP.mcntFPstrB_NAME(10) = "読込"
        CntFP.mcntFPcolBColor(10) = Color.LightGray
        CntFP.mcntFPcolFColor(10) = Color.Black

        CntFP.mcntFPintF_FUNC(11) = False
        CntFP.mcntFPstrL_NAME(11) = "F11"
        CntFP.mcntFPstrB_NAME(11) = "検索"
        CntFP.mcntFPcolBColor(11) = Color.LightGray
        CntFP.mcntFPcolFColor(11) = Color.Black

        CntFP.mcntFPintF_FUNC(12) = False
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "実行"
        CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = Color.DarkGreen

        ' Shift+F1 opens the operator picker through subHome_Key_Down.
        CntFP.mcntFPintF_FUNC(13) = True
        CntFP.mcntFPstrL_NAME(13) = "F1 "
        CntFP.mcntFPstrB_NAME(13) = "担当者"
        CntFP.mcntFPcolBColor(13) = Color.LightGray
        CntFP.mcntFPcolFColor(13) = Color.Black


        CntFP.mcntFPintF_FUNC(21) = False
        CntFP.mcntFPstrL_NAME(21) = "F9 "
        CntFP.mcntFPstrB_NAME(21) = "定義変更"
        CntFP.mcntFPcolBColor(21) = Color.LightPink
        CntFP.mcntFPcolFColor(21) = Color.Red


        ' Shift+F5 opens the settings dialog.
        CntFP.mcntFPintF_FUNC(17) = True
        CntFP.mcntFPstrL_NAME(17) = "F5 "
        CntFP.mcntFPstrB_NAME(17) = "設定"
        CntFP.mcntFPcolBColor(17) = Color.LightGray
        CntFP.mcntFPcolFColor(17) = Color.Black

        '「F]キー」表示
        For intI = 1 To 24
            ' Fkey keeps the wanted enabled state of all 24 keys, so subFkey_Function can re-apply
            ' it after any routine changes the panel.
            Fkey(intI) = CntFP.mcntFPintF_FUNC(intI)
        Next

        ' Panel 1 is the unshifted layer; KeyDown switches to panel 2 while Shift is held.
        CntFP.cntsubFP_Disp(1)

        ' Puts the paths, counters and function keys into the idle state before any read.
        sub画面初期化()
        SubOK_FIle_Delete()
        mblnChk_Cancel = False
        ' Called with False, so the configured operator is validated against the master without a
        ' password prompt.
        subTANTO_Get(False)                      '担当者入力
        ' glngIni担当者 changes only through subTANTO_OK, so this shows the last accepted operator;
        ' it stays the start-up value when validation failed.
        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")                          '担当者No
        ' The form does not continue until a person code above 0 is picked.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            ' Each pass opens the operator picker again; a cancelled picker leaves slot 8
            ' unchanged, so the loop only ends once an operator above 0 has been accepted.
            subHome_Key_Down(0)                      '担当者入力
        Loop
        CntHP.mcntHP_Disp()

        ' The DataTables, including the structure of gdtbDATA, must exist before any read can add
        ' rows.
        SubDataTable_set()

        ' Auto-run is set from the command line in subXml_to_項目Data. It runs read, execute and
        ' post-processing in order and logs instead of showing message boxes.
        If gblnAutoRun = True Then

            gobjCommDB.psbログ出力("自動実行開始しました。")
            ' Posting runs only when the read succeeded and produced at least one OK row; a failed
            ' post skips post-processing, so the source files stay.
            If FncCSV読込処理() = True Then
                If gintOK_Co > 0 Then
                    If Fnc実行処理() = True Then
                        FncCSV後処理()
                    Else
                        gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "更新処理に失敗しました。")
                    End If
                Else
                    gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "更新データーはありませんでした。")
                End If
            End If

            ' A run that did not reach the post-processing releases the read as F1 does.
            SubRead_File_Roolback()
            ' After the log entry the form closes, which runs FormClosed and saves the settings as
            ' a manual exit would.
            gobjCommDB.psbログ出力("自動実行終了しました。")
            Me.Close()
        End If
    End Sub
    'ファンクションキーのパネル切替
    Private Sub subFkey_Function()
        ' Copies the saved Fkey states into panel slots 1 to 24 and redraws the unshifted panel.
        Dim intI As Integer

        For intI = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next

        CntFP.cntsubFP_Disp(1)
    End Sub
    Private Sub subTextBox_Leave(sender As Object, e As System.EventArgs)
        mconCONTROL = Me.ActiveControl
    End Sub
    Private Sub FrmOT6103_KeyDown(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Holding Shift shows the shifted labels. F1 to F24 are forwarded as key numbers 1 to 24:
        ' Keys.F1 is 112, so 112 − 111 = 1, and F12 (123) becomes 12.
        If e.KeyCode = Keys.ShiftKey Then
            'シフトキーOn
            CntFP.cntsubFP_Disp(2)                          'シフトキーLabel表示

        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        ElseIf e.KeyCode = Keys.Home Then
        End If

    End Sub
    Private Sub subForcus実行(intTabIndex As Integer)

    End Sub

    Private Sub FrmOT6103_KeyUp(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles MyBase.KeyUp
        ' Releasing Shift restores the unshifted labels. Every key-up is marked handled.
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)  'シフトキーlabel初期化
        End If
        e.Handled = True
    End Sub

    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse
    End Sub

    ''' <summary>
    ''' The panel raises this with the action code of the pressed key; each C_ constant selects one
    ''' action.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Dim intPDF As Integer

        Select Case e
            Case C_終了
                '終了
                SubRead_File_Roolback()
                Close()

            Case C_中止
                '中止
                sub画面初期化()

            ' Display, print and PDF all use the same report form; gintPrintType tells it which
            ' one: 1 for the display key, 2 for print, 3 for PDF.
            Case C_表示
                'エラー表示
                Dim FrmPrint As mFrmRptPrint
                FrmPrint = New mFrmRptPrint
                gintPrintType = 1
                FrmPrint.ShowDialog()
                FrmPrint = Nothing

            Case C_印字
                'エラー印字
                Dim FrmPrint As mFrmRptPrint
                FrmPrint = New mFrmRptPrint
                gintPrintType = 2

                ' Message 24 is shown while the print dialog runs and message 25 after it closes.
                If gobjCommDB.FncGET_MSG(24, 24) Then CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                CntFP.cntsubFP_Disp(5)
                CntFP.Refresh()
                FrmPrint.ShowDialog()
                FrmPrint = Nothing
                If gobjCommDB.FncGET_MSG(25, 25) Then CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1

                CntFP.cntsubFP_Disp(5)

            Case C_ＰＤＦ   'エラーＰＤＦ


                Dim FrmPrint As mFrmRptPrint
                FrmPrint = New mFrmRptPrint
                If gobjCommDB.FncGET_MSG(28, 28) Then CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                CntFP.cntsubFP_Disp(5)


                ' The PDF save dialog runs first. The report form opens in type 3 only when the
                ' dialog returned status 0.
                intPDF = subPDFFile_Out()

                If intPDF = 0 Then                                          'OKの場合
                    gintPrintType = 3
                    FrmPrint.ShowDialog()
                    FrmPrint = Nothing

                End If


            Case C_ＣＳＶ
                'エラーＣＳＶ
                subＣＳＶ書出処理()


            ' A failed read resets the screen. A successful read shows the OK and error counts and
            ' switches the keys to the execute state.
            Case C_読込
                If FncCSV読込処理() = False Then
                    sub画面初期化()
                Else

                    lblOK_Co.Text = Format(gintOK_Co, "#0")
                    lblNG_Co.Text = Format(gintNG_Co, "#0")

                    Fkey(1) = True
                    Fkey(3) = False
                    ' The error output keys are enabled only when the read produced error rows;
                    ' with gintNG_Co 0 all four stay disabled.
                    If gintNG_Co = 0 Then
                        Fkey(5) = False
                        Fkey(6) = False
                        Fkey(7) = False
                        Fkey(8) = False

                    Else
                        Fkey(5) = True
                        Fkey(6) = True
                        Fkey(7) = True
                        Fkey(8) = True
                    End If
                    Fkey(10) = False
                    Fkey(9) = False
                    Fkey(11) = False
                    ' F12 is enabled and gets focus, so execute is the next step after a read; F10
                    ' stays disabled until the screen is reset.
                    Fkey(12) = True
                    Fkey(13) = False
                    Fkey(21) = False
                    Fkey(17) = False
                    subFkey_Function()
                    CntFP.cntsubFP_Focus(12)
                End If


            Case C_実行
                ' Post-processing runs only after every group posted successfully; on failure the
                ' merged file and its lock are kept.
                If Fnc実行処理() = True Then
                    FncCSV後処理()
                End If

            Case C_担当
                ' Set before the picker opens so subTANTO_Get does not validate the code while it
                ' is being changed.
                mblnChk_Cancel = True
                '担当者処理
                subHome_Key_Down(0)
            Case C_設定
                ' Settings dialog; the panel is redrawn afterwards because the dialog may have
                ' covered it.
                Dim FrmOT6103_SET As New FrmOT6103_設定

                FrmOT6103_SET.ShowDialog()

                FrmOT6103_SET = Nothing
                CntFP.cntsubFP_Disp(1)

        End Select

        e = 0

    End Sub
    Private Sub sub処理区分画面設定()


    End Sub
    ''' <summary>
    ''' Opens the master picker for the column stored in definition row intTag. Row 0 is set to
    ''' column 14 in subXml_to_項目Data, so tag 0 opens the operator master.
    ''' </summary>
    Private Sub subHome_Key_Down(ByVal intTag As Integer)

        Dim frmMaster As mfrmMASTER_GET
        Dim intMaster As Integer
        intMaster = gudt項目Data(intTag).intColam

        frmMaster = New mfrmMASTER_GET

        With frmMaster
            .mobjCmn = gobjCommDB
            .mcnnMate = gobjCommDB.mcnnMate

            '------------------------------------------------------------------
            '配列データは、必ずここで初期化すること
            '（使用後に必要な配列アクセスの工数を削減すること）
            '------------------------------------------------------------------

            .mblnInCond1_Flag = False                               '検索１
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0

            .mblnInCond2_Flag = False                               '検索２
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0
            '------------------------------------------------------------------

            '会社、条件をセットしてください
            .mintInMaster = intMaster
            ' The picker searches within the configured company only.
            .mintInKaisya = gintIni会社

            ' Kept True while the picker is open, so subTANTO_Get ignores the slot while it
            ' changes.
            mblnChk_Cancel = True
            Select Case .mintInMaster
            End Select

            ' The dialog grows to 500 with one search condition and 525 with two. With both flags
            ' cleared above, it keeps its designed height.
            If .mblnInCond1_Flag Then

                .Height = 500        'Height 576 9インチ
                If .mblnInCond2_Flag = True Then
                    .Height = 525        'Height 576 9インチ
                End If

            End If

            .ShowDialog()

            ' On a pick from master 14, the code goes into header slot 8 as four digits, and
            ' subTANTO_Get(True) validates it with a password check.
            If .mblnOutFlag = True Then

                Select Case .mintInMaster
                    Case 14                         '担当者マスター
                        CntHP.mcntHP_NAME(8) = Format(.mlngOutCD, "0000")
                        mblnChk_Cancel = False
                        subTANTO_Get(True)
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        subFkey_Function()

                    Case 25                         '処理区分

                End Select

            Else


                ' When the operator picker is cancelled, only the key panel is re-applied. Slot 8
                ' keeps its value, so the start-up loop in Shown opens the picker again while it
                ' is still 0.
                If intTag = 0 Then

                    subFkey_Function()

                End If

            End If

        End With
        frmMaster = Nothing


    End Sub

    '------------------------------------------------------------------------------
    'FUNCTION NAME : Sub subTANTO_Get
    '
    'FUNCTION     ：担当者を入力する為のプロシージャー
    '               データーベースより、該当担当者のデーターを取得する
    'INPUT        : 
    'RETURN       : なし                                                　
    '------------------------------------------------------------------------------

    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        Dim blnValidityFlag As Boolean
        Dim lngTanto As Long

        ' Assumed failed until subTANTO_OK clears it.
        mblnERR_On = True
        If mblnChk_Cancel = False Then


            ' The header slot text is converted to a number, so a picked code such as "0012"
            ' becomes 12.
            lngTanto = CntHP.mcntHP_NAME(8)
            gobjTanto.mintKAISYA = gintIni会社
            gobjTanto.mlngCD = lngTanto
            ' When the code is not in the master nothing is accepted: glngIni担当者 and the level
            ' stay as they were.
            blnValidityFlag = gobjTanto.fncTANTO_Check

            If blnValidityFlag = True Then
                ' At start-up (blnCheck False) the operator is accepted without a password. After
                ' a pick (True) a password is asked for whenever the operator has a nonzero one.
                If blnCheck = False Then
                    subTANTO_OK(lngTanto)
                Else

                    If gobjTanto.mintPassWord = 0 Then
                        subTANTO_OK(lngTanto)
                    Else
                        ' The entered number is compared with the operator's stored password; only
                        ' an exact match accepts the operator.
                        gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            subTANTO_OK(lngTanto)
                        Else
                            MsgBox("パスワードが違います。担当者入力できません")
                            mblnERR_On = True
                            ' A wrong password puts the confirmed operator back in the header and
                            ' reopens the picker, so this routine can re-enter itself until a
                            ' valid pick or a cancel.
                            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")    '確定済みの担当者に戻す
                            subHome_Key_Down(0)
                        End If
                    End If
                End If

            End If

        End If
        CntHP.mcntHP_Disp()
        ' Cleared on every path so the next call validates again.
        mblnChk_Cancel = False

    End Sub

    '----------------------------
    '担当者確定時の処理           
    '----------------------------
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        ' Stores the operator as five digits, e.g. 12 becomes "00012". It also updates the globals
        ' that FormClosed saves and that the execute step reads from header slot 8.
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub

    Private Sub mFrmOT6103_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The operator, level and last-used CSV paths are written into the initial settings before
        ' psb共通終了 runs.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast     'CSVファイルWriteパス前回
        gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast = gstrIniCSV_READ_PATHLast
        gobjCommDB.psb共通終了()

        ' Only a connection this form opened itself is closed; the global helpers are released
        ' either way.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        gobjCommDB = Nothing
        gobjTenpo = Nothing                         '店舗
        gobjTanto = Nothing                         '担当者
        gobjSystm = Nothing                         'システム
        gobjSyohn = Nothing                         '商品ローカル
        gobjSIIRE = Nothing                         '仕入先
        gobjSITZ = Nothing                          '仕入在庫数量
        gobjPassWord = Nothing
        gobjJan = Nothing                           'JAN検索


    End Sub

    '＜ファイルＣＳＶ書出し＞
    Private Sub subＣＳＶ書出処理()                                         'F8:CSV
        ' Exports the error rows of the current read: a save dialog, then a title line, the column
        ' header line and one line per error row.
        Dim intRet As Integer

        If gobjCommDB.FncGET_MSG(26, 26) Then                   'ロジックチェックのＣＳＶ画面を2回で抜けてタイトル反映してない。
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If

        CntFP.cntsubFP_Disp(5)
        ' The title has full-width and half-width spaces removed, e.g. "入荷 CSV取込" becomes
        ' "入荷CSV取込".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "エラーＣＳＶ書出し"          'ダイヤログのタイトル


        ' With gintIniCSV_WRITE_Last 1 the dialog opens in the folder used last; otherwise it
        ' opens in the configured write folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' Suggested name: stripped title + "エラー_" + program id + ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "エラー_" & gstrPGMID & ".csv"

        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        ' Status 0 means a file was chosen. Statuses 1 and 2 and any other value each show their
        ' own message (21, 22, 20) and write nothing.
        intRet = gobjCommDB.mintCSV_Write_Status

        If intRet = 0 Then                                          'OKの場合

            ' Head, column titles and items are written in that order, and each later part runs
            ' only when the earlier one succeeded. The last-used folder is saved only when all
            ' three worked.
            If fncCSV_Write_Head() = True Then
                If fncCSV_Write_Item() = True Then
                    If gobjCommDB.FncGET_MSG(27, 27) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If

        ElseIf intRet = 1 Then
            If gobjCommDB.FncGET_MSG(21, 21) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        ElseIf intRet = 2 Then
            If gobjCommDB.FncGET_MSG(22, 22) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        End If

    End Sub
    ''' <summary>
    ''' Writes the first line: the stripped title followed by "エラーリスト(program id)" and CRLF. It is
    ''' the only write in the export that passes False as the second argument to pfcCSV_Write_Item;
    ''' every later line passes True.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strWriteRec As String
        strWriteRec = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "エラーリスト(" & gstrPGMID & ")" & vbCrLf
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWriteRec) = True Then
            If fncCSV_Write_Title() = True Then
                Return True
            Else
                Return False
            End If
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            Return False
        End If

    End Function
    ''' <summary>
    ''' Builds the column header line from header names 1, 9 and 10 of report row 1, then names 1 to
    ''' 7 of row 2, each followed by a comma. With the default definition this gives 行, ｴﾗｰ場所,
    ''' エラー内容, then 店舗 to 数量, matching the fields written by fncCSV_Write_Item.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strWriteRec As String
        Dim intI As Integer


        strWriteRec = ""
        intI = 1
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","                                            '摘要
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 & ","                                     'データー分のみ表示
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 & ","                                    '1行分でデーター無しヘッダー部

        intI = 2
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & ","
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 & ","
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 & ","
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 & ","
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 & ","
        strWriteRec = strWriteRec & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 & ","
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWriteRec) = True Then
            fncCSV_Write_Title = True
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            fncCSV_Write_Title = False
        End If
    End Function
    ''' <summary>
    ''' Writes one line for every gdtbDATA row whose ERR is not "O". The line holds the line number,
    ''' the failing column name, the error text and the seven raw fields.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim intI As Integer
        Dim dtrData As DataRow
        Dim strWrite As String
        Dim blnOK As Boolean
        Dim blnRtn As Boolean

        intI = 0
        blnOK = True

        ' The bar's maximum is the total row count, but its position advances only on error rows.
        CntFP.mcntFPintPbar(0) = gdtbDATA.Rows.Count         'データー数

        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

        For intI = 0 To gdtbDATA.Rows.Count - 1

            dtrData = gdtbDATA.Rows(intI)
            strWrite = ""

            If dtrData("ERR") = "O" Then

            Else
                ' LINE is the 1-based line number in the merged read file, so a user can find the
                ' line there.
                strWrite = strWrite & Format(CDec(dtrData("LINE")), "#0") & ","
                strWrite = strWrite & dtrData("ERRNAME") & ","
                ' Codes come from the read step: X means fewer than seven fields, U an empty
                ' required field, N non-numeric, Z zero, B too long or too large, M not found in
                ' the master.
                Select Case dtrData("ERR")
                    Case "X"
                        strWrite = strWrite & "項目数が足りません。,"
                    Case "U"
                        strWrite = strWrite & "データーがありません。,"

                    Case "N"
                        strWrite = strWrite & "数字ではありません。,"

                    Case "Z"
                        strWrite = strWrite & "０です。,"
                    Case "B"
                        strWrite = strWrite & "長さが大きすぎます。,"
                    Case "M"
                        strWrite = strWrite & "マスターにありません。,"
                End Select
                ' The raw text of each field is written, not the converted values, so rejected
                ' input appears exactly as read.
                strWrite = strWrite & dtrData("zTENPO") & ","
                strWrite = strWrite & dtrData("zSIIRE") & ","
                strWrite = strWrite & dtrData("zSDATE") & ","
                strWrite = strWrite & dtrData("zDENP") & ","
                strWrite = strWrite & dtrData("zGYO") & ","
                strWrite = strWrite & dtrData("zSYOHN") & ","
                strWrite = strWrite & dtrData("zKOSU") & ","
                blnRtn = FncCSV_Write(strWrite)
                If blnRtn = False Then
                    blnOK = False
                    ' A failed write jumps past the Return. The function then ends without a value
                    ' assigned and returns False, and the rest of the rows are skipped.
                    GoTo exitException
                End If
                CntFP.mcntFPintPbar(1) = intI + 1

                CntFP.cntsubFP_Disp(6)

            End If

        Next
        Return blnOK
exitException:

    End Function

    ''' <summary>
    ''' Appends one line through pfcCSV_Write_Item with True as the second argument. Callers choose
    ''' the target beforehand; for example FncFile_Marge sets mstrCSV_Write_File_Name to the merged
    ''' read file. On failure message 20 is shown and False is returned.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean

        Dim blnRet As Boolean
        blnRet = True

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then

        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                MsgBox(gobjCommDB.mstrMsg_1)
            End If
            blnRet = False
        End If

        Return blnRet

    End Function

    ''' <summary>
    ''' Writes every merged line to the OK or error file according to its result, then deletes the
    ''' merged file and all source files. When a line can't be written, the source files stay.
    ''' </summary>
    Private Function FncCSV後処理() As Boolean

        Dim strData As String
        Dim intI As Integer
        Dim strARRY(0) As Object
        Dim dtrData As DataRow
        Dim fs As StreamReader
        Dim info As FileInfo
        Dim blnRet As Boolean = True
        CntFP.mcntFPstrMsg = "ＣＳＶファイル後処理中です。"
        CntFP.cntsubFP_Disp(5)


        ' The read, OK and error files were held open by the read step. They are closed here so
        ' the merged file can be read again and the OK and error files can be written.
        If gblnRead_File_Lock Then
            Fs_READ.Close()
            gblnRead_File_Lock = False
        End If

        If gblnOK_File_Lock Then
            Fs_OK.Close()
            gblnOK_File_Lock = False
        End If

        If gblnNG_File_Lock Then
            Fs_NG.Close()
            gblnNG_File_Lock = False

        End If

        ' Lines are numbered from 1 as in the read step, so each line's number matches the LINE
        ' key it was stored under. The merged file cannot have changed in between because it
        ' stayed locked.
        fs = New StreamReader(gstrReadFile, System.Text.Encoding.Default)                   'CSV読込

        intI = 0

        While fs.Peek() <> -1
            intI = intI + 1
            strData = fs.ReadLine()

            strARRY(0) = intI
            dtrData = gdtbDATA.Rows.Find(strARRY)

            ' A line with no matching row is not written to either file.
            If dtrData Is Nothing Then

            Else
                If dtrData("ERR") = "O" Then                                'OKの場合
                    ' An OK line is prefixed with "正常更新," and the UPDATE (yyyyMMdd) and UPTIME
                    ' (HHmmss) values set by the execute step, then the original text.
                    strData = "正常更新," & CInt(dtrData("UPDATE")) & "," & CInt(dtrData("UPTIME")) & "," & strData
                    gobjCommDB.mstrCSV_Write_File_Name = gstrOKFile

                Else
                    ' An error line is prefixed with the failing column and the code, e.g.
                    ' "エラー,店舗,M," followed by the original line, and goes to the error file.
                    strData = "エラー," & dtrData("ERRNAME") & "," & dtrData("ERR") & "," & strData
                    gobjCommDB.mstrCSV_Write_File_Name = gstrNGFile

                End If
                ' A failed write only clears blnRet, so the remaining lines are still written
                ' before it is acted on.
                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = False Then blnRet = False
            End If


        End While
        fs.Close()

        'ファイル削除
        info = New FileInfo(gstrReadFile)
        ' The read lock flag is already False here, so the rollback call only clears the read-only
        ' marks. That must come before deleting the sources, because FileInfo.Delete fails on a
        ' read-only file.
        info.Delete()
        SubRead_File_Roolback()

        For intI = 0 To gintFileCo - 1
            info = New FileInfo(gstrFileName(intI))
            ' Source files are deleted only when every line was written; otherwise they remain
            ' without the read-only mark.
            If blnRet = True Then info.Delete()
        Next
        CntFP.mcntFPstrMsg = "処理はすべて終了しました。"
        CntFP.cntsubFP_Disp(5)
        If blnRet = False Then
            If gblnAutoRun = False Then
                MsgBox("正常・エラーファイルに書込めませんでした。")
            Else
                gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "正常・エラーファイルに書込めませんでした。")
            End If
        End If

        ' F12 is switched off so the same read cannot be posted twice.
        Fkey(12) = False
        subFkey_Function()
    End Function
    Private Function FncCSV読込処理() As Boolean

        Dim blnRet As Boolean
        blnRet = True

        ' The flags start False so a failure before any file is opened closes nothing that was not
        ' opened.
        gblnRead_File_Lock = False
        gblnOK_File_Lock = False
        gblnNG_File_Lock = False
        ' The merge builds the read file from every source .txt file and marks the sources
        ' read-only; the read stops here if it fails.
        blnRet = FncFile_Marge()                                    'ファイル結合


        If blnRet = True Then

            ' The merged file is opened once to test that it is free. Its lines are counted for
            ' the progress bar, and then it is reopened and held as the read lock.
            If File.Exists(gstrReadFile) Then                            '読込ファイルオープン
                Try
                    ' ファイルが開けるかどうか
                    Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
                    ' File.Open with a FileAccess argument opens the file unshared, so it is
                    ' closed before a StreamReader can open the same file.
                    Fs_READ.Close()
                    Dim strData As String
                    Dim intI As Integer
                    Dim fs As StreamReader

                    fs = New StreamReader(gstrReadFile, System.Text.Encoding.Default)                   'CSV読込
                    intI = 0
                    While fs.Peek() <> -1
                        intI = intI + 1
                        strData = fs.ReadLine()
                    End While
                    fs.Close()


                    ' ファイルが開ける場合の処理
                    Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)

                    gblnRead_File_Lock = True                                       'ファイルロック
                    ' The line count is shown and is used by FncCSV読込処理_Go as the progress bar
                    ' maximum.
                    lblRead_Co.Text = Format(intI, "#,##0")

                Catch ex As Exception
                    ' ファイルが開けない場合の処理
                    If gblnAutoRun = False Then

                        MsgBox("読込ファイルは使用中です。")
                    Else
                        gobjCommDB.psbログ出力("読込ファイルは使用中です。")

                    End If
                    blnRet = False

                End Try
            Else
                If gblnAutoRun = False Then
                    MsgBox("読込対象はありませんでした。")
                Else
                    gobjCommDB.psbログ出力("読込対象はありませんでした。")
                End If


                blnRet = False
            End If

            If blnRet = True Then
                ' A missing OK file is not an error; it is locked only when it already exists. The
                ' error file below is handled the same way.
                If File.Exists(gstrOKFile) Then
                    Try
                        Fs_OK = File.Open(gstrOKFile, FileMode.Open, FileAccess.ReadWrite)

                        gblnOK_File_Lock = True                                 'ファイルロック
                    Catch ex As Exception
                        ' ファイルが開けない場合の処理
                        If gblnAutoRun = False Then
                            MsgBox("正常読込ファイルは使用中です。")


                        Else
                            gobjCommDB.psbログ出力("正常読込ファイルは使用中です。")

                        End If

                        blnRet = False
                    End Try
                End If
            End If

            If blnRet = True Then
                If File.Exists(gstrNGFile) Then
                    Try
                        Fs_NG = File.Open(gstrNGFile, FileMode.Open, FileAccess.ReadWrite)
                        gblnNG_File_Lock = True                                 'ファイルロック
                    Catch ex As Exception
                        ' ファイルが開けない場合の処理
                        If gblnAutoRun = False Then
                            MsgBox("エラーファイルは使用中です。")

                        Else
                            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーファイルは使用中です。")

                        End If

                        blnRet = False
                    End Try
                End If
            End If


            If blnRet = True Then

                ' Released because FncCSV読込処理_Go opens its own reader on the same file, then
                ' reopened to keep the file locked until post-processing or rollback.
                Fs_READ.Close()
                blnRet = FncCSV読込処理_Go()                                    'CSVデータ読込処理
                Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
            End If
        End If

        ' A read that fails releases the OK file, the merged file and the read-only marks, so the
        ' next read starts from the source files again.
        If blnRet = False Then
            ' The OK file lock is closed here. The rollback deletes the merged file if it is held
            ' and clears the read-only marks on the sources.
            If gblnOK_File_Lock Then Fs_OK.Close() : gblnOK_File_Lock = False
            SubRead_File_Roolback()
        End If
        Return blnRet
    End Function
#End Region

#Region "ファイル結合"

    ''' <summary>
    ''' Parses the merged file line by line into gdtbDATA and counts OK and error rows into
    ''' gintOK_Co and gintNG_Co. gintLine is reset here and advanced once per line, so LINE runs 1
    ''' to n.
    ''' </summary>
    Private Function FncCSV読込処理_Go() As Boolean

        Dim strData As String
        Dim fs As StreamReader
        Dim intI As Integer
        Dim blnRet As Boolean
        blnRet = True

        fs = New StreamReader(gstrReadFile, System.Text.Encoding.Default)                   'CSV読込
        gintOK_Co = 0                                                               'OKデーター行数
        gintNG_Co = 0                                                               'NGデーター行数

        gintLine = 0

        intI = 0
        gdtbDATA.Clear()

        CntFP.mcntFPstrMsg = "ＣＳＶデータ読み込み中です。"
        CntFP.cntsubFP_Disp(5)

        ' The maximum is the line count shown by FncCSV読込処理.
        CntFP.mcntFPintPbar(0) = CInt(lblRead_Co.Text.Trim)

        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

        While fs.Peek() <> -1
            strData = fs.ReadLine()
            intI = intI + 1                                                                             'データー番号

            If FncCSV_Data_処理(strData) = False Then
                gintNG_Co = gintNG_Co + 1
            Else
                gintOK_Co = gintOK_Co + 1
            End If

            ' The count labels are redrawn every 100 lines (the 100th, the 200th and so on) and
            ' once more after the loop.
            If intI Mod 100 = 0 Then
                lblOK_Co.Text = Format(gintOK_Co, "#,##0")
                lblNG_Co.Text = Format(gintNG_Co, "#,##0")
                lblOK_Co.Refresh()
                lblNG_Co.Refresh()
            End If

            CntFP.mcntFPintPbar(1) = intI

            CntFP.cntsubFP_Disp(6)

        End While
        fs.Close()

        lblOK_Co.Text = Format(gintOK_Co, "#,##0")
        lblNG_Co.Text = Format(gintNG_Co, "#,##0")

        CntFP.mcntFPstrMsg = "ＣＳＶデータ読み込み終了しました。"
        CntFP.cntsubFP_Disp(5)

        ' Both counts are logged in manual and in auto-run mode.
        gobjCommDB.psbログ出力("正常データ " & Format(gintOK_Co, "#0") & " 件ありました。")
        gobjCommDB.psbログ出力("異常データ " & Format(gintNG_Co, "#0") & " 件ありました。")
        Return blnRet
    End Function

    ''' <summary>
    ''' Turns one text line into a gdtbDATA row and returns whether every column passed. The row is
    ''' added either way, so error rows stay available for export and post-processing.
    ''' </summary>
    Private Function FncCSV_Data_処理(ByVal strData As String) As Boolean
        Dim intI As Integer
        Dim dtrNewRow As DataRow
        Dim sstrSplit() As String
        Dim blnRet As Boolean

        blnRet = True
        gintLine = gintLine + 1                                                                     'データー行番号。
        dtrNewRow = gdtbDATA.NewRow()
        ' A plain comma split with no quoting, so a field that contains a comma shifts every later
        ' field.
        sstrSplit = Split(strData, ",")                             'カンマで分割する。
        ' Only the first seven fields are kept as raw text; any further fields are ignored.
        For intI = 0 To sstrSplit.Length - 1
            Select Case intI
                Case 0
                    dtrNewRow("zTENPO") = sstrSplit(intI)
                Case 1
                    dtrNewRow("zSIIRE") = sstrSplit(intI)
                Case 2
                    dtrNewRow("zSDATE") = sstrSplit(intI)
                Case 3
                    dtrNewRow("zDENP") = sstrSplit(intI)
                Case 4
                    dtrNewRow("zGYO") = sstrSplit(intI)
                Case 5
                    dtrNewRow("zSYOHN") = sstrSplit(intI)
                Case 6
                    dtrNewRow("zKOSU") = sstrSplit(intI)

            End Select
        Next
        dtrNewRow("LINE") = gintLine
        ' For example "1,2,3" splits into 3 elements and is marked X with the name "全体" without
        ' any column checks.
        If sstrSplit.Length < 7 Then
            dtrNewRow("ERR") = "X"                                          '項目数が足りない場合
            dtrNewRow("ERRNAME") = "全体"
            blnRet = False
        Else
            ' Columns are checked 1 to 7 in order and the loop stops at the first failure, so ERR
            ' names only the first failing column and the later typed columns keep their default
            ' 0.
            For intI = 0 To 6
                If FncCSV_Data_Check_Main(gintLine, sstrSplit(intI), dtrNewRow, intI + 1) = True Then
                    blnRet = True
                Else
                    blnRet = False
                    Exit For
                End If
            Next
        End If

        ' Lines are never skipped: every line gets a row. LINE grows by one per line, so the key
        ' never repeats within a read.
        gdtbDATA.Rows.Add(dtrNewRow)
        Return blnRet
    End Function

    ''' <summary>
    ''' intI is the column number 1 to 7. Column n uses definition row n+1, because row 1 is the
    ''' title; column 1 uses the 店舗 row.
    ''' </summary>
    Private Function FncCSV_Data_Check_Main(ByVal intLine As Integer, ByVal strData As String, ByRef NewRow As DataRow, ByVal intI As Integer) As Boolean
        Dim blnRet As Boolean

        Dim intByte As Integer
        Dim intCheck As Integer
        Dim intNumeric As Integer
        Dim intZero As Integer
        Dim strName As String
        Dim intNULL As Integer
        blnRet = True

        strName = gudt項目Data(intI + 1).strName.Trim
        intNumeric = gudt項目Data(intI + 1).intNumeric
        intZero = gudt項目Data(intI + 1).intZero
        intByte = gudt項目Data(intI + 1).intByte
        intCheck = gudt項目Data(intI + 1).intCheck
        intNULL = gudt項目Data(intI + 1).intNULL
        ' In VB an empty string compares equal to Nothing, so an empty field lands here. With NULL
        ' flag 0 it is replaced by " " for text or "0" for numeric and then accepted without
        ' further checks. With flag 1, as in every default column row, it fails with U.
        If strData = Nothing Then        ' NULLの場合
            If intNULL = 0 Then
                If intNumeric = 0 Then
                    strData = " "
                Else
                    strData = "0"
                End If
            Else
                NewRow("ERR") = "U"
                NewRow("ERRNAME") = strName
                blnRet = False
            End If

        Else

            ' The checks run in a fixed order. The zero and size checks convert numeric
            ' columns, which is only done after the numeric check has passed. The first failing
            ' check decides the error code.
            If FncNumeric_check(strData, intNumeric) = True Then                  '数字チェック
                If FncZero_check(strData, intZero, intNumeric) = True Then          '0以外が入力されていればOK
                    If FncByte_check(strData, intByte, intNumeric) = True Then            'Byte数チェック
                        If FncMaster_check(strData, intCheck, intI) = True Then     'マスターデーター内容チェック

                        Else
                            NewRow("ERR") = "M"
                            NewRow("ERRNAME") = strName
                            blnRet = False
                        End If
                    Else
                        NewRow("ERR") = "B"
                        NewRow("ERRNAME") = strName
                        blnRet = False

                    End If
                Else
                    NewRow("ERR") = "Z"
                    NewRow("ERRNAME") = strName
                    blnRet = False
                End If
            Else
                NewRow("ERR") = "N"
                NewRow("ERRNAME") = strName
                blnRet = False
            End If
        End If

        ' Only accepted values are converted into the typed columns by position: 1 to 5 as
        ' Integer, 6 (product) as Long, 7 (quantity) as Decimal.
        If blnRet = True Then
            Select Case intI
                Case 1
                    NewRow("TENPO") = CInt(strData)
                Case 2
                    NewRow("SIIRE") = CInt(strData)
                Case 3
                    NewRow("SDATE") = CInt(strData)
                Case 4
                    NewRow("DENP") = CInt(strData)
                Case 5
                    NewRow("GYO") = CInt(strData)

                Case 6
                    NewRow("SYOHN") = CLng(strData)
                Case 7
                    NewRow("KOSU") = CDec(strData)

            End Select
        End If
        Return blnRet
    End Function
    ''' <summary>
    ''' With intNumeric 1 the text must pass IsNumeric, which also accepts decimals such as "1.5";
    ''' with 0 anything passes.
    ''' </summary>
    Private Function FncNumeric_check(ByVal strData As String, ByVal intNumeric As Integer) As Boolean
        FncNumeric_check = True
        If intNumeric = 1 Then      '数字のみの場合
            If IsNumeric(strData) = False Then
                FncNumeric_check = False
            End If
        End If
    End Function
    ''' <summary>
    ''' The value is rounded before the test, so "0.4" fails and "0.6" passes. Math.Round rounds
    ''' half to even, so "0.5" also rounds to 0 and fails.
    ''' </summary>
    Private Function FncZero_check(ByVal strData As String, ByVal intZero As Integer, ByVal intNumeric As Integer) As Boolean
        FncZero_check = True
        If intNumeric = 1 AndAlso intZero = 1 Then
            If Math.Round(CDbl(strData)) = 0 Then
                FncZero_check = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Text columns count Shift_JIS bytes, where a full-width character takes 2, so "商品A" is 5
    ''' bytes against the limit. Numeric columns allow values up to 10^intByte − 1 after rounding:
    ''' with intByte 2, "99.4" passes and "99.6" (100) fails; there is no lower bound.
    ''' </summary>
    Private Function FncByte_check(ByVal strData As String, ByVal intByte As Integer, ByVal intnumeric As Integer) As Boolean
        Dim i As Integer
        FncByte_check = True
        If intnumeric = 0 Then
            i = Encoding.GetEncoding("Shift_JIS").GetByteCount(strData)
            If i > intByte Then

                FncByte_check = False
            Else
            End If
        Else


            Dim lngMaxValue As Long


            lngMaxValue = CLng(Math.Pow(10, intByte) - 1)

            If Math.Round(CDbl(strData)) > lngMaxValue Then
                FncByte_check = False
            Else

            End If
        End If

    End Function

    ''' <summary>
    ''' Runs a master lookup only when the column's check flag is 1. Column 1 checks store, 2
    ''' supplier, 3 the date and 6 the product; other columns always pass.
    ''' </summary>
    Private Function FncMaster_check(ByVal strdata As String, ByVal intMaster As Integer, ByVal intI As Integer) As Boolean

        ' Static, so it keeps the store accepted by column 1 for the product check in column 6 of
        ' the same line. It keeps the previous line's store whenever column 1 is not
        ' master-checked, and it is 0 after a rejected store.
        Static intTenpo As Integer

        FncMaster_check = True
        If intMaster = 1 Then
            Select Case intI
                Case 1
                    FncMaster_check = FncTenpo_Check(CInt(strdata))
                    If FncMaster_check = True Then
                        intTenpo = CInt(strdata)
                    Else
                        intTenpo = 0
                    End If
                Case 2
                    FncMaster_check = FncSIIRE_Check(CInt(strdata))
                Case 3
                    FncMaster_check = FncDate_Check(CInt(strdata))
                Case 6
                    FncMaster_check = FncSYOHN_Check(intTenpo, CLng(strdata))
            End Select
        End If
    End Function

    ''' <summary>
    ''' Appends every line of every .txt file in the read folder to the merged read file and marks
    ''' each finished source read-only. It returns False when there are no files, no lines, or a
    ''' file cannot be opened or written.
    ''' </summary>
    Private Function FncFile_Marge() As Boolean
        Dim strData As String
        Dim fs As StreamReader
        Dim fs1 As FileStream
        Dim intI As Integer
        Dim intFileNo As Integer
        Dim intLINE As Integer

        FncFile_Marge = True
        ' The name array always has one slot more than there are files, e.g. two files give slots
        ' 0 to 2, the last one empty; the file count goes into gintFileCo.
        ReDim gstrFileName(0)   '一時ファイル名
        CntFP.mcntFPstrMsg = "データ取込中です。"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        intLINE = 0
        intFileNo = 0
        intI = 0


        '指定したパスに存在するテキストファイルを取得（フォルダーが無ければ対象なし）
        Dim fiList() As String = {}
        ' The folder is the first field of definition row 51. The merged file sits in the same
        ' folder with a .CSV extension, so the "*.txt" search does not pick it up.
        If Directory.Exists(gudt項目Data(51).strDummy) Then fiList = Directory.GetFiles(gudt項目Data(51).strDummy, "*.txt")

        '検索フォルダに存在するテキストファイルをALL検索
        Dim fiEntry As String

        ' Files are taken in the order Directory.GetFiles returns them; this code does not sort
        ' them.
        For Each fiEntry In fiList

            gstrFileName(intFileNo) = fiEntry

            intFileNo = intFileNo + 1
            ReDim Preserve gstrFileName(intFileNo)

        Next
        ' gintFileCo bounds every later loop over the sources: the rollback and the deletion in
        ' post-processing.
        gintFileCo = intFileNo
        CntFP.mcntFPintPbar(0) = intFileNo

        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()

        intI = 0

        If intFileNo > 0 Then


            For intFileNo = 0 To gintFileCo - 1
                Try
                    ' ファイルが開けるかどうか
                    fs1 = File.Open(gstrFileName(intFileNo), FileMode.Open, FileAccess.ReadWrite)
                    fs1.Close()
                    ' ファイルが開ける場合の処理
                    fs = New StreamReader(gstrFileName(intFileNo), System.Text.Encoding.Default)                   'CSV読込
                    While fs.Peek() <> -1

                        strData = fs.ReadLine()
                        intI = intI + 1

                        ' Set on every line because FncCSV_Write appends to the file this member
                        ' names.
                        gobjCommDB.mstrCSV_Write_File_Name = gstrReadFile

                        ' A line that can't be written stops the merge as an unreadable file does.
                        If FncCSV_Write(strData) = False Then fs.Close() : Throw New IOException(gstrReadFile)


                        If intI Mod 100 = 0 Then
                            lblRead_Co.Text = Format(intI, "#,##0")
                            lblRead_Co.Refresh()
                        End If
                    End While
                    fs.Close()
                    ' The finished source is marked read-only. Only SubRead_File_Roolback removes
                    ' the mark, which must happen before post-processing can delete the file.
                    File.SetAttributes(gstrFileName(intFileNo), File.GetAttributes(gstrFileName(intFileNo)) Or IO.FileAttributes.ReadOnly)


                    fs = Nothing
                    fs1 = Nothing
                Catch ex As Exception
                    ' ファイルが開けない場合の処理
                    If gblnAutoRun = False Then
                        MsgBox("読込ファイルは使用中です。")

                    Else
                        gobjCommDB.psbログ出力("読込ファイルは使用中です。")


                    End If
                    ' On the first unreadable file the merge stops, the lines merged so far are
                    ' deleted (a merged file that another program holds stays), and the read-only
                    ' marks set so far are cleared.
                    Try
                        ' An IOException while deleting is ignored so the rollback and the failure
                        ' return still happen.
                        File.Delete(gstrReadFile)
                    Catch exDelete As IOException
                    End Try
                    SubRead_File_Roolback()
                    FncFile_Marge = False
                    Exit For
                End Try

                CntFP.mcntFPintPbar(1) = intFileNo + 1

                CntFP.cntsubFP_Disp(6)
                CntFP.Refresh()
            Next
        Else
            ' An empty or missing folder ends the read with a message or log entry.
            If gblnAutoRun = False Then
                MsgBox("処理対象はありませんでした。")
            Else
                gobjCommDB.psbログ出力("処理対象はありませんでした。")
            End If

            FncFile_Marge = False
        End If
        If FncFile_Marge = True Then
            ' Files were found but all were empty, so there is nothing to parse and the read ends.
            If intI = 0 Then
                If gblnAutoRun = False Then
                    MsgBox("処理明細はありませんでした。")
                Else
                    gobjCommDB.psbログ出力("処理明細はありませんでした。")
                End If

                FncFile_Marge = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Undoes a read. When the merged file is held, it closes the lock and deletes the file, then
    ''' clears the read-only mark on each source that still exists. It is called on exit, after
    ''' auto-run, on any read or merge failure and in post-processing.
    ''' </summary>
    Public Sub SubRead_File_Roolback()
        Dim intI As Integer
        ' Gated by the lock flag, so a merged file that this read never locked is not deleted
        ' here.
        If gblnRead_File_Lock Then
            Dim info As FileInfo
            info = New FileInfo(gstrReadFile)
            Fs_READ.Close()                                                     'R/Oロックをはずす。
            info.Delete()
            info = Nothing
        End If

        'readonlyを解除する必要がある。
        For intI = 0 To gintFileCo - 1
            If File.Exists(gstrFileName(intI)) Then            'ファイルが存在する場合
                File.SetAttributes(gstrFileName(intI), File.GetAttributes(gstrFileName(intI)) And (Not FileAttributes.ReadOnly))
            End If
        Next
    End Sub
#End Region

#Region "画面設定Xmlファイル処理"

#Region "画面設定Xmlファイル読込　"
    '------------------------------------
    '　画面設定Xmlファイル読込
    '------------------------------------
    Private Sub subXml_画面定義_Read()
        ' Reads the screen definition, or writes a default one when none exists, then spreads it
        ' into the item tables. On a file that cannot be parsed it shows message 90 and closes the
        ' form.
        Dim fs As System.IO.StreamReader

        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        ' --- 画面設定のXMLファイル読込 ---
        If IO.File.Exists(mstrXml画面定義_File) = True Then
            fs = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' On success the reader is closed before subXml_to_項目Data splits the rows.
                mXml画面定義 = CType(serializer.Deserialize(fs), mFrmOT6103.XmlData)
                fs.Close()
                '各項目を内部変数に投げる
                subXml_to_項目Data()
            Catch Exp As System.Exception
                If gobjCommDB.FncGET_MSG(90, 90) Then
                    MsgBox(gobjCommDB.mstrMsg_1)
                End If
                fs.Close()
                ' Closing here disposes the form, which Shown checks before it continues.
                Me.Close()
            End Try
        Else
            '新規作成
            subXML_NoFile()
            '各項目を内部変数に投げる
            subXml_to_項目Data()
        End If
    End Sub
#End Region

#Region "画面設定XMLファイルを格納　subXML_NoFile()　"

    '=====================================================================
    '   プロシージャー名    : subXML_NoFile
    '   処理概要            : 画面設定XMLファイル新規作成
    '=====================================================================
    Private Sub subXML_NoFile()
        Dim fs As System.IO.StreamWriter

        ' Every definition row has nine fields, named by this row: dummy or folder, name, Flag,
        ' col, Check, Num, Zero, Byte and NULL. For example, the 店舗 row below means column 1,
        ' master-checked, numeric, zero not allowed, at most 2 digits, required.
        mXml画面定義.Xml名称 = "Dummy,              入荷CSV取込処理,Flag,col,Check,Num,Zero,Byte,NULL,"

        mXml画面定義.xmlTITLE = "Dummy,             入荷CSV取込処理,0001,001,00000,001,0001,0007,0000,"
        mXml画面定義.Xml店舗 = "Dummy,     　                  店舗,0001,001,00001,001,0001,0002,0001,"
        mXml画面定義.Xml仕入先 = "Dummy,     　              仕入先,0001,002,00001,001,0001,0006,0001,"
        mXml画面定義.Xml入荷日付 = "Dummy,     　          入荷日付,0001,003,00001,001,0001,0008,0001,"
        mXml画面定義.Xml伝票番号 = "Dummy,     　          伝票番号,0001,004,00000,001,0001,0008,0001,"
        mXml画面定義.Xml行番号 = "Dummy,     　              行番号,0001,005,00000,001,0000,0003,0001,"
        mXml画面定義.Xml商品 = "Dummy,     　                  商品,0001,006,00001,001,0001,0013,0001,"
        mXml画面定義.xml数量 = "Dummy,     　          　　　　数量,0001,007,00000,001,0001,0009,0001,"

        ' --- フォルダ行 ---
        mXml画面定義.Xml読込ファイル = "c:\Mate\READ_FILE,NYUUKA_File,0000,000,00000,000,0000,0000,0000,"       'DBファイル名
        mXml画面定義.Xml正常ファイル = "c:\Mate\READ_OK_FILE,NYUUKA_OK_File,0030,000,00000,000,0000,0000,0000,"       'DBファイル名
        mXml画面定義.Xmlエラーファイル = "c:\Mate\READ_NG_FILE,NYUUKA_NG_File,0000,000,00000,000,0000,0000,0000,"       'DBファイル名


        ' sub帳票ヘッダー項目定義変換処理 reads elements 1 to 30, so a header row must split into at least 31
        ' elements; the trailing commas pad it. Element 0 is a dummy.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,行,店舗,仕入先,入荷日付,伝票番号,行番号,商品コード,数量,ｴﾗｰ場所,エラー内容,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,店舗,仕入先,入荷日付,伝票番号,行番号,商品コード,数量,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xmlプリンター = ""         'PrinterNm

        ' --- ファイル作成 ---

        fs = New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' The default is written to disk so the next start reads it from the file.
        Me.serializer.Serialize(fs, mXml画面定義)
        fs.Close()

    End Sub
#End Region

#Region "Xml⇒変数格納 "
    ''' <summary>Sets gstrReadFile, gstrOKFile and gstrNGFile from definition rows 51 to 53.</summary>
    Friend Sub subFile_Path_Set()
        ' Read file: folder\name.CSV. OK file: folder\name_yyyyMMdd.csv, dated when this runs, so
        ' each start day gets its own file. Error file: one fixed name, so errors from earlier
        ' runs accumulate in it, which sub画面初期化 reports.
        gstrReadFile = gudt項目Data(51).strDummy & "\" & gudt項目Data(51).strName & ".CSV"
        gstrOKFile = gudt項目Data(52).strDummy & "\" & gudt項目Data(52).strName & "_" & Format(Now, "yyyyMMdd") & ".csv"
        gstrNGFile = gudt項目Data(53).strDummy & "\" & gudt項目Data(53).strName & ".csv"
    End Sub

    Public Sub subXml_to_項目Data()
        Dim strData() As String

        ' Row 0 is not read from the XML; its column is fixed at 14 so subHome_Key_Down(0) opens
        ' the operator master.
        gudt項目Data(0).intColam = 14


        strData = Split(mXml画面定義.Xml名称, ",")
        gstrOT6103Title = strData(1).Trim

        strData = Split(mXml画面定義.xmlTITLE, ",")
        ' Rows 1 to 8 are the title and the seven data columns, in the field order of an input
        ' line.
        sub各項目定義変換処理(strData, 1)                                  'data(1)に格納する場合
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml入荷日付, ",")
        sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml伝票番号, ",")
        sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml行番号, ",")
        sub各項目定義変換処理(strData, 6)
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.xml数量, ",")
        sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml読込ファイル, ",")
        ' Rows 51 to 53 hold the read, OK and error folders and names.
        sub各項目定義変換処理(strData, 51)
        strData = Split(mXml画面定義.Xml正常ファイル, ",")
        sub各項目定義変換処理(strData, 52)
        strData = Split(mXml画面定義.Xmlエラーファイル, ",")
        sub各項目定義変換処理(strData, 53)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)

        '--- "Xml⇒変数格納 "
        gstrPrinterNm = mXml画面定義.Xmlプリンター
        ' The command line is split on commas; only a first field of exactly "1" turns on
        ' auto-run. This code never sets the flag back to False.
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)
        If gudtCommandData(1).mstrConnand = "1" Then
            gblnAutoRun = True
        End If
    End Sub
    '------------------------------
    ' 項目定義変更
    '　intI = 要素数
    '------------------------------
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        ' Each row must split into at least nine fields. Fields 2 to 8 are converted with CInt, so
        ' "0001" becomes 1.
        gudt項目Data(intI).strDummy = strData(0)                'Dummサイズ() = 20バイト 
        gudt項目Data(intI).strName = strData(1).Trim                     'グループ名() = 20バイト 
        gudt項目Data(intI).intFlag = CInt(strData(2))          'flg
        gudt項目Data(intI).intColam = CInt(strData(3))           'カラム
        gudt項目Data(intI).intCheck = CInt(strData(4))           'マスターチェック
        gudt項目Data(intI).intNumeric = CInt(strData(5))           '数字チェック
        gudt項目Data(intI).intZero = CInt(strData(6))           'ゼロチェック
        gudt項目Data(intI).intByte = CInt(strData(7))           'バイト数
        gudt項目Data(intI).intNULL = CInt(strData(8))           'NULLチェック

        ' Only rows with Flag above 0 raise gintMax_colam; with the default definition the largest
        ' such column is 7.
        If gudt項目Data(intI).intFlag > 0 Then
            If gudt項目Data(intI).intColam > gintMax_colam Then
                gintMax_colam = gudt項目Data(intI).intColam
            End If
        End If
    End Sub
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        ' Up to five fields are stored in command slots 1 to 5 and any extras are ignored. Empty
        ' fields become " ": an empty command line splits into one empty field, which becomes " "
        ' and so does not start auto-run.
        For intI = 0 To strData.GetUpperBound(0)
            '1できることもあるため、ここで対応
            If strData(intI) = Nothing Then strData(intI) = " "

            Select Case intI

                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)

                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)

                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)

            End Select
        Next

    End Sub

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Header names 1 to 30 come from split elements 1 to 30; element 0 is the dummy field.
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)

    End Sub

#End Region

#End Region

#Region "DataTable"
    ''' <summary>
    ''' Builds the store, operator and supplier lookup tables from the masters and the structure of
    ''' gdtbDATA. All are built once, in Shown.
    ''' </summary>
    Private Sub SubDataTable_set()                      'データーテーブルの構造設定
        SubDataTable_Tenpo()
        SubDataTable_Tanto()
        SubDataTable_siire()
        SubDatatable_DATA()

    End Sub

    Private Sub SubDataTable_Tenpo()
        Dim primaryKeys As DataColumn()
        ReDim primaryKeys(0)

        ' CD is the primary key, so FncTenpo_Check can find a store with Rows.Find. UPDATE
        ' defaults to True for loaded rows.
        primaryKeys(0) = gdtbTenpo.Columns.Add("CD", GetType(System.Int32))
        gdtbTenpo.PrimaryKey = primaryKeys

        gdtbTenpo.Columns.Add("UPDATE", GetType(System.Boolean))
        gdtbTenpo.Columns("UPDATE").DefaultValue = True

        With gobjTenpo
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbTenpo)
        End With


    End Sub
    Private Sub SubDataTable_Tanto()
        Dim primaryKeys As DataColumn()
        ReDim primaryKeys(0)

        ' The operator key is Int64, matching the Long code passed by FncTanto_Check.
        primaryKeys(0) = gdtbTanto.Columns.Add("CD", GetType(System.Int64))
        gdtbTanto.PrimaryKey = primaryKeys

        With gobjTanto
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbTanto)
        End With

    End Sub
    Private Sub SubDataTable_siire()
        Dim primaryKeys As DataColumn()
        ReDim primaryKeys(0)

        ' Supplier codes are keyed as Int32, matching the Integer passed by FncSIIRE_Check.
        primaryKeys(0) = gdtbSiire.Columns.Add("CD", GetType(System.Int32))
        gdtbSiire.PrimaryKey = primaryKeys

        With gobjSIIRE
            .mintKAISYA = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbSiire)
        End With

    End Sub

    ''' <summary>
    ''' Code 0 counts as valid without a lookup; any other code must be a key in the store table.
    ''' The operator and supplier checks below follow the same rule.
    ''' </summary>
    Private Function FncTenpo_Check(ByVal intCD As Integer) As Boolean
        Dim dtrFind As DataRow
        Dim objData(0) As Object
        FncTenpo_Check = True
        If intCD <> 0 Then
            objData(0) = intCD
            dtrFind = gdtbTenpo.Rows.Find(objData)
            If dtrFind Is Nothing Then
                FncTenpo_Check = False
            End If
        End If


    End Function
    Private Function FncTanto_Check(ByVal lngCD As Long) As Boolean
        Dim dtrFind As DataRow
        Dim objData(0) As Object
        FncTanto_Check = True
        If lngCD <> 0 Then
            objData(0) = lngCD
            dtrFind = gdtbTanto.Rows.Find(objData)
            If dtrFind Is Nothing Then
                FncTanto_Check = False
            End If
        End If


    End Function
    Private Function FncSIIRE_Check(ByVal intCD As Integer) As Boolean
        Dim dtrFind As DataRow

        FncSIIRE_Check = True
        Dim objData(0) As Object
        If intCD <> 0 Then
            objData(0) = intCD
            dtrFind = gdtbSiire.Rows.Find(objData)
            If dtrFind Is Nothing Then
                FncSIIRE_Check = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Product lookup goes through the product object for the company and the given store, so the
    ''' same product code can be valid for one store and not another.
    ''' </summary>
    Private Function FncSYOHN_Check(ByVal intTenpo As Integer, ByVal lngCD As Long) As Boolean
        FncSYOHN_Check = True
        With gobjSyohn
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = lngCD
            FncSYOHN_Check = .fncSyohn_Check

        End With
    End Function
    ''' <summary>
    ''' An eight-digit yyyyMMdd number is formatted as "0000/00/00" and tested with IsDate, e.g.
    ''' 12345678 becomes "1234/56/78" and fails on month 56. A value of 0 passes.
    ''' </summary>
    Private Function FncDate_Check(ByVal intdate As Integer) As Boolean
        '日付妥当性チェック
        FncDate_Check = True
        If intdate <> 0 Then
            If IsDate(Format(intdate, "0000/00/00")) Then
            Else
                FncDate_Check = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Checks an HHmmss number. 0 and 999999 always pass; otherwise hours must be below 24 and
    ''' minutes below 60, while seconds are not checked. For example 123456 gives 12 and 34 and
    ''' passes, and 126000 gives 60 minutes and fails.
    ''' </summary>
    Private Function FncTime_Check(ByVal intTime As Integer) As Boolean
        Dim ihh As Integer
        Dim imm As Integer
        FncTime_Check = True
        ihh = CInt(Int(intTime / 10000))
        ' / binds tighter than Mod, so 126000 / 100 = 1260 and 1260 Mod 100 = 60.
        imm = CInt(Int(intTime / 100 Mod 100))
        If intTime = 0 Or intTime = 999999 Then
        Else
            If ihh < 24 Then
                If imm >= 60 Then
                    FncTime_Check = False
                End If
            Else
                FncTime_Check = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Row store for the current read, keyed by LINE. ERR defaults to "O" (OK), and the typed
    ''' columns default to 0 until a value passes its checks. The z columns keep the raw text, and
    ''' SEQ and SEQGYO are filled before posting.
    ''' </summary>
    Private Sub SubDatatable_DATA()
        Dim primaryKeys As DataColumn()
        ReDim primaryKeys(0)
        'データーエラー一時記憶データーテーブル
        primaryKeys(0) = gdtbDATA.Columns.Add("LINE", GetType(System.Int32))
        gdtbDATA.Columns("LINE").DefaultValue = 0

        gdtbDATA.PrimaryKey = primaryKeys

        gdtbDATA.Columns.Add("SEQ", GetType(System.Int32))
        gdtbDATA.Columns("SEQ").DefaultValue = 0
        gdtbDATA.Columns.Add("SEQGYO", GetType(System.Int32))
        gdtbDATA.Columns("SEQGYO").DefaultValue = 0

        gdtbDATA.Columns.Add("TENPO", GetType(System.Int32))
        gdtbDATA.Columns("TENPO").DefaultValue = 0
        gdtbDATA.Columns.Add("SIIRE", GetType(System.Int32))
        gdtbDATA.Columns("SIIRE").DefaultValue = 0
        gdtbDATA.Columns.Add("SDATE", GetType(System.Int32))
        gdtbDATA.Columns("SDATE").DefaultValue = 0

        gdtbDATA.Columns.Add("DENP", GetType(System.Int32))
        gdtbDATA.Columns("DENP").DefaultValue = 0
        gdtbDATA.Columns.Add("GYO", GetType(System.Int32))
        gdtbDATA.Columns("GYO").DefaultValue = 0
        gdtbDATA.Columns.Add("SYOHN", GetType(System.Int64))
        gdtbDATA.Columns("SYOHN").DefaultValue = 0

        gdtbDATA.Columns.Add("KOSU", GetType(System.Decimal))
        gdtbDATA.Columns("KOSU").DefaultValue = 0
        gdtbDATA.Columns.Add("ERR", GetType(System.String))
        ' A row is OK exactly while ERR still holds this default; every failure overwrites it with
        ' a one-letter code.
        gdtbDATA.Columns("ERR").DefaultValue = "O"
        gdtbDATA.Columns.Add("ERRNAME", GetType(System.String))
        gdtbDATA.Columns("ERRNAME").DefaultValue = " "

        gdtbDATA.Columns.Add("UPDATE", GetType(System.Int32))
        gdtbDATA.Columns("UPDATE").DefaultValue = 0

        gdtbDATA.Columns.Add("UPTIME", GetType(System.Decimal))
        gdtbDATA.Columns("UPTIME").DefaultValue = 0
        gdtbDATA.Columns.Add("zTENPO", GetType(System.String))
        gdtbDATA.Columns("zTENPO").DefaultValue = ""

        gdtbDATA.Columns.Add("zSIIRE", GetType(System.String))
        gdtbDATA.Columns("zSIIRE").DefaultValue = ""

        gdtbDATA.Columns.Add("zSDATE", GetType(System.String))
        gdtbDATA.Columns("zSDATE").DefaultValue = ""

        gdtbDATA.Columns.Add("zDENP", GetType(System.String))
        gdtbDATA.Columns("zDENP").DefaultValue = ""

        gdtbDATA.Columns.Add("zGYO", GetType(System.String))
        gdtbDATA.Columns("zGYO").DefaultValue = ""
        gdtbDATA.Columns.Add("zSYOHN", GetType(System.String))
        gdtbDATA.Columns("zSYOHN").DefaultValue = ""

        gdtbDATA.Columns.Add("zKOSU", GetType(System.String))
        gdtbDATA.Columns("zKOSU").DefaultValue = ""


    End Sub

#End Region
#Region "PDF 処理"
    ''' <summary>
    ''' Asks for a PDF file name in the configured PDF folder and returns the dialog status; 0 means
    ''' a file was chosen. Statuses 1 and 2 show messages 22 and 23, and any other value shows 20.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer                                        'F7:PDF
        Dim intRet As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"          'ダイヤログのタイトル

        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH                         'PDFフォルダーパス

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"

        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"                'フィルター
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"                                'ファイルチェック
        gobjCommDB.pfcCSV_Write_Main()
        intRet = gobjCommDB.mintCSV_Write_Status

        If intRet = 0 Then                                          'OKの場合
            If gobjCommDB.FncGET_MSG(29, 29) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        ElseIf intRet = 1 Then
            If gobjCommDB.FncGET_MSG(22, 22) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        ElseIf intRet = 2 Then
            If gobjCommDB.FncGET_MSG(23, 23) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        End If

        Return intRet
    End Function
#End Region

#Region "実行"

    ''' <summary>
    ''' Posts the OK rows as slip groups. It sorts gdtbDATA, marks the last row of each group,
    ''' gathers each group's lines and quantity total and posts them through FncSITZ_Syori. A failed
    ''' group clears the result, but the remaining groups are still posted.
    ''' </summary>
    Private Function Fnc実行処理() As Boolean
        Dim intI As Integer
        Dim blnRet As Boolean
        Dim blnSyori As Boolean
        Dim strSort As String
        blnRet = True
        ' The sort keeps each slip's lines together: date, store, supplier, slip number, then line
        ' number.
        strSort = " SDATE , TENPO , SIIRE , DENP , GYO "


        CntFP.mcntFPstrMsg = "データを更新中です。"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        Dim dtvw As DataView = gdtbDATA.DefaultView
        ' The sorted rows are copied into a clone of the table, and gdtbDATA is replaced by the
        ' copy. Rows(i) now runs in sorted order, while LINE lookups in post-processing still work
        ' through the primary key the clone keeps.
        Dim dt As DataTable = gdtbDATA.Clone

        dtvw.Sort = strSort

        Dim rowView As DataRowView
        For Each rowView In dtvw
            dt.ImportRow(rowView.Row)
        Next

        gdtbDATA.Clear()
        gdtbDATA = dt
        SubgdtbData_SEQ_Gyo_set()
        CntFP.mcntFPintPbar(0) = gintOK_Co                       'データー数

        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()

        With gobjSITZ
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID

            ' Operator and terminal come from header slots 8 and 6, i.e. the operator accepted on
            ' screen.
            .mlngTANTO = CntHP.mcntHP_NAME(8)

            .mintTNMTNO = CntHP.mcntHP_NAME(6)
        End With

        Dim intYoyaku As Integer
        Dim decKOSU As Decimal
        Dim dtrData As DataRow

        intYoyaku = 0
        decKOSU = 0
        ' Error rows are skipped. Lines fill mudtM from index 1 because the counter is raised
        ' before ReDim, so a 3-line slip uses slots 1 to 3 of a 4-slot array.
        For intI = 0 To gdtbDATA.Rows.Count - 1
            dtrData = gdtbDATA.Rows(intI)
            If dtrData("ERR") = "O" Then
                intYoyaku = intYoyaku + 1
                With gobjSITZ
                    ReDim Preserve .mudtM(intYoyaku)
                    .mudtM(intYoyaku).intGYO = CInt(dtrData("GYO"))
                    .mudtM(intYoyaku).lngJAN = CLng(dtrData("SYOHN"))
                    .mudtM(intYoyaku).decKOSU = CDec(dtrData("KOSU"))
                    decKOSU = decKOSU + CDec(dtrData("KOSU"))
                End With
                ' SEQ 1 marks the last row of a group. Only then is the group posted and the
                ' array, counter and total reset; ReDim to −1 leaves an empty array.
                If CInt(dtrData("SEQ")) = 1 Then
                    blnSyori = FncSITZ_Syori(dtrData, decKOSU)
                    If blnSyori = False Then blnRet = False

                    intYoyaku = 0
                    decKOSU = 0
                    ReDim gobjSITZ.mudtM(-1)
                End If
                gintSYOHN_Co = gintSYOHN_Co + 1

                ' The count label is redrawn when the row index is a multiple of 10, and once more
                ' after the loop.
                If intI Mod 10 = 0 Then
                    lblSYOHN_Co.Text = Format(gintSYOHN_Co, "#,##0")                          '商品行数
                    lblSYOHN_Co.Refresh()
                End If

                ' Date and time of posting are stored as yyyyMMdd and HHmmss numbers;
                ' post-processing puts them in front of each OK line.
                dtrData("UPDATE") = Format(Now, "yyyyMMdd")
                dtrData("UPTIME") = Format(Now, "HHmmss")


            End If

            CntFP.mcntFPintPbar(1) = gintSYOHN_Co

            CntFP.cntsubFP_Disp(6)
            CntFP.Refresh()
        Next
        lblSYOHN_Co.Text = Format(gintSYOHN_Co, "#,##0")                          '商品行数
        lblSYOHN_Co.Refresh()
        gobjCommDB.psbログ出力("仕入明細を " & Format(gintSYOHN_Co, "#0") & " 追加しました。")
        CntFP.mcntFPstrMsg = If(blnRet, "データを更新終了しました。", "更新処理に失敗しました。")
        CntFP.cntsubFP_Disp(5)
        Return blnRet


    End Function
    ''' <summary>
    ''' Builds the slip key from the group's last row; every row in a group shares date, store,
    ''' supplier and slip number. Kind is fixed at 1, the slip date reuses the receipt date, and the
    ''' quantity total goes in the header. The line count is the array length minus 1, because slot
    ''' 0 is not used.
    ''' </summary>
    Private Function FncSITZ_Syori(ByVal row As DataRow, ByVal decKOSU As Decimal) As Boolean
        FncSITZ_Syori = True

        With gobjSITZ

            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intS_DATE = CInt(row("SDATE"))
            .mudtKey.intTENPO = CInt(row("TENPO"))
            .mudtKey.intKUBN = 1
            .mudtKey.intSIIRE = CInt(row("SIIRE"))
            .mudtKey.intDDATE = CInt(row("SDATE"))
            .mudtKey.intDENP = CInt(row("DENP"))

            .mudtT.decTKOSU = decKOSU
            .mintM_udt_Max = .mudtM.Length - 1
            .mintMB_udt_Max = 0

            FncSITZ_Syori = .FncSITZ_Insert_Syori
        End With

    End Function

    ''' <summary>
    ''' Walks the sorted rows and numbers the OK rows within each slip in SEQGYO. It sets SEQ 1 on
    ''' the last OK row of each slip, which tells Fnc実行処理 when to post.
    ''' </summary>
    Private Sub SubgdtbData_SEQ_Gyo_set()
        Dim intI As Integer
        Dim decMAE As Decimal
        Dim decKEY As Decimal
        Dim dtrData As DataRow
        Dim dtrDataBefore As DataRow
        Dim intSEQ As Integer
        Dim intLastOK As Integer
        decKEY = 0
        decMAE = 0
        intSEQ = 0
        intLastOK = -1
        CntFP.mcntFPintPbar(0) = gdtbDATA.Rows.Count         'データー数

        CntFP.mcntFPintPbar(1) = 0

        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()

        For intI = 0 To gdtbDATA.Rows.Count - 1

            dtrData = gdtbDATA.Rows(intI)

            If dtrData("ERR") = "O" Then

                ' Packs the four key fields into one number: SDATE × 10^16 + TENPO × 10^14 + SIIRE
                ' × 10^8 + DENP. For example 1, 2, 3, 4 give 10200000300000004. Two different keys
                ' stay distinct only while TENPO is below 100, SIIRE below 10^6 and DENP below
                ' 10^8.
                decKEY = CType(dtrData("SDATE"), Decimal) * 10000000000000000D + CType(dtrData("TENPO"), Decimal) * 100000000000000D + CType(dtrData("SIIRE"), Decimal) * 100000000D + CType(dtrData("DENP"), Decimal)

                ' A new key closes the previous OK row's group. Error rows in between are ignored,
                ' so they do not split a slip.
                If decMAE <> decKEY Then
                    intSEQ = 1
                    'データーが変わったときに前のデーターのSEQの設定
                    If intLastOK >= 0 Then
                        dtrDataBefore = gdtbDATA.Rows(intLastOK)
                        dtrDataBefore("SEQ") = 1
                    End If

                Else
                    intSEQ = intSEQ + 1
                    ' A slip longer than 999 lines is split: the 1000th line starts a new group
                    ' and the 999th closes the old one.
                    If intSEQ > 999 Then
                        intSEQ = 1
                        dtrDataBefore = gdtbDATA.Rows(intLastOK)
                        dtrDataBefore("SEQ") = 1

                    End If

                End If
                dtrData("SEQGYO") = intSEQ
                decMAE = decKEY
                intLastOK = intI
            End If

            CntFP.mcntFPintPbar(1) = intI + 1

            CntFP.cntsubFP_Disp(6)
            CntFP.Refresh()
        Next

        '最終データー行は強制的にSEQに１を設定する。
        If intLastOK >= 0 Then
            dtrDataBefore = gdtbDATA.Rows(intLastOK)
            dtrDataBefore("SEQ") = 1
        End If


    End Sub
#End Region

    ''' <summary>
    ''' Puts the screen into the idle state: it shows the three file paths, clears the counters, the
    ''' message and the progress bar, and enables only F1, F10, Shift+F1 and Shift+F5.
    ''' </summary>
    Public Sub sub画面初期化()
        txtRead_File.Text = gstrReadFile
        txtOK_File.Text = gstrOKFile
        txtNG_File.Text = gstrNGFile

        lblRead_Co.Text = ""
        lblOK_Co.Text = ""

        lblNG_Co.Text = ""
        lblSYOHN_Co.Text = ""
        ' The error file is never deleted by this form, so an existing one means errors from an
        ' earlier read are still waiting to be checked.
        If File.Exists(gstrNGFile) Then
            lblERR_Nemo.Text = "エラーデーターがあります。確認してください。"
        Else
            lblERR_Nemo.Text = ""
        End If

        Fkey(1) = True
        Fkey(3) = False
        Fkey(5) = False
        Fkey(6) = False
        Fkey(7) = False
        Fkey(8) = False
        Fkey(10) = True
        Fkey(9) = False
        Fkey(11) = False

        Fkey(12) = False

        Fkey(13) = True
        Fkey(17) = True
        Fkey(21) = False

        subFkey_Function()


        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        CntFP.mcntFPintPbar(0) = 0                       'データー数
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)
    End Sub

End Class
