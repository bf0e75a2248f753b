''' <summary>
''' Typed DataSet of the program's settings, one row kept in ZarukySet.xml. A new row carries the
''' defaults that frmSynch_Load writes into an unfilled row, "U konce" over two months and a window
''' wide enough for every tool bar button. LocalPath stays NULL until the Synchro dialog is applied.
''' </summary>
Partial Public Class dsSetting
    Inherits DataSet

    ''' <summary>
    ''' The table is built here in code rather than read from a schema. Its names (dataset, table
    ''' and columns) are the element names the DataSet uses when it writes or reads XML.
    ''' </summary>
    Public Sub New()
        DataSetName = "dsSetting"
        Tables.Add(New SettingDataTable())
    End Sub

    Public ReadOnly Property Setting() As SettingDataTable
        Get
            ' The lookup is by name, so it depends on the TableName set in SettingDataTable's
            ' constructor. If the two differ, the lookup finds no table and this property gives
            ' Nothing.
            Return CType(Tables("Setting"), SettingDataTable)
        End Get
    End Property

    Public Class SettingDataTable
        Inherits TypedTableBase(Of SettingRow)

        Public Sub New()
            TableName = "Setting"
            ' A DefaultValue is used only when a row is created through NewRow or NewSettingRow.
            ' It is not a stored value, so changing a default does not alter rows that already
            ' hold a value.
            Columns.Add("FormWidth", GetType(Integer)).DefaultValue = 940
            Columns.Add("FormHeight", GetType(Integer)).DefaultValue = 405
            Columns.Add("DoKonce", GetType(Integer)).DefaultValue = 2
            Columns.Add("UseLocal", GetType(Boolean)).DefaultValue = False
            ' LocalPath, FTPserver, Username, Password, ConnString and Heslo have no default. A
            ' new row holds DBNull in them until it is assigned, and their getters turn that into
            ' "".
            Columns.Add("LocalPath", GetType(String))
            Columns.Add("BackupAttach", GetType(Boolean)).DefaultValue = False
            Columns.Add("UseNetwork", GetType(Boolean)).DefaultValue = False
            Columns.Add("FTPserver", GetType(String))
            Columns.Add("Username", GetType(String))
            Columns.Add("Password", GetType(String))
            Columns.Add("ConnType", GetType(Integer)).DefaultValue = 1
            Columns.Add("ConnPort", GetType(Integer)).DefaultValue = 21
            Columns.Add("ConnString", GetType(String))
            Columns.Add("SynchSerNum", GetType(Boolean)).DefaultValue = True
            Columns.Add("SynchVec", GetType(Boolean)).DefaultValue = False
            Columns.Add("Heslo", GetType(String))
            Columns.Add("Nenulovat", GetType(Boolean)).DefaultValue = False
            Columns.Add("LongerColumns", GetType(Boolean)).DefaultValue = False
        End Sub

        ''' <summary>
        ''' Rows(index) throws IndexOutOfRangeException when the table has fewer rows than index +
        ''' 1. Setting(0) therefore fails until a row has been added or loaded.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As SettingRow
            Get
                Return CType(Rows(index), SettingRow)
            End Get
        End Property

        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder, so this cast always succeeds. The row is detached
        ''' and carries the column defaults, and it joins the table only through AddSettingRow.
        ''' </summary>
        Public Function NewSettingRow() As SettingRow
            Return CType(NewRow(), SettingRow)
        End Function

        Public Sub AddSettingRow(ByVal row As SettingRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' GetRowType and NewRowFromBuilder must both name SettingRow. Every row the table creates
        ''' is then a SettingRow, which the casts in Item and NewSettingRow rely on.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(SettingRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New SettingRow(builder)
        End Function
    End Class

    Public Class SettingRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' A text the file holds as NULL reads as "".
        ''' </summary>
        Private Function Text(ByVal column As String) As String
            ' The IsNull test is needed because CStr of DBNull throws InvalidCastException. For
            ' example, an unset LocalPath reads as "" rather than failing.
            Return If(IsNull(column), "", CStr(Me(column)))
        End Function

        Public Property FormWidth() As Integer
            Get
                ' The number and Boolean getters cast directly. Unlike the text getters, they
                ' throw InvalidCastException if the column holds DBNull. Rows made by NewRow avoid
                ' this through the column defaults.
                Return CType(Me("FormWidth"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("FormWidth") = value
            End Set
        End Property

        Public Property FormHeight() As Integer
            Get
                Return CType(Me("FormHeight"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("FormHeight") = value
            End Set
        End Property

        Public Property DoKonce() As Integer
            Get
                Return CType(Me("DoKonce"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("DoKonce") = value
            End Set
        End Property

        Public Property UseLocal() As Boolean
            Get
                Return CType(Me("UseLocal"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseLocal") = value
            End Set
        End Property

        Public Property LocalPath() As String
            Get
                ' Because the getter returns "" for DBNull, it cannot tell an unset path from an
                ' empty one. IsLocalPathNull makes that distinction.
                Return Text("LocalPath")
            End Get
            Set(ByVal value As String)
                Me("LocalPath") = value
            End Set
        End Property

        Public Property BackupAttach() As Boolean
            Get
                Return CType(Me("BackupAttach"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("BackupAttach") = value
            End Set
        End Property

        Public Property UseNetwork() As Boolean
            Get
                Return CType(Me("UseNetwork"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UseNetwork") = value
            End Set
        End Property

        Public Property FTPserver() As String
            Get
                Return Text("FTPserver")
            End Get
            Set(ByVal value As String)
                Me("FTPserver") = value
            End Set
        End Property

        Public Property Username() As String
            Get
                Return Text("Username")
            End Get
            Set(ByVal value As String)
                Me("Username") = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return Text("Password")
            End Get
            Set(ByVal value As String)
                Me("Password") = value
            End Set
        End Property

        Public Property ConnType() As Integer
            Get
                Return CType(Me("ConnType"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ConnType") = value
            End Set
        End Property

        Public Property ConnPort() As Integer
            Get
                Return CType(Me("ConnPort"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ConnPort") = value
            End Set
        End Property

        Public Property ConnString() As String
            Get
                Return Text("ConnString")
            End Get
            Set(ByVal value As String)
                Me("ConnString") = value
            End Set
        End Property

        Public Property SynchSerNum() As Boolean
            Get
                Return CType(Me("SynchSerNum"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SynchSerNum") = value
            End Set
        End Property

        Public Property SynchVec() As Boolean
            Get
                Return CType(Me("SynchVec"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("SynchVec") = value
            End Set
        End Property

        Public Property Heslo() As String
            Get
                Return Text("Heslo")
            End Get
            Set(ByVal value As String)
                Me("Heslo") = value
            End Set
        End Property

        Public Property Nenulovat() As Boolean
            Get
                Return CType(Me("Nenulovat"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Nenulovat") = value
            End Set
        End Property

        Public Property LongerColumns() As Boolean
            Get
                Return CType(Me("LongerColumns"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("LongerColumns") = value
            End Set
        End Property

        ''' <summary>
        ''' This is true only while the row holds DBNull. LocalPath reads "" in that case too, so
        ''' this check is the only way to tell that it was never set.
        ''' </summary>
        Public Function IsLocalPathNull() As Boolean
            Return IsNull("LocalPath")
        End Function

        ''' <summary>
        ''' A new row gets False here from the column default. This check is therefore true only
        ''' when DBNull reached the column some other way.
        ''' </summary>
        Public Function IsBackupAttachNull() As Boolean
            Return IsNull("BackupAttach")
        End Function

        Public Function IsFTPserverNull() As Boolean
            Return IsNull("FTPserver")
        End Function

        Public Function IsUsernameNull() As Boolean
            Return IsNull("Username")
        End Function

        Public Function IsPasswordNull() As Boolean
            Return IsNull("Password")
        End Function

        Public Function IsConnStringNull() As Boolean
            Return IsNull("ConnString")
        End Function

        Public Function IsHesloNull() As Boolean
            Return IsNull("Heslo")
        End Function

        ''' <summary>
        ''' After this call, Heslo reads "" and IsHesloNull returns True. Heslo is the only column
        ''' with a setter of this kind.
        ''' </summary>
        Public Sub SetHesloNull()
            Me("Heslo") = Convert.DBNull
        End Sub
    End Class

End Class
