' Stand-in for the Oracle server and its client library (System.Data.OracleClient).
' The program's database server can't be had here, so every statement is handed on to SQLite
' through Mono.Data.Sqlite. The connection string's "Data Source" names the SQLite file (a relative
' name is taken beside the exe); a missing file fails to open, like an unreachable server.
' Only the members the program calls are here. Parameters are written :NAME in the SQL.
Namespace System.Data.OracleClient

    Public Class OracleConnection
        Public ConnectionString As String
        Friend mcnnSqlite As SqliteConnection

        Public Sub New()
        End Sub
        Public Sub New(ByVal strConnect As String)
            ConnectionString = strConnect
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnnSqlite Is Nothing Then Return ConnectionState.Closed
                Return mcnnSqlite.State
            End Get
        End Property

        Public Sub Open()
            Dim strFile As String = Nothing
            For Each strPart As String In ConnectionString.Split(";"c)
                Dim intEq As Integer = strPart.IndexOf("="c)
                If intEq > 0 AndAlso String.Compare(strPart.Substring(0, intEq).Trim, "Data Source", True) = 0 Then
                    strFile = strPart.Substring(intEq + 1).Trim
                End If
            Next
            If String.IsNullOrEmpty(strFile) Then Throw New OracleException("ORA-12154: no Data Source")
            strFile = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, strFile)
            If Not IO.File.Exists(strFile) Then Throw New OracleException("ORA-12541: no database " & strFile)
            mcnnSqlite = New SqliteConnection("Data Source=" & strFile)
            mcnnSqlite.Open()
        End Sub

        Public Sub Close()
            If mcnnSqlite IsNot Nothing Then mcnnSqlite.Close()
        End Sub
    End Class

    Public Class OracleException
        Inherits Exception
        Public Sub New(ByVal strMsg As String)
            MyBase.New(strMsg)
        End Sub
    End Class

    Public Class OracleParameter
        Public ParameterName As String
        Public Value As Object
        Public Sub New(ByVal strName As String, ByVal objValue As Object)
            ParameterName = strName
            Value = objValue
        End Sub
    End Class

    Public Class OracleParameterCollection
        Inherits Collections.ObjectModel.Collection(Of OracleParameter)
        Public Function AddWithValue(ByVal strName As String, ByVal objValue As Object) As OracleParameter
            AddWithValue = New OracleParameter(strName, objValue)
            Add(AddWithValue)
        End Function
    End Class

    Public Class OracleCommand
        Public CommandText As String
        Public Connection As OracleConnection
        Public ReadOnly Parameters As New OracleParameterCollection

        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL
            Connection = cnn
        End Sub

        ' The SQLite command that carries the same text and parameters.
        Friend Function fncSqlite() As SqliteCommand
            Dim cmd As New SqliteCommand(CommandText, Connection.mcnnSqlite)
            For Each prm As OracleParameter In Parameters
                cmd.Parameters.Add(New SqliteParameter(":" & prm.ParameterName.TrimStart(":"c), If(prm.Value, DBNull.Value)))
            Next
            Return cmd
        End Function

        Public Function ExecuteScalar() As Object
            Return fncSqlite().ExecuteScalar()
        End Function
    End Class

    Public Class OracleDataAdapter
        Private mcmd As OracleCommand
        Public Sub New(ByVal cmd As OracleCommand)
            mcmd = cmd
        End Sub
        Public Function Fill(ByVal dtb As DataTable) As Integer
            Return New SqliteDataAdapter(mcmd.fncSqlite()).Fill(dtb)
        End Function
    End Class

End Namespace
