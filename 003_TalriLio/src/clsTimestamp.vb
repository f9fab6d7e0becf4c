''' <summary>
''' Serializable target for the server's timestamp JSON response.
''' </summary>
<Serializable()> _
Public Class clsTimestamp
    Public Property timestamp As String
End Class
