''' <summary>
''' Facts about this program that other parts need, read from its assembly.
''' </summary>
Public Class AppInfo
    Public ReadOnly Property Title() As String
        Get
            Return My.Application.Info.Title
        End Get
    End Property
End Class
