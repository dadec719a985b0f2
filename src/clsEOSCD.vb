Imports System.Data.OracleClient

Namespace clsEOSCD
    ''' <summary>
    ''' EOSコードマスタ: the EOS order code of an item in a store from a supplier.
    ''' </summary>
    Public Class mclsEOSCD
        Public mintKaisya As Integer
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB

        ''' <summary>
        ''' TENPO, JAN, SIIRE and EOSCD of every row of the company mintKaisya into dtb, in store and
        ''' item order.
        ''' </summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
            Try
                dtb.Merge(clsCommDB.fncSQL_Get(mcnnMate, "SELECT TENPO, JAN, SIIRE, EOSCD FROM EOSCD WHERE KAISYA = :P0 ORDER BY TENPO, JAN, SIIRE", mintKaisya))
                Return True
            Catch oExcept As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
