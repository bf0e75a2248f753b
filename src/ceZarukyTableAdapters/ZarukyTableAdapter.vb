Imports System.Data.SqlServerCe

Namespace ceZarukyTableAdapters

    ''' <summary>
    ''' Reads and saves the Zaruky table by its key ID. A new row is written with the ID it has in
    ''' memory, which names its attachment files before the save.
    ''' </summary>
    Public Class ZarukyTableAdapter
        Inherits CeTableAdapter

        Public Sub New()
            MyBase.New("Zaruky", "ID", New String() {"ID", "Oznacil", "Vec", "SerNum", "DatPoc", "DatKon", "DatOpt", _
                "Dodavatel", "Faktura", "Cena", "Optio1", "Optio2", "Optio3", "Upraveno", "Smazano", "Databaze", _
                "Prilohy", "PrilohyMod", "CenaOpt"}, New SqlDbType() {SqlDbType.Int, SqlDbType.Bit, SqlDbType.NVarChar, _
                SqlDbType.NVarChar, SqlDbType.DateTime, SqlDbType.DateTime, SqlDbType.DateTime, SqlDbType.NVarChar, _
                SqlDbType.NVarChar, SqlDbType.Money, SqlDbType.NVarChar, SqlDbType.NVarChar, SqlDbType.NVarChar, _
                SqlDbType.DateTime, SqlDbType.Bit, SqlDbType.NVarChar, SqlDbType.NVarChar, SqlDbType.NVarChar, SqlDbType.Money})
        End Sub

        Protected Overrides Function InitCommandCollection() As SqlCeCommand()
            Return New SqlCeCommand() { _
                NewCommand("SELECT Zaruky.* FROM Zaruky"), _
                NewCommand("SELECT Zaruky.* FROM Zaruky WHERE (Databaze = @p1)", SqlDbType.NVarChar), _
                NewCommand("UPDATE Zaruky SET Oznacil = @p1 WHERE (ID = @p2)", SqlDbType.Bit, SqlDbType.Int), _
                NewCommand("UPDATE Zaruky SET Databaze = @p1 WHERE (Databaze = @p2)", SqlDbType.NVarChar, SqlDbType.NVarChar), _
                NewCommand("DELETE FROM Zaruky WHERE (Databaze = @p1)", SqlDbType.NVarChar), _
                NewCommand("UPDATE Zaruky SET Cena = Cena * @p1, CenaOpt = CenaOpt * @p1 WHERE (Databaze = @p2)", _
                    SqlDbType.Money, SqlDbType.NVarChar), _
                NewCommand("SELECT MAX(ID) FROM Zaruky")}
        End Function

        ''' <summary>
        ''' Fills the items of one collection. New rows are numbered above the highest ID of the
        ''' whole table, so that they take the IDs the file has not given.
        ''' </summary>
        Public Function FillByDatabaze(ByVal dataTable As ceZaruky.ZarukyDataTable, ByVal Databaze As String) As Integer
            Dim count As Integer = FillBy(dataTable, 1, Databaze)
            Dim maxID As Object = Execute(6, True)
            dataTable.Columns("ID").AutoIncrementSeed = If(IsDBNull(maxID), 0, CInt(maxID)) + 1
            Return count
        End Function

        Public Function UpdateOznacil(ByVal Oznacil As Boolean, ByVal ID As Integer) As Integer
            Return CInt(Execute(2, False, Oznacil, ID))
        End Function

        ''' <summary>
        ''' Moves the items of collection oldName into newName.
        ''' </summary>
        Public Function UpdateDatabaze(ByVal newName As String, ByVal oldName As String) As Integer
            Return CInt(Execute(3, False, newName, oldName))
        End Function

        Public Function DeleteByDatabaze(ByVal Databaze As String) As Integer
            Return CInt(Execute(4, False, Databaze))
        End Function

        ''' <summary>
        ''' Multiplies both prices of every item of the collection by factor.
        ''' </summary>
        Public Function UpdateMena(ByVal factor As Decimal, ByVal Databaze As String) As Integer
            Return CInt(Execute(5, False, factor, Databaze))
        End Function

    End Class

End Namespace
