''' <summary>
''' Typed DataSet of the Security table that proCreateSDFDatabase creates: the one row with the
''' creation and edit dates, the schema build, the edit count and the licence code.
''' </summary>
Partial Public Class ceSecurity
    Inherits DataSet

    ''' <summary>
    ''' The DataSet holds only the Security table.
    ''' </summary>
    Public Sub New()
        DataSetName = "ceSecurity"
        Tables.Add(New SecurityDataTable())
    End Sub

    Public ReadOnly Property Security() As SecurityDataTable
        Get
            Return CType(Tables("Security"), SecurityDataTable)
        End Get
    End Property

    Public Class SecurityDataTable
        Inherits TypedTableBase(Of SecurityRow)

        ''' <summary>
        ''' ID is the key and numbers new rows automatically, using the default seed and step.
        ''' Vytvoreno to Verze have no defaults, so a new row holds NULL in them.
        ''' </summary>
        Public Sub New()
            TableName = "Security"
            Dim colID As DataColumn = Columns.Add("ID", GetType(Integer))
            colID.AutoIncrement = True
            Columns.Add("Vytvoreno", GetType(Date))
            Columns.Add("Upraveno", GetType(Date))
            Columns.Add("Build", GetType(Integer))
            Columns.Add("Mods", GetType(Integer))
            Columns.Add("Verze", GetType(Integer))
            ' The key makes Rows.Find by ID possible and rejects duplicate IDs.
            PrimaryKey = New DataColumn() {colID}
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As SecurityRow
            Get
                Return CType(Rows(index), SecurityRow)
            End Get
        End Property

        Protected Overrides Function GetRowType() As Type
            Return GetType(SecurityRow)
        End Function

        ''' <summary>
        ''' Makes the table create SecurityRow objects, which the Item cast depends on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New SecurityRow(builder)
        End Function
    End Class

    Public Class SecurityRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property Vytvoreno() As Date
            Get
                ' The getters convert without a NULL check, so reading a column that is still NULL
                ' throws InvalidCastException.
                Return CType(Me("Vytvoreno"), Date)
            End Get
            Set(ByVal value As Date)
                Me("Vytvoreno") = value
            End Set
        End Property

        Public Property Upraveno() As Date
            Get
                Return CType(Me("Upraveno"), Date)
            End Get
            Set(ByVal value As Date)
                Me("Upraveno") = value
            End Set
        End Property

        Public Property Build() As Integer
            Get
                ' Build, Mods and Verze cast to Integer directly; each must hold a value before it
                ' is read.
                Return CType(Me("Build"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Build") = value
            End Set
        End Property

        Public Property Mods() As Integer
            Get
                Return CType(Me("Mods"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Mods") = value
            End Set
        End Property

        Public Property Verze() As Integer
            Get
                Return CType(Me("Verze"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("Verze") = value
            End Set
        End Property
    End Class

End Class
