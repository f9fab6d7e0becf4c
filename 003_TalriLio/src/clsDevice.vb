''' <summary>
''' Serializable description of a machine as three strings (fingerprint, operating system, RAM),
''' sent with each licensing request.
''' </summary>
<Serializable()> _
Public Class clsDevice
    Public Property fingerprint As String
    Public Property operating_system As String
    Public Property ram As String

    Public Sub New(ByVal fingerprint As String, ByVal operating_system As String, ByVal ram As String)

        Me.fingerprint = fingerprint
        Me.operating_system = operating_system
        Me.ram = ram

    End Sub

    ''' <summary>
    ''' Copy constructor; device must not be Nothing or reading its members throws.
    ''' </summary>
    Public Sub New(ByVal device As clsDevice)

        With device

            Me.fingerprint = .fingerprint
            Me.operating_system = .operating_system
            Me.ram = .ram

        End With

    End Sub

End Class
