''' <summary>
''' Typed DataSet of the older zaruky.xml files: their Zaruky table with the columns every such
''' file holds. threadUpdate_DoWork reads the file again on its own and takes whichever of the
''' later columns it also holds.
''' </summary>
Partial Public Class dsZaruky
    Inherits DataSet

    Public Sub New()
        DataSetName = "dsZaruky"
        Tables.Add(New ZarukyDataTable())
    End Sub

    Public ReadOnly Property Zaruky() As ZarukyDataTable
        Get
            Return CType(Tables("Zaruky"), ZarukyDataTable)
        End Get
    End Property

    Public Class ZarukyDataTable
        Inherits TypedTableBase(Of ZarukyRow)

        Public Sub New()
            TableName = "Zaruky"
            Columns.Add("ID", GetType(Integer))
            Columns.Add("Vec", GetType(String))
            Columns.Add("SerNum", GetType(String))
            Columns.Add("DatPoc", GetType(Date))
            Columns.Add("DatKon", GetType(Date))
            Columns.Add("Cena", GetType(Decimal))
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ZarukyRow
            Get
                Return CType(Rows(index), ZarukyRow)
            End Get
        End Property

        Protected Overrides Function GetRowType() As Type
            Return GetType(ZarukyRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ZarukyRow(builder)
        End Function
    End Class

    Public Class ZarukyRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub
    End Class

End Class
