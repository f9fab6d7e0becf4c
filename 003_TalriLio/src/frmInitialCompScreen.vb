''' <summary>
''' Sets up the first company and its administrator, unlocking the form in order: the Company ID
''' button fills the ID and enables the admin name, typing a name enables the password fields and
''' Accept, and Accept saves everything. On Accept the passwords are checked, then the company is
''' added and saved, existing users are deleted, and one admin user is added and given a permission
''' value in every slot. A default password label is then stored and the mills screen is shown. The
''' three helper objects are created on load and released on closing. msErrorMsg carries failure
''' text from the validation and save steps to the message boxes Accept shows.
''' </summary>
Public Class frmInitialCompScreen
    Dim moexception As PriroZo.cException = Nothing
    Dim moGlobalGen As PriroZo.cGlobalGen = Nothing
    Dim mocUser As LanriVex.cUser = Nothing
    ''' <summary>
    ''' Holds the latest failure text; ValidatePassword, AddCentralMill and the Accept handler set
    ''' it, and Accept displays it in a critical message box.
    ''' </summary>
    Dim msErrorMsg As String = ""

#Region "INITIALIZE/DESTROY COMMON OBJECTS"
    ''' <summary>
    ''' Called before the Try in the Load handler, so moexception exists before any handler in this
    ''' form passes an error to it.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moexception = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
        mocUser = New LanriVex.cUser
    End Sub
#End Region

    Private Sub frmInitialCompScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitializeCommonObjects()
        Try
            Call LoadLanguageSettings()

            Me.Icon = frmMainScreen.Icon

            ' Everything after the company ID starts disabled; btnSetCompnayID_Click enables the
            ' admin name and txtAdminName_TextChanged enables the rest.
            txtAdminName.Enabled = False
            txtPassword.Enabled = False
            txtReEnterPwd.Enabled = False
            btnAccept.Enabled = False
        Catch myException As Exception
            moexception.HandleException(myException)
        End Try
    End Sub
    ''' <summary>
    ''' Sets each visible caption from GetLangString by number, so the form follows the selected
    ''' language; Load calls it first.
    ''' </summary>
    Private Sub LoadLanguageSettings()
        Me.Text = GetLangString(933)
        grpCompanyId.Text = GetLangString(928)
        btnSetCompnayID.Text = GetLangString(929)
        grpAdminInfo.Text = GetLangString(930)
        lblAdminName.Text = GetLangString(932)
        lblPassword.Text = GetLangString(40)
        lblReEnterPwd.Text = GetLangString(931)
    End Sub
    ''' <summary>
    ''' Returns True only when the first password is non-empty and exactly equal to the re-entry;
    ''' for example "abc" against "abd" gives False, message 135 and focus on the re-entry box,
    ''' while an empty first box gives message 136 whatever the second holds.
    ''' </summary>
    Private Function ValidatePassword() As Boolean
        'Compare both passwords
        Dim bRetValue As Boolean = False
        Dim sPassword, sCmpPassword As String
        Try
            sPassword = txtPassword.Text
            sCmpPassword = txtReEnterPwd.Text
            If (sPassword <> "") Then
                If (sPassword = sCmpPassword) Then
                    bRetValue = True
                Else
                    bRetValue = False
                    msErrorMsg = GetLangString(135)
                    txtReEnterPwd.Focus()
                End If
            Else
                bRetValue = False
                msErrorMsg = GetLangString(136)
                txtPassword.Focus()
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ' Assigned in Finally, so a caught exception still returns False.
            ValidatePassword = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Runs the setup as a chain where each step runs only if the previous one returned True; the
    ''' first failure shows the error text of the component that failed.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim bRetValue As Boolean
        Dim sCompanyName As String = ""
        Dim sCompanyDesc As String = ""
        Dim sAdminName As String = ""
        Dim sPassword As String = ""
        Dim bSavedSuccessfully As Boolean = False
        Dim oFrmMill As Form = Nothing
        Dim bCloseForm As Boolean = False
        Dim iCnt As Integer = 0
        Try
            ''Get the Data from UI controls
            sCompanyName = txtCompanyId.Text
            ' Called before validation, so mocUser holds the user list when the delete loop below
            ' reads NoOfUsers and UserName.
            Call mocUser.GetUsers(True)
            bRetValue = ValidatePassword()
            If (bRetValue) Then
                sAdminName = txtAdminName.Text
                sPassword = txtPassword.Text
                ' sCompanyDesc is still empty here; only the text of txtCompanyId is passed.
                bRetValue = LanriVex.cCompany.AddCompany(sCompanyName, sCompanyDesc)
                If (bRetValue) Then
                    If (LanriVex.cCompany.SaveCompanyDetails() = True) Then
                        ' Existing users are removed before the admin is added at index 0.
                        If (mocUser.NoOfUsers > 0) Then
                            For iCnt = 0 To mocUser.NoOfUsers - 1 Step 1
                                mocUser.DeleteUser(mocUser.UserName(iCnt))
                            Next
                        End If
                        '' Add New Admin user.
                        bRetValue = mocUser.AddUser(0, sAdminName.Trim)
                        If (bRetValue = True) Then
                            mocUser.UserPassword(0) = sPassword
                            mocUser.UserType(0) = "A" 'Admin User
                            bRetValue = mocUser.SaveUsers()
                            If (bRetValue = True) Then
                                ' Runs only after SaveUsers succeeds; it makes the admin the
                                ' logged-in user, and bSavedSuccessfully is set whatever these two
                                ' calls return.
                                Call SetAdminSecurity()
                                Call AddDefaultPassword()
                                bSavedSuccessfully = True
                                btnAccept.Enabled = False

                                '' Load Mill Screen
                                oFrmMill = New frmMills
                                '' 3rd Party Addition to the main MDI screen
                                If (Not oFrmMill Is Nothing) Then
                                    ' bCloseForm is still False when passed here.
                                    Call ShowFormWithProperties(oFrmMill, bCloseForm)
                                End If

                            Else
                                ''Construct the Error Message and show to the end User.
                                msErrorMsg = mocUser.ErrorMessage
                                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                            End If
                        Else
                            ''Construct the Error Message and show to the end User.
                            msErrorMsg = mocUser.ErrorMessage
                            MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                        End If
                    Else
                        ''Construct the Error Message and show to the end User.
                        msErrorMsg = LanriVex.cCompany.ErrorMessage
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                    End If
                Else
                    ''Construct the Error Message and show to the end User.
                    msErrorMsg = LanriVex.cCompany.ErrorMessage
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                End If
            Else
                ''Construct the Error Message and show to the end User.
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ' On any path that did not reach the end, including a password mismatch before
            ' anything was added, DeleteCompanyDetails is called; on success the form closes
            ' itself instead.
            If (Not bSavedSuccessfully) Then
                Call LanriVex.cCompany.DeleteCompanyDetails()
            Else
                oFrmMill = Nothing
                Me.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Loads the password labels, adds one at index 0 whose label and password are both the fixed
    ''' string shown, and saves; returns False if loading fails or an exception occurs.
    ''' </summary>
    Private Function AddDefaultPassword() As Boolean
        Dim bRetValue As Boolean = False
        Dim ocPswrdLabel As LanriVex.cPasswordLabel = Nothing
        Dim iIDx As Integer = 0
        Try
            '' Add default password for User
            ocPswrdLabel = New LanriVex.cPasswordLabel
            If (ocPswrdLabel.GetPasswordLabels(True) = True) Then
                Call ocPswrdLabel.AddPasswordLabel(iIDx, "psw")
                ocPswrdLabel.Password(iIDx) = "psw"  'Default Password
                bRetValue = ocPswrdLabel.SavePassowrdLabel()
            End If
        Catch myexception As Exception
            bRetValue = False
            moexception.HandleException(myexception)
        Finally
            ocPswrdLabel = Nothing
            AddDefaultPassword = bRetValue
        End Try
    End Function

    ''' <summary>
    ''' Gives the trimmed admin name the same permission value in each of 100 slots and saves it;
    ''' only on success does it record that name as the current logged-in user and call
    ''' GetUserPermissions.
    ''' </summary>
    Private Function SetAdminSecurity() As Boolean
        Dim bRetValue As Boolean
        Dim oUserSecurity As LanriVex.cUserSecurity = New LanriVex.cUserSecurity(100)

        Try
            oUserSecurity.UserId = (txtAdminName.Text).Trim
            ' Fills indices 0 to 99, the same count passed to the cUserSecurity constructor above.
            For iCnt As Integer = 0 To 99
                oUserSecurity.UserPermissions(iCnt) = "4"
            Next
            bRetValue = oUserSecurity.SaveUserSecurity()

            If (bRetValue = True) Then
                LanriVex.cInit.CurrentLoggedInUser = txtAdminName.Text.Trim
                Call GetUserPermissions()
            End If

        Catch ex As Exception
            bRetValue = False
            moexception.HandleException(ex)
        Finally
            ' Set in Finally so an exception returns False.
            SetAdminSecurity = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Releases the objects created by InitializeCommonObjects; FormClosing calls it.
    ''' </summary>
    Private Sub DestroyCommonObjects()

        moexception = Nothing
        moGlobalGen = Nothing
        mocUser = Nothing
    End Sub

    Private Sub frmInitialCompScreen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Call DestroyCommonObjects()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An empty name disables the password boxes and Accept, and any other text enables them; a
    ''' name of only spaces counts as non-empty here, although it is trimmed when saved.
    ''' </summary>
    Private Sub txtAdminName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAdminName.TextChanged
        If (txtAdminName.Text = "") Then
            txtPassword.Enabled = False
            txtReEnterPwd.Enabled = False
            btnAccept.Enabled = False
        Else
            txtPassword.Enabled = True
            txtReEnterPwd.Enabled = True
            btnAccept.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds a mill at index 0 named after the trimmed company ID, marks it as central and default,
    ''' and saves; on failure the mill's error text goes to msErrorMsg.
    ''' </summary>
    Private Function AddCentralMill() As Boolean
        Dim bRetValue As Boolean = False
        Dim oMill As LanriVex.cMill = Nothing
        Dim iCnt As Integer = 0

        Try
            oMill = New LanriVex.cMill

            bRetValue = oMill.AddMill(iCnt, txtCompanyId.Text.Trim)
            If (bRetValue = True) Then
                oMill.IsMillCentral(iCnt) = True
                oMill.IsMillSetAsDefault(iCnt) = True
                oMill.MillName(iCnt) = txtCompanyId.Text.Trim
                bRetValue = oMill.SaveMills
                If (bRetValue = True) Then
                    bRetValue = True
                Else
                    msErrorMsg = oMill.ErrorMessage
                End If
            Else
                msErrorMsg = oMill.ErrorMessage
            End If

        Catch ex As Exception
            bRetValue = False
            moexception.HandleException(ex)
        Finally
            oMill = Nothing
            AddCentralMill = bRetValue
        End Try
    End Function

    ''' <summary>
    ''' Shows the shared input dialog read-only and passes its return value to GetCompoanyID; a
    ''' non-blank result fills txtCompanyId and unlocks the admin name, while a blank result leaves
    ''' the form unchanged.
    ''' </summary>
    Private Sub btnSetCompnayID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetCompnayID.Click
        Dim scompanyid As String = ""
        Try
            frmInputBoxDialog.InputBoxCaption = GetLangString(425)
            frmInputBoxDialog.InputBoxTitle = gsMessageBox_Title
            frmInputBoxDialog.MakeInputBoxReadOnly = True
            frmInputBoxDialog.ShowDialog()
            scompanyid = frmInputBoxDialog.ReturnValue()
            frmInputBoxDialog.Close()
            ' Setting the default form instance to Nothing after Close means the next click gets a
            ' fresh dialog.
            frmInputBoxDialog = Nothing
            If (Convert.ToString(scompanyid) <> "") Then
                scompanyid = LanriVex.cCompany.GetCompoanyID(scompanyid)
                If scompanyid.Trim <> "" Then
                    txtCompanyId.Text = scompanyid
                    grpAdminInfo.Enabled = True
                    txtAdminName.Enabled = True
                    Me.txtAdminName.Focus()
                Else
                    '' Wrong Password entered by user.
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Only sets the global exit flag; this handler does not close the form.
        gbExitApplication = True
    End Sub

    Private Sub txtCompanyId_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCompanyId.KeyDown

    End Sub
End Class
