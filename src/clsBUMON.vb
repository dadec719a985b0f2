Imports System.Data.OracleClient

Namespace clsBUMON
    ''' <summary>
    ''' 部門マスタ: the name of a 部門 of a company.
    ''' </summary>
    Public Class mclsBUMON
        Structure Data
            Dim mintKAISYA As Integer
            Dim mintBUMON As Integer
            Dim mstrNM As String
        End Structure
        Public mudtBUMON(0) As Data
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB

        ''' <summary>
        ''' Reads the name of mudtBUMON(0) into mstrNM. False when the master has no such 部門.
        ''' </summary>
        Public Function fnc部門_get() As Boolean
            Return clsCommDB.fncNM_Get(mcnnMate, "BUMON", mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintBUMON, mudtBUMON(0).mstrNM)
        End Function
    End Class
End Namespace
