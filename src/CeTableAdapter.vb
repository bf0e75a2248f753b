Imports System.Data.SqlServerCe

''' <summary>
''' What the Databaze and Zaruky table adapters share, in the shape of SecurityTableAdapter: the
''' connection handed to every command, Fill and Update through a SqlCeDataAdapter whose Insert,
''' Update and Delete commands write every column of the table by the key column, and the
''' adapter's own queries, which open the connection when it is closed.
''' </summary>
Public MustInherit Class CeTableAdapter
    Inherits System.ComponentModel.Component

    ''' <summary>
    ''' TableName is placed in square brackets in every generated statement and names the table
    ''' mapping; KeyColumn is the column the UPDATE and DELETE statements match rows by.
    ''' </summary>
    Private ReadOnly TableName, KeyColumn As String
    Private ReadOnly ColumnNames() As String
    ''' <summary>
    ''' Parallel to ColumnNames, with the same length and order; entry i is the SqlDbType of column
    ''' i.
    ''' </summary>
    Private ReadOnly ColumnTypes() As SqlDbType
    ''' <summary>
    ''' Built on first read of Adapter, by InitAdapter.
    ''' </summary>
    Private _adapter As SqlCeDataAdapter
    ''' <summary>
    ''' Created on first read of Connection from the ceConnString setting; it is not opened there.
    ''' </summary>
    Private _connection As SqlCeConnection
    ''' <summary>
    ''' Filled once from InitCommandCollection; the array index is the query number that FillBy and
    ''' Execute take.
    ''' </summary>
    Private _commandCollection() As SqlCeCommand

    Protected Sub New(ByVal tableName As String, ByVal keyColumn As String, ByVal columnNames() As String, _
            ByVal columnTypes() As SqlDbType)
        Me.TableName = tableName
        Me.KeyColumn = keyColumn
        Me.ColumnNames = columnNames
        Me.ColumnTypes = columnTypes
        ' Clearing by default makes Fill replace the table's rows; with False, Fill merges the
        ' rows it reads into the ones already loaded.
        Me.ClearBeforeFill = True
    End Sub

    Public Property ClearBeforeFill() As Boolean

    Protected ReadOnly Property Adapter() As SqlCeDataAdapter
        Get
            ' Building the adapter reads Connection through NewCommand, so the first access may
            ' also create the connection.
            If Me._adapter Is Nothing Then
                Me.InitAdapter()
            End If
            Return Me._adapter
        End Get
    End Property

    Friend Property Connection() As SqlCeConnection
        Get
            If Me._connection Is Nothing Then
                Me._connection = New SqlCeConnection(My.MySettings.Default.ceConnString)
            End If
            Return Me._connection
        End Get
        Set(ByVal value As SqlCeConnection)
            ' The field is stored before Adapter and CommandCollection are read, so commands built
            ' for the first time inside this setter already get the new connection. SelectCommand
            ' needs no separate assignment because it is always one of the CommandCollection
            ' commands.
            Me._connection = value
            Me.Adapter.InsertCommand.Connection = value
            Me.Adapter.DeleteCommand.Connection = value
            Me.Adapter.UpdateCommand.Connection = value
            For Each command As SqlCeCommand In Me.CommandCollection
                command.Connection = value
            Next
        End Set
    End Property

    Protected ReadOnly Property CommandCollection() As SqlCeCommand()
        Get
            If Me._commandCollection Is Nothing Then
                ' Index 0 must be the whole-table query, because Fill calls FillBy with index 0.
                Me._commandCollection = Me.InitCommandCollection()
            End If
            Return Me._commandCollection
        End Get
    End Property

    ''' <summary>
    ''' The adapter's queries; the first one selects the whole table.
    ''' </summary>
    Protected MustOverride Function InitCommandCollection() As SqlCeCommand()

    Protected Function NewCommand(ByVal commandText As String, ByVal ParamArray parameterTypes() As SqlDbType) As SqlCeCommand
        ' Positional parameters @p1, @p2 and so on have no source column, so FillBy and Execute
        ' set their values by position.
        Dim command As New SqlCeCommand(commandText, Me.Connection)
        For Each parameterType As SqlDbType In parameterTypes
            AddParameter(command, parameterType, "", DataRowVersion.Current)
        Next
        Return command
    End Function

    Private Shared Sub AddParameter(ByVal command As SqlCeCommand, ByVal parameterType As SqlDbType, _
            ByVal sourceColumn As String, ByVal version As DataRowVersion)
        ' The name comes from the current count, so the first parameter is @p1, the second @p2.
        ' The parameter is nullable, with size, precision and scale 0. sourceColumn and version
        ' tell the adapter which row value to copy in during Update.
        command.Parameters.Add(New SqlCeParameter("@p" & (command.Parameters.Count + 1), parameterType, 0, _
            ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), sourceColumn, version, Nothing))
    End Sub

    Private Sub InitAdapter()
        ' For table T with columns {A, B} and key A this builds "INSERT INTO [T] ([A], [B]) VALUES
        ' (@p1, @p2)", "UPDATE [T] SET [A] = @p1, [B] = @p2 WHERE ([A] = @p3)" and "DELETE FROM
        ' [T] WHERE ([A] = @p1)".
        Me._adapter = New SqlCeDataAdapter()
        ' The adapter's default source name "Table" is mapped to TableName, and each column is
        ' mapped to itself.
        Dim tableMapping As New System.Data.Common.DataTableMapping("Table", Me.TableName)
        Dim values As String = ""
        Dim sets As String = ""
        For i As Integer = 0 To Me.ColumnNames.Length - 1
            tableMapping.ColumnMappings.Add(Me.ColumnNames(i), Me.ColumnNames(i))
            values &= If(i = 0, "", ", ") & "@p" & (i + 1)
            sets &= If(i = 0, "", ", ") & "[" & Me.ColumnNames(i) & "] = @p" & (i + 1)
        Next
        Me._adapter.TableMappings.Add(tableMapping)
        Me._adapter.InsertCommand = NewCommand("INSERT INTO [" & Me.TableName & "] ([" & _
            String.Join("], [", Me.ColumnNames) & "]) VALUES (" & values & ")")
        ' The key parameter is numbered after every SET parameter, as ColumnNames.Length + 1.
        Me._adapter.UpdateCommand = NewCommand("UPDATE [" & Me.TableName & "] SET " & sets & _
            " WHERE ([" & Me.KeyColumn & "] = @p" & (Me.ColumnNames.Length + 1) & ")")
        ' Parameters are added in column order so that their generated names match the @p numbers
        ' in the SQL text.
        For i As Integer = 0 To Me.ColumnNames.Length - 1
            AddParameter(Me._adapter.InsertCommand, Me.ColumnTypes(i), Me.ColumnNames(i), DataRowVersion.Current)
            AddParameter(Me._adapter.UpdateCommand, Me.ColumnTypes(i), Me.ColumnNames(i), DataRowVersion.Current)
        Next
        Dim keyType As SqlDbType = Me.ColumnTypes(Array.IndexOf(Me.ColumnNames, Me.KeyColumn))
        ' The Original version matches the row by the key it was loaded with, so a row whose key
        ' was edited still updates the stored record.
        AddParameter(Me._adapter.UpdateCommand, keyType, Me.KeyColumn, DataRowVersion.Original)
        Me._adapter.DeleteCommand = NewCommand("DELETE FROM [" & Me.TableName & "] WHERE ([" & Me.KeyColumn & "] = @p1)")
        ' The DELETE statement has a single parameter, @p1, which is also bound to the original
        ' key.
        AddParameter(Me._adapter.DeleteCommand, keyType, Me.KeyColumn, DataRowVersion.Original)
    End Sub

    Protected Function FillBy(ByVal dataTable As DataTable, ByVal index As Integer, ByVal ParamArray values() As Object) As Integer
        ' The chosen query becomes the adapter's SelectCommand, and values fill its parameters in
        ' order. Parameters without a value keep whatever value was set on them before.
        Me.Adapter.SelectCommand = Me.CommandCollection(index)
        For i As Integer = 0 To values.Length - 1
            Me.Adapter.SelectCommand.Parameters(i).Value = values(i)
        Next
        If Me.ClearBeforeFill Then
            dataTable.Clear()
        End If
        ' The adapter opens a closed connection for the fill and closes it again; it returns the
        ' number of rows added or refreshed.
        Return Me.Adapter.Fill(dataTable)
    End Function

    Public Overridable Function Fill(ByVal dataTable As DataTable) As Integer
        Return FillBy(dataTable, 0)
    End Function

    Public Overridable Function Update(ByVal dataTable As DataTable) As Integer
        ' The adapter sends each Added, Modified and Deleted row through InsertCommand,
        ' UpdateCommand or DeleteCommand and returns the number of rows affected.
        Return Me.Adapter.Update(dataTable)
    End Function

    ''' <summary>
    ''' Runs query index with values for its parameters; returns the count of rows it changed or,
    ''' with Scalar, the first value it read.
    ''' </summary>
    Protected Function Execute(ByVal index As Integer, ByVal scalar As Boolean, ByVal ParamArray values() As Object) As Object
        Dim command As SqlCeCommand = Me.CommandCollection(index)
        For i As Integer = 0 To values.Length - 1
            command.Parameters(i).Value = values(i)
        Next
        ' The state is remembered so the method leaves the connection as it found it: a connection
        ' the caller opened stays open, and one that was closed is closed again.
        Dim previousConnectionState As ConnectionState = command.Connection.State
        ' State is a flag set, so only the Open bit is tested.
        If (command.Connection.State And ConnectionState.Open) <> ConnectionState.Open Then
            command.Connection.Open()
        End If
        Try
            ' The integer from ExecuteNonQuery is returned boxed as Object, the same as the scalar
            ' result.
            Return If(scalar, command.ExecuteScalar(), command.ExecuteNonQuery())
        Finally
            ' This runs on both success and exception, so a failing query does not leave an opened
            ' connection behind.
            If previousConnectionState = ConnectionState.Closed Then
                command.Connection.Close()
            End If
        End Try
    End Function

End Class
