''' <summary>
''' Serializable name-and-version pair identifying the requesting software, with a field-by-field
''' copy constructor.
''' </summary>
<Serializable()> _
Public Class clsSoftware
    Public Property name As String
    Public Property version As String

    Public Sub New(ByVal name As String, ByVal version As String)
        Me.name = name
        Me.version = version
    End Sub

    Public Sub New(ByVal software As clsSoftware)
        With software
            Me.name = .name
            Me.version = .version
        End With
    End Sub

End Class
