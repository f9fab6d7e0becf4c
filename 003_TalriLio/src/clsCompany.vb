''' <summary>
''' Serializable company record holding an identifier and a logo address.
''' </summary>
<Serializable()> _
Public Class clsCompany

    Public Property id As String
    Public Property logo As String

End Class
