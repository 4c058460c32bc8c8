''' <summary>
''' Holds the lines of one GL transaction in a DataTable whose columns come from GLTranLines_dt.
''' </summary>
Public Class GLTransaction
    Private _GLLines As DataTable

    Property GLLines() As DataTable
        Get
            Return _GLLines
        End Get
        Set(ByVal Value As DataTable)
            _GLLines = Value
        End Set
    End Property


    Public Sub New()

        GLLines = GLTranLines_dt()


    End Sub

End Class
