' Stand-in for System.Data.OleDb (Jet/ACE, SQLOLEDB and MSOLEDBSQL providers): an Access file is a SQLite file at
' its path, a SQL Server database a SQLite file <PELDEREN_SQLSERVER_DIR>/<database>.db, an Excel workbook an
' in-memory SQLite copy read and written back with ClosedXML. Jet SQL goes through JetSql.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public NotInheritable Class OleDbConnectionStringBuilder
        Inherits DbConnectionStringBuilder
        Public Property Provider As String
            Get
                Return If(ContainsKey("Provider"), CStr(Me("Provider")), "")
            End Get
            Set(value As String)
                Me("Provider") = value
            End Set
        End Property
    End Class

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection
        Private _cs As String = "", _open As Boolean
        Friend Db As SqliteConnection, Xl As ExcelBook

        Shared Sub New()
            JetFn.Register()
        End Sub
        Public Sub New()
        End Sub
        Public Sub New(connectionString As String)
            _cs = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _cs
            End Get
            Set(value As String)
                _cs = value
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String = ""
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Part(Parse(_cs), "Data Source")
            End Get
        End Property
        ''' <summary>
        ''' The version string is fixed and is returned even while the connection is closed. The
        ''' real OleDbConnection reads the version from the provider and throws
        ''' InvalidOperationException when the connection is closed.
        ''' </summary>
        Public Overrides ReadOnly Property ServerVersion As String = "04.00.0000"
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(_open, ConnectionState.Open, ConnectionState.Closed)
            End Get
        End Property

        Friend Shared Function Parse(cs As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase), i = 0
            While i < cs.Length
                Dim eq = cs.IndexOf("="c, i)
                If eq < 0 Then Exit While
                Dim k = cs.Substring(i, eq - i).Trim(" "c, ";"c), j = eq + 1
                While j < cs.Length AndAlso cs(j) = " "c : j += 1 : End While
                Dim v As String
                If j < cs.Length AndAlso (cs(j) = "'"c OrElse cs(j) = """"c) Then
                    Dim e = cs.IndexOf(cs(j), j + 1)
                    v = cs.Substring(j + 1, e - j - 1) : i = cs.IndexOf(";"c, e) + 1
                Else
                    Dim e = cs.IndexOf(";"c, j)
                    If e < 0 Then e = cs.Length
                    v = cs.Substring(j, e - j).Trim() : i = e + 1
                End If
                If i = 0 Then i = cs.Length
                d(k) = v
            End While
            Return d
        End Function
        Friend Shared Function Part(d As Dictionary(Of String, String), ParamArray keys As String()) As String
            For Each k In keys
                If d.ContainsKey(k) Then Return d(k)
            Next
            Return ""
        End Function
        Friend Shared Function PathOf(p As String) As String
            Return p.Trim().Replace("\", "/")
        End Function
        ' No server is ever called: each SQL Server database is a SQLite file in the folder the setting names.
        Friend Shared Function SqlServerFile(server As String, database As String) As String
            Dim dir = Environment.GetEnvironmentVariable("PELDEREN_SQLSERVER_DIR")
            If String.IsNullOrEmpty(dir) OrElse database = "" Then Throw New InvalidOperationException("SQL Server '" & server & "' does not exist or access denied.")
            Return IO.Path.Combine(PathOf(dir), database & ".db")
        End Function

        Public Overrides Sub Open()
            If _open Then Throw New InvalidOperationException("The connection is already open.")
            Dim d = Parse(_cs), src = PathOf(Part(d, "Data Source")), prov = Part(d, "Provider").ToUpperInvariant
            If Part(d, "Extended Properties").IndexOf("Excel", StringComparison.OrdinalIgnoreCase) >= 0 Then
                Xl = ExcelBook.Load(src)
                src = ":memory:"
            ElseIf prov.StartsWith("SQLOLEDB") OrElse prov.StartsWith("MSOLEDBSQL") Then
                src = SqlServerFile(src, Part(d, "Initial Catalog", "Database"))
            End If
            ' A missing file here raises InvalidOperationException. The real Jet and ACE providers
            ' report it as an OleDbException.
            If src <> ":memory:" AndAlso Not IO.File.Exists(src) Then Throw New InvalidOperationException("Could not find file '" & src & "'.")
            Db = New SqliteConnection("Data Source=" & src & ";Version=3;Synchronous=Off;FailIfMissing=" & (src <> ":memory:"))
            Db.Open()
            _open = True
            If Xl IsNot Nothing Then Xl.Fill(Me, "main")
        End Sub

        Public Overrides Sub Close()
            If Db IsNot Nothing Then Db.Dispose()
            Db = Nothing : Xl = Nothing : _open = False
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            ' Every database name throws NotSupportedException, while the real class hands the new
            ' catalog to any provider that supports switching.
            Throw New NotSupportedException()
        End Sub
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' Transactions are refused outright. The real OleDbConnection.BeginTransaction starts
            ' a provider transaction, which Jet and SQL Server both support.
            Throw New NotSupportedException()
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        Friend Function Sqlite(sql As String, pars As OleDbParameterCollection, Optional t As String = Nothing) As SqliteCommand
            If Not _open Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection.")
            Dim c = Db.CreateCommand()
            c.CommandText = sql
            If t IsNot Nothing Then c.Parameters.AddWithValue("@t", t)
            For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(sql, "@p(\d+)\b")
                Dim i = CInt(m.Groups(1).Value)
                If pars Is Nothing OrElse i >= pars.Count Then Throw New InvalidOperationException("No value given for one or more required parameters.")
                If Not c.Parameters.Contains(m.Value) Then c.Parameters.AddWithValue(m.Value, JetValue(pars(i).Value))
            Next
            Return c
        End Function
        Friend Sub Run(sql As String, Optional t As String = Nothing)
            Using c = Sqlite(sql, Nothing, t) : c.ExecuteNonQuery() : End Using
        End Sub
        Private Shared Function JetValue(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Boolean Then Return If(CBool(v), -1, 0)
            If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return CDbl(v)
            If TypeOf v Is Char Then Return v.ToString
            Return v
        End Function

        Public Overloads Overrides Function GetSchema(collectionName As String, restrictionValues As String()) As DataTable
            ' Any collection name other than "Columns" gives the table list here. The real
            ' GetSchema also serves the MetaDataCollections and other collections, and it throws
            ' ArgumentException for a name it does not know.
            Return GetOleDbSchemaTable(If(String.Equals(collectionName, "Columns", StringComparison.OrdinalIgnoreCase), OleDbSchemaGuid.Columns, OleDbSchemaGuid.Tables), restrictionValues)
        End Function

        ' Tables: TABLE_NAME, TABLE_TYPE; Columns: TABLE_NAME, COLUMN_NAME, ORDINAL_POSITION. Restrictions: catalog, schema, table, type/column.
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            Dim cols = schema = OleDbSchemaGuid.Columns
            Dim dt As New DataTable(If(cols, "Columns", "Tables"))
            ' Only these few columns are built, and catalog and schema stay null. The real schema
            ' rowsets carry many more columns, such as TABLE_GUID, DESCRIPTION and the data type
            ' columns.
            For Each c In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", If(cols, "COLUMN_NAME", "TABLE_TYPE")}
                dt.Columns.Add(c)
            Next
            If cols Then dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            Dim r = Function(i As Integer) If(restrictions IsNot Nothing AndAlso restrictions.Length > i AndAlso restrictions(i) IsNot Nothing, CStr(restrictions(i)), Nothing)
            Dim names As New List(Of String)
            Using c = Sqlite("SELECT name FROM sqlite_master WHERE type='table' AND name NOT LIKE 'sqlite%' ORDER BY name", Nothing), rd = c.ExecuteReader()
                While rd.Read() : names.Add(rd.GetString(0)) : End While
            End Using
            For Each n In names
                If r(2) IsNot Nothing AndAlso Not String.Equals(r(2), n, StringComparison.OrdinalIgnoreCase) Then Continue For
                If Not cols Then
                    ' Only SQLite tables are listed, each typed "TABLE". The real Jet provider
                    ' also returns VIEW, SYSTEM TABLE and ACCESS TABLE rows when the type
                    ' restriction is empty.
                    If r(3) Is Nothing OrElse r(3) = "TABLE" Then dt.Rows.Add(Nothing, Nothing, n, "TABLE")
                    Continue For
                End If
                Using c = Sqlite("PRAGMA table_info([" & n & "])", Nothing), rd = c.ExecuteReader()
                    While rd.Read()
                        If r(3) Is Nothing OrElse String.Equals(r(3), rd.GetString(1), StringComparison.OrdinalIgnoreCase) Then dt.Rows.Add(Nothing, Nothing, n, rd.GetString(1), rd.GetInt64(0) + 1)
                    End While
                End Using
            Next
            Return dt
        End Function
    End Class

    Public NotInheritable Class OleDbParameter
        Inherits DbParameter
        Public Sub New()
        End Sub
        Public Sub New(name As String, value As Object)
            ParameterName = name : Me.Value = value
        End Sub
        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object
        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Public NotInheritable Class OleDbParameterCollection
        Inherits DbParameterCollection
        Private ReadOnly L As New List(Of OleDbParameter)
        Public Function AddWithValue(name As String, value As Object) As OleDbParameter
            Dim p As New OleDbParameter(name, value)
            L.Add(p)
            Return p
        End Function
        Default Public Shadows ReadOnly Property Item(i As Integer) As OleDbParameter
            Get
                Return L(i)
            End Get
        End Property
        Public Overrides ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property
        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return L
            End Get
        End Property
        Public Overrides Function Add(value As Object) As Integer
            L.Add(DirectCast(value, OleDbParameter))
            Return L.Count - 1
        End Function
        Public Overrides Sub AddRange(values As Array)
            For Each v In values : Add(v) : Next
        End Sub
        Public Overrides Sub Clear()
            L.Clear()
        End Sub
        Public Overrides Function Contains(value As Object) As Boolean
            Return L.Contains(TryCast(value, OleDbParameter))
        End Function
        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function
        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(L, ICollection).CopyTo(array, index)
        End Sub
        Public Overrides Function GetEnumerator() As IEnumerator
            Return L.GetEnumerator()
        End Function
        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return L(index)
        End Function
        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return L(IndexOf(parameterName))
        End Function
        Public Overrides Function IndexOf(value As Object) As Integer
            Return L.IndexOf(TryCast(value, OleDbParameter))
        End Function
        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return L.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Overrides Sub Insert(index As Integer, value As Object)
            L.Insert(index, DirectCast(value, OleDbParameter))
        End Sub
        Public Overrides Sub Remove(value As Object)
            L.Remove(TryCast(value, OleDbParameter))
        End Sub
        Public Overrides Sub RemoveAt(index As Integer)
            L.RemoveAt(index)
        End Sub
        Public Overrides Sub RemoveAt(parameterName As String)
            L.RemoveAt(IndexOf(parameterName))
        End Sub
        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            L(index) = DirectCast(value, OleDbParameter)
        End Sub
        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            L(IndexOf(parameterName)) = DirectCast(value, OleDbParameter)
        End Sub
    End Class

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand
        Private ReadOnly _pars As New OleDbParameterCollection
        Public Sub New()
        End Sub
        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub
        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText : DbConnection = connection
        End Sub
        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.None
        Protected Overrides Property DbConnection As DbConnection
        Protected Overrides Property DbTransaction As DbTransaction
        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _pars
            End Get
        End Property
        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _pars
            End Get
        End Property
        Public Overrides Sub Cancel()
        End Sub
        ''' <summary>
        ''' Prepare does nothing and never checks the connection. The real OleDbCommand.Prepare
        ''' throws InvalidOperationException when the connection is not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        ' Runs the Jet text; Item1 the reader (query) or Item2 the rows changed.
        Private Function Exec(query As Boolean, behavior As CommandBehavior) As Object
            Dim cn = DirectCast(DbConnection, OleDbConnection)
            If cn Is Nothing OrElse cn.State <> ConnectionState.Open Then Throw New InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.")
            Dim j As New JetSql(cn, _pars)
            Try
                ' CommandType, CommandTimeout and the transaction are never read, so
                ' StoredProcedure and TableDirect text goes through the same Jet translation as
                ' plain SQL, unlike the real command.
                Dim sql = j.Translate(CommandText)
                If sql = "" Then Return If(query, CObj(New OleDbDataReader(Nothing, behavior)), 0)
                Using c = cn.Sqlite(sql, _pars)
                    If query Then
                        Using r = c.ExecuteReader(If(behavior.HasFlag(CommandBehavior.KeyInfo), CommandBehavior.KeyInfo, CommandBehavior.Default))
                            Return New OleDbDataReader(r, behavior)
                        End Using
                    End If
                    Dim n = c.ExecuteNonQuery()
                    ' Statements other than INSERT, UPDATE or DELETE report 0 here. The real
                    ' ExecuteNonQuery returns -1 for them.
                    If Not Text.RegularExpressions.Regex.IsMatch(sql, "^(INSERT|UPDATE|DELETE)\b", Text.RegularExpressions.RegexOptions.IgnoreCase) Then n = 0
                    If cn.Xl IsNot Nothing AndAlso n > 0 AndAlso j.Target IsNot Nothing Then cn.Xl.WriteBack(cn, j.Target)
                    Return n
                End Using
            Finally
                j.Cleanup()
            End Try
        End Function
        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return DirectCast(Exec(True, CommandBehavior.Default), OleDbDataReader)
        End Function
        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Return DirectCast(Exec(True, behavior), OleDbDataReader)
        End Function
        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function
        Public Overrides Function ExecuteNonQuery() As Integer
            Return CInt(Exec(False, CommandBehavior.Default))
        End Function
        Public Overrides Function ExecuteScalar() As Object
            Using r = ExecuteReader()
                Return If(r.Read(), r.GetValue(0), Nothing)
            End Using
        End Function
    End Class

    ' The rows are read at once, so no SQLite lock outlives the command (Jet lets other connections write meanwhile).
    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader
        Private ReadOnly Names As New List(Of String), Types As New List(Of Type), Rows As New List(Of Object())
        Private ReadOnly Schema As DataTable
        Private Pos As Integer = -1, _closed As Boolean

        Friend Sub New(r As SqliteDataReader, behavior As CommandBehavior)
            If r Is Nothing Then Return
            Dim n = r.VisibleFieldCount
            For i = 0 To n - 1
                Names.Add(r.GetName(i))
                Types.Add(If(r.GetDataTypeName(i) = "", Nothing, r.GetFieldType(i)))
            Next
            If behavior.HasFlag(CommandBehavior.KeyInfo) Then
                Schema = r.GetSchemaTable()
                For Each row In Schema.Select("IsHidden = true") : Schema.Rows.Remove(row) : Next
                For Each row As DataRow In Schema.Rows
                    If TypeOf row("BaseColumnName") Is DBNull OrElse CStr(row("BaseColumnName")) = "" Then row("IsReadOnly") = True
                    If row("DataTypeName").ToString.ToUpperInvariant = "TEXT" AndAlso CInt(row("ColumnSize")) = Integer.MaxValue Then row("ColumnSize") = 255
                Next
            End If
            If behavior.HasFlag(CommandBehavior.SchemaOnly) Then Return
            While r.Read()
                Dim v(n - 1) As Object
                For i = 0 To n - 1
                    If r.IsDBNull(i) Then
                        v(i) = DBNull.Value
                    Else
                        Try
                            v(i) = r.GetValue(i)
                        Catch ex As FormatException  ' a date kept as text in the local format
                            Dim d As Date
                            v(i) = If(Date.TryParse(r.GetString(i), d), CObj(d), DBNull.Value)
                        End Try
                    End If
                    If Types(i) Is Nothing AndAlso Not TypeOf v(i) Is DBNull Then Types(i) = v(i).GetType()
                    If Types(i) Is GetType(Long) AndAlso TypeOf v(i) Is Double Then Types(i) = GetType(Double)
                Next
                Rows.Add(v)
            End While
            For i = 0 To n - 1
                If Types(i) Is Nothing Then Types(i) = GetType(Object)
                If Types(i) Is GetType(Double) Then
                    For Each row In Rows
                        If TypeOf row(i) Is Long Then row(i) = CDbl(row(i))
                    Next
                End If
            Next
            If Schema IsNot Nothing Then
                For i = 0 To n - 1 : Schema.Rows(i)("DataType") = Types(i) : Next
            End If
        End Sub

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Names.Count
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Rows.Count > 0
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _closed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer = -1
        Public Overrides ReadOnly Property Depth As Integer = 0
        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property
        Public Overrides Sub Close()
            ' Closing only sets the flag, so Read and GetValue keep working afterwards. The real
            ' OleDbDataReader throws InvalidOperationException once closed.
            _closed = True
        End Sub
        Public Overrides Function Read() As Boolean
            If Pos < Rows.Count Then Pos += 1
            Return Pos < Rows.Count
        End Function
        Public Overrides Function NextResult() As Boolean
            Return False
        End Function
        Public Overrides Function GetName(ordinal As Integer) As String
            Return Names(ordinal)
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Dim i = Names.FindIndex(Function(x) String.Equals(x, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return i
        End Function
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return Types(ordinal)
        End Function
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            ' This gives the .NET type name, such as "Int64" or "String". The real reader gives
            ' the OLE DB type name, such as "DBTYPE_I4".
            Return Types(ordinal).Name
        End Function
        Public Overrides Function GetValue(ordinal As Integer) As Object
            If Pos < 0 OrElse Pos >= Rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return Rows(Pos)(ordinal)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n = Math.Min(values.Length, FieldCount)
            ' With no current row, Pos is -1 or past the end, so this fails with
            ' ArgumentOutOfRangeException. The real reader throws InvalidOperationException in
            ' that case.
            Array.Copy(Rows(Pos), values, n)
            Return n
        End Function
        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return TypeOf GetValue(ordinal) Is DBNull
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            If Schema IsNot Nothing Then Return Schema
            ' Without KeyInfo, the schema has just four columns and ColumnSize is -1. The real
            ' schema table always lists sizes, key flags, base names and the rest.
            Dim dt As New DataTable("SchemaTable")
            dt.Columns.Add("ColumnName") : dt.Columns.Add("ColumnOrdinal", GetType(Integer)) : dt.Columns.Add("ColumnSize", GetType(Integer)) : dt.Columns.Add("DataType", GetType(Type))
            For i = 0 To FieldCount - 1 : dt.Rows.Add(Names(i), i, -1, Types(i)) : Next
            Return dt
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return CBool(GetValue(ordinal))
        End Function
        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return CByte(GetValue(ordinal))
        End Function
        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            ' Reading in chunks is not supported here, whereas the real reader streams binary and
            ' long text columns through GetBytes and GetChars.
            Throw New NotSupportedException()
        End Function
        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return CChar(GetValue(ordinal))
        End Function
        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Throw New NotSupportedException()
        End Function
        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return CDate(GetValue(ordinal))
        End Function
        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return CDec(GetValue(ordinal))
        End Function
        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return CDbl(GetValue(ordinal))
        End Function
        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return CSng(GetValue(ordinal))
        End Function
        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return DirectCast(GetValue(ordinal), Guid)
        End Function
        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return CShort(GetValue(ordinal))
        End Function
        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return CInt(GetValue(ordinal))
        End Function
        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return CLng(GetValue(ordinal))
        End Function
        Public Overrides Function GetString(ordinal As Integer) As String
            Return CStr(GetValue(ordinal))
        End Function
    End Class

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter
        Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)
        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub
        Public Sub New(selectCommandText As String, selectConnectionString As String)
            SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub
        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
        Protected Overrides Sub OnRowUpdating(value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    ' Builds UPDATE/INSERT/DELETE from the key columns (Jet's builder compares all values; the key alone finds the same row).
    Public NotInheritable Class OleDbCommandBuilder
        Inherits DbCommandBuilder
        Public Sub New()
            QuotePrefix = "[" : QuoteSuffix = "]"
            ConflictOption = ConflictOption.OverwriteChanges
        End Sub
        Public Sub New(adapter As OleDbDataAdapter)
            Me.New()
            DataAdapter = adapter
        End Sub
        Public Overloads Function QuoteIdentifier(unquotedIdentifier As String, connection As OleDbConnection) As String
            ' The connection argument is ignored and brackets are always used. The real builder
            ' asks the connection for the provider's quote characters.
            Return QuoteIdentifier(unquotedIdentifier)
        End Function
        Public Overrides Function QuoteIdentifier(unquotedIdentifier As String) As String
            ' An embedded "]" is not doubled, unlike the real QuoteIdentifier, which escapes the
            ' suffix character.
            Return "[" & unquotedIdentifier & "]"
        End Function
        Protected Overrides Sub ApplyParameterInfo(parameter As DbParameter, row As DataRow, statementType As StatementType, whereClause As Boolean)
        End Sub
        Protected Overrides Function GetParameterName(parameterOrdinal As Integer) As String
            Return "p" & parameterOrdinal
        End Function
        Protected Overrides Function GetParameterName(parameterName As String) As String
            Return parameterName
        End Function
        Protected Overrides Function GetParameterPlaceholder(parameterOrdinal As Integer) As String
            Return "?"
        End Function
        Protected Overrides Sub SetRowUpdatingHandler(adapter As DbDataAdapter)
            Dim a = DirectCast(adapter, OleDbDataAdapter)
            If adapter Is DataAdapter Then RemoveHandler a.RowUpdating, AddressOf Updating Else AddHandler a.RowUpdating, AddressOf Updating
        End Sub
        Private Sub Updating(sender As Object, e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace
