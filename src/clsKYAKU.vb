Imports System.Data.OracleClient

Namespace clsKYAKU
    ''' <summary>
    ''' 顧客マスタ: the name of a 顧客 of a company.
    ''' </summary>
    Public Class mclsKYAKU
        Structure Data
            Dim mintKAISYA As Integer
            Dim mlngKYAKU As Long
            Dim mstrNM As String
        End Structure
        Public mudtKYAKU(0) As Data
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB

        ''' <summary>
        ''' Reads the name of mudtKYAKU(0) into mstrNM. False when the master has no such 顧客.
        ''' </summary>
        Public Function fnc顧客_get() As Boolean
            Return clsCommDB.fncNM_Get(mcnnMate, "KYAKU", mudtKYAKU(0).mintKAISYA, mudtKYAKU(0).mlngKYAKU, mudtKYAKU(0).mstrNM)
        End Function
    End Class
End Namespace
