Imports System.Data.OracleClient

Namespace clsSYOHN
    ''' <summary>
    ''' 商品マスタ: the name of an item. With mintSyohnTenpoLock 1 each store holds its own items;
    ''' otherwise the company's items are held under store 0.
    ''' </summary>
    Public Class mclsSYOHN
        Structure Data
            Dim mintKAISYA As Integer
            Dim mintTENPO As Integer
            Dim mlngCD As Long
            Dim mstrNM As String
        End Structure
        Public mudtSYOHN(0) As Data
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB
        Public mintSyohnTenpoLock As Integer

        ''' <summary>
        ''' Reads the name of mudtSYOHN(0) into mstrNM. False when the master has no such item.
        ''' </summary>
        Public Function fnc商品_get() As Boolean
            Dim intTenpo As Integer = 0
            With mudtSYOHN(0)
                If mintSyohnTenpoLock = 1 Then intTenpo = .mintTENPO
                Dim dtb As DataTable = clsCommDB.fncSQL_Get(mcnnMate, "SELECT NM FROM SYOHN WHERE KAISYA = :P0 AND TENPO = :P1 AND JAN = :P2", .mintKAISYA, intTenpo, .mlngCD)
                If dtb.Rows.Count = 0 Then Return False
                .mstrNM = dtb.Rows(0)("NM").ToString
            End With
            Return True
        End Function
    End Class
End Namespace
