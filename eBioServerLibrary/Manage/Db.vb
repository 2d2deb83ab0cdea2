Imports System.Configuration
Imports Npgsql

Namespace Manage
    ' The PostgreSQL database named by the connection string "eBioServer"; values go in as @p0, @p1, ...
    Friend Module Db
        ''' <summary>
        ''' Each call opens a fresh connection from the "eBioServer" connection string, and Fill and
        ''' Execute dispose of it when done.
        ''' </summary>
        Function Open() As NpgsqlConnection
            Dim Connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("eBioServer").ConnectionString)
            Connection.Open()
            Return Connection
        End Function

        Function Command(ByVal Connection As NpgsqlConnection, ByVal Sql As String, ByVal Values() As Object) As NpgsqlCommand
            Dim Cmd As New NpgsqlCommand(Sql, Connection)
            For Index As Integer = 0 To Values.Length - 1
                Cmd.Parameters.AddWithValue("p" & Index, If(Values(Index), DBNull.Value))
            Next
            Return Cmd
        End Function

        Function Fill(ByVal Table As DataTable, ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            ' Rows are added to Table, so a table passed in with rows keeps them and gains these.
            Using Connection As NpgsqlConnection = Open(), Adapter As New NpgsqlDataAdapter(Command(Connection, Sql, Values))
                Adapter.Fill(Table)
            End Using
            Return Table
        End Function

        Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
            Using Connection As NpgsqlConnection = Open()
                ' This returns the affected row count. SQL with several statements runs in this
                ' one command.
                Return Command(Connection, Sql, Values).ExecuteNonQuery()
            End Using
        End Function

        ' An empty text box stands for no value.
        Function Nullable(ByVal Value As String) As Object
            ' Any other text must parse as a decimal, or CDec throws for the caller's Try to
            ' catch.
            Return If(Value = "", DBNull.Value, CObj(CDec(Value)))
        End Function

        ' The callers' sort (" asc", " desc") as an ORDER BY direction.
        Function Direction(ByVal Sort As String) As String
            ' Case and spaces are ignored, and anything but DESC gives ASC, so only these two
            ' words ever reach the SQL.
            Return If(Sort.Trim().ToUpper() = "DESC", " DESC", " ASC")
        End Function
    End Module
End Namespace
