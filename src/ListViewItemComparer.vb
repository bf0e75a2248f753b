' Orders ListView rows by the text of one column, as an IComparer over ListViewItem objects. The
' constructor fixes the column index, a type tag that picks how the cell text is parsed, and the
' direction. Compare parses both cells the same way and swaps the operands to get descending
' order.
Imports System.Collections
Imports System.Windows.Forms

Class ListViewItemComparer
        Implements IComparer
        Private iCol As Integer
        ''' <summary>
        ''' Only "date", "single", "integer" and "string" select a branch in Compare; any other tag
        ''' leaves the result at 0, so every pair counts as equal.
        ''' </summary>
        Private sType As String
        Private bAscending As Boolean
        Sub New(ByVal Column As Integer, ByVal Type As String, ByVal Descending As Boolean)
            iCol = Column
            ' Stored inverted so the branches test for ascending, and descending is made by
            ' swapping the operands: cells 3 and 5 give -1 ascending and 1 descending.
            bAscending = Not Descending
            sType = Type
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
Implements System.Collections.IComparer.Compare
            Dim returnVal As Integer
            Select Case sType
                Case "date"
                    ' An empty date cell keeps the earliest date, so it ranks before every date.
                    Dim dteX, dteY As Date
                    If CType(x, ListViewItem).SubItems(iCol).Text <> "" Then
                        dteX = CDate(CType(x, ListViewItem).SubItems(iCol).Text)
                    End If
                    If CType(y, ListViewItem).SubItems(iCol).Text <> "" Then
                        dteY = CDate(CType(y, ListViewItem).SubItems(iCol).Text)
                    End If
                    If bAscending Then
                        returnVal = dteX.CompareTo(dteY)
                    Else
                        returnVal = dteY.CompareTo(dteX)
                    End If

                Case "single"
                    ' The cell text goes to a Single through Visual Basic's implicit string
                    ' conversion, which throws on empty or non-numeric text; this branch sets no
                    ' empty-cell default.
                    Dim sngX As Single = CType(x, ListViewItem).SubItems(iCol).Text
                    Dim sngY As Single = CType(y, ListViewItem).SubItems(iCol).Text
                    If bAscending Then
                        returnVal = sngX.CompareTo(sngY)
                    Else
                        returnVal = sngY.CompareTo(sngX)
                    End If

                Case "integer"
                    ' The implicit conversion to Integer rounds decimals to the nearest even
                    ' number, so "2.5" sorts as 2 and "3.5" as 4.
                    Dim intX As Integer = CType(x, ListViewItem).SubItems(iCol).Text
                    Dim intY As Integer = CType(y, ListViewItem).SubItems(iCol).Text
                    If bAscending Then
                        returnVal = intX.CompareTo(intY)
                    Else
                        returnVal = intY.CompareTo(intX)
                    End If

                Case "string"
                    Dim strX As String = CType(x, ListViewItem).SubItems(iCol).Text
                    Dim strY As String = CType(y, ListViewItem).SubItems(iCol).Text
                    If bAscending Then
                        ' String.CompareTo uses the current culture's ordering, so case and
                        ' accented letters follow that culture's rules.
                        returnVal = strX.CompareTo(strY)
                    Else
                        returnVal = strY.CompareTo(strX)
                    End If
            End Select

            Return returnVal
        End Function
End Class
