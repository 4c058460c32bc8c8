' Stand-in, for builds off Windows, for the Access database engine and its OLE DB provider (Mono has
' no OleDb): only what Module1 calls. The database named by the connection string's Data Source is
' read, by its file name with .xml for its extension, from the program's folder as a DataSet's XML,
' and a SELECT of columns and expressions FROM one table, with an optional ORDER BY, is run on it
' by System.Data's DataColumn expressions and DataView sorting.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly File As String
        Private Database As DataSet

        Public Sub New(connectionString As String)
            Dim settings As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Dim source = CStr(settings("Data Source"))
            File = Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
                                Path.ChangeExtension(source.Substring(source.LastIndexOfAny("\/".ToCharArray()) + 1), ".xml"))
        End Sub

        Public Sub Open()
            Database = New DataSet
            Database.ReadXml(File)
        End Sub

        Public Sub Close()
            Database = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend Function Query(sql As String) As DataTable
            Dim statement = Regex.Match(sql, "^\s*SELECT\s+(.+?)\s+FROM\s+(\w+)(?:\s+ORDER\s+BY\s+(.+?))?\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not statement.Success Then Throw New NotSupportedException("Not a SELECT from one table: " & sql)
            Dim source = Database.Tables(statement.Groups(2).Value)
            If source Is Nothing Then Throw New InvalidOperationException("No table " & statement.Groups(2).Value & " in " & File)
            Dim rows = source.Copy()
            Dim names As New List(Of String)
            ' Commas within parentheses separate a function's arguments, not columns.
            For Each item In Regex.Split(statement.Groups(1).Value, ",(?![^()]*\))")
                Dim column = Regex.Match(item.Trim(), "^(.+?)(?:\s+AS\s+(\w+))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Dim name = If(column.Groups(2).Success, column.Groups(2).Value, column.Groups(1).Value)
                ' Access's one-argument ISNULL(x) is (x IS NULL) in a DataColumn expression.
                If Not rows.Columns.Contains(name) Then rows.Columns.Add(name, GetType(Object),
                    Regex.Replace(column.Groups(1).Value, "ISNULL\(([^()]*)\)", "($1 IS NULL)", RegexOptions.IgnoreCase))
                names.Add(name)
            Next
            Return New DataView(rows, "", statement.Groups(3).Value, DataViewRowState.CurrentRows).ToTable(False, names.ToArray())
        End Function

    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandType As CommandType
        Public Property CommandText As String

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Connection.Query(CommandText))
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Reader As DataTableReader

        Public Sub New(rows As DataTable)
            Reader = rows.CreateDataReader()
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Reader.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return Reader.Read()
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return Reader(name)
            End Get
        End Property
    End Class

End Namespace
