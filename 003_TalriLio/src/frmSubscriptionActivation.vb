Option Strict On
Option Explicit On

Imports System.Windows.Forms

Public Class frmSubscriptionActivation
    ''' <summary>
    ''' Set by the constructor and overwritten on successful activation; FormClosed reads it to
    ''' decide whether to end the program.
    ''' </summary>
    Public Remaining_License_Days As Integer
    Private ProgramName As String = "JALNENEX.FBM"

    ''' <summary>
    ''' The day count passed in decides whether closing this form ends the program.
    ''' </summary>
    Public Sub New(ByVal Remaining_Licnense_Days As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Remaining_License_Days = Remaining_Licnense_Days
        Call SetUp()
    End Sub

    Public Sub SetUp()
        '---------------------------------------------------------------
        'Runs some initial settings for the form.
        '---------------------------------------------------------------
        Me.Text = "Activate Subscription"

        Me.Icon = frmMainScreen.Icon

        'Set text for main instruction 
        Me.lblWelcome.Text = "Welcome to " + ProgramName + ".  To activate your license, please enter or paste in your License Key below.  If you do not already have an JALNENEX Account, you can create one using the 'Open JALNENEX Account Dashboard' button below." + vbCrLf + vbCrLf +
            "If you are new to JALNENEX and this is a trial download, purchase by selecting 'Buy Now'.  If you are currently an JALNENEX user, select 'Renewal'  Contact registration@vendor.example for help."

        'Set number of days remaining for this subscription
        If Remaining_License_Days > 0 Then
            ' The button caption matches what FormClosed will do: continue when days remain, end
            ' the program otherwise.
            lblNumLicenseDays.Text = "Number of License Days Remaining:  " & Remaining_License_Days
            btnExit.Text = "Continue to Program"
        Else
            lblNumLicenseDays.Text = "Number of License Days Remaining:  License Expired"
            btnExit.Text = "End Program"
        End If


        'Set text for other items
        Me.lblLicenseKey.Text = "License Key"
        Me.btnPasteCode.Text = "Paste Key From Clipboard"

        Me.lblEmail.Text = "E-Mail Address"
        Me.btnPasteEmail.Text = "Paste E-Mail From Clipboard"

        Me.btnActivate.Text = "Activate License"
        Me.btnOpenJALNENEXPortal.Text = "Open JALNENEX Account Dashboard"
    End Sub

    ''' <summary>
    ''' The box is cleared before Paste so the clipboard text replaces the whole key instead of
    ''' being inserted at the caret.
    ''' </summary>
    Private Sub btnPasteCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasteCode.Click
        '---------------------------------------------------------------------------
        'Pastes the text in the clipboard into the txtSubscriptionToken
        '---------------------------------------------------------------------------
        Dim iData As IDataObject = Clipboard.GetDataObject()

        ' Determine if there is any text in the Clipboard to paste into the text box.
        If iData.GetDataPresent(DataFormats.Text) = True Then
            'First Clear the txtSubscriptionToken
            Me.txtSubscriptionToken.Text = ""
            ' There is text availalbe in the Clipboard, paste it into the text box.
            txtSubscriptionToken.Paste()
        Else
            'Do nothing
        End If

    End Sub

    ''' <summary>
    ''' Cleared before Paste for the same reason as the key box.
    ''' </summary>
    Private Sub btnPasteEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasteEmail.Click
        '---------------------------------------------------------------------------
        'Pastes the text in the clipboard into the txtEmail
        '---------------------------------------------------------------------------
        Dim iData As IDataObject = Clipboard.GetDataObject()


        ' Determine if there is any text in the Clipboard to paste into the text box.
        If iData.GetDataPresent(DataFormats.Text) = True Then
            'First Clear the txtEmail
            Me.txtEmail.Text = ""
            ' There is text availalbe in the Clipboard, paste it into the text box.
            txtEmail.Paste()
        Else
            'Do nothing
        End If

    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        '-----------------------------------------------------------------------------
        'In clicking this button, the following occurs:
        '   a)  Sends the stub to the Activation Key Function
        '   b)  Shows the response in a message box
        '-----------------------------------------------------------------------------
        Dim Activation_Response As clsActivation_Response
        Dim Subscription_Activation_Token As String
        Dim Email As String
        Dim ErrMsg As String

        ' Trim makes a key or e-mail of only spaces count as missing.
        Subscription_Activation_Token = Trim(Me.txtSubscriptionToken.Text)
        Email = Trim(Me.txtEmail.Text)

        If Subscription_Activation_Token = "" Then
            ErrMsg = "You must enter or paste in a license key in order to proceed."
            MsgBox(ErrMsg, vbInformation, "Missing License Key")
            Exit Sub
        End If

        If Email = "" Then
            ErrMsg = "You must enter or paste in the e-mail associated with your license key in order to proceed."
            MsgBox(ErrMsg, vbInformation, "Missing E-Mail Address")
            Exit Sub
        End If

        'Get Activation Response From Server
        Try
            ' A thrown error only reports and returns, leaving any stored license untouched,
            ' unlike a Nothing or failed response below, which deletes it.
            Activation_Response = Post_Subcription_Activation(Subscription_Activation_Token, Email)
        Catch ex As Exception
            ErrMsg = "The following error has occurred in processing your subscription:" + vbCrLf + vbCrLf +
                ex.Message + vbCrLf + vbCrLf +
                "Please contact JALNENEX for assistance."
            MsgBox(ErrMsg, vbExclamation, "Error Processing Subscription")
            Exit Sub
        End Try

        'Process Activation Response From Server
        Dim Remaining_Licenses As Integer
        ' A Nothing response is treated as a failed activation and clears both the in-memory and
        ' the stored license.
        If IsNothing(Activation_Response) = False Then
            If Activation_Response.result = "success" Then
                'We successfully activated the license.
                LicInfo = New clsLicenseInfo
                With LicInfo
                    .License = Activation_Response.license
                    .Email = Email
                    .Fingerprint = Get_Machine_Fingerprint()
                    ' CInt throws if the server returns a non-numeric expiry value, and this is
                    ' not caught here.
                    .ExpMonth = CInt(Activation_Response.exp_month)
                    .ExpDay = CInt(Activation_Response.exp_day)
                    .ExpYear = CInt(Activation_Response.exp_year)
                    .Subscription_Type = Activation_Response.subscription_type
                    .Advanced_Optimizer = CBool(Activation_Response.has_advanced_optimizer)
                    Try
                        .Mix_Optimizer = CBool(Activation_Response.has_advanced_optimizer)
                    Catch ex As Exception
                        .Mix_Optimizer = False
                    End Try

                    .Company = New clsCompany
                    .Company.id = Activation_Response.company.id
                    .Company.logo = Activation_Response.company.logo
                End With
                ' CInt throws on a non-numeric count.
                Remaining_Licenses = CInt(Activation_Response.remaining_licenses)
                ErrMsg = "Your license has been successfully activated." + vbCrLf + vbCrLf +
                    "The license for this machine will expire on:  " &
                    MonthName(LicInfo.ExpMonth, True) & " " & CStr(LicInfo.ExpDay) & "," & CStr(LicInfo.ExpYear) & vbCrLf + vbCrLf

                ' Zero and one get their own wording; any other count, including a negative one,
                ' is shown as a number.
                Select Case Remaining_Licenses
                    Case 0
                        ErrMsg = ErrMsg & "You have no remaining licenses."
                    Case 1
                        ErrMsg = ErrMsg & "You have one remaining license."
                    Case Else
                        ErrMsg = ErrMsg & "Number of remaining licenses:  " & CStr(Remaining_Licenses)
                End Select

                'Update Remaining_License_Days
                With LicInfo
                    ' The server's month, day and year must form a real calendar date, or this
                    ' constructor throws outside any Try.
                    Dim ExpDate As Date = New Date(.ExpYear, .ExpMonth, .ExpDay)
                    ' The +1 keeps the expiry day itself counted, so a license expiring today
                    ' still leaves at least one day and the program keeps running.
                    Remaining_License_Days = CInt(DateDiff(DateInterval.Day, Now(), ExpDate) + 1)
                    ' License details are stored before the settings are saved and the logo is
                    ' fetched, so a failed download does not lose the activation.
                    Call Save_License_Info(.License, .Email, ExpDate, .Company)
                    Dim CompID As String = .Company.id
                    My.Settings.Save()

                    'Download logo if available
                    Call Download_Program_Logo()
                    Select Case .Subscription_Type
                        Case "teaching", "research"
                        Case Else
                    End Select
                End With

                MsgBox(ErrMsg, vbInformation, "License Activated")
                ' Remaining_License_Days was recalculated above, so this close ends the program
                ' only if the new expiry has already passed.
                Me.Close()
            Else
                'License activation was unsuccessful.  Reset and then present failure reason
                LicInfo = Nothing
                Call Delete_License_Info()
                ErrMsg = "Your license was not activated." + vbCrLf + vbCrLf +
                    "Reason:  " & Activation_Response.reason & vbCrLf + vbCrLf

                MsgBox(ErrMsg, vbCritical, "License Activation Failed")
            End If
        Else
            'Disable all functions
            LicInfo = Nothing
            Call Delete_License_Info()

            ErrMsg = "No response from the server.  Your license was not activated." + vbCrLf + vbCrLf +
                "Please contact JALNENEX for assistance."
            MsgBox(ErrMsg, vbCritical, "License Activation Failed")
        End If

    End Sub

    Private Sub btnOpenJALNENEXPortal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenJALNENEXPortal.Click
        '-----------------------------------------------------------------------------
        'Opens the JALNENEX Subscription Portal in the user's web-browser
        '-----------------------------------------------------------------------------
        Dim ErrMsg As String = ""

        Try
            ' Passing a URI string to Process.Start opens it in the default browser.
            System.Diagnostics.Process.Start(URI_JALNENEX_Portal)
        Catch ex As Exception
            ErrMsg = "Could not open link.  Please ensure that you have a valid internet connection, and try again."
            MsgBox(ErrMsg, vbInformation, "Cannot Open JALNENEX Portal")
            Exit Sub
        End Try

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        '----------------------------------------------------------------------------------
        'Closes the form
        '----------------------------------------------------------------------------------
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing the form by any route (Exit button, title-bar close, or the close after activation)
    ''' ends the whole process with End when no days remain, so Remaining_License_Days must be
    ''' updated before any Close call.
    ''' </summary>
    Private Sub frmSubscriptionActivation_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '------------------------------------------------------------------------------
        'If no license days remain, then close the entire program
        '------------------------------------------------------------------------------
        If Not (Remaining_License_Days > 0) Then
            End
        End If
    End Sub
End Class
