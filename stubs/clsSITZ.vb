' Stand-in for the maker's library class clsSITZ (receipts / stock quantities): inserts one receiving
' voucher into the stand-in database, a row of table SITZ_T and its detail rows in table SITZ_M.
Namespace clsSITZ

    ''' <summary>Receiving voucher writer: set mudtKey, mudtT, mudtM(1..mintM_udt_Max), then FncSITZ_Insert_Syori.</summary>
    Public Class ClsSITZ
        Public Structure SITZ_Key
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDDATE As Integer
            Public intDENP As Integer
        End Structure

        Public Structure SITZ_T
            ''' <summary>Total quantity of the voucher.</summary>
            Public decTKOSU As Decimal
        End Structure

        Public Structure SITZ_M
            Public intGYO As Integer
            Public lngJAN As Long
            Public decKOSU As Decimal
        End Structure

        Public mcnnMate As System.Data.OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mstrPGMID As String
        Public mlngTANTO As Long
        Public mintTNMTNO As Integer
        Public mudtKey As SITZ_Key
        Public mudtT As SITZ_T
        ''' <summary>Detail lines; index 0 is not used.</summary>
        Public mudtM() As SITZ_M
        Public mintM_udt_Max As Integer
        Public mintMB_udt_Max As Integer

        ''' <summary>
        ''' Writes the voucher (SITZ_T) and its lines 1 to mintM_udt_Max (SITZ_M). A key that already
        ''' stands in SITZ_T is refused: False, nothing written.
        ''' </summary>
        Public Function FncSITZ_Insert_Syori() As Boolean
            Dim objKey() As Object = {mudtKey.intKAISYA, mudtKey.intS_DATE, mudtKey.intTENPO, mudtKey.intKUBN, mudtKey.intSIIRE, mudtKey.intDDATE, mudtKey.intDENP}
            Dim strKeyCols() As String = {"KAISYA", "S_DATE", "TENPO", "KUBN", "SIIRE", "DDATE", "DENP"}
            Dim dtbT As DataTable = mobjcommDB.FncTable_Read("SITZ_T")
            Dim dtbM As DataTable = mobjcommDB.FncTable_Read("SITZ_M")
            Dim dtmNow As Date = Now
            Dim lstRows As New List(Of DataRow)

            For Each dtrRow As DataRow In dtbT.Rows
                If Enumerable.Range(0, objKey.Length).All(Function(i) clsMaster.FncNum(dtrRow(strKeyCols(i))) = CLng(objKey(i))) Then Return False
            Next

            lstRows.Add(FncRow_New(dtbT, strKeyCols, objKey, dtmNow))
            lstRows(0)("TKOSU") = mudtT.decTKOSU
            lstRows(0)("GYOSU") = mintM_udt_Max
            For intI As Integer = 1 To mintM_udt_Max
                Dim dtrM As DataRow = FncRow_New(dtbM, strKeyCols, objKey, dtmNow)
                dtrM("GYO") = mudtM(intI).intGYO
                dtrM("JAN") = mudtM(intI).lngJAN
                dtrM("KOSU") = mudtM(intI).decKOSU
                lstRows.Add(dtrM)
            Next
            mobjcommDB.SubTable_Append(lstRows)
            Return True
        End Function

        ''' <summary>A new row of dtbTable with the key, person, terminal, program and time set.</summary>
        Private Function FncRow_New(ByVal dtbTable As DataTable, ByVal strKeyCols() As String, ByVal objKey() As Object, ByVal dtmNow As Date) As DataRow
            Dim dtrRow As DataRow = dtbTable.Rows.Add()
            For intI As Integer = 0 To strKeyCols.Length - 1
                dtrRow(strKeyCols(intI)) = objKey(intI)
            Next
            dtrRow("TANTO") = mlngTANTO
            dtrRow("TNMTNO") = mintTNMTNO
            dtrRow("PGMID") = mstrPGMID
            dtrRow("UPDATE") = Format(dtmNow, "yyyyMMdd")
            dtrRow("UPTIME") = Format(dtmNow, "HHmmss")
            Return dtrRow
        End Function
    End Class

End Namespace
