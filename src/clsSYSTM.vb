Imports System.Data.OracleClient

Namespace clsSYSTM
    ''' <summary>
    ''' システムマスタ: the company's fiscal start month, closing day, name, address and telephone.
    ''' </summary>
    Public Class mclsSYSTM
        ''' <summary>
        ''' Holds one company's system row. mintKAISYA is the key the caller sets before reading.
        ''' </summary>
        Structure Data
            Dim mintKAISYA As Integer
            Dim mintHAJIME As Integer
            Dim mintSIME As Integer
            Dim mstrNM As String
            Dim mstrADDR1 As String
            Dim mstrADDR2 As String
            Dim mstrTEL As String
        End Structure
        Public mudtSYSTM(0) As Data
        Public mcnnMate As OracleConnection

        Public Sub subシステム_Clear_All()
            ' ReDim zeroes every numeric field, mintKAISYA included, so the caller must set the
            ' company after clearing. The strings are set to "" so they are never Nothing.
            ReDim mudtSYSTM(0)
            With mudtSYSTM(0)
                .mstrNM = ""
                .mstrADDR1 = ""
                .mstrADDR2 = ""
                .mstrTEL = ""
            End With
        End Sub

        ''' <summary>
        ''' Reads the system row of mudtSYSTM(0).mintKAISYA. False when the company has none.
        ''' </summary>
        Public Function fncシステム_get() As Boolean
            With mudtSYSTM(0)
                Dim dtb As DataTable = clsCommDB.fncSQL_Get(mcnnMate, "SELECT HAJIME, SIME, NM, ADDR1, ADDR2, TEL FROM SYSTM WHERE KAISYA = :P0", .mintKAISYA)
                ' With no row, the fields keep their earlier values; nothing is cleared here.
                If dtb.Rows.Count = 0 Then Return False
                Dim dRow As DataRow = dtb.Rows(0)
                ' CInt throws on a null HAJIME or SIME. The text columns become "" through
                ' ToString on DBNull.
                .mintHAJIME = CInt(dRow("HAJIME"))
                .mintSIME = CInt(dRow("SIME"))
                .mstrNM = dRow("NM").ToString
                .mstrADDR1 = dRow("ADDR1").ToString
                .mstrADDR2 = dRow("ADDR2").ToString
                .mstrTEL = dRow("TEL").ToString
            End With
            Return True
        End Function
    End Class
End Namespace
