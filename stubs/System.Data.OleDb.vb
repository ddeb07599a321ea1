' Stand-in for System.Data.OleDb, which Mono does not implement. Compiled into TrayDB where the OS
' is not Windows, it takes the place of the framework's classes and hands the work to served
' engines: "Microsoft.Jet.OLEDB.4.0" opens the Access file as an SQLite database through
' Mono.Data.Sqlite, and "SQLOLEDB" a PostgreSQL server through Npgsql. Only the members TrayDB
' calls are here; the OLE DB dialect its SQL uses is turned into the engine's. An Access file's
' database password is the one row of its table MSysPassword, left out of the Tables rowset as Jet
' leaves out its MSys system tables.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports Npgsql

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Primary_Keys As New Guid("c8b5224a-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String
        Friend Inner As DbConnection
        Friend bServer As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal sConnectString As String)
            ConnectionString = sConnectString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Inner Is Nothing, ConnectionState.Closed, Inner.State)
            End Get
        End Property

        ''' <summary>
        ''' Calling Open on a connection that is already open makes and opens a new engine
        ''' connection here, where the framework's OleDbConnection.Open throws
        ''' InvalidOperationException.
        ''' </summary>
        Public Sub Open()
            Dim csb As New DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim sProvider As String = CStr(csb("Provider"))
            If sProvider.StartsWith("SQLOLEDB", StringComparison.OrdinalIgnoreCase) Then
                Dim sHost As String = CStr(If(Value(csb, "Server"), Value(csb, "Data Source")))
                If sHost = "(local)" Then sHost = "localhost"
                Dim npb As New NpgsqlConnectionStringBuilder With {.Host = sHost, .Database = CStr(Value(csb, "Initial Catalog")),
                    .Username = CStr(If(Value(csb, "User ID"), Value(csb, "UID"))), .Password = CStr(Value(csb, "PWD")), .SearchPath = "dbo", .Pooling = False}
                Inner = New NpgsqlConnection(npb.ConnectionString)
                bServer = True
            Else
                Dim sFile As String = CStr(csb("Data Source"))
                ' A missing file raises FileNotFoundException here, where the framework's
                ' OleDbConnection raises an OleDbException.
                If Not IO.File.Exists(sFile) Then Throw New IO.FileNotFoundException("Could not find file '" & sFile & "'.")
                Inner = New SqliteConnection("Data Source=" & sFile)
                bServer = False
            End If
            Try
                Inner.Open()
            Catch ex As DbException
                ' Raised as the provider raises it: a COM error with OLE DB's E_FAIL.
                Throw New Runtime.InteropServices.COMException(ex.Message, &H80004005)
            End Try
            If Not bServer AndAlso Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name = @t", "MSysPassword").Rows.Count > 0 Then
                ' A file with a database password opens only with that password; else it stays closed.
                If Query("SELECT Password FROM MSysPassword", Nothing).Rows(0)(0).ToString <> CStr(Value(csb, "Jet OLEDB:Database Password")) Then
                    Inner.Close()
                    Inner = Nothing
                    Throw New Runtime.InteropServices.COMException("Not a valid password.", &H80004005)
                End If
            End If
        End Sub

        Private Shared Function Value(ByVal csb As DbConnectionStringBuilder, ByVal sKey As String) As Object
            Dim o As Object = Nothing
            Return If(csb.TryGetValue(sKey, o), o, Nothing)
        End Function

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' The Tables, Columns and Primary_Keys rowsets, restricted by table name (index 2) as OLE
        ''' DB does; DATA_TYPE holds OLE DB type codes.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions() As Object) As DataTable
            Dim sTable As String = If(restrictions IsNot Nothing AndAlso restrictions.Length > 2 AndAlso restrictions(2) IsNot Nothing, CStr(restrictions(2)), Nothing)
            Dim sSQL As String
            ' The Tables rowset here has only a TABLE_NAME column, ignores every restriction and
            ' leaves out views, where OLE DB's also carries TABLE_TYPE and other columns and lists
            ' views and system tables.
            If schema = OleDbSchemaGuid.Tables Then
                sSQL = If(bServer, "SELECT table_name AS ""TABLE_NAME"" FROM information_schema.tables WHERE table_schema = 'dbo' AND table_type = 'BASE TABLE' ORDER BY table_name",
                    "SELECT name AS TABLE_NAME FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' AND name NOT LIKE 'MSys%' ORDER BY name")
                Return Query(sSQL, Nothing)
            End If
            Dim dtColumns As DataTable
            If bServer Then
                dtColumns = Query("SELECT column_name AS name, data_type AS type, 0 AS pk FROM information_schema.columns WHERE table_schema = 'dbo' AND table_name = @t ORDER BY ordinal_position", sTable)
                Dim dtKeys As DataTable = Query("SELECT k.column_name FROM information_schema.table_constraints c JOIN information_schema.key_column_usage k ON k.constraint_name = c.constraint_name AND k.table_schema = c.table_schema " &
                    "WHERE c.constraint_type = 'PRIMARY KEY' AND c.table_schema = 'dbo' AND c.table_name = @t ORDER BY k.ordinal_position", sTable)
                For Each drKey As DataRow In dtKeys.Rows
                    dtColumns.Select("name = '" & CStr(drKey(0)).Replace("'", "''") & "'")(0)("pk") = 1
                Next
            Else
                dtColumns = Query("SELECT name, type, pk FROM pragma_table_info(@t) ORDER BY cid", sTable)
            End If
            Dim dt As New DataTable
            For Each sCol As String In New String() {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", "COLUMN_NAME"}
                dt.Columns.Add(sCol)
            Next
            dt.Columns.Add("DATA_TYPE", GetType(Integer))
            For Each dr As DataRow In dtColumns.Rows
                ' Primary_Keys rows here have the Columns rowset's shape, with DATA_TYPE and no
                ' PK_NAME or ORDINAL, unlike OLE DB's rowset of that name.
                If schema = OleDbSchemaGuid.Columns OrElse CInt(dr("pk")) > 0 Then
                    dt.Rows.Add(Nothing, Nothing, sTable, dr("name"), TypeCode(CStr(dr("type"))))
                End If
            Next
            Return dt
        End Function

        Private Function Query(ByVal sSQL As String, ByVal sTable As String) As DataTable
            Dim dt As New DataTable
            Using cmd As DbCommand = Inner.CreateCommand
                cmd.CommandText = sSQL
                Dim p As DbParameter = cmd.CreateParameter
                p.ParameterName = "@t"
                p.Value = If(sTable, "")
                cmd.Parameters.Add(p)
                Using rdr As DbDataReader = cmd.ExecuteReader
                    For i As Integer = 0 To rdr.FieldCount - 1
                        dt.Columns.Add(rdr.GetName(i), GetType(Object))
                    Next
                    Do While rdr.Read
                        Dim aValues(rdr.FieldCount - 1) As Object
                        rdr.GetValues(aValues)
                        dt.Rows.Add(aValues)
                    Loop
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>OLE DB type codes: Jet's text is 130 and date 7; SQL Server's varchar is 129 and datetime 135.</summary>
        Private Function TypeCode(ByVal sType As String) As Integer
            sType = sType.ToLower
            If sType.Contains("char") OrElse sType.Contains("text") Then Return If(bServer, OleDbType.Char, OleDbType.WChar)
            If sType.Contains("date") OrElse sType.Contains("time") Then Return If(bServer, OleDbType.DBTimeStamp, OleDbType.Date)
            If sType.Contains("bool") OrElse sType = "bit" Then Return OleDbType.Boolean
            If sType.Contains("int") Then Return OleDbType.Integer
            Return OleDbType.Double
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        ''' <summary>
        ''' CommandType is kept but never reaches the engine's command, so every command runs as
        ''' text, where the framework's command also runs stored procedures and table names by it.
        ''' </summary>
        Public Property CommandType As CommandType = CommandType.Text
        Private ReadOnly cmdBuilt As DbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal sSQL As String, ByVal cn As OleDbConnection)
            CommandText = sSQL
            Connection = cn
        End Sub

        Friend Sub New(ByVal cmd As DbCommand)
            cmdBuilt = cmd
        End Sub

        ''' <summary>The engine's command: the builder's own, or one made from the text in the engine's dialect.</summary>
        Friend Function Inner() As DbCommand
            If cmdBuilt IsNot Nothing Then Return cmdBuilt
            Dim cmd As DbCommand = Connection.Inner.CreateCommand
            ' The framework's command hands its text to the provider as it is; here it is
            ' rewritten first, so SELECT TOP 5 a FROM t runs as SELECT a FROM t LIMIT 5.
            cmd.CommandText = Dialect(CommandText)
            Return cmd
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(Inner.ExecuteReader(behavior))
        End Function

        Public Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar
        End Function

        ''' <summary>
        ''' An empty body: no engine command is disposed here, unlike the framework's
        ''' OleDbCommand.Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' [name] becomes "name", #date# a quoted ISO date, and SELECT TOP n a LIMIT n at the end of
        ''' the same SELECT, inside subqueries too. Quoted literals are left as they are.
        ''' </summary>
        Friend Shared Function Dialect(ByVal sSQL As String) As String
            Dim sb As New Text.StringBuilder
            Dim parts() As String = Regex.Split(sSQL, "('(?:[^']|'')*')")
            For Each sPart As String In parts
                If sPart.StartsWith("'") Then
                    sb.Append(sPart)
                Else
                    sPart = Regex.Replace(sPart, "\[([^\]]*)\]", """$1""")
                    sPart = Regex.Replace(sPart, "#([^#]*)#", Function(m) "'" & CDate(m.Groups(1).Value).ToString("yyyy-MM-dd HH:mm:ss") & "'")
                    sb.Append(sPart)
                End If
            Next
            sSQL = sb.ToString
            Const TOP As String = "(SELECT\s+)TOP\s+(-?\d+)\s+"
            Dim mTop As Match = Regex.Match(sSQL, TOP, RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            Do While mTop.Success
                Dim nDepth As Integer = 0, nEnd As Integer = sSQL.Length
                For i As Integer = mTop.Index + mTop.Length To sSQL.Length - 1
                    If sSQL(i) = "("c Then nDepth += 1
                    If sSQL(i) = ")"c Then nDepth -= 1
                    If nDepth < 0 Then nEnd = i : Exit For
                Next
                sSQL = sSQL.Substring(0, nEnd) & " LIMIT " & Math.Max(0, CInt(mTop.Groups(2).Value)) & sSQL.Substring(nEnd)
                sSQL = sSQL.Remove(mTop.Index + mTop.Groups(1).Length, mTop.Length - mTop.Groups(1).Length)
                mTop = Regex.Match(sSQL, TOP, RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            Loop
            Return sSQL
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly rdr As DbDataReader

        Friend Sub New(ByVal reader As DbDataReader)
            rdr = reader
        End Sub

        Public Function GetSchemaTable() As DataTable
            Return rdr.GetSchemaTable
        End Function

        Public Sub Close()
            rdr.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Friend Inner As DbDataAdapter
        Private cmdSelect As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal sSQL As String, ByVal cn As OleDbConnection)
            SelectCommand = New OleDbCommand(sSQL, cn)
        End Sub

        Public Property SelectCommand As OleDbCommand
            Get
                Return cmdSelect
            End Get
            Set(ByVal value As OleDbCommand)
                cmdSelect = value
                If Inner Is Nothing Then Inner = If(value.Connection.bServer, CType(New NpgsqlDataAdapter, DbDataAdapter), New SqliteDataAdapter)
                Inner.SelectCommand = value.Inner
            End Set
        End Property

        Public WriteOnly Property UpdateCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                Inner.UpdateCommand = value.Inner
            End Set
        End Property

        Public WriteOnly Property InsertCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                Inner.InsertCommand = value.Inner
            End Set
        End Property

        Public WriteOnly Property DeleteCommand As OleDbCommand
            Set(ByVal value As OleDbCommand)
                Inner.DeleteCommand = value.Inner
            End Set
        End Property

        ''' <summary>The adapter's mappings live until Dispose, as the framework's do.</summary>
        Public ReadOnly Property TableMappings As DataTableMappingCollection
            Get
                If colMappings Is Nothing Then colMappings = New DataTableMappingCollection
                Return colMappings
            End Get
        End Property
        Private colMappings As DataTableMappingCollection

        Public Function Fill(ByVal ds As DataSet) As Integer
            CopyMappings()
            Return Inner.Fill(ds)
        End Function

        Public Function Update(ByVal ds As DataSet) As Integer
            CopyMappings()
            Return Inner.Update(ds)
        End Function

        Private Sub CopyMappings()
            Inner.TableMappings.Clear()
            For Each m As DataTableMapping In TableMappings
                Inner.TableMappings.Add(m.SourceTable, m.DataSetTable)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            colMappings = Nothing
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        ''' <summary>
        ''' QuotePrefix and QuoteSuffix are kept but never passed to the engine's builder, which
        ''' quotes names its own way; the framework's builder puts them around each name it writes.
        ''' </summary>
        Public Property QuotePrefix As String
        Public Property QuoteSuffix As String
        Private ReadOnly oda As OleDbDataAdapter
        Private cb As DbCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            ' The framework's builder hooks the adapter here so that Update makes its commands by
            ' itself; this one touches the adapter only when a Get...Command is first called.
            oda = adapter
        End Sub

        ''' <summary>The engine's builder, made on first use from the adapter's select command.</summary>
        Private Function Builder() As DbCommandBuilder
            If cb Is Nothing Then
                ' The framework's OleDbCommandBuilder defaults to CompareAllSearchableValues,
                ' which matches each original value in the WHERE clause.
                cb = If(oda.SelectCommand.Connection.bServer, CType(New NpgsqlCommandBuilder, DbCommandBuilder), New SqliteCommandBuilder)
                ' Rows are found by their key, as the engine keeps dates in its own text form.
                cb.ConflictOption = ConflictOption.OverwriteChanges
                cb.DataAdapter = oda.Inner
            End If
            Return cb
        End Function

        Public Function GetUpdateCommand() As OleDbCommand
            Return New OleDbCommand(Builder.GetUpdateCommand)
        End Function

        Public Function GetInsertCommand() As OleDbCommand
            Return New OleDbCommand(Builder.GetInsertCommand)
        End Function

        Public Function GetDeleteCommand() As OleDbCommand
            Return New OleDbCommand(Builder.GetDeleteCommand)
        End Function
    End Class

End Namespace
