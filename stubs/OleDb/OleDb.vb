' Stand-in for System.Data.OleDb with the Jet (Access) provider, which Mono answers with "OleDb is not
' implemented". Compiled into WatchDog; hands on to SQLite through Mono.Data.Sqlite on the file named by
' "Data Source=" and runs the program's Jet SQL there: "?" parameters by position, "SELECT TOP n" as a
' row limit, a StoredProcedure command as a select from the saved query (view) of that name.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Only three members exist here, whereas the real OleDbType enum has many more, such as
    ''' VarChar, Boolean and Double, so code that uses them does not compile against this stub.
    ''' </summary>
    Public Enum OleDbType
        [Integer]
        [Date]
        DBTimeStamp
    End Enum

    Public Class OleDbConnection
        Inherits DbConnection
        Friend ReadOnly Sqlite As New SqliteConnection()
        Private _cs As String = ""
        Private _file As String = ""

        Public Sub New()
        End Sub
        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _cs
            End Get
            Set(value As String)
                _cs = value
                Dim b As New DbConnectionStringBuilder() With {.ConnectionString = value}
                Dim file As Object = Nothing
                b.TryGetValue("Data Source", file)
                _file = Convert.ToString(file).Replace("\"c, "/"c)
                ' Jet fails on a missing file; SQLite would create an empty one.
                Sqlite.ConnectionString = "Data Source=" & _file & ";FailIfMissing=True"
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return _file
            End Get
        End Property
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Sqlite.ServerVersion
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property
        Public Overrides Sub Open()
            Sqlite.Open()
        End Sub
        Public Overrides Sub Close()
            Sqlite.Close()
        End Sub
        Public Overrides Sub ChangeDatabase(databaseName As String)
            Sqlite.ChangeDatabase(databaseName)
        End Sub
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return Sqlite.BeginTransaction(isolationLevel)
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand() With {.Connection = Me}
        End Function
    End Class

    Public Class OleDbCommand
        Inherits DbCommand
        Private ReadOnly _params As New OleDbParameterCollection()

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Protected Overrides Property DbConnection As DbConnection
        Protected Overrides Property DbTransaction As DbTransaction
        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _params
            End Get
        End Property

        ' The SQLite command for the Jet text; the first parameters, one per "?" marker, in order.
        Private Function ToSqlite() As SqliteCommand
            Dim sql As String = CommandText
            If CommandType = CommandType.StoredProcedure Then
                sql = "SELECT * FROM [" & sql & "]"
            Else
                ' Only a TOP at the very start of the statement is rewritten. Jet also accepts TOP
                ' inside subqueries and TOP n PERCENT, and this stub passes both to SQLite
                ' unchanged.
                sql = Regex.Replace(sql, "^\s*SELECT\s+TOP\s+(\d+)\s+(.*?)[\s;]*$", "SELECT $2 LIMIT $1", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            End If
            Dim c As New SqliteCommand(sql, CType(Connection, OleDbConnection).Sqlite)
            Dim markers As Integer = Regex.Matches(Regex.Replace(sql, "'[^']*'", ""), "\?").Count
            For i As Integer = 0 To Math.Min(markers, _params.Count) - 1
                c.Parameters.Add(New SqliteParameter() With {.Value = If(_params(i).Value, DBNull.Value)})
            Next
            Return c
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return New OleDbDataReader(ToSqlite().ExecuteReader(behavior))
        End Function
        Public Overrides Function ExecuteNonQuery() As Integer
            Using c As SqliteCommand = ToSqlite()
                Return c.ExecuteNonQuery()
            End Using
        End Function
        Public Overrides Function ExecuteScalar() As Object
            Using r As DbDataReader = ExecuteReader()
                Return If(r.Read(), r.GetValue(0), Nothing)
            End Using
        End Function
        ''' <summary>
        ''' Prepare does nothing in this stub. The real OleDbCommand.Prepare prepares the command on
        ''' the data source and throws if the connection is not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub
        ''' <summary>
        ''' Cancel is ignored here, unlike OleDbCommand, which attempts to cancel a running command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function
    End Class

    ' SQLite takes each value with its own type, so the OleDbType given is not needed.
    Public Class OleDbParameter
        Inherits DbParameter
        Public Sub New()
        End Sub
        Public Sub New(name As String, type As OleDbType)
            ParameterName = name
        End Sub
        Public Overrides Property DbType As DbType = DbType.Object
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Size As Integer
        Public Overrides Property Value As Object
        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection
        Private ReadOnly _items As New List(Of DbParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _items
            End Get
        End Property
        Public Overrides Function Add(value As Object) As Integer
            _items.Add(CType(value, DbParameter))
            Return _items.Count - 1
        End Function
        Public Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub
        Public Overrides Sub Clear()
            _items.Clear()
        End Sub
        Public Overrides Function Contains(value As Object) As Boolean
            Return _items.Contains(TryCast(value, DbParameter))
        End Function
        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function
        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(_items, ICollection).CopyTo(array, index)
        End Sub
        Public Overrides Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function
        Public Overrides Function IndexOf(value As Object) As Integer
            Return _items.IndexOf(TryCast(value, DbParameter))
        End Function
        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return _items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Overrides Sub Insert(index As Integer, value As Object)
            _items.Insert(index, CType(value, DbParameter))
        End Sub
        Public Overrides Sub Remove(value As Object)
            _items.Remove(TryCast(value, DbParameter))
        End Sub
        Public Overrides Sub RemoveAt(index As Integer)
            _items.RemoveAt(index)
        End Sub
        Public Overrides Sub RemoveAt(parameterName As String)
            _items.RemoveAt(IndexOf(parameterName))
        End Sub
        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return _items(index)
        End Function
        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            ' An unknown name makes IndexOf return -1, so List indexing throws
            ' ArgumentOutOfRangeException here. The real OleDbParameterCollection throws
            ' IndexOutOfRangeException in that case.
            Return _items(IndexOf(parameterName))
        End Function
        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            _items(index) = value
        End Sub
        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            _items(IndexOf(parameterName)) = value
        End Sub
    End Class

    ' Reads SQLite rows and gives values as Jet does: integers as Int32 (Jet's Long Integer and
    ' AutoNumber), and dates from untyped expressions such as Max(dtCreated) as DateTime. The rows are
    ' read at once and the SQLite reader closed, so an open reader holds no lock (Jet's readers block
    ' no writer; a SQLite reader left open would block the program's next write on the same thread).
    Public Class OleDbDataReader
        Inherits DbDataReader
        Private ReadOnly _names As New List(Of String), _types As New List(Of String), _fieldTypes As New List(Of Type)
        Private ReadOnly _rows As New List(Of Object())
        Private _at As Integer = -1, _closed As Boolean

        Friend Sub New(r As DbDataReader)
            For i As Integer = 0 To r.FieldCount - 1
                _names.Add(r.GetName(i)) : _types.Add(r.GetDataTypeName(i)) : _fieldTypes.Add(r.GetFieldType(i))
            Next
            While r.Read()
                Dim row(r.FieldCount - 1) As Object
                r.GetValues(row)
                _rows.Add(row)
            End While
            r.Close()
        End Sub

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Dim v As Object = _rows(_at)(ordinal)
            If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
            If TypeOf v Is String AndAlso _types(ordinal) = "" AndAlso Regex.IsMatch(CStr(v), "^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d(\.\d+)?$") Then
                Return DateTime.Parse(CStr(v), Globalization.CultureInfo.InvariantCulture)
            End If
            Return v
        End Function
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Dim t As Type = _fieldTypes(ordinal)
            Return If(t Is GetType(Long), GetType(Integer), t)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function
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
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _names.Count
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _rows.Count > 0
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _closed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                ' This stub always reports -1. OleDbDataReader reports the number of rows changed
                ' by an INSERT, UPDATE or DELETE statement, and -1 only for a SELECT.
                Return -1
            End Get
        End Property
        Public Overrides Sub Close()
            _closed = True
        End Sub
        Public Overrides Function Read() As Boolean
            _at += 1
            Return _at < _rows.Count
        End Function
        Public Overrides Function NextResult() As Boolean
            Return False
        End Function
        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return TypeOf _rows(_at)(ordinal) Is DBNull
        End Function
        Public Overrides Function GetName(ordinal As Integer) As String
            Return _names(ordinal)
        End Function
        ''' <summary>
        ''' An unknown column name gives -1 here, unlike OleDbDataReader.GetOrdinal, which throws
        ''' IndexOutOfRangeException. Item(name) then fails inside the list lookup instead.
        ''' </summary>
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return _names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return _types(ordinal)
        End Function
        ''' <summary>
        ''' GetSchemaTable throws in this stub, whereas OleDbDataReader returns a DataTable that
        ''' describes the columns.
        ''' </summary>
        Public Overrides Function GetSchemaTable() As DataTable
            Throw New NotSupportedException()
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
        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return CChar(GetValue(ordinal))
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
            Return CType(GetValue(ordinal), Guid)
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
        ''' <summary>
        ''' GetBytes and GetChars both throw here. OleDbDataReader reads the requested range of a
        ''' binary or text field into the buffer.
        ''' </summary>
        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Throw New NotSupportedException()
        End Function
        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Throw New NotSupportedException()
        End Function
    End Class

End Namespace
