''' <summary>
''' Lets the user export composites to an XF1 or XML file (a TAGS option also exists), taking either
''' a set handed in by the caller through CompositesToExport, every composite of the default mill,
''' or composites picked from a lookup for a chosen mill. Load creates the shared exception and
''' helper objects, fills the mill list, applies default control states and restores the last file
''' used for the chosen format. Selections collect in moCompDataToGet, a row table cloned from
''' cComposite_Master, and mbComposieSelectionChanged records whether that table must be turned into
''' composite data again before the next export. On export the master composite loads its composites
''' from that table, a cImportExportComposites writes the file, and both report progress through
''' events that update the status strip.
''' </summary>
Public Class frmExportComposite

#Region "Variable declarations:"
    ''' <summary>
    ''' Created in Load before anything else runs; every handler sends caught exceptions through it,
    ''' and DestroyCommonObjets clears it when the form closes.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

    ''' <summary>
    ''' Declared WithEvents so its ShowMessage event reaches the status label; the handler follows
    ''' whichever instance is currently assigned, and several paths replace this field with a new
    ''' instance.
    ''' </summary>
    Private WithEvents moMasterComposite As LanriVex.cComposite_Master = Nothing
    ''' <summary>
    ''' Also WithEvents, for DisplayStatus; a new instance is created for each export in
    ''' btnExport_Click.
    ''' </summary>
    Private WithEvents moExportComposite As LanriVex.cImportExportComposites = Nothing

    ''' <summary>
    ''' While True, FormClosing cancels every close request and the common objects are kept.
    ''' </summary>
    Private mbExportingData As Boolean = False
    ''' <summary>
    ''' Set by the caller through ExportAlreadySelectedComposites; when True the composite selection
    ''' group stays disabled and btnExport_Click exports moMasterComposite as given instead of
    ''' building it from moCompDataToGet.
    ''' </summary>
    Private mbExportAlreadySelectedComposites As Boolean = False
    ''' <summary>
    ''' Index of the default mill in cboMills, or -1 when FillMills found none;
    ''' optSelectComposites_CheckedChanged preselects a mill only when it is not -1.
    ''' </summary>
    Private miDefaultMillIndex As Integer = 0
    Private mbOtherFormLoaded As Boolean = False

    ''' <summary>
    ''' Rows naming the composites to export, in the column layout of the table cloned from
    ''' cComposite_Master; Nothing until GetLookupDatasetOfComposite rebuilds it, and set back to
    ''' Nothing whenever the selection mode changes.
    ''' </summary>
    Private moCompDataToGet As DataTable = Nothing
    Private msDefaultMill As String = ""
    ''' <summary>
    ''' True when the selection has changed since composites were last built from it; in the normal
    ''' path btnExport_Click refuses to export while it is False.
    ''' </summary>
    Private mbComposieSelectionChanged As Boolean = False

    ''' <summary>
    ''' Config keys under which the last file chosen for each format is saved after a successful
    ''' export and read back by GetLastExportFile.
    ''' </summary>
    Private Const msLastXF1ExportFile As String = "LastXF1ExportFile"
    Private Const msLastXMLExportFile As String = "LastXMLExportFile"

    ''' <summary>
    ''' Nesting depth that GetNestedComposite writes into each CompLevel value; raised before each
    ''' recursive call and lowered after it, so it is back at its starting value when the outer call
    ''' returns.
    ''' </summary>
    Private miCurrentLevel As Integer = 0
    ''' <summary>
    ''' Built in Load with Name, SourceID, MillID and an Int16 CompLevel column, the same columns
    ''' GetNestedComposite fills.
    ''' </summary>
    Private moDT_CompositeLevel As DataTable = Nothing
#End Region

    Friend WriteOnly Property ExportAlreadySelectedComposites() As Boolean
        Set(value As Boolean)
            mbExportAlreadySelectedComposites = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the composites for the pre-selected path; if it is still Nothing when Export is
    ''' pressed with ExportAlreadySelectedComposites True, btnExport_Click exports nothing and shows
    ''' no message.
    ''' </summary>
    Friend WriteOnly Property CompositesToExport() As LanriVex.cComposite_Master
        Set(value As LanriVex.cComposite_Master)
            moMasterComposite = value
        End Set
    End Property

    Private Sub frmExportComposite_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused while an export is flagged as running, so the objects it uses are not
        ' released under it.
        If Not mbExportingData Then
            DestroyCommonObjets()
        Else 'Exporting data: 
            e.Cancel = True
        End If
    End Sub

    'Begin: Last export file
    Private Sub GetLastExportFile()
        ' Reads the stored path for the current format and shows it only if that file still
        ' exists; an empty or missing path leaves the label and export button as they were.
        Dim sLastExportFile As String = ""

        Try
            If Me.optXF1.Checked Then
                mGlobal.GetKeyValueFromConfig(msLastXF1ExportFile, sLastExportFile)
            ElseIf Me.optXML.Checked Then
                mGlobal.GetKeyValueFromConfig(msLastXMLExportFile, sLastExportFile)
            End If

            If sLastExportFile.Trim <> "" Then
                If IO.File.Exists(sLastExportFile) Then
                    Me.lblFileToExport.Text = sLastExportFile

                    ' Export is enabled from a restored path only in all-composites mode, because
                    ' select mode first needs a lookup selection.
                    If Me.optAllComposites.Checked Then
                        Me.btnExport.Enabled = True
                    Else
                        Me.btnExport.Enabled = False
                    End If

                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub
    'End: Last export file

#Region "Initialization and destruction:"
    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

    ''' <summary>
    ''' Releases the form's references on close; FormClosing calls it only when no export is flagged
    ''' as running.
    ''' </summary>
    Private Sub DestroyCommonObjets()
        moGlobalGen = Nothing
        moException = Nothing
        moMasterComposite = Nothing
        moCompDataToGet = Nothing

        moExportComposite = Nothing
    End Sub

    Private Sub SetDefaultStatus()
        Try
            ' Starting layout: XF1 format, with export and composite lookup disabled until a file
            ' and a mill are chosen.
            Me.optXF1.Checked = True
            Me.btnExport.Enabled = False
            Me.btnSelectComposite.Enabled = False
            Me.btnSelectFile.Enabled = True
            Me.grpMillCompSelection.Enabled = False

            ' Composites handed in by the caller cannot be reselected, so the whole selection
            ' group is locked in that case.
            If mbExportAlreadySelectedComposites Then
                Me.grpCompositeSelection.Enabled = False
            Else
                Me.grpCompositeSelection.Enabled = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        Finally

        End Try
    End Sub

    Private Function FillMills() As Boolean
        Dim iCount As Integer = 0
        Dim bSuccess As Boolean = False
        Dim oRow As DataRow = Nothing
        Dim oMillData As DataTable = Nothing
        Dim oMill As LanriVex.cMill = Nothing

        Try
            Me.cboMills.Items.Clear()
            ' Starting at -1 means a list with no default mill leaves the index at -1; if several
            ' mills are marked default, the last one in the loop wins.
            Me.miDefaultMillIndex = -1

            oMill = New LanriVex.cMill

            If oMill.GetMills(True) Then 'Reverse the names (ie. put the default mill name in the first position)
                For iCount = 0 To oMill.NoOfMills - 1
                    Me.cboMills.Items().Add(oMill.MillID(iCount))

                    If oMill.IsMillSetAsDefault(iCount) Then
                        miDefaultMillIndex = iCount
                        msDefaultMill = oMill.MillID(iCount)
                    End If
                Next

                ' Success means the mills were read, even if none of them is marked default.
                bSuccess = True
            Else
                'Nothing --> There are no mills 

            End If

        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' Assigned in Finally so the caller gets False whenever an exception was handled.
            FillMills = bSuccess
        End Try
    End Function

    Private Sub SelectFileToExport()
        Dim oExportFileDlg As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Dim iDlgResult As Integer
        Dim sFullFileName As String = ""

        Try
            ' Stays True if the dialog is cancelled; only an OK result resets it.
            mbOtherFormLoaded = True

            'Sets the initial state of the dialog
            If Me.optXF1.Checked Then
                oExportFileDlg.Title = mGlobal.GetLangString(439) 'Specify XF1 file
                oExportFileDlg.Filter = "XF1 Files(*.XF1)|*.XF1"
            Else
                oExportFileDlg.Title = mGlobal.GetLangString(440) 'Specify XML file
                oExportFileDlg.Filter = "XML Files(*.XML)|*.XML"
            End If

            ' Opens in the folder of the path currently shown, so a restored last file puts the
            ' user back in the folder used before.
            oExportFileDlg.InitialDirectory = mGlobal.GetFolderFromFilePath(Me.lblFileToExport.Text)
            iDlgResult = oExportFileDlg.ShowDialog()

            If iDlgResult = System.Windows.Forms.DialogResult.OK Then
                mbOtherFormLoaded = False

                'the user has selected a file, either to open or create
                sFullFileName = System.IO.Path.GetFullPath(oExportFileDlg.FileName)
                oExportFileDlg.Dispose()

                ' The full path goes into the label, which is the only place btnExport_Click reads
                ' the target file from.
                Me.lblFileToExport.Text = sFullFileName

                If Me.lblFileToExport.Text.Trim <> "" Then
                    Me.btnExport.Enabled = True
                Else
                    Me.btnExport.Enabled = False
                End If

            ElseIf iDlgResult = System.Windows.Forms.DialogResult.Cancel Then
                'The user pressed the 'Cancel' button - do nothing
            Else

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oExportFileDlg.Dispose()
            oExportFileDlg = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Replaces moMasterComposite with a new instance and moCompDataToGet with an empty clone
    ''' table, so any earlier selection is discarded, then loads the lookup dataset for one mill:
    ''' the default mill in all-composites mode, otherwise the mill shown in cboMills.
    ''' </summary>
    Private Sub GetLookupDatasetOfComposite(ByRef oDataset As DataSet)

        Try
            Dim oRow As DataRow = Nothing
            Dim oRow2 As DataRow = Nothing

            If oDataset Is Nothing Then
                oDataset = New DataSet
            End If


            moMasterComposite = New LanriVex.cComposite_Master
            moCompDataToGet = moMasterComposite.GetCloneTableForComposite

            If Me.optAllComposites.Checked Then
                moMasterComposite.MillIDToGetComposites = msDefaultMill
            Else
                moMasterComposite.MillIDToGetComposites = Me.cboMills.Text
            End If

            oDataset = moMasterComposite.GetCompositeLookupDataset

            If oDataset IsNot Nothing Then
                If Me.optAllComposites.Checked Then
                    ' In all-composites mode every lookup row is copied at once, with the second
                    ' and third columns swapped, so a lookup row (A, B, C) becomes (A, C, B);
                    ' select mode leaves the table empty for btnSelectComposite_Click to fill.
                    For Each oRow2 In oDataset.Tables(0).Rows

                        oRow = moCompDataToGet.NewRow
                        oRow(0) = oRow2(0)
                        oRow(1) = oRow2(2)
                        oRow(2) = oRow2(1)

                        moCompDataToGet.Rows.Add(oRow)
                    Next
                End If
            Else
                ' With no lookup data the table is dropped, which btnExport_Click treats as
                ' nothing to export.
                moCompDataToGet = Nothing
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    Private Sub SetExportButtonStatus()
        Try
            ' Called after any change of format or selection mode, so an old status message is
            ' cleared first.
            Me.lblStatus.Text = ""

            'Begin: Fix issue regarding keeping both status in sync
            'see let the correct export button be disabled/enabled
            If Me.optSelectComposites.Checked Then
                ' Select mode opens the mill and composite controls; all-composites mode locks
                ' them because it always uses the default mill.
                Me.grpMillCompSelection.Enabled = True
                Me.btnExport.Enabled = False
            Else
                Me.grpMillCompSelection.Enabled = False

                If Me.lblFileToExport.Text.Trim <> "" Then
                    Me.btnExport.Enabled = True
                End If
            End If

            'End: Fix issue regarding keeping both status in sync

            If Not mbExportAlreadySelectedComposites Then
                mbComposieSelectionChanged = True
                moMasterComposite = New LanriVex.cComposite_Master
            End If

            ' This last check sets the export button from the file path alone and replaces
            ' whatever the mode block above set.
            If Me.lblFileToExport.Text.Trim <> "" Then
                Me.btnExport.Enabled = True
            Else
                Me.btnExport.Enabled = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

#End Region

#Region "Form level events:"

    Private Sub frmExportComposite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs outside the Try so the handler below already has an exception object to use.
        InitializeCommonObjects()

        Try
            LoadFromLangugeFile()

            If FillMills() Then
                'All good
            Else
                'Problem
            End If

            ' Runs after FillMills; GetLastExportFile then reads the format and mode options set
            ' here.
            SetDefaultStatus()

            GetLastExportFile()

            ' CompLevel is typed Int16 so the nesting depth is stored as a number rather than as
            ' text like the other columns.
            moDT_CompositeLevel = New DataTable
            moDT_CompositeLevel.Columns.Add("Name")
            moDT_CompositeLevel.Columns.Add("SourceID")
            moDT_CompositeLevel.Columns.Add("MillID")
            moDT_CompositeLevel.Columns.Add("CompLevel", Type.GetType("System.Int16"))

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "GUI Events"
    Private Sub optSelectComposites_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSelectComposites.CheckedChanged
        ' Switching mode drops the current selection and marks it changed, so the next export
        ' rebuilds from scratch.
        moCompDataToGet = Nothing
        mbComposieSelectionChanged = True

        If miDefaultMillIndex <> -1 Then
            ' Setting the index raises cboMills_SelectedIndexChanged, which enables the composite
            ' lookup button and clears any rows.
            cboMills.SelectedIndex = miDefaultMillIndex
        Else
            'Nothing
        End If

        SetExportButtonStatus()
    End Sub

    Private Sub optAllComposites_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllComposites.CheckedChanged
        moCompDataToGet = Nothing
        mbComposieSelectionChanged = True
        ' All-composites mode always uses the default mill, so the mill choice is cleared, which
        ' through cboMills_SelectedIndexChanged also disables the lookup button.
        cboMills.SelectedIndex = -1

        SetExportButtonStatus()
    End Sub

    Private Sub optXF1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXF1.CheckedChanged
        ' The path is cleared first so a file of the other format is never left shown;
        ' GetLastExportFile then restores this format's last file if it still exists.
        Me.lblFileToExport.Text = ""
        SetExportButtonStatus()
        GetLastExportFile()
    End Sub

    Private Sub optXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXML.CheckedChanged
        Me.lblFileToExport.Text = ""
        SetExportButtonStatus()
        GetLastExportFile()
    End Sub

    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Try
            SelectFileToExport()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub moExportComposite_DisplayStatus(ByVal sMessage As String) Handles moExportComposite.DisplayStatus
        ' Refresh repaints the strip at once so each message shows while the export is still
        ' running on this thread.
        Me.lblStatus.Text = sMessage
        Me.oStatusStrip.Refresh()
    End Sub

    Private Sub btnSelectComposite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectComposite.Click
        Dim oDataset As DataSet = Nothing
        Dim oLookup As PriroZo.cLookup = Nothing
        Dim oRow As DataRow = Nothing
        Dim oRow2 As DataRow

        Try
            ' Each lookup starts from a fresh, empty table, so a new pick replaces the previous
            ' selection rather than adding to it.
            GetLookupDatasetOfComposite(oDataset)

            If oDataset IsNot Nothing Then
                If oDataset.Tables(0).Rows.Count > 0 Then
                    oLookup = New PriroZo.cLookup
                    With oLookup
                        .AllowMultiSelect = True
                        .Caption = mGlobal.GetLangString(416) 'Lookup a Composite
                        .DataSet = oDataset
                        .ShowSortingOptions = False
                        .FormIcon = Me
                        .ShowSortedColumnLabel = True
                        .ShowLookup()

                        If .SelectedDataSet IsNot Nothing Then
                            mbComposieSelectionChanged = True
                            For Each oRow2 In .SelectedDataSet.Tables(0).Rows
                                ' Same column swap as in GetLookupDatasetOfComposite: lookup
                                ' columns 0, 2 and 1 fill table columns 0, 1 and 2.
                                oRow = moCompDataToGet.NewRow
                                oRow(0) = oRow2(0)
                                oRow(1) = oRow2(2)
                                oRow(2) = oRow2(1)

                                moCompDataToGet.Rows.Add(oRow)
                            Next

                            SetExportButtonStatus()
                        End If
                    End With
                Else
                    ' Message 417 is shown both for an empty lookup and for no lookup data at all.
                    MessageBox.Show(mGlobal.GetLangString(417), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(mGlobal.GetLangString(417), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub cboMills_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMills.SelectedIndexChanged
        If Me.cboMills.SelectedIndex <> -1 Then
            Me.btnSelectComposite.Enabled = True
        Else
            Me.btnSelectComposite.Enabled = False
        End If

        ' Rows picked for another mill are removed, so a selection never mixes mills.
        If moCompDataToGet IsNot Nothing Then
            If moCompDataToGet.Rows.Count > 0 Then
                moCompDataToGet.Rows.Clear()
            End If
        End If

        Me.lblStatus.Text = ""
        mbComposieSelectionChanged = True
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim bGood As Boolean = True

        Try
            ' Pre-selected path: the composites handed in are exported as they are, and only their
            ' presence is checked.
            If mbExportAlreadySelectedComposites Then
                If moMasterComposite Is Nothing Then
                    bGood = False
                Else
                    bGood = True
                End If
            Else
                ' A selection already turned into composites by an earlier export is not built
                ' again; message 460 is shown until the selection changes.
                If mbComposieSelectionChanged Then
                    If Me.optAllComposites.Checked Then
                        ' Passing Nothing discards the returned dataset; only the rebuilt
                        ' moCompDataToGet and moMasterComposite matter here, and in this mode they
                        ' hold every composite of the default mill.
                        GetLookupDatasetOfComposite(Nothing)
                    End If

                    If moCompDataToGet IsNot Nothing Then
                        If moCompDataToGet.Rows.Count > 0 Then
                            bGood = True
                        Else
                            bGood = False
                        End If
                    Else
                        bGood = False
                    End If

                    If bGood Then
                        ' The master composite loads full composite data from the selected rows,
                        ' including composites nested inside them, with the default batch weight
                        ' as the total amount.
                        moMasterComposite.IncludeCompositeWithinComposites = True
                        moMasterComposite.CompositeDataToGetComposites = moCompDataToGet
                        moMasterComposite.TotalCompositeAmount_FED = LanriVex.cProgramSettings.DefaultBatchWeight
                        bGood = moMasterComposite.GetComposites_New

                        ' Cleared even when loading fails, so pressing Export again shows message
                        ' 460 until the selection changes.
                        mbComposieSelectionChanged = False

                        ' A load that yields no composites stops the export with message 459.
                        If moMasterComposite.NoOfCompositesInMasterFeedbank = 0 Then
                            bGood = False
                            MessageBox.Show(mGlobal.GetLangString(459), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    Else
                        If Me.optAllComposites.Checked Then
                            MessageBox.Show(mGlobal.GetLangString(459), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show(mGlobal.GetLangString(460), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    MessageBox.Show(mGlobal.GetLangString(460), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            If bGood Then
                moExportComposite = New LanriVex.cImportExportComposites
                With moExportComposite
                    .FileToExport = Me.lblFileToExport.Text

                    If Me.optXF1.Checked Then
                        ' Only XF1 sets ingredients to export as plain amounts rather than
                        ' percentages; XML and TAGS leave that exporter setting as it was.
                        .ExportIngAsPercent = False
                        .TypeOfExport = LanriVex.mGlobal.ImportExportData.XF1
                    ElseIf Me.optXML.Checked Then
                        .TypeOfExport = LanriVex.mGlobal.ImportExportData.XML
                    ElseIf Me.optTAGS.Checked Then
                        .TypeOfExport = LanriVex.mGlobal.ImportExportData.TAGS
                    End If

                    .MasterComposites = moMasterComposite

                    If .ExportComposites Then
                        Me.btnExport.Enabled = False

                        ' Only XF1 and XML paths are remembered; a TAGS export saves no path.
                        If Me.optXF1.Checked Then
                            mGlobal.SaveKeyToConfig(msLastXF1ExportFile, Me.lblFileToExport.Text)
                        ElseIf Me.optXML.Checked Then
                            mGlobal.SaveKeyToConfig(msLastXMLExportFile, Me.lblFileToExport.Text)
                        End If

                        If moCompDataToGet IsNot Nothing Then
                            ' The selection is emptied after a successful export, so another
                            ' export needs a new selection first.
                            moCompDataToGet.Rows.Clear()
                        End If

                    Else
                        ' On failure the exporter's own error text is shown and the button stays
                        ' enabled for a retry.
                        MessageBox.Show(moExportComposite.ErrorMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End With

            Else
                'Unable to export
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub moMasterComposite_ShowMessage(ByVal sMessage As String) Handles moMasterComposite.ShowMessage
        ' Refresh makes the message visible at once while the master composite is still loading.
        Me.lblStatus.Text = sMessage
        Me.oStatusStrip.Refresh()
    End Sub

    ''' <summary>
    ''' Records the composite described by oCompData as one row at the current depth, reading index
    ''' 0 before the loop, then recurses into every feed that is itself a composite, passing a
    ''' one-row table of that feed's name, source and mill; a composite holding X, which holds Y,
    ''' gives rows at levels 0, 1 and 2 when the depth starts at 0.
    ''' </summary>
    Private Sub GetNestedComposite(ByVal oCompData As DataTable)
        Dim iCompCount As Integer = 0
        Dim iFeedCount As Integer = 0
        Dim oComp As LanriVex.cComposite_Master = Nothing
        Dim oRow As DataRow = Nothing
        Dim oRow2 As DataRow = Nothing
        Dim oNewData As DataTable = Nothing
        Dim oCompData2 As DataTable = Nothing

        Try
            oComp = New LanriVex.cComposite_Master
            oComp.CompositeDataToGetComposites = oCompData

            If oComp.GetComposites(False) Then
                If moDT_CompositeLevel IsNot Nothing Then
                    oRow = moDT_CompositeLevel.NewRow
                    With oRow
                        .Item("Name") = oComp.CompositeName(iCompCount)
                        .Item("SourceID") = oComp.CompositeSourceID(iCompCount)
                        .Item("MillID") = oComp.CompositeMillID(iCompCount)
                        .Item("CompLevel") = Me.miCurrentLevel
                    End With

                    moDT_CompositeLevel.Rows.Add(oRow)
                End If

                For iCompCount = 0 To oComp.NoOfCompositesInMasterFeedbank - 1
                    For iFeedCount = 0 To oComp.NoOfFeedsInComposites(iCompCount) - 1
                        If oComp.FeedDetails(iCompCount).IsFeedAsComposite(iFeedCount) Then
                            ' Clone copies only the columns, so each nested call gets a table
                            ' holding just this feed's row.
                            oCompData2 = oCompData.Clone
                            oRow2 = oCompData2.NewRow

                            With oRow2
                                .Item("Name") = oComp.FeedDetails(iCompCount).FeedName(iFeedCount)
                                .Item("SourceID") = oComp.FeedDetails(iCompCount).FeedSourceID(iFeedCount)
                                .Item("Mill_ID") = oComp.FeedDetails(iCompCount).FeedMillID(iFeedCount)
                            End With

                            oCompData2.Rows.Add(oRow2)

                            ' The counter is incremented before descending and decremented on
                            ' return.
                            Me.miCurrentLevel += 1
                            GetNestedComposite(oCompData2)
                            Me.miCurrentLevel -= 1
                        Else
                            'Nothing
                        End If
                    Next
                Next

            Else
                'An error in getting an MasterComposite's composites data
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try


    End Sub

    Private Sub optTAGS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optTAGS.CheckedChanged
    End Sub
#End Region


    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLangugeFile()
        Try
            ' Captions come from the language file by number; the mill and composite labels get a
            ' leading asterisk.
            Me.Text = GetLangString(1018)
            grpSelectFormat.Text = GetLangString(1041)
            lblExportType.Text = GetLangString(1042)
            grpCompositeSelection.Text = GetLangString(1043)
            lblSelectMill.Text = "* " & GetLangString(1010)
            lblComposite.Text = "* " & GetLangString(550)
            optSelectComposites.Text = GetLangString(1044)
            optAllComposites.Text = GetLangString(1045)
            lblSelectFile.Text = GetLangString(660)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
