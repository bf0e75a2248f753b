''' <summary>
''' Typed DataSet of the Databaze table: one row a collection, keyed by Jmeno, with the captions
''' of its columns, its column layout (Positions) and its currency. The defaults are those of the
''' table that proCreateSDFDatabase creates.
''' </summary>
Partial Public Class ceDatabaze
    Inherits DataSet

    ''' <summary>
    ''' The DataSet holds only the Databaze table; filling it is left to DatabazeTableAdapter.
    ''' </summary>
    Public Sub New()
        DataSetName = "ceDatabaze"
        Tables.Add(New DatabazeDataTable())
    End Sub

    Public ReadOnly Property Databaze() As DatabazeDataTable
        Get
            Return CType(Tables("Databaze"), DatabazeDataTable)
        End Get
    End Property

    Public Class DatabazeDataTable
        Inherits TypedTableBase(Of DatabazeRow)

        ''' <summary>
        ''' Column order matters: AddDatabazeRow fills ItemArray by position, and
        ''' DatabazeTableAdapter lists the columns in the same order, with Optio2 and Optio3 before
        ''' Optio1. A new row starts with each column's default caption.
        ''' </summary>
        Public Sub New()
            TableName = "Databaze"
            ' Jmeno has no default; as the primary key below it must be unique and non-null in
            ' every row.
            Columns.Add("Jmeno", GetType(String))
            Columns.Add("Vec", GetType(String)).DefaultValue = "Položka"
            Columns.Add("SerNum", GetType(String)).DefaultValue = "Sériové číslo"
            Columns.Add("DatPoc", GetType(String)).DefaultValue = "Koupeno dne"
            Columns.Add("DatKon", GetType(String)).DefaultValue = "Záruka končí"
            Columns.Add("DatOpt", GetType(String)).DefaultValue = "Prodáno dne"
            Columns.Add("Dodavatel", GetType(String)).DefaultValue = "Dodavatel"
            Columns.Add("Faktura", GetType(String)).DefaultValue = "Doklad pořízení"
            Columns.Add("Cena", GetType(String)).DefaultValue = "Cena nákupní"
            Columns.Add("Optio2", GetType(String)).DefaultValue = "2.volitelné"
            Columns.Add("Optio3", GetType(String)).DefaultValue = "3.volitelné"
            Columns.Add("Optio1", GetType(String)).DefaultValue = "1.volitelné"
            ' Positions has no default, so a new row holds NULL here until a layout is stored;
            ' IsPositionsNull tests for it.
            Columns.Add("Positions", GetType(String))
            Columns.Add("CenaOpt", GetType(String)).DefaultValue = "Prodejní cena"
            Columns.Add("Mena", GetType(String)).DefaultValue = "Kč"
            ' The key lets FindByJmeno use Rows.Find, and adding a second row with the same Jmeno
            ' throws a ConstraintException.
            PrimaryKey = New DataColumn() {Columns("Jmeno")}
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As DatabazeRow
            Get
                ' Rows holds DatabazeRow objects because of NewRowFromBuilder, so the cast
                ' succeeds.
                Return CType(Rows(index), DatabazeRow)
            End Get
        End Property

        Public Function NewDatabazeRow() As DatabazeRow
            ' The new row is not yet in the table, but it already carries the default captions.
            Return CType(NewRow(), DatabazeRow)
        End Function

        Public Sub AddDatabazeRow(ByVal row As DatabazeRow)
            Rows.Add(row)
        End Sub

        Public Function AddDatabazeRow(ByVal Jmeno As String, ByVal Vec As String, ByVal SerNum As String, ByVal DatPoc As String, ByVal DatKon As String, ByVal DatOpt As String, ByVal Dodavatel As String, ByVal Faktura As String, ByVal Cena As String, ByVal Optio2 As String, ByVal Optio3 As String, ByVal Optio1 As String, ByVal Positions As String, ByVal CenaOpt As String, ByVal Mena As String) As DatabazeRow
            Dim row As DatabazeRow = NewDatabazeRow()
            ' Values are taken by position, so the argument order must follow the column order in
            ' the constructor; Positions is the thirteenth.
            row.ItemArray = New Object() {Jmeno, Vec, SerNum, DatPoc, DatKon, DatOpt, Dodavatel, Faktura, Cena, Optio2, Optio3, Optio1, Positions, CenaOpt, Mena}
            Rows.Add(row)
            Return row
        End Function

        Public Function FindByJmeno(ByVal Jmeno As String) As DatabazeRow
            ' Returns Nothing when no row has this key.
            Return CType(Rows.Find(Jmeno), DatabazeRow)
        End Function

        ''' <summary>
        ''' Together with NewRowFromBuilder, this makes the table create DatabazeRow objects, which
        ''' the casts in this class depend on.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(DatabazeRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New DatabazeRow(builder)
        End Function
    End Class

    Public Class DatabazeRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' A text the file holds as NULL reads as "".
        ''' </summary>
        Private Function Text(ByVal column As String) As String
            ' Non-NULL values are converted with CStr.
            Return If(IsNull(column), "", CStr(Me(column)))
        End Function

        Public Property Jmeno() As String
            Get
                Return Text("Jmeno")
            End Get
            Set(ByVal value As String)
                Me("Jmeno") = value
            End Set
        End Property

        Public Property Vec() As String
            Get
                Return Text("Vec")
            End Get
            Set(ByVal value As String)
                Me("Vec") = value
            End Set
        End Property

        Public Property SerNum() As String
            Get
                Return Text("SerNum")
            End Get
            Set(ByVal value As String)
                Me("SerNum") = value
            End Set
        End Property

        Public Property DatPoc() As String
            Get
                Return Text("DatPoc")
            End Get
            Set(ByVal value As String)
                Me("DatPoc") = value
            End Set
        End Property

        Public Property DatKon() As String
            Get
                Return Text("DatKon")
            End Get
            Set(ByVal value As String)
                Me("DatKon") = value
            End Set
        End Property

        Public Property DatOpt() As String
            Get
                Return Text("DatOpt")
            End Get
            Set(ByVal value As String)
                Me("DatOpt") = value
            End Set
        End Property

        Public Property Dodavatel() As String
            Get
                Return Text("Dodavatel")
            End Get
            Set(ByVal value As String)
                Me("Dodavatel") = value
            End Set
        End Property

        Public Property Faktura() As String
            Get
                Return Text("Faktura")
            End Get
            Set(ByVal value As String)
                Me("Faktura") = value
            End Set
        End Property

        Public Property Cena() As String
            Get
                Return Text("Cena")
            End Get
            Set(ByVal value As String)
                Me("Cena") = value
            End Set
        End Property

        Public Property Optio2() As String
            Get
                Return Text("Optio2")
            End Get
            Set(ByVal value As String)
                Me("Optio2") = value
            End Set
        End Property

        Public Property Optio3() As String
            Get
                Return Text("Optio3")
            End Get
            Set(ByVal value As String)
                Me("Optio3") = value
            End Set
        End Property

        Public Property Optio1() As String
            Get
                Return Text("Optio1")
            End Get
            Set(ByVal value As String)
                Me("Optio1") = value
            End Set
        End Property

        Public Property Positions() As String
            Get
                ' Unlike the other text columns, NULL reads as Nothing here, so callers can tell a
                ' missing layout from an empty text.
                Return If(IsNull("Positions"), Nothing, CStr(Me("Positions")))
            End Get
            Set(ByVal value As String)
                Me("Positions") = value
            End Set
        End Property

        Public Property CenaOpt() As String
            Get
                Return Text("CenaOpt")
            End Get
            Set(ByVal value As String)
                Me("CenaOpt") = value
            End Set
        End Property

        Public Property Mena() As String
            Get
                Return Text("Mena")
            End Get
            Set(ByVal value As String)
                Me("Mena") = value
            End Set
        End Property

        Public Function IsPositionsNull() As Boolean
            Return IsNull("Positions")
        End Function
    End Class

End Class
