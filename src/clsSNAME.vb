Imports System.Data.OracleClient

Namespace clsSNAME
    ''' <summary>
    ''' その他名マスタ: names and values by main and sub number (7 tenders, 20 customer layers, 30
    ''' seasons, 999 the company's settings).
    ''' </summary>
    Public Class mclsSNAME
        Structure Data
            Dim mintKAISYA As Integer
            Dim mintMAIN As Integer
            Dim mlngSUB As Long
            Dim mdecVALUE1 As Decimal
        End Structure
        Public mudtSNAME(0) As Data
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB

        ''' <summary>
        ''' Reads VALUE1 of mudtSNAME(0). False when there is no such row.
        ''' </summary>
        Public Function fncその他名_get() As Boolean
            With mudtSNAME(0)
                Dim dtb As DataTable = clsCommDB.fncSQL_Get(mcnnMate, "SELECT VALUE1 FROM SNAME WHERE KAISYA = :P0 AND MAIN = :P1 AND SUB = :P2", .mintKAISYA, .mintMAIN, .mlngSUB)
                If dtb.Rows.Count = 0 Then Return False
                .mdecVALUE1 = CDec(dtb.Rows(0)("VALUE1"))
            End With
            Return True
        End Function

        ''' <summary>
        ''' Every MAIN, SUB and NM of the company mudtSNAME(0).mintKAISYA into dtb.
        ''' </summary>
        Public Function fncその他名_DataTable_Get(ByVal dtb As DataTable) As Boolean
            dtb.Merge(clsCommDB.fncSQL_Get(mcnnMate, "SELECT MAIN, SUB, NM FROM SNAME WHERE KAISYA = :P0 ORDER BY MAIN, SUB", mudtSNAME(0).mintKAISYA))
            Return dtb.Rows.Count > 0
        End Function
    End Class
End Namespace
