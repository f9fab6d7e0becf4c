' Stand-in for Microsoft Outlook's object model (Microsoft.Office.Interop.Outlook): a mail item
' in the Outbox, whose Send writes the message with its attachments as a .eml file into the
' Outbox folder beside the program (beside this assembly).
Imports System.Net.Mail

Namespace Microsoft.Office.Interop.Outlook
    Public Enum OlDefaultFolders
        olFolderOutbox = 4
        olFolderSentMail = 5
    End Enum

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlImportance
        olImportanceLow = 0
        olImportanceNormal = 1
        olImportanceHigh = 2
    End Enum

    Public Class Application
        Public Function GetNamespace(ByVal sType As String) As [NameSpace]
            Return New [NameSpace]
        End Function
    End Class

    Public Class [NameSpace]
        ' There are no profiles here, so there is nothing to log on to.
        Public Sub Logon(ByVal Profile As Object, ByVal Password As Object, ByVal ShowDialog As Object, ByVal NewSession As Object)
        End Sub

        Public Sub Logoff()
        End Sub

        ''' <summary>
        ''' Every folder asked for, olFolderSentMail included, gives the Outbox folder beside this
        ''' assembly, unlike Outlook, which returns the profile's own folder of that kind.
        ''' </summary>
        Public Function GetDefaultFolder(ByVal eFolder As OlDefaultFolders) As Folder
            Return New Folder With {.Path = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Folder).Assembly.Location), "Outbox")}
        End Function
    End Class

    Public Class Folder
        Public Property Path As String
        Public ReadOnly Property Items As New Items(Me)
    End Class

    Public Class Items
        Private moFolder As Folder

        Friend Sub New(ByVal oFolder As Folder)
            moFolder = oFolder
        End Sub

        Public Function Add(ByVal eType As OlItemType) As MailItem
            Return New MailItem With {.moFolder = moFolder}
        End Function
    End Class

    Public Class Attachments
        Inherits List(Of String)

        ''' <summary>
        ''' Only the file path is kept; Type, Position and DisplayName are ignored here, unlike
        ''' Outlook.
        ''' </summary>
        Public Overloads Sub Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing)
            MyBase.Add(CStr(Source))
        End Sub
    End Class

    Public Class MailItem
        Friend moFolder As Folder
        Public Property [To] As String = ""
        Public Property CC As String = ""
        Public Property BCC As String = ""
        Public Property Subject As String = ""
        Public Property Body As String = ""
        Public Property Importance As OlImportance = OlImportance.olImportanceNormal
        ''' <summary>
        ''' Send ignores this and the two receipt flags below, unlike Outlook, which acts on them.
        ''' </summary>
        Public Property SaveSentMessageFolder As Folder
        Public Property ReadReceiptRequested As Boolean
        Public Property OriginatorDeliveryReportRequested As Boolean
        Public ReadOnly Property Attachments As New Attachments

        ' The sender is the user logged on here.
        Public Sub Send()
            Using oMessage As New MailMessage With {.From = New MailAddress(Environment.UserName & "@" & Environment.MachineName), .Subject = Subject, .Body = Body}
                AddAddresses(oMessage.To, [To])
                AddAddresses(oMessage.CC, CC)
                AddAddresses(oMessage.Bcc, BCC)
                For Each sFile As String In Attachments
                    oMessage.Attachments.Add(New Attachment(sFile))
                Next
                oMessage.Priority = If(Importance = OlImportance.olImportanceHigh, MailPriority.High, If(Importance = OlImportance.olImportanceLow, MailPriority.Low, MailPriority.Normal))
                IO.Directory.CreateDirectory(moFolder.Path)
                Dim oClient As New SmtpClient With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = moFolder.Path}
                oClient.Send(oMessage)
            End Using
        End Sub

        ' Outlook takes addresses separated by ";".
        Private Sub AddAddresses(ByVal oAddresses As MailAddressCollection, ByVal sAddresses As String)
            For Each sAddress As String In sAddresses.Split(";"c)
                If sAddress.Trim <> "" Then oAddresses.Add(sAddress.Trim)
            Next
        End Sub
    End Class
End Namespace
