' Stand-in for the maker's master classes clsTENPO (stores), clsSIIRE (suppliers), clsTANTO (persons),
' clsSYSTM (system table) and clsSYOHN (products): each reads its table of the stand-in database
' (a folder of CSV files, see clsCommDB) through mclsCommDB.FncTable_Read.
Namespace clsMaster

    ''' <summary>The code the master classes share.</summary>
    Friend Module modMaster

        ''' <summary>A table value as a number; an empty value is 0.</summary>
        Friend Function FncNum(ByVal objValue As Object) As Long
            Return CLng(Val(objValue.ToString))
        End Function

        ''' <summary>The rows of table strTable whose KAISYA is intKaisya.</summary>
        Friend Function FncKaisya_Rows(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strTable As String, ByVal intKaisya As Integer) As List(Of DataRow)
            Dim lstRows As New List(Of DataRow)
            For Each dtrRow As DataRow In objCommDB.FncTable_Read(strTable).Rows
                If FncNum(dtrRow("KAISYA")) = intKaisya Then lstRows.Add(dtrRow)
            Next
            Return lstRows
        End Function

        ''' <summary>Adds to dtbIndex (primary key CD) one row per master row of the company; False when none.</summary>
        Friend Function FncIndex_Get(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strTable As String, ByVal intKaisya As Integer, ByVal dtbIndex As DataTable) As Boolean
            Dim lstRows As List(Of DataRow) = FncKaisya_Rows(objCommDB, strTable, intKaisya)
            For Each dtrRow As DataRow In lstRows
                Dim dtrNew As DataRow = dtbIndex.NewRow()
                dtrNew("CD") = FncNum(dtrRow("CD"))
                dtbIndex.Rows.Add(dtrNew)
            Next
            Return lstRows.Count > 0
        End Function
    End Module

    ''' <summary>A master of the company whose codes the program indexes: table mstrTable.</summary>
    Public MustInherit Class mclsMaster_Index
        Public mcnnMate As System.Data.OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Private ReadOnly mstrTable As String

        Protected Sub New(ByVal strTable As String)
            mstrTable = strTable
        End Sub

        ''' <summary>Adds the codes of the company's master rows to dtbIndex.</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dtbIndex As DataTable) As Boolean
            Return FncIndex_Get(mobjcommDB, mstrTable, mintKAISYA, dtbIndex)
        End Function
    End Class

End Namespace

Namespace clsTENPO
    ''' <summary>Store master (table TENPO).</summary>
    Public Class mclsTENPO
        Inherits clsMaster.mclsMaster_Index

        Public Sub New()
            MyBase.New("TENPO")
        End Sub
    End Class
End Namespace

Namespace clsSIIRE
    ''' <summary>Supplier master (table SIIRE).</summary>
    Public Class mclsSIIRE
        Inherits clsMaster.mclsMaster_Index

        Public Sub New()
            MyBase.New("SIIRE")
        End Sub
    End Class
End Namespace

Namespace clsTANTO
    ''' <summary>Person master (table TANTO).</summary>
    Public Class mclsTANTO
        Inherits clsMaster.mclsMaster_Index
        Public mlngCD As Long
        Public mstrTANTO_Name As String
        Public mintLevel As Integer
        ''' <summary>0 when the person has no password.</summary>
        Public mintPassWord As Integer

        Public Sub New()
            MyBase.New("TANTO")
        End Sub

        ''' <summary>True when person mlngCD of company mintKAISYA exists; fills name, level and password.</summary>
        Public Function fncTANTO_Check() As Boolean
            mstrTANTO_Name = ""
            mintLevel = 0
            mintPassWord = 0
            For Each dtrRow As DataRow In clsMaster.FncKaisya_Rows(mobjcommDB, "TANTO", mintKAISYA)
                If clsMaster.FncNum(dtrRow("CD")) = mlngCD Then
                    mstrTANTO_Name = dtrRow("NAME").ToString
                    mintLevel = CInt(clsMaster.FncNum(dtrRow("LEVEL")))
                    mintPassWord = CInt(clsMaster.FncNum(dtrRow("PASSWORD")))
                    Return True
                End If
            Next
            Return False
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    ''' <summary>System table (table SYSTM): one row a company.</summary>
    Public Class mclsSYSTM
        Public Structure SYSTM_Data
            Public mintKAISYA As Integer
            ''' <summary>端数処理 (rounding).</summary>
            Public mintHASU As Integer
        End Structure

        Public mcnnMate As System.Data.OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As SYSTM_Data

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New SYSTM_Data
        End Sub

        ''' <summary>Reads the row of company mudtSYSTM(0).mintKAISYA; False when there is none.</summary>
        Public Function fncシステム_get() As Boolean
            For Each dtrRow As DataRow In clsMaster.FncKaisya_Rows(mobjcommDB, "SYSTM", mudtSYSTM(0).mintKAISYA)
                mudtSYSTM(0).mintHASU = CInt(clsMaster.FncNum(dtrRow("HASU")))
                Return True
            Next
            Return False
        End Function
    End Class
End Namespace

Namespace clsSYOHN
    ''' <summary>Product master (table SYOHN; TENPO 0 is every store).</summary>
    Public Class mclsSYOHN
        Public mcnnMate As System.Data.OracleClient.OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mbln有効(80) As Boolean
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long

        ''' <summary>True when the company has product mlngCd for store mintTenpo or for every store.</summary>
        Public Function fncSyohn_Check() As Boolean
            For Each dtrRow As DataRow In clsMaster.FncKaisya_Rows(mobjcommDB, "SYOHN", mintKaisya)
                Dim lngTenpo As Long = clsMaster.FncNum(dtrRow("TENPO"))
                If clsMaster.FncNum(dtrRow("CD")) = mlngCd AndAlso (lngTenpo = mintTenpo OrElse lngTenpo = 0) Then Return True
            Next
            Return False
        End Function
    End Class
End Namespace
