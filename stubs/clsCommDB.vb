' Stand-in for the maker's shared library clsCommDB: the settings file 初期設定.xml, the "MATE" database
' (here a folder of CSV tables, one <TABLE>.csv each, first line the column names, Encoding.Default),
' the log, the message table and the save dialog / line writer of the CSV and PDF output.
Namespace clsCommDB

    ''' <summary>
    ''' Common services shared by every form: settings, database folder, log, messages, output files.
    ''' </summary>
    Public Class mclsCommDB

#Region "初期設定"
        ''' <summary>
        ''' The contents of INI\初期設定.xml, read by pfc共通開始 and written back by psb共通終了.
        ''' </summary>
        Public Structure Xml初期設定Data
            Public Xml会社 As Integer
            Public Xml店舗 As Integer
            Public Xml名称 As String
            Public Xml端末 As Integer
            Public Xml端末名称 As String
            Public Xml担当者 As Long
            Public Xml複数起動 As Integer
            ''' <summary>The database folder; a relative name resolves against mstrPATH.</summary>
            Public Xmlオラクル As String
            Public XmlCSV_READ_PATH As String
            Public XmlCSV_READ_PATHLast As String
            Public XmlCSV_READ_Last As Integer
            Public XmlCSV_WRITE_PATH As String
            Public XmlCSV_WRITE_PATHLast As String
            Public XmlCSV_WRITE_Last As Integer
            Public XmlEXCEL_PATH As String
            Public XmlPDF_PATH As String
            Public XmlLOG_PATH As String
            Public XmlLOG As String
            Public Xml端末Level As Integer
            Public Xml担当Level As Integer
            Public XmlメンテMode As Integer
            Public Xml実行チェック As Boolean
            Public XmlSuperPassWord As Integer
            Public XmlPrintNo As Integer
            Public Xml検索 As Integer
            Public Xml処理店舗 As Integer
            Public Xmlプリンター As String
            Public Xml週開始曜日 As Integer
            Public Xml下代表示 As Integer
            Public XmlTotalPage As Integer
        End Structure

        ''' <summary>A field, so that callers can assign its members in place.</summary>
        Public Xml初期設定 As Xml初期設定Data
        ''' <summary>The program's folder; INI\ and a relative database folder lie under it.</summary>
        Public mstrPATH As String

        Private Shared ReadOnly mxmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(Xml初期設定Data))
        Private Shared ReadOnly mencShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        Private Function Fnc初期設定_File() As String
            Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
        End Function

        ''' <summary>Reads 初期設定.xml (Shift_JIS) into Xml初期設定; False when it can't.</summary>
        Public Function pfc共通開始() As Boolean
            Try
                Using sr As New StreamReader(Fnc初期設定_File(), mencShift_JIS)
                    Xml初期設定 = CType(mxmlSerializer.Deserialize(sr), Xml初期設定Data)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes Xml初期設定 back to 初期設定.xml (Shift_JIS).</summary>
        Public Sub psb共通終了()
            Using sw As New StreamWriter(Fnc初期設定_File(), False, mencShift_JIS)
                mxmlSerializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>The next print sequence number, 1 to 999 then 1 again, kept in XmlPrintNo.</summary>
        Public ReadOnly Property mintPrintSEQ_999 As Integer
            Get
                Xml初期設定.XmlPrintNo = Xml初期設定.XmlPrintNo Mod 999 + 1
                Return Xml初期設定.XmlPrintNo
            End Get
        End Property
#End Region

#Region "データベース"
        ''' <summary>Created by pfcDBOpen and never opened: the tables are CSV files.</summary>
        Public mcnnMate As System.Data.OracleClient.OracleConnection
        Private mstrDB_PATH As String

        ''' <summary>True when the database folder (Xmlオラクル) exists.</summary>
        Public Function pfcDBOpen() As Boolean
            mstrDB_PATH = Path.Combine(mstrPATH, Xml初期設定.Xmlオラクル)
            If Not Directory.Exists(mstrDB_PATH) Then Return False
            mcnnMate = New System.Data.OracleClient.OracleConnection
            Return True
        End Function

        ''' <summary>
        ''' Reads table strTable (&lt;TABLE&gt;.csv of the database folder); every value a trimmed String.
        ''' </summary>
        Friend Function FncTable_Read(ByVal strTable As String) As DataTable
            Dim dtbTable As New DataTable(strTable)
            Dim strLines() As String = File.ReadAllLines(Path.Combine(mstrDB_PATH, strTable & ".csv"), Encoding.Default)
            For Each strCol As String In strLines(0).Split(","c)
                dtbTable.Columns.Add(strCol.Trim, GetType(String))
            Next
            For intI As Integer = 1 To strLines.Length - 1
                If strLines(intI).Trim <> "" Then
                    ' The last column takes the rest of the line, so a message may hold commas.
                    dtbTable.Rows.Add(Array.ConvertAll(strLines(intI).Split(New Char() {","c}, dtbTable.Columns.Count), Function(s) s.Trim))
                End If
            Next
            Return dtbTable
        End Function

        ''' <summary>Appends dtrRows (rows of a table got from FncTable_Read) to the end of its file.</summary>
        Friend Sub SubTable_Append(ByVal dtrRows As IEnumerable(Of DataRow))
            For Each dtrRow As DataRow In dtrRows
                File.AppendAllText(Path.Combine(mstrDB_PATH, dtrRow.Table.TableName & ".csv"), String.Join(",", dtrRow.ItemArray) & vbCrLf, Encoding.Default)
            Next
        End Sub

        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer

        ''' <summary>Sets mintSYSDATE (yyyyMMdd) and mintSYSDATE_Time (HHmmss) from the clock.</summary>
        Public Sub pfcGetSysdate()
            Dim dtmNow As Date = Now
            mintSYSDATE = CInt(Format(dtmNow, "yyyyMMdd"))
            mintSYSDATE_Time = CInt(Format(dtmNow, "HHmmss"))
        End Sub

        Public mstrMsg_1 As String

        ''' <summary>Puts message intFrom of table MSG into mstrMsg_1; False when there is none.</summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            For Each dtrMsg As DataRow In FncTable_Read("MSG").Rows
                If Val(dtrMsg("NO").ToString) = intFrom Then
                    mstrMsg_1 = dtrMsg("MSG").ToString
                    Return True
                End If
            Next
            Return False
        End Function
#End Region

#Region "ログ"
        ''' <summary>Appends a dated line to LOG_yyyyMMdd.txt in XmlLOG_PATH.</summary>
        Public Sub psbログ出力(ByVal strMsg As String)
            subLog_Write("LOG", strMsg)
        End Sub

        ''' <summary>Appends a dated line with the program id to ERR_LOG_yyyyMMdd.txt in XmlLOG_PATH.</summary>
        Public Sub psbログ出力ERR_LOG(ByVal strPGMID As String, ByVal strMsg As String)
            subLog_Write("ERR_LOG", strPGMID & " " & strMsg)
        End Sub

        Private Sub subLog_Write(ByVal strFile As String, ByVal strText As String)
            Directory.CreateDirectory(Xml初期設定.XmlLOG_PATH)
            File.AppendAllText(Path.Combine(Xml初期設定.XmlLOG_PATH, strFile & Format(Now, "_yyyyMMdd") & ".txt"),
                               Format(Now, "yyyy/MM/dd HH:mm:ss ") & strText & vbCrLf, Encoding.Default)
        End Sub
#End Region

#Region "ＣＳＶ・ＰＤＦ書出し"
        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        ''' <summary>0 chosen, 1 cancelled, 2 the name does not end with mstrCSV_Write_Filter_Chk.</summary>
        Public mintCSV_Write_Status As Integer

        ''' <summary>Asks for the output file; the result is in mstrCSV_Write_File_Name and mintCSV_Write_Status.</summary>
        Public Sub pfcCSV_Write_Main()
            Using dlgSave As New SaveFileDialog
                dlgSave.Title = mstrCSV_Write_Title
                dlgSave.InitialDirectory = mstrCSV_Write_Path
                dlgSave.FileName = mstrCSV_Write_Name
                dlgSave.Filter = mstrCSV_Write_Filter
                ' The dialog vetoes nothing; the status below decides.
                dlgSave.OverwritePrompt = False
                mstrCSV_Write_File_Name = ""
                If dlgSave.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 1
                    Return
                End If
                mstrCSV_Write_File_Name = dlgSave.FileName
                mstrCSV_Write_Path = Path.GetDirectoryName(dlgSave.FileName)
                mintCSV_Write_Status = If(dlgSave.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase), 0, 2)
            End Using
        End Sub

        ''' <summary>
        ''' Writes strText and a line end to mstrCSV_Write_File_Name (Encoding.Default), appending or
        ''' overwriting; False on an I/O error.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Encoding.Default)
                    sw.Write(strText & vbCrLf)
                End Using
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
