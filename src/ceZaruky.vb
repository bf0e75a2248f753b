''' <summary>
''' Typed DataSet of the Zaruky table: the items. ID numbers new rows one above the highest ID
''' loaded, as the file numbers them; CenaOpt is 0 until a sale price is given.
''' </summary>
Partial Public Class ceZaruky
    Inherits DataSet

    ''' <summary>
    ''' The DataSet holds only the Zaruky table.
    ''' </summary>
    Public Sub New()
        DataSetName = "ceZaruky"
        Tables.Add(New ZarukyDataTable())
    End Sub

    Public ReadOnly Property Zaruky() As ZarukyDataTable
        Get
            Return CType(Tables("Zaruky"), ZarukyDataTable)
        End Get
    End Property

    Public Class ZarukyDataTable
        Inherits TypedTableBase(Of ZarukyRow)

        ''' <summary>
        ''' Columns are looked up by name throughout this file, so their order matters only for
        ''' positional access.
        ''' </summary>
        Public Sub New()
            TableName = "Zaruky"
            Dim colID As DataColumn = Columns.Add("ID", GetType(Integer))
            ' IDs are generated from seed 1 with step 1, so the first new row in an empty table
            ' gets ID 1.
            colID.AutoIncrement = True
            colID.AutoIncrementSeed = 1
            ' Oznacil and Smazano default to False, so their Boolean getters can read a new row
            ' safely.
            Columns.Add("Oznacil", GetType(Boolean)).DefaultValue = False
            Columns.Add("Vec", GetType(String))
            Columns.Add("SerNum", GetType(String))
            ' DatPoc, DatKon, DatOpt, Upraveno and Cena have no default; a new row holds NULL in
            ' them until they are set.
            Columns.Add("DatPoc", GetType(Date))
            Columns.Add("DatKon", GetType(Date))
            Columns.Add("DatOpt", GetType(Date))
            Columns.Add("Dodavatel", GetType(String))
            Columns.Add("Faktura", GetType(String))
            Columns.Add("Cena", GetType(Decimal))
            Columns.Add("Optio1", GetType(String))
            Columns.Add("Optio2", GetType(String))
            Columns.Add("Optio3", GetType(String))
            Columns.Add("Upraveno", GetType(Date))
            Columns.Add("Smazano", GetType(Boolean)).DefaultValue = False
            Columns.Add("Databaze", GetType(String))
            Columns.Add("Prilohy", GetType(String))
            Columns.Add("PrilohyMod", GetType(String))
            ' The default of 0 keeps the CenaOpt getter valid for rows created without a sale
            ' price.
            Columns.Add("CenaOpt", GetType(Decimal)).DefaultValue = 0D
            ' The key makes FindByID possible and rejects a second row with the same ID.
            PrimaryKey = New DataColumn() {colID}
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ZarukyRow
            Get
                Return CType(Rows(index), ZarukyRow)
            End Get
        End Property

        Public Function NewZarukyRow() As ZarukyRow
            Return CType(NewRow(), ZarukyRow)
        End Function

        Public Sub AddZarukyRow(ByVal row As ZarukyRow)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Values are assigned by property name, so the parameter order, which differs from the
        ''' column order, does not need to match it. ID is left to auto-increment. Because DatOpt is
        ''' always assigned, this overload cannot leave it NULL; SetDatOptNull clears it afterwards.
        ''' </summary>
        Public Function AddZarukyRow(ByVal Vec As String, ByVal SerNum As String, ByVal DatPoc As Date, ByVal DatKon As Date, ByVal Cena As Decimal, ByVal Optio1 As String, ByVal Optio2 As String, ByVal Optio3 As String, ByVal Dodavatel As String, ByVal Faktura As String, ByVal Upraveno As Date, ByVal Smazano As Boolean, ByVal Databaze As String, ByVal DatOpt As Date, ByVal Oznacil As Boolean, ByVal Prilohy As String, ByVal PrilohyMod As String, ByVal CenaOpt As Decimal) As ZarukyRow
            Dim row As ZarukyRow = NewZarukyRow()
            row.Vec = Vec
            row.SerNum = SerNum
            row.DatPoc = DatPoc
            row.DatKon = DatKon
            row.Cena = Cena
            row.Optio1 = Optio1
            row.Optio2 = Optio2
            row.Optio3 = Optio3
            row.Dodavatel = Dodavatel
            row.Faktura = Faktura
            row.Upraveno = Upraveno
            row.Smazano = Smazano
            row.Databaze = Databaze
            row.DatOpt = DatOpt
            row.Oznacil = Oznacil
            row.Prilohy = Prilohy
            row.PrilohyMod = PrilohyMod
            row.CenaOpt = CenaOpt
            ' Adding the row checks the key constraint and can throw if the ID collides.
            Rows.Add(row)
            Return row
        End Function

        Public Function FindByID(ByVal ID As Integer) As ZarukyRow
            ' Returns Nothing when no row has this ID.
            Return CType(Rows.Find(ID), ZarukyRow)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(ZarukyRow)
        End Function

        ''' <summary>
        ''' Makes the table create ZarukyRow objects, which the casts in this file depend on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New ZarukyRow(builder)
        End Function
    End Class

    Public Class ZarukyRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' A text the file holds as NULL reads as "".
        ''' </summary>
        Private Function Text(ByVal column As String) As String
            ' NULL reads as "", so the Is...Null functions below are the only way to detect NULL
            ' in a text column.
            Return If(IsNull(column), "", CStr(Me(column)))
        End Function

        Public Property ID() As Integer
            Get
                ' ID comes from auto-increment once the row exists, so it is never NULL for rows
                ' made by NewZarukyRow.
                Return CType(Me("ID"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ID") = value
            End Set
        End Property

        Public Property Oznacil() As Boolean
            Get
                Return CType(Me("Oznacil"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Oznacil") = value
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

        Public Property DatPoc() As Date
            Get
                ' The date getters cast without a NULL check, so reading a NULL date throws
                ' InvalidCastException.
                Return CType(Me("DatPoc"), Date)
            End Get
            Set(ByVal value As Date)
                Me("DatPoc") = value
            End Set
        End Property

        Public Property DatKon() As Date
            Get
                Return CType(Me("DatKon"), Date)
            End Get
            Set(ByVal value As Date)
                Me("DatKon") = value
            End Set
        End Property

        Public Property DatOpt() As Date
            Get
                ' DatOpt can be NULL after SetDatOptNull; check IsDatOptNull before reading it.
                Return CType(Me("DatOpt"), Date)
            End Get
            Set(ByVal value As Date)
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

        Public Property Cena() As Decimal
            Get
                ' Cena has no default and no NULL test, so it must be set before it is read.
                Return CType(Me("Cena"), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me("Cena") = value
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

        Public Property Upraveno() As Date
            Get
                Return CType(Me("Upraveno"), Date)
            End Get
            Set(ByVal value As Date)
                Me("Upraveno") = value
            End Set
        End Property

        Public Property Smazano() As Boolean
            Get
                ' Smazano defaults to False, so a new row reads False until it is set.
                Return CType(Me("Smazano"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Smazano") = value
            End Set
        End Property

        Public Property Databaze() As String
            Get
                Return Text("Databaze")
            End Get
            Set(ByVal value As String)
                Me("Databaze") = value
            End Set
        End Property

        Public Property Prilohy() As String
            Get
                Return Text("Prilohy")
            End Get
            Set(ByVal value As String)
                Me("Prilohy") = value
            End Set
        End Property

        Public Property PrilohyMod() As String
            Get
                Return Text("PrilohyMod")
            End Get
            Set(ByVal value As String)
                Me("PrilohyMod") = value
            End Set
        End Property

        Public Property CenaOpt() As Decimal
            Get
                Return CType(Me("CenaOpt"), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me("CenaOpt") = value
            End Set
        End Property

        ''' <summary>
        ''' Tests the stored value directly, because the SerNum getter turns NULL into "".
        ''' </summary>
        Public Function IsSerNumNull() As Boolean
            Return IsNull("SerNum")
        End Function

        ''' <summary>
        ''' True after SetDatOptNull, and for any row whose DatOpt was never set.
        ''' </summary>
        Public Function IsDatOptNull() As Boolean
            Return IsNull("DatOpt")
        End Function

        Public Function IsDodavatelNull() As Boolean
            Return IsNull("Dodavatel")
        End Function

        Public Function IsFakturaNull() As Boolean
            Return IsNull("Faktura")
        End Function

        Public Function IsOptio2Null() As Boolean
            Return IsNull("Optio2")
        End Function

        Public Function IsOptio3Null() As Boolean
            Return IsNull("Optio3")
        End Function

        ''' <summary>
        ''' The Prilohy and PrilohyMod getters return "" for NULL, so these tests tell NULL apart
        ''' from an empty text.
        ''' </summary>
        Public Function IsPrilohyNull() As Boolean
            Return IsNull("Prilohy")
        End Function

        Public Function IsPrilohyModNull() As Boolean
            Return IsNull("PrilohyMod")
        End Function

        Public Sub SetDatOptNull()
            ' Writing DBNull stores NULL, and the DatOpt getter throws until a date is set again.
            Me("DatOpt") = Convert.DBNull
        End Sub
    End Class

End Class
