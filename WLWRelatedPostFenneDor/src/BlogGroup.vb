''' <summary>
''' A named group of blogs of the post source list.
''' </summary>
<Serializable()> _
Public Class BlogGroup
    Inherits List(Of BlogInfo)

    Private nameValue As String = String.Empty

    Public Property Name() As String
        Get
            Return nameValue
        End Get
        Set(ByVal value As String)
            nameValue = value
        End Set
    End Property

End Class
