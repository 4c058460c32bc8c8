''' <summary>
''' Holds one code string and up to six description strings, filled by position: one string sets
''' Desc, two set Code and Desc, three also set Desc2, and an integer becomes Code through CStr, so
''' 42 gives "42". NewUnlinkedFxDep is an ordinary method, not a constructor, so it overwrites all
''' seven fields on an existing instance. Fields that are not given stay Nothing.
''' </summary>
Public Class LookUpTableItem

    Public Property Code As String
    Public Property Desc As String
    Public Property Desc2 As String
    Public Property Desc3 As String
    Public Property Desc4 As String
    Public Property Desc5 As String
    Public Property Desc6 As String
    Public Sub New()
    End Sub

    Public Sub New(ByVal d As String)
        Desc = d
    End Sub

    Public Sub New(ByVal c As String, ByVal d As String)
        Code = c
        Desc = d
    End Sub

    Public Sub New(ByVal c As String, ByVal d As String, ByVal e As String)
        Code = c
        Desc = d
        Desc2 = e
    End Sub

    Public Sub NewUnlinkedFxDep(ByVal c As String, ByVal d As String, ByVal e As String, ByVal f As String, ByVal g As String, ByVal h As String, ByVal i As String)
        Code = c
        Desc = d
        Desc2 = e
        Desc3 = f
        Desc4 = g
        Desc5 = h
        Desc6 = i
    End Sub
    Public Sub New(ByVal id As Integer)
        Code = CStr(id)
    End Sub
End Class
