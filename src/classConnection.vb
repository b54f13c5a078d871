' SQLite stands in for SQL Server here; the connection gets GETDATE() for the queries.
Public Class classConnection
    ''' <summary>
    ''' The one connection is shared by every call. Command opens it when needed, and only the close
    ''' flag of ExecuteQry or GetValueFromTbl closes it again.
    ''' </summary>
    Dim cn As SqliteConnection
    Sub New(dbname As String)
        cn = New SqliteConnection("Data Source=" & dbname)
        ' Registering GETDATE as a zero-argument function lets queries call GETDATE() and get the
        ' local current time.
        cn.CreateFunction("GETDATE", Function() DateTime.Now)
    End Sub

    Private Function Command(qry As String, params() As SqliteParameter, timeout As Integer) As SqliteCommand
        If cn.State <> ConnectionState.Open Then cn.Open()
        Command = cn.CreateCommand()
        Command.CommandText = qry
        Command.CommandTimeout = timeout
        ' Parameters are added only when an array is passed, so Nothing means the query has none.
        If params IsNot Nothing Then Command.Parameters.AddRange(CType(params, Array))
    End Function

    Public Function GetDataTable(qry As String, params() As SqliteParameter) As DataTable
        GetDataTable = New DataTable
        ' GetDataTable always uses a 30-second timeout and leaves the connection open afterwards.
        GetDataTable.Load(Command(qry, params, 30).ExecuteReader())
    End Function

    Public Sub ExecuteQry(qry As String, close As Boolean, params() As SqliteParameter, timeout As Integer)
        Command(qry, params, timeout).ExecuteNonQuery()
        If close Then cn.Close()
    End Sub

    Public Function GetValueFromTbl(qry As String, close As Boolean, params() As SqliteParameter, timeout As Integer) As String
        ' Convert.ToString turns a null result into a string, so callers never receive Nothing.
        GetValueFromTbl = Convert.ToString(Command(qry, params, timeout).ExecuteScalar())
        If close Then cn.Close()
    End Function
End Class
