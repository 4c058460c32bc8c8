''' <summary>
''' Keeps a list of LookUpTableItem entries that starts empty, is appended to by both Add overloads,
''' and is reordered in place by Code or Desc using String.CompareTo, so the sorts expect those
''' fields to be set. Clone builds a new list holding the same item objects, so editing an item
''' changes both tables.
''' </summary>
Public Class LookupTable
    Public Property DataSource As List(Of LookUpTableItem)

    Public Sub New()
        DataSource = New List(Of LookUpTableItem)
    End Sub

    Public Sub Add(ByVal code As String, ByVal desc As String)
        DataSource.Add(New LookUpTableItem(code, desc))
    End Sub
    Public Sub Add(ByVal i As LookUpTableItem)
        DataSource.Add(i)
    End Sub
    Public Sub SortByCode()
        DataSource.Sort(Function(x, y) x.Code.CompareTo(y.Code))
    End Sub
    Public Sub SortByDesc()
        DataSource.Sort(Function(x, y) x.Desc.CompareTo(y.Desc))
    End Sub


    Public Function Clone() As LookupTable
        Dim lut As New LookupTable
        For Each item As LookUpTableItem In DataSource
            lut.Add(item)
        Next
        Return lut
    End Function

End Class
