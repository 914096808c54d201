' Stand-in for the host's Easy.Win.DB: the host's SQL Server connection, replaced by a SQLite
' file through Mono.Data.Sqlite. The T-SQL the plug-in sends runs unchanged: "top N", isnull(),
' newid() and getdate() are translated to SQLite here.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Easy.Win.DB
    Public Class EasyDBConnection
        Private ReadOnly Cnn As SqliteConnection

        ' The host's session connection, set by the host at login; host parts such as the base-data
        ' tree and the workflow read through it.
        Public Shared Property Current As EasyDBConnection

        Public Sub New(ByVal FileName As String)
            Cnn = New SqliteConnection("Data Source=" & FileName)
            Cnn.Open()
        End Sub

        ' T-SQL to SQLite: "top N" becomes a trailing "limit N", isnull(a,b) becomes ifnull(a,b).
        Private Shared Function Translate(ByVal Sql As String) As String
            Sql = Regex.Replace(Sql, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
            Sql = Regex.Replace(Sql, "\bnewid\(\)", "lower(hex(randomblob(16)))", RegexOptions.IgnoreCase)
            Sql = Regex.Replace(Sql, "\bgetdate\(\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
            Dim m As Match = Regex.Match(Sql, "^\s*select\s+top\s+(\d+)\s", RegexOptions.IgnoreCase)
            If m.Success Then Sql = "Select " & Sql.Substring(m.Length) & " limit " & m.Groups(1).Value
            Return Sql
        End Function

        ' Values are bound to @p0, @p1, ... in order.
        Private Function Command(ByVal Sql As String, ByVal Values() As Object) As SqliteCommand
            Dim cmd As New SqliteCommand(Translate(Sql), Cnn)
            For i As Integer = 0 To Values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, Values(i))
            Next
            Return cmd
        End Function

        ' The first column of the first row: Nothing when there is no row, DBNull for NULL.
        Public Function GetSingleValue(ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
            Using cmd As SqliteCommand = Command(Sql, Values)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    If Not r.Read() Then Return Nothing
                    Return r.GetValue(0)
                End Using
            End Using
        End Function

        Public Function GetDataTable(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Dim dt As New DataTable
            Using cmd As SqliteCommand = Command(Sql, Values)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To r.FieldCount - 1
                        dt.Columns.Add(r.GetName(i), GetType(Object))
                    Next
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        dt.Rows.Add(row)
                    End While
                End Using
            End Using
            Return dt
        End Function

        Public Function Execute(ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
            Using cmd As SqliteCommand = Command(Sql, Values)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class
End Namespace
