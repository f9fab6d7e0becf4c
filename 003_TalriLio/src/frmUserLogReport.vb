' Builds a user activity log report from criteria chosen on the form: all users or a picked set,
' plus optional from and to dates. The date, checkbox and option handlers set
' mbLogCriteriaChanged. The show and print menu items call GenerateReport, which validates and
' fetches log data through a cUserLog only when that flag is set, then lays the rows out section
' by section in a cReport. The user lookup fills moUsersDataTable, which goes to cUserLog only in
' Selected Users mode. Header and footer text comes from SetReportHeaderFooter, and status events
' from both worker objects are shown in the status label.
Imports ZenroMex
Imports LanriVex
Imports PriroZo
Imports ElsaNix
Imports ElsaNix.mEnumerations
Public Class frmUserLogReport

    'Classes
    Private WithEvents moLogDetails As cUserLog

    'Form Variables
    Private mbGeneratingReport As Boolean = False
    ''' <summary>
    ''' Single-column table of user IDs picked in the lookup. It is passed to cUserLog only when
    ''' Selected Users is checked, and it keeps its rows until a new lookup selection replaces them.
    ''' </summary>
    Private moUsersDataTable As DataTable = Nothing
    ''' <summary>
    ''' Shared error handler used by every Catch block on the form, so it has to exist before any
    ''' other method runs.
    ''' </summary>
    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' Set to True by the date, checkbox and option handlers. GenerateReport queries the log again
    ''' only while it is True; otherwise it reuses the cUserLog left by the previous run.
    ''' </summary>
    Private mbLogCriteriaChanged As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so moReport_ShowStatus receives its messages. A new instance is created
    ''' each time GenerateReport gets past the data step.
    ''' </summary>
    Private WithEvents moReport As cReport = Nothing
    ''' <summary>
    ''' Guards the section-building block in GenerateReport and is cleared whenever fresh log data
    ''' is fetched.
    ''' </summary>
    Private mbReportGenerated As Boolean = False
    Private mbDataLoading As Boolean = False

    'Constants
    Private Const msSection_UserLogDetails As String = "UserLogDetails"
    ''' <summary>
    ''' These section names are matched against each report section's Name in GenerateReport to
    ''' choose which same-row text to write.
    ''' </summary>
    Private Const msSection_MappingRptHeader As String = "PageHeader"
    Private Const msSection_RptHeader As String = "ReportHeader"
    Private Const msSection_RptFooter As String = "ReportFooter"

#Region "Common Methods"
    ''' <summary>
    ''' Initialize common classes and variables, datables for DB and form data interaction
    '''  - Exceptions
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeCommonObjects()
        moException = New cException
        moUsersDataTable = New DataTable
        ' The lookup copies only the first selected column into this single UserID column.
        moUsersDataTable.Columns.Add("UserID", Type.GetType("System.String"))
        moGlobalGen = New cGlobalGen
    End Sub
    ''' <summary>
    ''' Destroys common classes and variables, datables and releases memory
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DestroyCommonObjects()
        ' Drops the references the form holds. FormClosing skips this while mbGeneratingReport is
        ' True.
        moException = Nothing
        moUsersDataTable = Nothing
        moLogDetails = Nothing
        moGlobalGen = Nothing
    End Sub

    ''' <summary>
    ''' Puts the form in its starting state: all users, both date filters off with pickers showing
    ''' today and disabled, and the user button off because it only applies to Selected Users.
    ''' Assigning these values can raise the CheckedChanged and ValueChanged handlers, which mark
    ''' the criteria as changed.
    ''' </summary>
    Private Sub SetDefaultStatus()
        Try
            'SubProgram Defaults 
            optAllUsers.Checked = True
            chkFromDate.Enabled = True
            dtpFromDate.Value = Today
            ' The pickers stay disabled until their checkbox is ticked; the CheckedChanged
            ' handlers switch them on and off.
            dtpFromDate.Enabled = False
            chkToDate.Enabled = True
            dtpToDate.Value = Today
            dtpToDate.Enabled = False
            lblStatus.Text = ""
            btnSelectUSer.Enabled = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Set the properties for the form
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFormProperties()
        Try
            ' The icon is taken from the main screen, and the window cannot be minimised or
            ' maximised.
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Icon = frmMainScreen.Icon
            Me.MinimizeBox = False
            Me.MaximizeBox = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the user list with GetUsers(True) and shows it in a multi-select lookup. On a positive
    ''' result, the first column of each selected row replaces the contents of moUsersDataTable. If
    ''' GetUsers returns False, no lookup is shown and the previous selection is kept.
    ''' </summary>
    Private Sub ShowLookUp_User()
        Dim oUser As New cUser
        Dim oLookup As New cLookup
        Dim iCount As Integer = 0
        Dim blnItemsFound As Boolean = False

        Dim oSelectedRow As DataRow = Nothing

        Try
            blnItemsFound = oUser.GetUsers(True)

            If blnItemsFound Then
                With oLookup
                    .AllowMultiSelect = True
                    .ShowSortingOptions = False
                    .ButtonsPosition = PriroZo.mGlobal.SetButtonsPosition.OnBottom
                    .DataSet = oUser.UserDataSet
                    .Caption = mGlobal.GetLangString(501)
                    .FormIcon = Me
                    .ShowSortedColumnLabel = True

                    If Not .DataSet Is Nothing Then
                        ' The renaming and hiding below read columns 0 through 4, so the user
                        ' table must have at least five columns whenever it has rows. Column 0 is
                        ' renamed to a language string and stays visible, while columns 1 to 4 are
                        ' hidden.
                        If .DataSet.Tables(0).Columns.Count > 0 Then
                            If .DataSet.Tables(0).Rows.Count > 0 Then
                                'Altered column name [HelpTex column was adedd to table] column 4 will be now 
                                'hidden. All other columns will be shifted by 1
                                .DataSet.Tables(0).Columns(0).ColumnName = mGlobal.GetLangString(214)
                                .HiddenColumnName(0) = .DataSet.Tables(0).Columns(1).ColumnName
                                .HiddenColumnName(1) = .DataSet.Tables(0).Columns(2).ColumnName
                                .HiddenColumnName(2) = .DataSet.Tables(0).Columns(3).ColumnName
                                .HiddenColumnName(3) = .DataSet.Tables(0).Columns(4).ColumnName
                            End If
                        End If
                    End If

                    ' When ShowLookup returns False or SelectedDataSet is Nothing, the rows are
                    ' not cleared, so the earlier user selection stays in effect.
                    If .ShowLookup Then
                        If Not .SelectedDataSet Is Nothing Then
                            moUsersDataTable.Rows.Clear()
                            For iCount = 0 To .SelectedDataSet.Tables(0).Rows.Count - 1
                                oSelectedRow = moUsersDataTable.NewRow()
                                ' Concatenating with an empty string stores the first column's
                                ' value as a String, matching the column type. For example, three
                                ' selected rows in the lookup leave exactly three rows here.
                                oSelectedRow(0) = "" & .SelectedDataSet.Tables(0).Rows(iCount).Item(0)
                                moUsersDataTable.Rows.Add(oSelectedRow)
                            Next
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oUser = Nothing
            oLookup = Nothing
        End Try
    End Sub
#End Region

#Region "Controls Methods"

    ''' <summary>
    ''' Validates the selection criteria of the form
    ''' </summary>
    ''' <returns>Boolean value determining whether the check suceeded or not</returns>
    ''' <remarks></remarks>
    Private Function ValidateSelectionCritera() As Boolean
        ' Checks two rules and stops at the first failure. Selected Users needs at least one row
        ' in moUsersDataTable. When both date filters are ticked, the from date must not be later
        ' than the to date: a from value one day after the to value fails, equal values pass, and
        ' an unticked filter is never compared. One warning box shows the failed rule's message,
        ' and an exception also yields False.
        Dim blnIsValid As Boolean = True
        Dim strMessage As String = ""

        Try
            If optSelectedUsers.Checked Then
                If Not moUsersDataTable Is Nothing Then
                    If moUsersDataTable.Rows.Count > 0 Then
                        'Do Nothing
                    Else
                        blnIsValid = False
                        strMessage = mGlobal.GetLangString(509)
                    End If
                Else
                    strMessage = mGlobal.GetLangString(509)
                    blnIsValid = False
                End If
            End If
            If blnIsValid Then
                If chkFromDate.Checked And chkToDate.Checked Then
                    If dtpFromDate.Value > dtpToDate.Value Then
                        strMessage = mGlobal.GetLangString(510)
                        blnIsValid = False
                    End If
                End If
            End If
            'Show error message if neccessary
            If Not blnIsValid Then
                MessageBox.Show(strMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            blnIsValid = False
            moException.HandleException(ex)
        Finally
            ValidateSelectionCritera = blnIsValid
        End Try
    End Function
    ''' <summary>
    ''' Start the routine for creating a report based on the objects properties
    ''' </summary>
    ''' <param name="bShowReport">Boolean Value to indiacte where to show 
    ''' the report or not</param>
    ''' <remarks></remarks>
    Private Function GenerateReport(ByVal bShowReport As Boolean) As Boolean
        ' Returns True once the report object has been built and, when printing, PrintReport has
        ' been called. It returns False when validation fails, the query fails or finds no
        ' entries, or an exception is raised. Both menu handlers ignore the result.
        Dim blnRet As Boolean = False
        Dim blnSuccess As Boolean = False
        Dim iCount As Integer = 0
        Dim iRow As Integer = 0
        Dim iFileCOunt As Integer = 0
        Dim oTextEle As New cTextElement
        Dim i As Integer = 0
        Dim j As Integer = 0
        Try


            ' With unchanged criteria, validation and the fetch are skipped, and the report is
            ' rebuilt from moLogDetails as the last run left it.
            If mbLogCriteriaChanged Then
                If ValidateSelectionCritera() Then
                    mbReportGenerated = False
                    ' A fresh cUserLog is created for each query, so users or dates from an
                    ' earlier run never carry over. With All Users checked, UsersToGetLog is left
                    ' unset, and an unticked date is not passed.
                    moLogDetails = New cUserLog
                    'Set the log details property with the users
                    If optSelectedUsers.Checked Then
                        moLogDetails.UsersToGetLog = moUsersDataTable
                    End If
                    'pass the dates we are going to use for the log query
                    If chkFromDate.Checked Then
                        moLogDetails.FromDateToGetLogDetails = dtpFromDate.Value
                    End If
                    If chkToDate.Checked Then
                        moLogDetails.ToDateToGetLogDetails = dtpToDate.Value
                    End If
                    'Call the function to get the log details
                    blnSuccess = moLogDetails.GetLogDetails
                    ' A query that succeeds but returns zero entries is treated as a failure after
                    ' informing the user, so no empty report is built.
                    If blnSuccess Then
                        If moLogDetails.NoOfLogDetails > 0 Then
                            blnSuccess = True
                        Else
                            blnSuccess = False
                            MessageBox.Show(mGlobal.GetLangString(518) & vbCr & mGlobal.GetLangString(519), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    blnSuccess = False
                End If
            Else
                blnSuccess = True
            End If
            If blnSuccess Then
                moReport = New cReport
                moReport.ApplicationName = "JALNENEX"
                moReport.ReportType = "UserLogReport"
                moReport.ShowRTFReport = True
                moReport.ShowExcelReport = True
                moReport.ShowPDFReport = True
                'If print is clicked view the report is set to false
                moReport.ViewReport = bShowReport
                ' ReportIcon and ReportCaption are set through the class name rather than this
                ' instance, so they are shared by cReport, not tied to moReport.
                cReport.ReportIcon = Me.Icon
                cReport.ReportCaption = mGlobal.GetLangString(508)
                If Not mbReportGenerated Then
                    If moReport.ReadReport Then
                        If moReport.StartReport Then
                            ' Each section in the report definition is opened, filled according to
                            ' its Type, and closed with EndSection before the next one. A section
                            ' whose StartSection returns False is skipped entirely.
                            For i = 0 To moReport.Sections.Count - 1
                                If moReport.StartSection(moReport.Sections(i).Name) Then
                                    Select Case moReport.Sections(i).Type
                                        Case EnumSectionType.ValueOnNextRow
                                            moReport.CurrentSection.Columns(0).HeaderText = mGlobal.GetLangString(214)
                                            moReport.CurrentSection.Columns(1).HeaderText = mGlobal.GetLangString(511)
                                            moReport.CurrentSection.Columns(2).HeaderText = mGlobal.GetLangString(512)
                                            moReport.CurrentSection.Columns(3).HeaderText = mGlobal.GetLangString(513)
                                            ' Every log entry produces its rows plus one spacer
                                            ' row. An entry with no changed files gets one row
                                            ' with the user, login and logout. An entry with N
                                            ' files gets N rows: the first also carries the user
                                            ' and times, and each carries one file name. For
                                            ' example, an entry with two files yields three rows:
                                            ' user, times and file 1; file 2 alone; then the
                                            ' spacer.
                                            For iCount = 0 To moLogDetails.NoOfLogDetails - 1
                                                If moLogDetails.NoOfFilesChanged(iCount) = 0 Then
                                                    iRow = moReport.CurrentSection.AddRow
                                                    moReport.CurrentSection.CellValue(1, iRow) = moLogDetails.UserID(iCount)
                                                    moReport.CurrentSection.CellValue(2, iRow) = moLogDetails.LogInTime(iCount)
                                                    moReport.CurrentSection.CellValue(3, iRow) = moLogDetails.LogOutTime(iCount)
                                                Else
                                                    For iFileCOunt = 0 To moLogDetails.NoOfFilesChanged(iCount) - 1
                                                        iRow = moReport.CurrentSection.AddRow
                                                        If iFileCOunt = 0 Then
                                                            moReport.CurrentSection.CellValue(1, iRow) = moLogDetails.UserID(iCount)
                                                            moReport.CurrentSection.CellValue(2, iRow) = moLogDetails.LogInTime(iCount)
                                                            moReport.CurrentSection.CellValue(3, iRow) = moLogDetails.LogOutTime(iCount)
                                                        End If
                                                        moReport.CurrentSection.CellValue(4, iRow) = moLogDetails.ChangedFileName(iCount, iFileCOunt)
                                                    Next
                                                End If

                                                ' Tab characters in the first three cells of this
                                                ' extra row separate one log entry from the next.
                                                iRow = moReport.CurrentSection.AddRow
                                                moReport.CurrentSection.CellValue(1, iRow) = vbTab
                                                moReport.CurrentSection.CellValue(2, iRow) = vbTab
                                                moReport.CurrentSection.CellValue(3, iRow) = vbTab
                                            Next
                                        Case EnumSectionType.ValueOnSameRow
                                            ' Same-row sections are chosen by name; a name
                                            ' matching none of the three constants gets no cell
                                            ' value.
                                            Select Case moReport.Sections(i).Name
                                                Case msSection_MappingRptHeader
                                                    ' oTextEle is created once per call and is added to
                                                    ' RenderObjects only for the page header section.
                                                    moReport.RenderObjects.Add(oTextEle)
                                                    moReport.CurrentSection.CellValue(1) = mGlobal.GetLangString(508)
                                                Case msSection_RptFooter
                                                    moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(False)

                                                Case msSection_RptHeader
                                                    moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(True)
                                            End Select
                                    End Select
                                    moReport.EndSection()
                                End If
                            Next
                            moReport.EndReport()
                        End If
                    End If
                End If
                ' This runs whenever blnSuccess is True, including when the criteria were
                ' unchanged and the section block was skipped; viewing depends on the ViewReport
                ' value set above.
                If Not bShowReport Then
                    'If view report button is clicked the PrintReport method
                    'should not be called. ShowReport Method will be called from with the 
                    ' PrintReport method.
                    moReport.PrintReport()
                End If
                blnRet = True
            End If
        Catch ex As Exception
            blnRet = False
            moException.HandleException(ex)
        Finally
            GenerateReport = blnRet
        End Try
    End Function

    ''' <summary>
    ''' Reads the stored report settings and turns the header or footer setting into text by
    ''' matching it against language strings. One match gives the company name; the others give the
    ''' current short date or a labelled phone, fax or email. The header and footer branches use the
    ''' same mapping. An empty setting, no match, a False GetReportSettings or an exception all
    ''' return an empty string.
    ''' </summary>
    Private Function SetReportHeaderFooter(ByVal bForReportHeader As Boolean) As String
        Dim sRet As String = ""

        Try
            If cReportSettings.GetReportSettings Then
                If bForReportHeader Then
                    If Not cReportSettings.HeaderSettings = "" Then
                        Select Case cReportSettings.HeaderSettings
                            ' The stored setting must equal the current language's string exactly
                            ' for a case to match.
                            Case mGlobal.GetLangString(392)
                                sRet = cCompany.CompanyName
                            Case mGlobal.GetLangString(393)
                                sRet = FormatDateTime(Now, vbShortDate)
                            Case mGlobal.GetLangString(394)
                                sRet = mGlobal.GetLangString(53) & " :-" & cCompany.Phone
                            Case mGlobal.GetLangString(412)
                                sRet = mGlobal.GetLangString(54) & " :-" & cCompany.Fax
                            Case mGlobal.GetLangString(413)
                                sRet = mGlobal.GetLangString(319) & " :-" & cCompany.Email
                        End Select
                    End If
                Else
                    If Not cReportSettings.FooterSettings = "" Then
                        Select Case cReportSettings.FooterSettings
                            Case mGlobal.GetLangString(392)
                                sRet = cCompany.CompanyName
                            Case mGlobal.GetLangString(393)
                                sRet = FormatDateTime(Now, vbShortDate)
                            Case mGlobal.GetLangString(394)
                                sRet = mGlobal.GetLangString(53) & " :-" & cCompany.Phone
                            Case mGlobal.GetLangString(412)
                                sRet = mGlobal.GetLangString(54) & " :-" & cCompany.Fax
                            Case mGlobal.GetLangString(413)
                                sRet = mGlobal.GetLangString(319) & " :-" & cCompany.Email
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SetReportHeaderFooter = sRet

        End Try
    End Function
#End Region

#Region "Form and Control Events"
    ''' <summary>
    ''' Unticking resets the picker to today, so a later tick starts from today. GenerateReport
    ''' reads the picker only while its box is ticked.
    ''' </summary>
    Private Sub chkFromDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFromDate.CheckedChanged
        If chkFromDate.Checked Then
            dtpFromDate.Enabled = True
        Else
            dtpFromDate.Enabled = False
            dtpFromDate.Value = Today
        End If
        mbLogCriteriaChanged = True
    End Sub

    Private Sub chkToDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToDate.CheckedChanged
        If chkToDate.Checked Then
            dtpToDate.Enabled = True
        Else
            dtpToDate.Enabled = False
            dtpToDate.Value = Today
        End If
        mbLogCriteriaChanged = True
    End Sub

    ''' <summary>
    ''' The two option handlers together enable btnSelectUSer exactly when Selected Users is the
    ''' checked option, and each marks the criteria as changed.
    ''' </summary>
    Private Sub optAllUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllUsers.CheckedChanged
        If optAllUsers.Checked Then
            btnSelectUSer.Enabled = False
        Else
            btnSelectUSer.Enabled = True
        End If
        mbLogCriteriaChanged = True
    End Sub

    Private Sub optSelectedUsers_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectedUsers.CheckedChanged
        If optSelectedUsers.Checked Then
            btnSelectUSer.Enabled = True
        Else
            btnSelectUSer.Enabled = False
        End If
        mbLogCriteriaChanged = True
    End Sub

    ''' <summary>
    ''' Cleanup is skipped while mbGeneratingReport is True.
    ''' </summary>
    Private Sub frmUserLogReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not mbGeneratingReport Then
            DestroyCommonObjects()
        End If
    End Sub

    ''' <summary>
    ''' InitializeCommonObjects runs before the Try so that moException exists for the Catch below
    ''' and for every later handler. Captions are loaded before SetDefaultStatus assigns the
    ''' starting values.
    ''' </summary>
    Private Sub frmUserLogReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeCommonObjects()
        Try
            SetFormProperties()
            LoadFromLanguageFie()
            SetDefaultStatus()
            oToolStrip.Focus()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ShowLookUp_User catches its own errors inside its Try; this outer Catch covers anything
    ''' thrown while its objects are created before that Try.
    ''' </summary>
    Private Sub btnSelectUSer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectUSer.Click
        Try
            ShowLookUp_User()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Any change to the picker marks the criteria as changed, including the reset to today when
    ''' its checkbox is unticked.
    ''' </summary>
    Private Sub dtpFromDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFromDate.ValueChanged
        mbLogCriteriaChanged = True
    End Sub

    Private Sub dtpToDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpToDate.ValueChanged
        mbLogCriteriaChanged = True
    End Sub


    ''' <summary>
    ''' Passing True sets ViewReport and keeps PrintReport from being called.
    ''' </summary>
    Private Sub mnuShowReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShowReport.Click
        Try
            GenerateReport(True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Passing False builds the report with ViewReport off and then calls PrintReport.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        Try
            GenerateReport(False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refresh repaints the status strip immediately, so each message shows during long report work
    ''' instead of only after it finishes.
    ''' </summary>
    Private Sub moReport_ShowStatus(ByVal sStatus As String) Handles moReport.ShowStatus
        lblStatus.Text = sStatus
        oStatusStrip.Refresh()
    End Sub


    ''' <summary>
    ''' Messages raised by cUserLog through DisplayStatus are shown the same way, with an immediate
    ''' repaint.
    ''' </summary>
    Private Sub moLogDetails_DisplayStatus(ByVal sMessage As String) Handles moLogDetails.DisplayStatus
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
    End Sub

    Private Sub oToolStrip_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles oToolStrip.ItemClicked
        'DO NOT REMOVE THIS EMPTY EVENT HANDLER - THIS IS NEEDED TO TURN OFF THE OLD VB6 CODE HERE
    End Sub
#End Region

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFie()
        ' Every caption comes from a numbered language string, so the displayed text follows the
        ' active language file.
        Try
            Me.Text = GetLangString(169)
            grpDateSelection.Text = GetLangString(1004)
            chkFromDate.Text = GetLangString(1005)
            chkToDate.Text = GetLangString(1006)
            grpUserSelection.Text = GetLangString(1071)
            optSelectedUsers.Text = GetLangString(1072)
            optAllUsers.Text = GetLangString(1073)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
