Imports System.Data.OracleClient

Namespace FrmMs_Get
    ''' <summary>
    ''' 共通マスタ検索画面: it is handed the connection at the start; nothing else of it is used here.
    ''' </summary>
    Public Class mFrmMs_Get
        Inherits Form
        Public mcnnMate As OracleConnection
    End Class
End Namespace
