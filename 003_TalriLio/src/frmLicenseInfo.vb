''' <summary>
''' Shows the licence state of this copy and lets the user open the account dashboard, release the
''' licence from this machine, or close. Check_License_on_Server fills the public License, Email,
''' ExpirationDate and DaysRemaining fields from the stored licence, refreshing it from the server
''' when asked and online. SetUp turns DaysRemaining, ExpirationDate and the shared LicInfo into the
''' label and button text. Closing the form checks the server again when the dashboard was opened or
''' no days were left, and ends the process if the count is still zero or below.
''' </summary>
Public Class frmLicenseInfo

    'Widely Used Public Variables
    Public License As String
    Public Email As String
    Public ExpirationDate As Date
    Public DaysRemaining As Integer

    'Private Variables
    Private PortalOpened As Boolean = False

    'Module-Level Variables
    Private ProgramName As String = "JALNENEX.FBM"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetUp()

    End Sub


    Public Sub SetUp()

        'Set the Icon
        Me.Icon = frmMainScreen.Icon

        'Set Form Text
        Me.Text = ProgramName & " License Information"

        Dim sMessage As String
        Dim sLicInfo As String
        Dim sSubscriptionType As String

        ' Above zero days the message counts down and the button reads Continue; at zero or below
        ' it gives the expiry wording and Exit Program, which matches the close handler ending the
        ' program in that case.
        If DaysRemaining > 0 Then
            sMessage = "Your license for this copy of " & ProgramName & " will expire in " & DaysRemaining & " days, on:" & vbCrLf & vbCrLf & ExpirationDate.ToShortDateString & vbCrLf & vbCrLf & vbCrLf & "Please sign in to your JALNENEX Account Dashboard to extend your license."
            btnExit.Text = "Continue"
        Else
            sMessage = "Your license for this copy of " & ProgramName & " expired on:" & vbCrLf & vbCrLf & ExpirationDate.ToShortDateString & vbCrLf & vbCrLf & vbCrLf & "Please sign in to your JALNENEX Account Dashboard to extend your license."
            btnExit.Text = "Exit Program"
        End If

        lblInfo.Text = sMessage

        'Set up License Information Message
        If Not IsNothing(LicInfo) Then

            ' Maps server subscription codes to display names; for example "teaching" shows as
            ' Academic, and any unrecognised code shows as Standard.
            Select Case LicInfo.Subscription_Type
                Case "standard"
                    sSubscriptionType = "Standard"
                Case "teaching"
                    sSubscriptionType = "Academic"
                Case "research"
                    sSubscriptionType = "Research"
                Case Else
                    sSubscriptionType = "Standard"
            End Select

            sLicInfo = "E-Mail:  " & LicInfo.Email & vbCrLf & _
                       "Subscription Type:  " & sSubscriptionType
        Else
            sLicInfo = ""
        End If
        lblLicInfo.Text = sLicInfo


        btnOpenJALNENEXPortal.Text = "Open JALNENEX Account Dashboard"

        btnRelease.Text = "End License on this Computer"

        ' Drawn in the form's background colour, the fingerprint label stays invisible until a
        ' click turns it black.
        lblFingerprint.Visible = True
        lblFingerprint.ForeColor = Me.BackColor

    End Sub

    ''' <summary>
    ''' Asks the licence server about the stored licence and returns the days it has left: 0 when
    ''' no licence is stored or the server refuses it. With no answer the stored expiry stands.
    ''' </summary>
    Public Function Check_License_on_Server(ByVal bOnline As Boolean) As Integer
        Dim oResponse As clsLicense_Response = Nothing

        ' Reset first so that every early return reports zero days.
        DaysRemaining = 0
        If IsNothing(Get_License_Info()) Then
            Return DaysRemaining
        End If

        ' The server is contacted only when the caller asks for it and a connection exists;
        ' otherwise oResponse stays Nothing and the stored expiry is used unchanged.
        If bOnline And HaveInternetConnection() Then
            oResponse = Post_Subcription_License(LicInfo.License, LicInfo.Email)
        End If

        If Not IsNothing(oResponse) Then
            If oResponse.result = "success" Then
                LicInfo.Subscription_Type = oResponse.subscription_type
                ' Saves the server's expiry, built from its year, month and day parts, and uses
                ' the response's company unless it is Nothing, in which case the stored company is
                ' kept.
                Save_License_Info(LicInfo.License, LicInfo.Email, New Date(CInt(oResponse.exp_year), CInt(oResponse.exp_month), CInt(oResponse.exp_day)), If(oResponse.company, LicInfo.Company))
            Else
                Log_Message("Licence refused by the server: " & oResponse.reason)
                ' A refusal removes the stored licence and reports zero days.
                Delete_License_Info()
                Return DaysRemaining
            End If
        End If

        License = LicInfo.License
        Email = LicInfo.Email
        ExpirationDate = New Date(LicInfo.ExpYear, LicInfo.ExpMonth, LicInfo.ExpDay)
        DaysRemaining = LicInfo.NumLicenseDaysRemaining
        Return DaysRemaining

    End Function

    Private Sub btnOpenJALNENEXPortal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenJALNENEXPortal.Click

        Dim sMsg As String = ""

        Try
            System.Diagnostics.Process.Start(URI_JALNENEX_Portal)
            PortalOpened = True
        Catch ex As Exception
            sMsg = "Could not open link.  Please ensure that you have a valid internet connection, and try again."
            MsgBox(sMsg, MsgBoxStyle.Information, "Cannot Open JALNENEX Portal")
        End Try

    End Sub

    Private Sub btnRelease_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRelease.Click

        Dim iAns As MsgBoxResult
        Dim sMsg As String

        Dim oResponse As clsSubscription_Release_Response

        sMsg = "*** WARNING ***" & vbCrLf & vbCrLf & _
                "This action will disconnect this copy of " & ProgramName & " from your subscription.  " & vbCrLf & vbCrLf & _
                "Do you wish to continue?"

        ' DefaultButton2 makes Cancel the default, so pressing Enter does not release the licence.
        iAns = MsgBox(sMsg, MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Critical, "Release License on this Machine?")
        If iAns = MsgBoxResult.Cancel Then
            Exit Sub
        End If

        Try
            ' A thrown exception is reported and leaves the stored licence in place; a Nothing
            ' response or a result other than success is reported further down, also without
            ' clearing anything.
            oResponse = Post_Subcription_Release(LicInfo.License)
        Catch ex As Exception
            sMsg = "There was an error in releasing your license.  Please contact JALNENEX for assistance."
            MsgBox(sMsg, MsgBoxStyle.Information, "License Not Released")
            Exit Sub
        End Try


        If Not IsNothing(oResponse) Then
            'A response was received
            If oResponse.result = "success" Then
                'The license was sucessfully released
                'Clear the License Information
                sMsg = "The license to " & ProgramName & " for this machine has been released." & vbCrLf & vbCrLf & _
                       "You have the following number of licenses remaining:  " & oResponse.remaining_licenses
                MsgBox(sMsg, MsgBoxStyle.Information, "License Released")

                ' Clears the shared licence, its stored copy and the saved company hash, then
                ' closes the form and flags the application to exit.
                LicInfo = Nothing
                Delete_License_Info()

                My.Settings.CompanyID_Hash = ""
                My.Settings.Save()

                Me.Close()
                gbExitApplication = True
            Else
                'The attempt to release the license failed
                sMsg = "The subscription release attempt failed.  Please contact JALNENEX for assistance."
                MsgBox(sMsg, MsgBoxStyle.Information, "License Release Failed")
            End If
        Else
            'No Response received
            sMsg = "The subscription release attempt failed.  Please contact JALNENEX for assistance."
            MsgBox(sMsg, MsgBoxStyle.Information, "License Release Failed")
        End If


    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Me.Close()

    End Sub

    Private Sub frmLicenseInfo_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Example: with 5 days left and the dashboard never opened, no server call is made and the
        ' form simply closes; if the dashboard was opened, or 0 days were left, the server is
        ' asked again.
        If PortalOpened Or DaysRemaining <= 0 Then
            DaysRemaining = Check_License_on_Server(True)
        End If

        ' End stops the whole process at once when the licence still has no days left.
        If DaysRemaining <= 0 Then
            End
        End If

    End Sub

    Private Sub lblFingerprint_Click(sender As Object, e As EventArgs) Handles lblFingerprint.Click
        lblFingerprint.ForeColor = Color.Black
    End Sub


End Class
