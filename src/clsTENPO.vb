Imports System.Data.OracleClient

Namespace clsTENPO
    ''' <summary>
    ''' 店舗マスタ: the name of a 店舗 of a company.
    ''' </summary>
    Public Class mclsTENPO
        Structure Data
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mstrNM As String
        End Structure
        Public mudtTENPO(0) As Data
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB

        ''' <summary>
        ''' Reads the name of mudtTENPO(0) into mstrNM. False when the master has no such 店舗.
        ''' </summary>
        Public Function fnc店舗_get() As Boolean
            Return clsCommDB.fncNM_Get(mcnnMate, "TENPO", mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintTENPO, mudtTENPO(0).mstrNM)
        End Function
    End Class
End Namespace
