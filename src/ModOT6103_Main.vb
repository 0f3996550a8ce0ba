' Holds the program-wide state for OT6103: configuration values in the Ini fields, database and
' helper class instances, display colours and mode captions, shared tables and arrays for parsed
' rows, three file streams, and OK/NG and insert/update counters. All of these are public module
' fields with no setup beyond their declarations, so any reader depends on other code having
' filled them first. For example, RptOT6103_Out reads gdtbDATA, gHeaderTitle and entry 1 of
' gudt帳票ヘッダー項目Data. Two helpers live here. Fncバイトカット trims text to a Shift_JIS byte budget, and
' SubOK_FIle_Delete purges dated CSV files using the folder, prefix and day count held in
' gudt項目Data(52). The My namespaces supply the resource and settings accessors.
Imports System.IO

Module ModOT6103_Main
#Region "OT6103 入荷CSV取込  (Module_Main) (PRO5用)"

    '使用構造体定義
#Region "構造体(Command項目)"
    'Declarations for commdlg
    Public gobjReadFD As OpenFileDialog
    Public gobjWriteFD As SaveFileDialog

    ''' <summary>
    ''' Streams named for the input, OK and NG files; nothing in this module opens or closes them,
    ''' so each stays Nothing until assigned.
    ''' </summary>
    Public Fs_READ As FileStream
    Public Fs_OK As FileStream
    Public Fs_NG As FileStream

#Region "iniファイル用"
    '会社
    Public gintIni会社 As Integer
    '店舗
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    '端末
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    '担当者
    Public glngIni担当者 As Long
    '複数起動
    Public gintInt複数起動 As Integer

    Public gstrIniオラクル As String

    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer

    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer

    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    '検索区分
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    '週開始曜日
    Public gintIni週開始曜日 As Integer
    '下代必須表示
    Public gintIni下代表示 As Integer
    'プリントページ数
    Public gintIniTotalPage As Integer
#End Region

    Public gstrAPL_PATH As String

    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    'コマンドボタン定数
    Public Gint処理区分 As Integer

    ''' <summary>
    ''' Command codes are not contiguous: 2, 4, 14 to 16 and 18 to 20 are unused, and C_設定 (17) is
    ''' lower than C_変更 (21).
    ''' </summary>
    Public Const C_終了 As Integer = 1
    Public Const C_中止 As Integer = 3
    Public Const C_表示 As Integer = 5
    Public Const C_印字 As Integer = 6
    Public Const C_ＰＤＦ As Integer = 7
    Public Const C_ＣＳＶ As Integer = 8
    Public Const C_確認 As Integer = 9
    Public Const C_読込 As Integer = 10
    Public Const C_検索 As Integer = 11
    Public Const C_実行 As Integer = 12
    Public Const C_担当 As Integer = 13
    Public Const C_変更 As Integer = 21
    Public Const C_設定 As Integer = 17

    'Command項目
    Public Structure Command項目
        Public mstrConnand As String
    End Structure
#End Region

    Public gstrName As String = "NNS_MATE"
    ''' <summary>
    ''' The report prints gstrPGMID and gstrVER in its PGMID and VER header fields; gstrVER starts
    ''' empty.
    ''' </summary>
    Public gstrVER As String = ""
    Public gstrPGMID As String = "OT6103"

    Public gobjCommDB As New clsCommDB.mclsCommDB         'CommDBクラスのインスタンス作成
    Public mcnnMate As New OracleClient.OracleConnection     '「MATE」データーベース用コネクション
    Public gobjTenpo As New clsTENPO.mclsTENPO               '店舗クラスのインスタンス作成
    Public gobjTanto As New clsTANTO.mclsTANTO               '担当者クラスのインスタンス作成
    Public gobjSystm As New clsSYSTM.mclsSYSTM               'ｼｽﾃﾑテーブルクラスのインスタンス作成
    Public gobjSIIRE As New clsSIIRE.mclsSIIRE               '仕入協力先クラスのインスタンス作成
    Public gobjSyohn As New clsSYOHN.mclsSYOHN               '商品テーブルクラスのインスタンス作成
    Public gobjSITZ As New clsSITZ.ClsSITZ                  'Library-SITZクラスのインスタンス作成
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobjJan As New cls共通.mClsＪＡＮ管理

    'ノーマル色
    Public gcolFフリー As Color = System.Drawing.Color.Black
    ''' <summary>
    ''' Each colour component must lie in 0 to 255.
    ''' </summary>
    Public gcolF新規 As Color = System.Drawing.Color.FromArgb(40, 255, 40)
    Public gcolF変更 As Color = System.Drawing.Color.FromArgb(255, 130, 0)
    Public gcolF削除 As Color = System.Drawing.Color.FromArgb(255, 0, 130)
    Public gcolF印字 As Color = System.Drawing.Color.FromArgb(0, 130, 255)

    'フィールドの色
    Public gcolBフリー As Color = System.Drawing.Color.FromArgb(235, 235, 235)
    Public gcolB新規 As Color = System.Drawing.Color.FromArgb(190, 255, 190)
    Public gcolB変更 As Color = System.Drawing.Color.FromArgb(255, 255, 190)
    Public gcolB削除 As Color = System.Drawing.Color.FromArgb(255, 190, 255)
    Public gcolB印字 As Color = System.Drawing.Color.FromArgb(190, 255, 255)

    'コマンド
    Public gstrフリー処理 As String = ""
    Public gstr新規処理 As String = "[ 新規処理 ]"
    Public gstr変更処理 As String = "[ 変更処理 ]"
    Public gstr削除処理 As String = "[ 削除処理 ]"
    Public gstr印字処理 As String = "[ 出力処理 ]"

    Public gdtbTenpo As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSiire As New DataTable
    ''' <summary>
    ''' Source rows for RptOT6103_Out, which reads columns ERR, LINE, ERRNAME and zTENPO through
    ''' zKOSU; the report captures Rows.Count when it is constructed, so the table must be complete
    ''' before then.
    ''' </summary>
    Public gdtbDATA As New DataTable

    ''' <summary>
    ''' Upper bound 5 gives six Command項目 elements, indexes 0 to 5.
    ''' </summary>
    Public gudtCommandData(5) As Command項目

    Public gblnAutoRun As Boolean = False

    ''' <summary>
    ''' Upper bound 100 gives 101 entries. SubOK_FIle_Delete reads entry 52 as folder (strDummy),
    ''' file-name prefix (strName) and retention days (intFlag), so that slot must be set before it
    ''' runs.
    ''' </summary>
    Public gudt項目Data(100) As 項目Data

    Public Structure 項目Data
        '項目名
        Public strDummy As String
        Public strName As String
        Public intFlag As Integer
        Public intColam As Integer
        Public intCheck As Integer
        Public intNumeric As Integer
        Public intZero As Integer
        Public intByte As Integer
        Public intNULL As Integer
    End Structure

    '帳票ヘッダーデーター
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目

    ''' <summary>
    ''' Thirty captions per entry. The array has five entries (bound 4), but the report reads only
    ''' entry 1 and only captions 1 to 10.
    ''' </summary>
    Public Structure 帳票ヘッダー項目
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' The report stores its row total in mcntFPintPbar(0) and its current row in mcntFPintPbar(1),
    ''' then calls cntsubFP_Disp(6) once per fetched row.
    ''' </summary>
    Public gcntFP As New cntFkeyPanel.cntFkeyPanel

    Public gintPrintType As Integer

    Public gstrReadFile As String
    Public gstrOKFile As String
    Public gstrNGFile As String

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim gives it a size.
    ''' </summary>
    Public gudtBAIHN() As Data

    Public Structure Data
        Public mintCSVLine As Integer
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintCD As Integer
        Public mstrName As String
        Public mintSDate As Integer
        Public mlngJAN As Long
        Public mdecDkins As Decimal
        Public mdecUkins As Decimal
        Public mdecDkin As Decimal
        Public mdecUkin As Decimal
        Public mintDelete As Integer
        Public mblnNew As Boolean
        Public mintERR As Integer
        Public mstrErr As String
    End Structure

    Public gintCSVLine As Integer
    Public gintLine As Integer

    ''' <summary>
    ''' Each control array has bound 80, giving 81 slots that hold Nothing until controls are
    ''' assigned.
    ''' </summary>
    Public glblM(80) As System.Windows.Forms.Label
    Public gChkT(80) As System.Windows.Forms.CheckBox
    Public gtxtC(80) As NnsTextBox.NnsTextBox
    Public gchkM(80) As System.Windows.Forms.CheckBox
    Public gHeaderTitle As String
    Public gstrOT6103Title As String

    Public gint1LineFlag As Integer
    Public gstr種別 As String

    Public gint2LineFlag As Integer
    Public gintMax_colam As Integer

    Public gstrCSV_File_Name As String
    Public gstrCSV_File_Co As Integer

    Public gintOK_Co As Integer
    Public gintNG_Co As Integer
    Public gintSYOHN_Co As Integer
    Public gintSYOHN_UCo As Integer
    Public gintSYOHN_ICo As Integer
    Public gintLBDATA_Co As Integer
    Public gintLBDATA_UCo As Integer
    Public gintLBDATA_ICo As Integer

    Public gblnRead_File_Lock As Boolean
    Public gblnOK_File_Lock As Boolean
    Public gblnNG_File_Lock As Boolean

    Public gblnInsert As Boolean
    Public gblnUpdate As Boolean

    Public gintBAINM_Max As Integer
    Public gintBAIHN_Max As Integer

#Region "店舗入売変選択"
    ''' <summary>
    ''' Unsized like gudtBAIHN and gstrFileName; it must be ReDim'd before any element is touched.
    ''' </summary>
    Public gintTenpo() As Integer
    Public gintTenpo_max As Integer
#End Region

    Public gstrPrinterNm As String

    Public gstrFileName() As String
    Public gintFileCo As Integer

    '=========================================================================
    '機能      :  文字列を指定バイト数で切り取る
    '返り値    :  
    '機能説明  :  
    '=========================================================================
    Public Function Fncバイトカット(ByVal strDATA As String, _
                                    ByVal intBYTE As Integer) As String
        Dim intLENGTH As Integer '指定バイトの時の長さ
        Dim strSJIS As System.Text.Encoding
        Dim strWORK As String
        Dim bytWORK() As Byte

        Fncバイトカット = ""
        strWORK = ""
        ' All counting and cutting is in Shift_JIS bytes, where ASCII takes one byte and most
        ' full-width characters take two.
        strSJIS = System.Text.Encoding.GetEncoding("Shift_JIS")

        ' In Visual Basic an empty string compares equal to Nothing, so both null and "" input
        ' return an empty string.
        If strDATA = Nothing Then
            'なにもしない
        Else
            '文字列のバイト数を取得
            intLENGTH = strSJIS.GetByteCount(strDATA)
            ' Text already within the budget comes back unchanged; for example, "ABC" with intBYTE
            ' 5 is 3 bytes and is returned as is.
            If intLENGTH <= intBYTE Then
                strWORK = strDATA
            Else
                bytWORK = strSJIS.GetBytes(strDATA)
                ' Only the first intBYTE bytes are decoded, so the cut can fall inside a two-byte
                ' character. An intBYTE of 0 yields "" for non-empty text, and a negative intBYTE
                ' makes GetString throw.
                strWORK = strSJIS.GetString(bytWORK, 0, intBYTE)

                ' When the decoded cut ends in "・", it is decoded again at intBYTE - 1 bytes, so
                ' the result can be one byte under the limit; a real "・" at the cut point is
                ' dropped the same way.
                If strWORK.EndsWith("・") = True Then
                    strWORK = strSJIS.GetString(bytWORK, 0, intBYTE - 1)
                End If

            End If
        End If

        Fncバイトカット = strWORK

    End Function

    ''' <summary>
    ''' Deletes files named &lt;prefix&gt;_&lt;yyyyMMdd&gt;.csv whose date is earlier than now minus
    ''' a given number of days; folder, prefix and day count come from gudt項目Data(52).
    ''' </summary>
    Public Sub SubOK_FIle_Delete()
        Dim itemp As Integer
        Dim strfile As String
        Dim strPath As String
        Dim intsyoribi As Integer

        Dim ListItem As String

        strPath = gudt項目Data(52).strDummy
        strfile = gudt項目Data(52).strName
        ' The cutoff is an eight-digit integer so it can be compared numerically with the date in
        ' each file name. With intFlag 7 it is the date seven days before now; a negative intFlag
        ' moves it forward.
        intsyoribi = CInt(Format(Now.AddDays(gudt項目Data(52).intFlag * -1), "yyyyMMdd"))


        ' A missing folder means there is nothing to purge, so the sub returns without error.
        If System.IO.Directory.Exists(strPath) = False Then Exit Sub        'フォルダーが無ければ削除対象なし
        ' The pattern matches only names that start with the prefix and an underscore and end in
        ' .csv, in the folder itself and not its subfolders.
        For Each ListItem In System.IO.Directory.GetFiles(strPath, strfile & "_*.csv")
            ' Removing the folder path, then the separator with prefix and underscore, then ".csv"
            ' leaves only the date text. Any match whose remainder is not a whole number makes
            ' CInt throw, which ends the loop and leaves the remaining files in place.
            itemp = CInt(Replace(Replace(Replace(ListItem, strPath, ""), IO.Path.DirectorySeparatorChar & strfile & "_", ""), ".csv", ""))
            ' The comparison is strictly earlier, so a file dated exactly on the cutoff day is
            ' kept.
            If itemp < intsyoribi Then
                '削除処理 
                System.IO.File.Delete(ListItem)
            End If
        Next
    End Sub

#End Region
End Module

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' Created on first read and cached in resourceMan, so later reads reuse the one
                ' manager bound to this assembly's OT6103.Resources.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("OT6103.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                ' Nothing until a culture is set; ResourceManager lookups given Nothing fall back
                ' to the thread's current UI culture.
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
    End Module
End Namespace

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' One shared instance wrapped by ApplicationSettingsBase.Synchronized, so calls on it are
        ''' synchronized across threads.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.OT6103.My.MySettings
            Get
                ' My.Settings returns that same shared default instance each time rather than a
                ' new one.
                Return Global.OT6103.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
