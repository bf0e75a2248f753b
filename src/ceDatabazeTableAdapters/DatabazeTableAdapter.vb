Imports System.Data.SqlServerCe

Namespace ceDatabazeTableAdapters

    ''' <summary>
    ''' Reads and saves the Databaze table by its key Jmeno; a renamed collection is found by its
    ''' former name.
    ''' </summary>
    Public Class DatabazeTableAdapter
        Inherits CeTableAdapter

        Public Sub New()
            MyBase.New("Databaze", "Jmeno", New String() {"Jmeno", "Vec", "SerNum", "DatPoc", "DatKon", "DatOpt", _
                "Dodavatel", "Faktura", "Cena", "Optio2", "Optio3", "Optio1", "Positions", "CenaOpt", "Mena"}, _
                Enumerable.Repeat(SqlDbType.NVarChar, 15).ToArray())
        End Sub

        Protected Overrides Function InitCommandCollection() As SqlCeCommand()
            Return New SqlCeCommand() {NewCommand("SELECT Databaze.* FROM Databaze")}
        End Function

    End Class

End Namespace
