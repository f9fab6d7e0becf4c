' Builds and sends one Outlook mail through COM interop. The setters collect recipients,
' attachments, subject, body, receipts and importance in fields. The first address or attachment
' assignment also logs on to a MAPI session and creates the mail item in the Outbox. SendMail then
' copies the collected values onto that item, sends it and raises DisplayProgress, and it logs off
' in its Finally block, so the next address or attachment assignment starts a new session and a
' new item. Failures go to HandleException, and a text from GetLangString is kept in ErrorMessage.
Imports Microsoft.Office.Interop
Imports System.Collections.ObjectModel
Imports System.Reflection
Public Class cSendMail
    Public Enum Priority
        Normal = 0
        Low = 1
        High = 2
    End Enum
    Private moException As PriroZo.cException
    Private moGlobalGen As PriroZo.cGlobalGen

    ''' <summary>
    ''' The four collections only gather values; nothing reaches the mail item until SendMail runs
    ''' the matching Add methods.
    ''' </summary>
    Private mColBCcAddress As Collection(Of String)
    Private mColToAddress As Collection(Of String)
    Private mColCcAddress As Collection(Of String)
    Private mColAttachment As Collection(Of String)
    Private mbDeliveryReceipt As Boolean
    Private mbReadReceipt As Boolean
    Private muImportance As Priority
    Private msSubject As String
    Private msMessage As String
    Private msErrorMessage As String
    ''' <summary>
    ''' Created once per instance in InitCommonObjects and kept for every send made by this object.
    ''' </summary>
    Private moOutlookApp As Outlook.Application
    Private moNameSpace As Outlook.NameSpace
    Private moFolder As Outlook.Folder
    Private moNewMail As Outlook.MailItem
    Const msConst_Semicolon As String = ";"


    ''' <summary>
    ''' Each assignment adds one more address instead of replacing the previous ones, so callers
    ''' assign once per recipient.
    ''' </summary>
    Public WriteOnly Property ToAddresses() As String
        Set(ByVal Value As String)
            Try
                SetDefaultSettings()
                mColToAddress.Add(Value)
            Catch ex As ExecutionEngineException
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    Public WriteOnly Property CcAddresses() As String
        Set(ByVal Value As String)
            SetDefaultSettings()
            mColCcAddress.Add(Value)
        End Set

    End Property

    Public WriteOnly Property BCcAddresses() As String
        Set(ByVal Value As String)
            SetDefaultSettings()
            mColBCcAddress.Add(Value)
        End Set
    End Property

    ''' <summary>
    ''' Subject and Message only store text and do not create the mail item, so at least one address
    ''' must still be assigned before SendMail.
    ''' </summary>
    Public WriteOnly Property Subject() As String
        Set(ByVal value As String)
            msSubject = value
        End Set
    End Property
    Public WriteOnly Property Message() As String
        Set(ByVal value As String)
            msMessage = value
        End Set
    End Property
    Public WriteOnly Property Attachment() As String
        Set(ByVal Value As String)
            SetDefaultSettings()
            mColAttachment.Add(Value)
        End Set
    End Property

    Public WriteOnly Property ReceiptOnRead() As Boolean
        Set(ByVal Value As Boolean)
            mbReadReceipt = Value
        End Set
    End Property
    Public WriteOnly Property ReceiptOnDelivery() As Boolean
        Set(ByVal Value As Boolean)
            mbDeliveryReceipt = Value
        End Set
    End Property
    ''' <summary>
    ''' Left unset, the field holds Priority.Normal because that member is 0.
    ''' </summary>
    Public WriteOnly Property Importance() As Priority
        Set(ByVal Value As Priority)
            muImportance = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Raised only after Send has returned without an exception.
    ''' </summary>
    Public Event DisplayProgress(ByVal sMessage As String)

    ''' <summary>
    ''' Called from the constructor; New Outlook.Application opens a COM connection to Outlook, so
    ''' constructing this class needs Outlook to be installed.
    ''' </summary>
    Friend Sub InitCommonObjects()

        moGlobalGen = New PriroZo.cGlobalGen
        moException = New PriroZo.cException
        mColToAddress = New Collection(Of String)
        mColBCcAddress = New Collection(Of String)
        mColCcAddress = New Collection(Of String)
        mColAttachment = New Collection(Of String)
        moOutlookApp = New Outlook.Application
    End Sub
    ''' <summary>
    ''' Only drops the references; it neither logs off the session nor quits Outlook.
    ''' </summary>
    Friend Sub CloseCommonObjects()
        moGlobalGen = Nothing
        moException = Nothing
        mColToAddress = Nothing
        mColBCcAddress = Nothing
        mColCcAddress = Nothing
        mColAttachment = Nothing
        moOutlookApp = Nothing
    End Sub
    ''' <summary>
    ''' The fields are reset before InitCommonObjects creates the exception handler, the collections
    ''' and the Outlook object.
    ''' </summary>
    Public Sub New()
        moException = Nothing
        moGlobalGen = Nothing
        msSubject = ""
        msMessage = ""
        msErrorMessage = ""

        InitCommonObjects()
    End Sub
    ''' <summary>
    ''' The body runs once per mail, because moNameSpace is set on the first call and cleared only
    ''' when SendMail logs off. Logon shows the profile dialog and opens a new session, and the mail
    ''' item is created in the Outbox. Only the address and attachment setters call this, so the mail
    ''' item exists only after one of them has been assigned.
    ''' </summary>
    Private Sub SetDefaultSettings()
        Try
            If moNameSpace Is Nothing Then
                moNameSpace = moOutlookApp.GetNamespace("MAPI")
                moNameSpace.Logon(System.Reflection.Missing.Value, System.Reflection.Missing.Value, True, True)
                moFolder = moNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderOutbox)
                moNewMail = moFolder.Items.Add(Outlook.OlItemType.olMailItem)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Collection(Of String) is zero-based, hence the loop from 0 to Count - 1. With no To entries
    ''' the result is False, which SendMail treats as a mail it cannot send.
    ''' </summary>
    Private Function AddToAddresses() As Boolean
        Dim bOk As Boolean = False
        Dim iLoop As Integer
        Try
            If mColToAddress.Count > 0 Then
                With moNewMail
                    For iLoop = 0 To mColToAddress.Count - 1
                        ' Each entry is appended after a semicolon, so two entries add two
                        ' separators and two addresses to whatever the field already holds.
                        .To = .To & msConst_Semicolon & mColToAddress.Item(iLoop)
                    Next
                End With
                bOk = True
            End If
        Catch ex As Exception
            ' On a COM failure the error text is stored and the Finally block still returns False.
            msErrorMessage = GetLangString(59)
            moException.HandleException(ex)
        Finally
            AddToAddresses = bOk
        End Try
    End Function
    Private Function AddCcAddresses() As Boolean
        Dim bOk As Boolean = False
        Dim iLoop As Integer
        Try
            If mColCcAddress.Count > 0 Then
                With moNewMail

                    For iLoop = 0 To mColCcAddress.Count - 1
                        .CC = .CC & msConst_Semicolon & mColCcAddress.Item(iLoop)
                    Next
                End With
                bOk = True
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(60)
            moException.HandleException(ex)
        Finally
            AddCcAddresses = bOk
        End Try
    End Function
    Private Function AddBCCAddresses() As Boolean
        Dim bOk As Boolean = False
        Dim iLoop As Integer
        Try
            If mColBCcAddress.Count > 0 Then
                With moNewMail
                    For iLoop = 0 To mColBCcAddress.Count - 1
                        .BCC = .BCC & msConst_Semicolon & mColBCcAddress.Item(iLoop)
                    Next
                End With
                bOk = True
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(61)
            moException.HandleException(ex)
        Finally
            AddBCCAddresses = bOk
        End Try
    End Function
    ''' <summary>
    ''' Each entry is passed as a file path with the remaining optional arguments omitted; a path
    ''' Outlook cannot open raises an exception that ends the loop, so later entries are not
    ''' attached.
    ''' </summary>
    Private Function AddAttachment() As Boolean
        Dim bOk As Boolean = False
        Dim iLoop As Integer
        Try
            If mColAttachment.Count > 0 Then
                With moNewMail
                    For iLoop = 0 To mColAttachment.Count - 1
                        .Attachments.Add(mColAttachment.Item(iLoop), , , )
                    Next
                End With
                bOk = True
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(62)
            moException.HandleException(ex)
        Finally
            AddAttachment = bOk
        End Try
    End Function

    ''' <summary>
    ''' Only the To step decides whether the mail goes out; the Cc, Bcc and attachment results are
    ''' ignored, so a failure there still sends the mail without those parts.
    ''' </summary>
    Public Function SendMail() As Boolean
        Dim bOk As Boolean = False
        Dim iLoop As Integer = 0

        Try
            With moNewMail
                If AddToAddresses() Then
                    AddCcAddresses()
                    AddBCCAddresses()
                    AddAttachment()
                    ' An empty subject or body leaves the item's current value unchanged.
                    If msSubject <> "" Then
                        .Subject = msSubject
                    End If
                    If msMessage <> "" Then
                        .Body = msMessage
                    End If
                    ' The sent copy is filed in the Sent Items folder of the session opened in
                    ' SetDefaultSettings, which is why moNameSpace must still be set here.
                    .SaveSentMessageFolder = moNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail)
                    ' Priority.Low is 1 but olImportanceLow is 0, so a direct cast would give the
                    ' wrong level; any value other than High or Low falls back to normal.
                    If muImportance = Priority.High Then
                        .Importance = Outlook.OlImportance.olImportanceHigh
                    ElseIf muImportance = Priority.Low Then
                        .Importance = Outlook.OlImportance.olImportanceLow
                    Else
                        .Importance = Outlook.OlImportance.olImportanceNormal
                    End If

                    .ReadReceiptRequested = mbReadReceipt
                    .OriginatorDeliveryReportRequested = mbDeliveryReceipt
                    moNewMail.Send()
                    RaiseEvent DisplayProgress(GetLangString(63))
                    bOk = True
                Else
                    ' Reached when no To address was collected; nothing is sent, and the session
                    ' is still logged off in Finally.
                    msErrorMessage = GetLangString(57)
                End If
            End With
        Catch ex As Exception
            ' Any failure while filling or sending the item lands here with its own error text,
            ' and the result stays False.
            msErrorMessage = GetLangString(58)
            moException.HandleException(ex)
        Finally
            ' The session opened in SetDefaultSettings is closed whether or not the send succeeded.
            If moNameSpace IsNot Nothing Then
                moNameSpace.Logoff()
                moNameSpace = Nothing
                moFolder = Nothing
            End If
            SendMail = bOk
        End Try
    End Function
End Class
