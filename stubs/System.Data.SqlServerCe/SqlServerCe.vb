' Stand-in for System.Data.SqlServerCe, the ADO.NET provider of Microsoft SQL Server Compact, a
' Windows-native engine that no package registry here serves. It keeps the same classes and the
' members the program calls, and hands the work on to SQLite through Mono.Data.Sqlite: the .sdf
' file is an SQLite database. The SQL Server Compact dialect the program uses is translated in
' SqlCeCommand.Translate. The database password is checked, not used to encrypt the file: the
' engine stores a hash of it and refuses to open the file with another one.
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    Public Class SqlCeException
        Inherits DbException

        Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' Keys read from the connection string: DataSource (or Data Source) and Password. Others,
    ''' such as Autoshrink Threshold, are accepted and ignored.
    ''' </summary>
    Public Class SqlCeConnection
        Inherits DbConnection

        Private Const PasswordTable As String = "__SqlCePassword"
        Private _connectionString As String = ""
        Private _dataSource As String = ""
        Private _password As String = ""
        Friend ReadOnly Engine As New SqliteConnection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                _connectionString = value
                Dim builder As New DbConnectionStringBuilder()
                builder.ConnectionString = value
                _dataSource = ""
                _password = ""
                For Each key As String In builder.Keys
                    Select Case key.Replace(" ", "").ToLowerInvariant()
                        Case "datasource" : _dataSource = CStr(builder(key))
                        Case "password", "pwd" : _password = CStr(builder(key))
                    End Select
                Next
            End Set
        End Property

        Public Overrides ReadOnly Property DataSource() As String
            Get
                Return _dataSource
            End Get
        End Property

        Public Overrides ReadOnly Property Database() As String
            Get
                Return _dataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion() As String
            Get
                ' Gives the SQLite library's version string, whereas the real SqlCeConnection
                ' reports the SQL Server Compact engine version.
                Return Engine.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State() As ConnectionState
            Get
                Return Engine.State
            End Get
        End Property

        ''' <summary>
        ''' The path as the native engine needs it: the program builds paths with "\".
        ''' </summary>
        Friend Shared Function FilePath(ByVal dataSource As String) As String
            If Path.DirectorySeparatorChar = "/"c Then Return dataSource.Replace("\"c, "/"c)
            Return dataSource
        End Function

        Friend Shared Function PasswordHash(ByVal password As String) As String
            Using sha As SHA256 = SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(password)))
            End Using
        End Function

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Dim file As String = FilePath(_dataSource)
            If Not IO.File.Exists(file) Then
                Throw New SqlCeException("The database file cannot be found. Check the path to the database. [ File name = " & _dataSource & " ]")
            End If
            Engine.ConnectionString = "Data Source=" & file & ";FailIfMissing=True"
            Dim stored As Object
            Try
                Engine.Open()
                Using cmd As New SqliteCommand("SELECT Hash FROM " & PasswordTable, Engine)
                    stored = cmd.ExecuteScalar()
                End Using
            Catch ex As SqliteException
                Engine.Close()
                Throw New SqlCeException("The database file is not a valid database. [ File name = " & _dataSource & " ]", ex)
            End Try
            If Not PasswordHash(_password).Equals(stored) Then
                Engine.Close()
                Throw New SqlCeException("The specified password does not match the database password. [ Data Source = " & _dataSource & " ]")
            End If
        End Sub

        Public Overrides Sub Close()
            Engine.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            ' The isolationLevel argument is ignored and SQLite's default transaction is begun;
            ' the real class starts the transaction at the level asked for.
            Return New SqlCeTransaction(Me, Engine.BeginTransaction())
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCeCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Engine.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Makes the file and records the password that Open will ask for.
        ''' </summary>
        Friend Shared Sub CreateFile(ByVal dataSource As String, ByVal password As String)
            Dim file As String = FilePath(dataSource)
            If IO.File.Exists(file) Then
                Throw New SqlCeException("The database file already exists. [ File name = " & dataSource & " ]")
            End If
            Using conn As New SqliteConnection("Data Source=" & file)
                conn.Open()
                Using cmd As New SqliteCommand("CREATE TABLE " & PasswordTable & " (Hash TEXT NOT NULL)", conn)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "INSERT INTO " & PasswordTable & " (Hash) VALUES (@hash)"
                    cmd.Parameters.Add(New SqliteParameter("@hash", PasswordHash(password)))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

    Public Class SqlCeEngine
        Implements IDisposable

        Private ReadOnly _connection As SqlCeConnection

        Public Sub New(ByVal connectionString As String)
            _connection = New SqlCeConnection(connectionString)
        End Sub

        Public Sub CreateDatabase()
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = _connection.ConnectionString
            Dim password As String = ""
            For Each key As String In builder.Keys
                If key.ToLowerInvariant() = "password" Or key.ToLowerInvariant() = "pwd" Then password = CStr(builder(key))
            Next
            SqlCeConnection.CreateFile(_connection.DataSource, password)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _connection.Dispose()
        End Sub
    End Class

    Public Class SqlCeTransaction
        Inherits DbTransaction

        Private ReadOnly _connection As SqlCeConnection
        Private ReadOnly _engine As SqliteTransaction

        Friend Sub New(ByVal connection As SqlCeConnection, ByVal engine As SqliteTransaction)
            _connection = connection
            _engine = engine
        End Sub

        Protected Overrides ReadOnly Property DbConnection() As DbConnection
            Get
                Return _connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel() As IsolationLevel
            Get
                Return _engine.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            _engine.Commit()
        End Sub

        Public Overrides Sub Rollback()
            _engine.Rollback()
        End Sub
    End Class

    Public Class SqlCeParameter
        Inherits DbParameter

        Private _name As String = ""
        Private _value As Object
        Private _sourceColumn As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal parameterName As String, ByVal dbType As SqlDbType, ByVal size As Integer, _
                ByVal direction As ParameterDirection, ByVal isNullable As Boolean, ByVal precision As Byte, _
                ByVal scale As Byte, ByVal sourceColumn As String, ByVal sourceVersion As DataRowVersion, _
                ByVal value As Object)
            _name = parameterName
            ' Setting SqlDbType here leaves DbType unchanged (Object unless set separately), while
            ' in the real SqlCeParameter the two properties follow each other.
            Me.SqlDbType = dbType
            Me.Size = size
            Me.Direction = direction
            Me.IsNullable = isNullable
            _sourceColumn = sourceColumn
            Me.SourceVersion = sourceVersion
            _value = value
        End Sub

        Public Property SqlDbType() As SqlDbType = SqlDbType.NVarChar
        Public Overrides Property DbType() As DbType = DbType.Object
        Public Overrides Property Direction() As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable() As Boolean
        Public Overrides Property Size() As Integer
        Public Overrides Property SourceColumnNullMapping() As Boolean
        Public Overrides Property SourceVersion() As DataRowVersion = DataRowVersion.Current

        Public Overrides Property ParameterName() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Public Overrides Property SourceColumn() As String
            Get
                Return _sourceColumn
            End Get
            Set(ByVal value As String)
                _sourceColumn = value
            End Set
        End Property

        Public Overrides Property Value() As Object
            Get
                Return _value
            End Get
            Set(ByVal value As Object)
                _value = value
            End Set
        End Property

        Public Overrides Sub ResetDbType()
            DbType = DbType.Object
        End Sub
    End Class

    Public Class SqlCeParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _items As New List(Of SqlCeParameter)

        Public Overrides ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot() As Object
            Get
                Return _items
            End Get
        End Property

        Public Overrides Function Add(ByVal value As Object) As Integer
            _items.Add(CType(value, SqlCeParameter))
            Return _items.Count - 1
        End Function

        Public Overrides Sub AddRange(ByVal values As Array)
            For Each value As Object In values
                Add(value)
            Next
        End Sub

        Public Overrides Sub Clear()
            _items.Clear()
        End Sub

        Public Overrides Function Contains(ByVal value As Object) As Boolean
            Return _items.Contains(TryCast(value, SqlCeParameter))
        End Function

        Public Overrides Function Contains(ByVal value As String) As Boolean
            Return IndexOf(value) <> -1
        End Function

        Public Overrides Sub CopyTo(ByVal array As Array, ByVal index As Integer)
            CType(_items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function

        Protected Overrides Function GetParameter(ByVal index As Integer) As DbParameter
            Return _items(index)
        End Function

        Protected Overrides Function GetParameter(ByVal parameterName As String) As DbParameter
            Return _items(IndexOf(parameterName))
        End Function

        Public Overrides Function IndexOf(ByVal value As Object) As Integer
            Return _items.IndexOf(TryCast(value, SqlCeParameter))
        End Function

        Public Overrides Function IndexOf(ByVal parameterName As String) As Integer
            Return _items.FindIndex(Function(p) p.ParameterName = parameterName)
        End Function

        Public Overrides Sub Insert(ByVal index As Integer, ByVal value As Object)
            _items.Insert(index, CType(value, SqlCeParameter))
        End Sub

        Public Overrides Sub Remove(ByVal value As Object)
            _items.Remove(CType(value, SqlCeParameter))
        End Sub

        Public Overrides Sub RemoveAt(ByVal index As Integer)
            _items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(ByVal parameterName As String)
            _items.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Sub SetParameter(ByVal index As Integer, ByVal value As DbParameter)
            _items(index) = CType(value, SqlCeParameter)
        End Sub

        Protected Overrides Sub SetParameter(ByVal parameterName As String, ByVal value As DbParameter)
            _items(IndexOf(parameterName)) = CType(value, SqlCeParameter)
        End Sub
    End Class

    Public Class SqlCeCommand
        Inherits DbCommand

        Private _connection As SqlCeConnection
        Private _transaction As SqlCeTransaction
        Private ReadOnly _parameters As New SqlCeParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As SqlCeConnection)
            Me.CommandText = commandText
            _connection = connection
        End Sub

        Public Overrides Property CommandText() As String = ""
        Public Overrides Property CommandTimeout() As Integer
        Public Overrides Property CommandType() As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible() As Boolean
        Public Overrides Property UpdatedRowSource() As UpdateRowSource = UpdateRowSource.None

        Protected Overrides Property DbConnection() As DbConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As DbConnection)
                _connection = CType(value, SqlCeConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction() As DbTransaction
            Get
                Return _transaction
            End Get
            Set(ByVal value As DbTransaction)
                _transaction = CType(value, SqlCeTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection() As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepare does nothing in this stub; the real command prepares the statement on the data
        ''' source.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqlCeParameter()
        End Function

        ''' <summary>
        ''' SQL Server Compact's dialect as SQLite takes it: an IDENTITY column becomes SQLite's
        ''' own row number, which numbers new rows one above the highest ID, as a DataSet's
        ''' auto-increment column does; GETDATE() is the local time; a bit default of 'False' or
        ''' 'True' becomes 0 or 1.
        ''' </summary>
        Friend Shared Function Translate(ByVal sql As String) As String
            sql = Regex.Replace(sql, "\bint\s+IDENTITY\b(\s*\(\s*\d+\s*,\s*\d+\s*\))?", "INTEGER", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bGETDATE\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bDEFAULT\s+'False'", "DEFAULT 0", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "\bDEFAULT\s+'True'", "DEFAULT 1", RegexOptions.IgnoreCase)
            Return sql
        End Function

        Private Function EngineCommand() As SqliteCommand
            If _connection Is Nothing OrElse _connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The command requires an open connection.")
            End If
            Dim cmd As New SqliteCommand(Translate(CommandText), _connection.Engine)
            For Each p As SqlCeParameter In _parameters
                ' Only each parameter's name and value are passed on. SqlDbType, Size and
                ' Direction are dropped, so SQLite stores the value with its own typing and no
                ' output parameter is ever filled. SQL Server Compact, by contrast, converts the
                ' value to the declared type.
                cmd.Parameters.Add(New SqliteParameter(p.ParameterName, If(p.Value, DBNull.Value)))
            Next
            Return cmd
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Try
                Using cmd As SqliteCommand = EngineCommand()
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Try
                Using cmd As SqliteCommand = EngineCommand()
                    Return cmd.ExecuteScalar()
                End Using
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Try
                ' The reader handed back is SQLite's own reader, not the SqlCeDataReader the real
                ' class returns.
                Return EngineCommand().ExecuteReader(behavior)
            Catch ex As SqliteException
                Throw New SqlCeException(ex.Message, ex)
            End Try
        End Function
    End Class

    Public Class SqlCeDataAdapter
        Inherits DbDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommand As SqlCeCommand)
            Me.SelectCommand = selectCommand
        End Sub
    End Class

End Namespace
