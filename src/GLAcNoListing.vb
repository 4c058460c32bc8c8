' Holds chart-of-accounts rows as GLAcNoListItem objects in a list and offers in-place sorting,
' number formatting, filtering and copying of that list. Add, Filter and Clone put the same
' objects into the target list, so an item changed through one listing is changed in every listing
' that holds it.
Imports System.ComponentModel.DataAnnotations

Public Class GLAcNoListItem
    Property GLAcNo As String
    <StringLength(45)>
    Property GLName As String

    <StringLength(20)>
    Property GLSubName As String
    Property GLAcName As String

    Property Sumry As Boolean
    <StringLength(6)>
    Property SumryCode As String
    <StringLength(1)>
    Property GLType As String
    <StringLength(1)>
    Property GLSubType As String

    Property Active As Boolean
    Property IsBankAc As Boolean
    Property GLUserLevel As Integer

    Public Sub New()

    End Sub

    Public Sub New(GLAcNo As String, GLName As String, GLSubName As String, Sumry As Boolean, SumryCode As String, GLType As String, GLSubType As String, Active As Boolean, IsBankAc As Boolean, GLUserLevel As Integer)

        Me.GLAcNo = GLAcNo
        Me.GLName = GLName
        Me.GLSubName = GLSubName
        Me.Sumry = Sumry
        Me.SumryCode = SumryCode
        Me.GLType = GLType
        Me.GLSubType = GLSubType
        Me.Active = Active
        Me.IsBankAc = IsBankAc
        Me.GLUserLevel = GLUserLevel

        ' This constructor builds GLAcName from GLName and GLSubName joined by a space, e.g.
        ' 'Sales' and 'Local' give 'Sales Local'; an empty GLSubName leaves a trailing space.
        Me.GLAcName = Me.GLName & " " & Me.GLSubName


    End Sub

End Class

Public Class GLAcNoListing

    Enum Fieldname
        GLAcNo
        GLName
        GLSubName
        GLAcName
        GLType
        GLSubType
        Active
        IsBankAc
        GLUserLevel
    End Enum

    Property DataSource() As List(Of GLAcNoListItem)

    Public Sub New()

        DataSource = New List(Of GLAcNoListItem) ' DataSource returns a list of "GL_Item" objects

    End Sub

    Public Sub Add(GLAcNo As String, GLName As String, GLSubName As String, Sumry As Boolean, SumryCode As String, GLType As String, GLSubType As String, Active As Boolean, IsBankAc As Boolean, GLUserLevel As Integer)

        DataSource.Add(New GLAcNoListItem(GLAcNo:=GLAcNo, GLName:=GLName, GLSubName:=GLSubName, Sumry:=Sumry, SumryCode:=SumryCode, GLType:=GLType, GLSubType:=GLSubType, Active:=Active, IsBankAc:=IsBankAc, GLUserLevel:=GLUserLevel))

    End Sub

    Public Sub Add(i As GLAcNoListItem)

        DataSource.Add(i)

    End Sub

    Public Sub SortByGLAcNo()

        DataSource.Sort(Function(x, y) x.GLAcNo.CompareTo(y.GLAcNo))

    End Sub

    Public Sub SortByGLName()

        ' Orders by GLName and GLSubName joined with a hyphen, using culture-aware
        ' String.CompareTo; List.Sort is not stable, so equal keys may change places.
        DataSource.Sort(Function(x, y) (x.GLName & "-" & x.GLSubName).CompareTo((y.GLName & "-" & y.GLSubName)))

    End Sub

    Public Sub FormatGLAcNo()

        ' Needs a GLAcNo of at least eight characters, or Substring throws; items are changed in
        ' place, so this is one pass per item set: a second pass turns '123456-78' into
        ' '123456--7'.
        For Each i As GLAcNoListItem In Me.DataSource
            i.GLAcNo = String.Format("{0}-{1}", i.GLAcNo.Substring(0, 6), i.GLAcNo.Substring(6, 2))
        Next

    End Sub

    ''' <summary>
    ''' Keeps items meeting every condition; FilterOn and FilterValue are parallel arrays, and only
    ''' GLType, GLSubType, Active, IsBankAc and GLUserLevel are tested, so other field names match
    ''' every item. An empty FilterOn returns all items.
    ''' </summary>
    Public Function Filter(FilterOn() As Fieldname, FilterValue() As Object) As GLAcNoListing

        Dim ret As New GLAcNoListing
        Dim All_conditions_true As Boolean

        For Each GL_item As GLAcNoListItem In DataSource

            All_conditions_true = True

            For Each field In FilterOn

                ' IndexOf gives the field's first position, so a field listed twice is compared
                ' with its first value both times.
                Dim index As Integer = Array.IndexOf(FilterOn, field)

                Select Case field
                    Case Fieldname.GLType
                        All_conditions_true = All_conditions_true And (GL_item.GLType = FilterValue(index))

                    Case Fieldname.GLSubType
                        All_conditions_true = All_conditions_true And (GL_item.GLSubType = FilterValue(index))

                    Case Fieldname.Active
                        All_conditions_true = All_conditions_true And (GL_item.Active = FilterValue(index))

                    Case Fieldname.IsBankAc
                        All_conditions_true = All_conditions_true And (GL_item.IsBankAc = FilterValue(index))

                    Case Fieldname.GLUserLevel
                        All_conditions_true = All_conditions_true And (GL_item.GLUserLevel = FilterValue(index))

                End Select


            Next

            If All_conditions_true Then

                ret.Add(GL_item)

            End If
        Next

        Return ret

    End Function

    ''' <summary>
    ''' Shallow copy: a new list holding the same item objects, so sorting the copy leaves the
    ''' source order alone, but edits to items show in both.
    ''' </summary>
    Function Clone() As GLAcNoListing

        Dim l As New GLAcNoListing

        For Each i As GLAcNoListItem In Me.DataSource

            l.Add(i)

        Next

        Return l

    End Function

End Class
