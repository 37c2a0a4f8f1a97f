''' <summary>
''' Sorts ltvFile rows by the text of one column. Order 0 is ascending and 1 descending. Unless
''' blnNoDir is True, rows stay grouped by their folder (Tag), each folder row ("@" Name) first.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Private intColumn As Integer
    Private intOrder As Integer
    Private blnNoDir As Boolean

    Public Sub New(ByVal Column As Integer, ByVal Order As Integer, ByVal NoDir As Boolean)
        intColumn = Column
        intOrder = Order
        blnNoDir = NoDir
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim LVIX As ListViewItem = CType(x, ListViewItem)
        Dim LVIY As ListViewItem = CType(y, ListViewItem)

        If Not blnNoDir Then
            'フォルダ単位でまとめる（フォルダ行のTagは末尾に区切り文字が付くことがある）
            Compare = String.CompareOrdinal(CStr(LVIX.Tag).TrimEnd("\"c, "/"c), CStr(LVIY.Tag).TrimEnd("\"c, "/"c))
            If Compare <> 0 Then Return Compare
            If LVIX.Name.StartsWith("@") <> LVIY.Name.StartsWith("@") Then
                Return If(LVIX.Name.StartsWith("@"), -1, 1)
            End If
        End If

        Compare = String.Compare(LVIX.SubItems(intColumn).Text, LVIY.SubItems(intColumn).Text)
        If intOrder = 1 Then
            Compare = -Compare
        End If
    End Function
End Class
