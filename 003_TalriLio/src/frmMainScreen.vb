''' <summary>
''' The main window. Sub main shows it after a login or the company set-up; its menu opens the
''' forms no other code opens, each item enabled by the user's permission for it (1 = no access).
''' Closing it goes back to the loop in main: Exit sets gbExitApplication first, Log Off does not,
''' so the login is shown again.
''' </summary>
Public Class frmMainScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Made at the start of Load, before the Try, so the click wrappers built by AddMenuItem and
    ''' the FormClosing handler can report through it whenever they run.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing

    ''' <summary>
    ''' The default instance is first made inside the licence check, before the language and the
    ''' database are set up, so nothing is read here; the menu is built in Load.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Private Sub frmMainScreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The strip is added to Controls only after every item is built, so an exception part-way
        ' through Load leaves the window with no menu at all.
        Dim oMenu As New MenuStrip
        Dim oParent, oChild As ToolStripMenuItem
        moException = New PriroZo.cException
        Try
            Me.Text = gsMessageBox_Title
            ' Size is set before the window is maximised, so restoring it brings it back to 800 by
            ' 600.
            Me.Size = New System.Drawing.Size(800, 600)
            Me.WindowState = FormWindowState.Maximized

            ' Parent items get no click action, but their Enabled still follows their own
            ' permission slot, and a disabled parent cannot open its drop-down whatever its
            ' children allow.
            oParent = AddMenuItem(oMenu.Items, 218, JALNENEXUserSecurity.Menu_Settings, Nothing)
            oChild = AddMenuItem(oParent.DropDownItems, 219, JALNENEXUserSecurity.Menu_SeetingsandPref, Nothing)
            AddMenuItem(oChild.DropDownItems, 220, JALNENEXUserSecurity.Menu_CompanyInfo, Sub() ShowFormWithProperties(New frmCompany))
            AddMenuItem(oChild.DropDownItems, 222, JALNENEXUserSecurity.Menu_ProgramSettings, Sub() ShowFormWithProperties(New frmProgramSettings))
            AddMenuItem(oChild.DropDownItems, 223, JALNENEXUserSecurity.Menu_FeedbankSettings, Sub() ShowFormWithProperties(New frmFeedbankSettings))
            AddMenuItem(oChild.DropDownItems, 224, JALNENEXUserSecurity.Menu_MillSettings, Sub() ShowFormWithProperties(New frmMillSettings))
            AddMenuItem(oChild.DropDownItems, 225, JALNENEXUserSecurity.Menu_ReportSettings, Sub() ShowFormWithProperties(New frmReportSettings))
            oChild = AddMenuItem(oParent.DropDownItems, 163, JALNENEXUserSecurity.Menu_SetComponentMapping, Nothing)
            ' Both mapping items share one permission slot and differ only in the MappingFor value
            ' handed to frmSetComponents.
            AddMenuItem(oChild.DropDownItems, 910, JALNENEXUserSecurity.Menu_SetComponentMapping, Sub() ShowComponentMapping(MappingFor.ForXF1))
            AddMenuItem(oChild.DropDownItems, 911, JALNENEXUserSecurity.Menu_SetComponentMapping, Sub() ShowComponentMapping(MappingFor.ForXML))
            AddMenuItem(oParent.DropDownItems, 27, JALNENEXUserSecurity.Menu_Users, Sub() ShowFormWithProperties(New frmUsers))
            ' This item shares Menu_Users with the item above, so one permission enables or
            ' disables both.
            AddMenuItem(oParent.DropDownItems, 902, JALNENEXUserSecurity.Menu_Users, Sub() ShowForm(New frmUserSecurity))
            AddMenuItem(oParent.DropDownItems, 226, JALNENEXUserSecurity.Menu_Mills, Sub() ShowFormWithProperties(New frmMills))
            AddMenuItem(oParent.DropDownItems, 790, JALNENEXUserSecurity.Menu_FeedPasswords, Sub() ShowFormWithProperties(New frmFeedPasswords))
            AddMenuItem(oParent.DropDownItems, 903, JALNENEXUserSecurity.Menu_ProductTypes, Sub() ShowFormWithProperties(New frmProductTypes))
            oParent.DropDownItems.Add(New ToolStripSeparator)
            AddMenuItem(oParent.DropDownItems, 905, 0, AddressOf ShowDatabaseSettings)
            ' Each click builds a new cColorSetting, so no colour-editor state is kept between
            ' clicks.
            AddMenuItem(oParent.DropDownItems, 906, 0, Sub() Call New PriroZo.cColorSetting().ShowColorEditor())
            AddMenuItem(oParent.DropDownItems, 907, 0, Sub() cLangInitialize.LanguageSetup(False))
            AddMenuItem(oParent.DropDownItems, 908, 0, Sub() cLangInitialize.LanguageSelection(False))
            oParent.DropDownItems.Add(New ToolStripSeparator)
            ' Close alone leaves gbExitApplication as it was, so control returns to the loop in
            ' main without ending the program.
            AddMenuItem(oParent.DropDownItems, 901, 0, AddressOf Me.Close)
            AddMenuItem(oParent.DropDownItems, 900, 0, Sub()
                                                              ' The flag must be set before Close, so it is
                                                              ' already set when control returns to main.
                                                              gbExitApplication = True
                                                              Me.Close()
                                                          End Sub)

            oParent = AddMenuItem(oMenu.Items, 227, JALNENEXUserSecurity.Menu_Feedbank, Nothing)
            oChild = AddMenuItem(oParent.DropDownItems, 178, JALNENEXUserSecurity.Menu_Masterfeedbank, Nothing)
            AddMenuItem(oChild.DropDownItems, 229, JALNENEXUserSecurity.Menu_UpdateCompanyMasterFeedbank, AddressOf ShowMasterFeedbank)
            AddMenuItem(oChild.DropDownItems, 230, JALNENEXUserSecurity.Menu_AddFeedsToMasterFeedbank, Sub() ShowForm(New frmAddFeedsToMFB))
            AddMenuItem(oChild.DropDownItems, 231, JALNENEXUserSecurity.Menu_ImportData, Sub() ShowForm(New frmImportData))
            AddMenuItem(oChild.DropDownItems, 232, JALNENEXUserSecurity.Menu_ImportAnalysis, AddressOf ShowImportAnalysis)
            AddMenuItem(oChild.DropDownItems, 1, JALNENEXUserSecurity.Menu_SingleMillImportPriceCSv, Sub() ShowForm(New frmSingleMillImportPriceCSV))
            oChild = AddMenuItem(oParent.DropDownItems, 233, JALNENEXUserSecurity.Menu_UserFeedbank, Nothing)
            AddMenuItem(oChild.DropDownItems, 234, JALNENEXUserSecurity.Menu_CreateJALNENEXUserFeedbank, AddressOf CreateUserFeedbank)
            AddMenuItem(oChild.DropDownItems, 235, JALNENEXUserSecurity.Menu_CreateFeedList, Sub() ShowForm(New frmFeeedList))
            AddMenuItem(oChild.DropDownItems, 236, JALNENEXUserSecurity.Menu_UpdateJALNENEXUserFeedbank, Sub() ShowForm(New frmUserFeedbank))
            AddMenuItem(oChild.DropDownItems, 319, JALNENEXUserSecurity.Menu_EmailUserFeedbank, Sub() ShowFormWithProperties(New frmEmailFeedbank))
            AddMenuItem(oParent.DropDownItems, 180, JALNENEXUserSecurity.Menu_Composites, Sub() ShowForm(New frmComposites))

            oParent = AddMenuItem(oMenu.Items, 177, JALNENEXUserSecurity.Menu_Reports, Nothing)
            AddMenuItem(oParent.DropDownItems, 237, JALNENEXUserSecurity.Menu_CompositeAnalysisReport, AddressOf ShowCompositeAnalysisReport)
            AddMenuItem(oParent.DropDownItems, 238, JALNENEXUserSecurity.Menu_FeedbankReport, Sub() ShowForm(New frmFeedbankReport))
            AddMenuItem(oParent.DropDownItems, 508, JALNENEXUserSecurity.Menu_Reports, AddressOf ShowReportMaintenance)
            AddMenuItem(oParent.DropDownItems, 239, JALNENEXUserSecurity.Menu_UserLogReport, Sub() ShowForm(New frmUserLogReport))

            oParent = AddMenuItem(oMenu.Items, 169, JALNENEXUserSecurity.Menu_UserLog, Nothing)
            AddMenuItem(oParent.DropDownItems, 514, JALNENEXUserSecurity.Menu_ArchiveLog, Sub() ShowForm(New frmLogHandling))
            AddMenuItem(oParent.DropDownItems, 904, JALNENEXUserSecurity.Menu_ClearLog, Sub() ShowForm(New frmClearLog))

            ' This menu and both of its items pass 0, so they stay enabled whatever the user's
            ' permissions are.
            oParent = AddMenuItem(oMenu.Items, 909, 0, Nothing)
            AddMenuItem(oParent.DropDownItems, 567, 0, Sub() ShowFormWithProperties(New frmAbout))
            AddMenuItem(oParent.DropDownItems, 626, 0, AddressOf ShowLicenseDetails)

            ' Setting MainMenuStrip as well as adding the strip to Controls makes it the form's
            ' main menu rather than an ordinary tool strip.
            Me.MainMenuStrip = oMenu
            Me.Controls.Add(oMenu)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' iSecurity 0 marks the items no security slot guards; they are always enabled.
    ''' </summary>
    Private Function AddMenuItem(ByVal oItems As ToolStripItemCollection, ByVal sLangID As String, ByVal iSecurity As JALNENEXUserSecurity, ByVal oOnClick As Action) As ToolStripMenuItem
        ' The language IDs arrive as Integers from Load and are turned into this String parameter
        ' by VB's implicit conversion.
        Dim oItem As New ToolStripMenuItem(GetLangString(sLangID))
        ' For example, an iSecurity of 0 gives True without touching gsPermissions, while any
        ' other slot gives False only when its entry equals DBSecurity.USER_NONE.
        oItem.Enabled = (iSecurity = 0 OrElse gsPermissions(iSecurity) <> DBSecurity.USER_NONE)
        If Not oOnClick Is Nothing Then
            ' Each action is wrapped so that an exception while opening a form goes to moException
            ' instead of out of the Click event.
            AddHandler oItem.Click, Sub()
                                        Try
                                            oOnClick()
                                        Catch ex As Exception
                                            moException.HandleException(ex)
                                        End Try
                                    End Sub
        End If
        ' Items are appended in call order, so the order of calls in Load is the order shown in
        ' the menu.
        oItems.Add(oItem)
        Return oItem
    End Function

    ''' <summary>
    ''' For the forms that set their own icon and size.
    ''' </summary>
    Private Sub ShowForm(ByVal oForm As Form)
        ' ShowDialog does not dispose the form when it closes, so it is disposed here once the
        ' modal call returns.
        oForm.ShowDialog()
        oForm.Dispose()
    End Sub

    Private Sub ShowComponentMapping(ByVal uMappingFor As MappingFor)
        Dim ofrmSetComponents As New frmSetComponents
        ' The mapping target is set before the dialog is shown, so the form already has it when it
        ' loads.
        ofrmSetComponents.MappingFileFor = uMappingFor
        ShowForm(ofrmSetComponents)
    End Sub

    ''' <summary>
    ''' An accepted change of database closes the main window, so main validates the new database
    ''' and asks for the login again.
    ''' </summary>
    Private Sub ShowDatabaseSettings()
        Dim ofrmDatabaseSettings As New frmDatabaseSettings
        ShowFormWithProperties(ofrmDatabaseSettings, False)
        ' CloseMainScreen is read only after the dialog has returned.
        If ofrmDatabaseSettings.CloseMainScreen Then
            Me.Close()
        End If
    End Sub

    Private Sub ShowMasterFeedbank()
        RestoreFormLastStatus()
        ' The default instance is shown modally. Assigning Nothing afterwards disposes it, so the
        ' next click creates a fresh form.
        My.Forms.frmMasterFeedbank.ShowDialog()
        My.Forms.frmMasterFeedbank = Nothing
    End Sub

    ''' <summary>
    ''' Asks for the new feedbank's name, makes its file from the default user feedbank, then opens
    ''' the user feedbank form to fill it. A cancelled dialog makes nothing.
    ''' </summary>
    Private Sub CreateUserFeedbank()
        Dim ofrmInputBox As New frmInputBoxDialog
        Dim oFeedbank As New LanriVex.cFeedbank
        Dim sFeedbankName As String
        Dim iFeedbankIndex As Integer
        ofrmInputBox.InputBoxTitle = GetLangString(234)
        ofrmInputBox.InputBoxCaption = GetLangString(1036)
        ofrmInputBox.ShowDialog()
        ' The name is trimmed, so a name made only of spaces becomes empty and is treated like a
        ' cancel.
        sFeedbankName = ofrmInputBox.ReturnValue.Trim
        ' ReturnValue is read before Dispose, so the name is already held when the dialog is
        ' released.
        ofrmInputBox.Dispose()
        If sFeedbankName <> "" Then
            ' The error text is shown only when CreateFeedbank returns False. On success the user
            ' feedbank form opens instead.
            If oFeedbank.CreateFeedbank(iFeedbankIndex, sFeedbankName) Then
                ShowForm(New frmUserFeedbank)
            Else
                MessageBox.Show(oFeedbank.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    Private Sub ShowImportAnalysis()
        Dim ofrmImportAnalysis As New frmImportAnalysis
        ' Each open gets a new cImportFeedAnalysis, so nothing from an earlier import carries
        ' over.
        ofrmImportAnalysis.ImportedFeedAnalysis = New LanriVex.cImportFeedAnalysis
        ShowForm(ofrmImportAnalysis)
    End Sub

    Private Sub ShowCompositeAnalysisReport()
        Dim ofrmCompositeAnalysisRpt As New frmCompositeAnalysisRpt
        ' ReportLocation.FromMainMenu is set before the form is shown, so the report form knows it
        ' was opened from the main menu.
        ofrmCompositeAnalysisRpt.ReportLocation = ReportLocation.FromMainMenu
        ShowForm(ofrmCompositeAnalysisRpt)
    End Sub

    Private Sub ShowReportMaintenance()
        Dim oReport As New ElsaNix.cReport
        ' These two fixed strings pick which report set ShowMaintenance works on. A False return
        ' shows the report object's ErrorMessage.
        oReport.ApplicationName = "JALNENEX"
        oReport.ReportType = "UserFeedbankRpt"
        If Not oReport.ShowMaintenance() Then
            MessageBox.Show(oReport.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub ShowLicenseDetails()
        Dim ofrmLicenseInfo As New frmLicenseInfo
        ' The server check runs before SetUp, and SetUp runs before the dialog is shown.
        ofrmLicenseInfo.Check_License_on_Server(True)
        ofrmLicenseInfo.SetUp()
        ofrmLicenseInfo.ShowDialog()
    End Sub

    Private Sub frmMainScreen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Every way of closing the window passes through here, including Exit, the item that
            ' returns to the login and a database change. The user log is therefore saved each
            ' time, and a failure is only reported without cancelling the close.
            cInit.UserLog.SaveToLog()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
