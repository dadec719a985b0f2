Imports System.Data.OracleClient

Namespace clsTANTO
    ''' <summary>
    ''' 担当者マスタ: the name of a 担当者 of a company.
    ''' </summary>
    Public Class mclsTANTO
        Structure Data
            Dim mintKAISYA As Integer
            Dim mlngTANTO As Long
            Dim mstrNM As String
        End Structure
        Public mudtTANTO(0) As Data
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB

        ''' <summary>
        ''' Reads the name of mudtTANTO(0) into mstrNM. False when the master has no such 担当者.
        ''' </summary>
        Public Function fnc担当者_get() As Boolean
            Return clsCommDB.fncNM_Get(mcnnMate, "TANTO", mudtTANTO(0).mintKAISYA, mudtTANTO(0).mlngTANTO, mudtTANTO(0).mstrNM)
        End Function
    End Class
End Namespace
