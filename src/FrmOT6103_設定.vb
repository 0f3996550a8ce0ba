''' <summary>
''' Settings of the definition file that each machine must set (Shift+F5 of mFrmOT6103): the folder and
''' file name of the read, OK and error rows, the day count of the OK row and the printer name. F12 saves
''' them into the running form's definition and file and refreshes that form; F1 or Esc changes nothing.
''' </summary>
Public Class FrmOT6103_設定

#Region "フォーム　イベント"
    Private Sub FrmOT6103_設定_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strData() As String

        ' --- 現在の定義を表示 (各行: フォルダ,ファイル名,日数,...) ---
        With My.Forms.mFrmOT6103.mXml画面定義
            strData = Split(.Xml読込ファイル, ",")
            txtRead_Folder.Text = strData(0)
            txtRead_Name.Text = strData(1).Trim
            strData = Split(.Xml正常ファイル, ",")
            txtOK_Folder.Text = strData(0)
            txtOK_Name.Text = strData(1).Trim
            txtOK_Days.Text = CInt(strData(2)).ToString
            strData = Split(.Xmlエラーファイル, ",")
            txtNG_Folder.Text = strData(0)
            txtNG_Name.Text = strData(1).Trim
            txtPrinter.Text = .Xmlプリンター
        End With

        ' --- ファンクション設定 ---
        CntFP.mcntFP_Init()
        CntFP.mcntFPintF_FUNC(1) = True                      'F1      -->キャンセル
        CntFP.mcntFPstrL_NAME(1) = "F1"
        CntFP.mcntFPstrB_NAME(1) = "キャンセル"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPcolFColor(1) = Color.Black

        CntFP.mcntFPintF_FUNC(12) = True                     'F12     -->実行
        CntFP.mcntFPstrL_NAME(12) = "F12"
        CntFP.mcntFPstrB_NAME(12) = "実行"
        CntFP.mcntFPcolBColor(12) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(12) = Color.DarkGreen
        CntFP.cntsubFP_Disp(1)

        CntFP.mcntFPstrMsg = "設定を変更して、F12 で実行してください。"
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub FrmOT6103_設定_KeyDown(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        ElseIf e.KeyCode = Keys.Escape Then
            'キャンセル
            Me.Close()
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Select Case e
            Case C_終了
                'キャンセル
                Me.Close()
            Case C_実行
                '実行
                If Fnc入力チェック() = True Then
                    sub設定実行()
                End If
        End Select
    End Sub
#End Region

#Region "設定処理"
    ''' <summary>The day count of the OK row must be a number, as the definition row holds it.</summary>
    Private Function Fnc入力チェック() As Boolean
        If IsNumeric(txtOK_Days.Text) = False Then
            MsgBox("保存日数は数字で入力してください。")
            txtOK_Days.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the entries into the running form's definition, saves it as subXML_NoFile does, reloads the
    ''' items, rebuilds the three file paths and resets the running form.
    ''' </summary>
    Private Sub sub設定実行()
        Dim frmMain As mFrmOT6103 = My.Forms.mFrmOT6103
        Dim udtXml As mFrmOT6103.XmlData = frmMain.mXml画面定義          '構造体のコピー
        Dim fs As System.IO.StreamWriter

        udtXml.Xml読込ファイル = Fnc定義行_Set(udtXml.Xml読込ファイル, txtRead_Folder.Text, txtRead_Name.Text, "")
        udtXml.Xml正常ファイル = Fnc定義行_Set(udtXml.Xml正常ファイル, txtOK_Folder.Text, txtOK_Name.Text, Format(CInt(txtOK_Days.Text.Trim), "0000"))
        udtXml.Xmlエラーファイル = Fnc定義行_Set(udtXml.Xmlエラーファイル, txtNG_Folder.Text, txtNG_Name.Text, "")
        udtXml.Xmlプリンター = txtPrinter.Text.Trim

        ' --- ファイル保存 ---
        fs = New System.IO.StreamWriter(frmMain.mstrXml画面定義_File, False, frmMain.Shift_JIS)
        frmMain.serializer.Serialize(fs, udtXml)
        fs.Close()
        frmMain.mXml画面定義 = udtXml                                 '構造体なので書き戻す

        '各項目を内部変数に投げる
        frmMain.subXml_to_項目Data()
        frmMain.subFile_Path_Set()
        frmMain.sub画面初期化()

        Me.Close()
    End Sub

    ''' <summary>Replaces the folder, the file name and (when given) the day count of a row; other fields stay.</summary>
    Private Function Fnc定義行_Set(ByVal strRow As String, ByVal strFolder As String, ByVal strName As String, ByVal strDays As String) As String
        Dim strData() As String = Split(strRow, ",")

        strData(0) = strFolder.Trim
        strData(1) = strName.Trim
        If strDays <> "" Then strData(2) = strDays
        Return Join(strData, ",")
    End Function
#End Region

End Class
