' Lets the user choose a composite file in one of four formats (XF1, XML, XML as fed, BMXML),
' reads it through moImportComposites, lists the composites it contains in a grid, and imports the
' rows the user ticks. Load creates the helper objects, builds the grid columns, fills the pricing
' units and restores the last imported path for the checked format from config. The select-file
' and Load buttons hand the path, mill and format to the importer, call ReadFile, and on success
' fill the grid. Ticking rows updates the buttons and a shared list of mismatched-feed positions
' that drives the missing-feeds link. Import writes the edited row values back to the importer,
' runs ImportComposites, and on success saves the path for next time.
Imports System.IO
Imports LanriVex.mGlobal
Imports PriroZo.cGlobalGen

Public Class frmImportComposites

#Region "Commmon Dialog Object and Form Variables"
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    ''' <summary>
    ''' Declared WithEvents so its DisplayStatus messages reach the status bar. It holds the file
    ''' settings, the mismatched-feed list and the MasterComposites read from the file.
    ''' </summary>
    Private WithEvents moImportComposites As LanriVex.cImportExportComposites = Nothing
    Private WithEvents moMasterComposites As LanriVex.cComposite_Master = Nothing
    ''' <summary>
    ''' Set while a file is being chosen and read; FormClosing cancels any close request while it is
    ''' True, since the DoEvents calls during the read let close requests arrive.
    ''' </summary>
    Private mbImportingData As Boolean

#End Region

#Region "Private Variables"
    ''' <summary>
    ''' Filled from the master feed bank the first time the missing-feeds link is clicked, then
    ''' reused; its DisplayMessage events update the status bar.
    ''' </summary>
    Private WithEvents moMasterFeeds As LanriVex.cFeed_Master = Nothing
    ''' <summary>
    ''' Supplied by the caller through SelectedMillID, passed to the importer, and placed in the
    ''' mill cell of every grid row when a file is loaded.
    ''' </summary>
    Private msSelectedMillID As String = ""
    ''' <summary>
    ''' Counts DisplayMessage events so that DoEvents runs only on every miConst_eventInterval-th
    ''' one.
    ''' </summary>
    Private mlEventInterval As Long = 0
    ''' <summary>
    ''' Comma-delimited positions of mismatched feeds used by the checked rows, starting and
    ''' resetting to ",". With a row matching feeds 0 and 2, checking it turns "," into ",,0,2,".
    ''' </summary>
    Private msMisMatchFeedIndex As String = ","
    ''' <summary>
    ''' Number of checked rows that contain at least one mismatched feed; the missing-feeds link is
    ''' hidden again when this drops back to 0.
    ''' </summary>
    Private miLinkAlreadyTrue As Integer = 0
#End Region

#Region "Private Constant"

    ''' <summary>
    ''' When True, SelectFileToImport skips the file dialog and the path already shown in the label
    ''' (restored from config) is read; btnSelectFile_Click clears it afterwards.
    ''' </summary>
    Private mbLoadPreviouslySavedFile As Boolean = False
    ''' <summary>
    ''' Column positions; they must match the order in which AddColumnsToGrid adds the columns.
    ''' </summary>
    Private Const miGridCol_Select As Integer = 0
    Private Const miGridCol_CompName As Integer = 1
    Private Const miGridCol_CompSourceID As Integer = 2
    Private Const miGridCol_CompMillID As Integer = 3
    Private Const miGridCol_CompIndex As Integer = 4

    ''' <summary>
    ''' Config keys, one per import format, each holding the path of the last successful import in
    ''' that format.
    ''' </summary>
    Private Const msLastXF1ImportFile As String = "LastXF1ImportFile"
    Private Const msLastXMLImportFile As String = "LastXMLImportFile"
    Private Const msLastXMLAsFedImportFile As String = "LastXMLAsFedImportFile"
    Private Const msLastBMXMLImportFile As String = "LastBMXMLImportFile"

    ''' <summary>
    ''' Config key for the pricing unit text saved after an XF1 import; FillPricingUnit matches it
    ''' against the combo's item text.
    ''' </summary>
    Private Const msLastSelectedPricingUnit As String = "PricingUnit"
    Private Const miConst_eventInterval As Integer = 5
#End Region

#Region "Specific Properties of the Dialog"
    ''' <summary>
    ''' Must be set before the form loads, because the value is copied into the importer and the
    ''' grid rows when a file is read.
    ''' </summary>
    Friend WriteOnly Property SelectedMillID() As String
        Set(ByVal value As String)
            msSelectedMillID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when the importer was never created, that is, when the form was never
    ''' loaded.
    ''' </summary>
    Friend ReadOnly Property ImportedComposites() As LanriVex.cComposite_Master
        Get
            Dim FinalComposite As LanriVex.cComposite_Master = Nothing
            If moImportComposites IsNot Nothing Then
                FinalComposite = moImportComposites.ImportedComposites
            End If

            Return FinalComposite
        End Get
    End Property
#End Region


#Region "Support Functions and Subs of the Dialog"

    ''' <summary>
    ''' Picks the config key for the checked format, with BMXML as the fallback branch. The stored
    ''' path is shown, and the Load button offered, only when the path is non-blank and the file
    ''' still exists; otherwise only the button is hidden and the label keeps its text.
    ''' </summary>
    Private Sub GetLastImportFile()
        Dim sLastImportFileName As String = ""
        Try
            With Me
                If .optXF1.Checked Then
                    Call mGlobal.GetKeyValueFromConfig(msLastXF1ImportFile, sLastImportFileName)
                ElseIf .optXMLAsFed.Checked Then
                    Call mGlobal.GetKeyValueFromConfig(msLastXMLAsFedImportFile, sLastImportFileName)
                ElseIf .optXML.Checked Then
                    Call mGlobal.GetKeyValueFromConfig(msLastXMLImportFile, sLastImportFileName)
                Else
                    Call mGlobal.GetKeyValueFromConfig(msLastBMXMLImportFile, sLastImportFileName)
                End If
                If sLastImportFileName.Trim <> "" Then
                    If File.Exists(sLastImportFileName) = True Then
                        .lblSelectedFileForImport.Text = sLastImportFileName
                        .btnLoad.Visible = True
                    Else
                        .btnLoad.Visible = False
                    End If
                Else
                    .btnLoad.Visible = False
                End If
            End With ' WithMe
        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Must run before anything else, because every Catch block calls moException.HandleException;
    ''' Load therefore calls it outside its Try.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moGlobalGen = New PriroZo.cGlobalGen()
        moException = New PriroZo.cException()

        ' One importer serves the whole life of the form; each file read reuses it.
        Me.moImportComposites = New LanriVex.cImportExportComposites()
    End Sub

    ''' <summary>
    ''' Called only from FormClosing when no read is in progress; afterwards moException is Nothing.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moGlobalGen = Nothing
        moException = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the five grid columns in the order given by the miGridCol_ constants. The mill
    ''' column is a combo bound to the mills table with Mill_ID as both display and value, and the
    ''' hidden read-only CompIndex column keeps each row's position in MasterComposites.
    ''' </summary>
    Private Sub AddColumnsToGrid()
        Dim oSelectColumn As DataGridViewCheckBoxColumn = Nothing
        Dim oComboColumn As DataGridViewComboBoxColumn = Nothing
        Dim oTextColumn As DataGridViewTextBoxColumn = Nothing
        Dim odsMills As DataTable = Nothing

        Try
            ' odsMills goes in as Nothing and afterwards serves as the mill column's data source.
            Call mHandleFeedForm.FillMills(Nothing, odsMills)
            Me.grdFeedsImported.Columns.Clear()

            oSelectColumn = New DataGridViewCheckBoxColumn()
            With oSelectColumn
                .Name = "Select"
                .HeaderText = mGlobal.GetLangString(7)
                .Width = 80
                .ReadOnly = False
            End With
            Me.grdFeedsImported.Columns.Add(oSelectColumn)

            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                .Name = "CompName"
                .HeaderText = mGlobal.GetLangString(433)
                .Width = 350
            End With
            Me.grdFeedsImported.Columns.Add(oTextColumn)
            oTextColumn = Nothing
            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                .Name = "CompSourceID"
                .HeaderText = mGlobal.GetLangString(9)
                .Width = 110
            End With
            Me.grdFeedsImported.Columns.Add(oTextColumn)

            oTextColumn = Nothing
            oComboColumn = New DataGridViewComboBoxColumn()
            With oComboColumn
                .Name = "CompMillID"
                .HeaderText = mGlobal.GetLangString(93)
                .Width = 110
                .DataSource = odsMills
                .DisplayMember = "Mill_ID"
                .ValueMember = "Mill_ID"
            End With
            Me.grdFeedsImported.Columns.Add(oComboColumn)

            oTextColumn = Nothing
            oTextColumn = New DataGridViewTextBoxColumn()
            With oTextColumn
                .Name = "CompIndex"
                .HeaderText = "CompIndex"
                .Width = 80
                .Visible = False
                .ReadOnly = True
            End With
            Me.grdFeedsImported.Columns.Add(oTextColumn)
            oTextColumn = Nothing

        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally
            oTextColumn = Nothing
            oSelectColumn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' iRowIndex of -1 means no particular row: with rows present only the log button and status
    ''' are reset, and with no rows every action button is disabled and both links hidden. The
    ''' Select cell is read through EditedFormattedValue because during a content click the
    ''' checkbox's new state is not yet committed to Value.
    ''' </summary>
    Private Sub SetImportButtonStatus(ByVal iRowIndex As Integer)
        Dim bAtLeastOneIsChecked As Boolean = False
        Try
            If Me.grdFeedsImported.RowCount > 0 Then
                If iRowIndex <> -1 Then
                    ' A newly checked row is enough to enable import; for an unchecked row the
                    ' other rows must be rescanned before deciding.
                    If Me.grdFeedsImported.Rows(iRowIndex).Cells(miGridCol_Select).EditedFormattedValue = True Then
                        Me.btnUnSelectAll.Enabled = True
                        Me.btnImport.Enabled = True
                        ' Both branches update the mismatched-feed tracking for this row, adding
                        ' its positions when checked and removing them when unchecked.
                        Call Me.CheckCompositeContainsMissingFeed(CInt(Me.grdFeedsImported.Rows(iRowIndex).Cells(miGridCol_CompIndex).Value), iRowIndex)
                    Else
                        bAtLeastOneIsChecked = Me.CheckIsAnyOtherRowChecked()
                        Me.btnImport.Enabled = bAtLeastOneIsChecked
                        Me.btnUnSelectAll.Enabled = bAtLeastOneIsChecked
                        Call Me.CheckCompositeContainsMissingFeed(CInt(Me.grdFeedsImported.Rows(iRowIndex).Cells(miGridCol_CompIndex).Value), iRowIndex)
                    End If

                End If
            Else
                Me.btnSelectAll.Enabled = False
                Me.btnUnSelectAll.Enabled = False
                Me.btnImport.Enabled = False
                Me.lnkMissingFeeds.Visible = False
                Me.lnkMatchinFeed.Visible = False
            End If
            ' Runs on every call, so the log stays available only until the next selection change.
            Me.btnShowLog.Enabled = False
            Me.lblStatus.Text = ""
        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Collects in msIndex the positions of the importer's mismatched feeds whose name, mill and
    ''' source ID all occur in the given composite's feed details, then adds them to or removes them
    ''' from the form-level list according to the row's tick.
    ''' </summary>
    Private Function CheckCompositeContainsMissingFeed(ByVal iCompIndex As Integer, ByVal iRowIndex As Integer) As Boolean

        Dim bCompositeContainsMissingFeed As Boolean = False
        Dim msFeedDescription As String
        Dim msFeedMillID As String
        Dim msIndex As String = ","
        Dim msFeedSourceID As String
        Dim lLoop As Long
        Try


            With moImportComposites
                If .MisMatchFeedsInComposites IsNot Nothing Then
                    ' NoOfFeedsInMasterFeedBank is the last valid position, so -1 means an empty
                    ' list and the loop runs inclusive up to that value. With 3 mismatched feeds
                    ' it is 2 and positions 0 to 2 are checked.
                    If .MisMatchFeedsInComposites.NoOfFeedsInMasterFeedBank + 1 > 0 Then
                        For lLoop = 0 To .MisMatchFeedsInComposites.NoOfFeedsInMasterFeedBank
                            msFeedDescription = .MisMatchFeedsInComposites.FeedName(lLoop)
                            msFeedMillID = .MisMatchFeedsInComposites.FeedMillID(lLoop)
                            msFeedSourceID = .MisMatchFeedsInComposites.FeedSourceID(lLoop)
                            If .MasterComposites.FeedDetails(iCompIndex).IsFeedExits(msFeedDescription, _
                                                                              msFeedMillID, _
                                                                              msFeedSourceID) = True Then
                                msIndex = msIndex & lLoop & ","
                            End If
                        Next
                    Else
                        Me.lnkMissingFeeds.Visible = False
                    End If
                Else
                    Me.lnkMissingFeeds.Visible = False
                End If
                If CStr(Me.grdFeedsImported.Rows(iRowIndex).Cells(miGridCol_Select).EditedFormattedValue) = "True" Then
                    ' msIndex longer than its starting "," means at least one mismatched feed was
                    ' found in this composite.
                    If msIndex.Length > 1 Then
                        Me.msMisMatchFeedIndex = Me.msMisMatchFeedIndex & msIndex
                        Me.miLinkAlreadyTrue += 1
                        Me.lnkMissingFeeds.Visible = True
                    End If
                Else
                    If msIndex.Length > 1 Then
                        ' Example: one checked row with ",0,2," leaves the list at ",,0,2," and
                        ' the counter at 1; unchecking it takes the counter to 0, which resets the
                        ' list to "," and hides the link.
                        Me.miLinkAlreadyTrue -= 1
                        If Me.miLinkAlreadyTrue = 0 Then
                            Me.lnkMissingFeeds.Visible = False
                            Me.msMisMatchFeedIndex = ","
                        Else
                            Me.lnkMissingFeeds.Visible = True
                        End If
                        If Me.msMisMatchFeedIndex.Contains(msIndex) Then
                            ' When other rows remain checked, only the last occurrence of this
                            ' row's positions is cut out, so the matching entries of other rows
                            ' stay in the list.
                            Me.msMisMatchFeedIndex = Me.msMisMatchFeedIndex.Remove(Me.msMisMatchFeedIndex.LastIndexOf(msIndex), msIndex.Length)
                        End If
                    End If
                End If
                ' The matching-feeds link depends only on whether the importer reports feeds with
                ' a blank mill, not on the row's tick.
                If moImportComposites.IsFeedsWithBlankMillArePresent = True Then
                    Me.lnkMatchinFeed.Visible = True
                Else
                    Me.lnkMatchinFeed.Visible = False
                End If
            End With
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Used when the format changes: clears the path and the rows, then the -1 call takes the
    ''' no-rows branch and disables the buttons.
    ''' </summary>
    Private Sub SetDefaultLocation()
        Try
            lblSelectedFileForImport.Text = ""
            grdFeedsImported.Rows.Clear()
            Call SetImportButtonStatus(-1)
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Scans every row, including the one just clicked; that row's edited value already reads as
    ''' unchecked, so the result reflects the others. Returns False if the scan throws.
    ''' </summary>
    Private Function CheckIsAnyOtherRowChecked() As Boolean
        Dim bOtherRowChecked As Boolean = False
        Dim iLoopIndex As Integer = 0
        Try
            For iLoopIndex = 0 To grdFeedsImported.RowCount - 1
                If grdFeedsImported.Rows(iLoopIndex).Cells(miGridCol_Select).EditedFormattedValue = True Then
                    bOtherRowChecked = True
                    Exit For
                End If
            Next

            Return bOtherRowChecked

        Catch ex As Exception
            CheckIsAnyOtherRowChecked = False
            Call moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' With mbLoadPreviouslySavedFile set, nothing is done and the label keeps the restored path.
    ''' Otherwise the title and filter follow the checked format, the dialog opens in the folder of
    ''' the current path, and a cancel clears the label so the caller clears the grid.
    ''' </summary>
    Private Sub SelectFileToImport()
        Dim Result As Integer
        Dim OpenFileDialog1 As New OpenFileDialog()
        Dim FullPath As String = ""

        Try
            If mbLoadPreviouslySavedFile = False Then
                If Me.optXML.Checked = True Then
                    OpenFileDialog1.Title = mGlobal.GetLangString(564)
                    OpenFileDialog1.Filter = "XML Files(*.XML)|*.XML"
                ElseIf Me.optXF1.Checked = True Then
                    OpenFileDialog1.Title = mGlobal.GetLangString(563)
                    OpenFileDialog1.Filter = "XF1 Files(*XF1)|*XF1"
                ElseIf Me.optBMXML.Checked = True Then
                    OpenFileDialog1.Title = mGlobal.GetLangString(757)
                    OpenFileDialog1.Filter = "XML Files(*.XML)|*.XML"
                ElseIf Me.optXMLAsFed.Checked = True Then
                    OpenFileDialog1.Title = mGlobal.GetLangString(888)
                    OpenFileDialog1.Filter = "XML Files(*.XML)|*.XML"
                End If

                OpenFileDialog1.InitialDirectory = mGlobal.GetFolderFromFilePath(Me.lblSelectedFileForImport.Text)

                Result = OpenFileDialog1.ShowDialog
                If Result = Windows.Forms.DialogResult.OK Then
                    FullPath = Path.GetFullPath(OpenFileDialog1.FileName)
                    OpenFileDialog1.Dispose()
                    Me.lblSelectedFileForImport.Text = FullPath
                Else
                    Me.lblSelectedFileForImport.Text = ""
                End If
            Else
            End If

        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally
            OpenFileDialog1.Dispose()
            OpenFileDialog1 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Clears the grid and the mismatched-feed tracking, since positions from an earlier file no
    ''' longer apply, then sizes the grid to the composite count and fills one row per composite by
    ''' position.
    ''' </summary>
    Private Function AssignCompositesToScreen() As Boolean
        Dim bOK As Boolean = False
        Dim lRwCtr As Integer = 0
        Try

            Me.grdFeedsImported.Rows.Clear()
            Me.msMisMatchFeedIndex = ","
            Me.miLinkAlreadyTrue = 0
            Me.lnkMissingFeeds.Visible = False

            If moImportComposites IsNot Nothing Then
                If moImportComposites.MasterComposites IsNot Nothing Then
                    If moImportComposites.MasterComposites.NoOfCompositesInMasterFeedbank > 0 Then

                        ' 1 Condition Added here to check if the after validating from previous screen it contains composite  yes-> enbale btnSelectAll
                        Me.btnSelectAll.Enabled = True

                        With moImportComposites.MasterComposites
                            Me.grdFeedsImported.RowCount = moImportComposites.MasterComposites.NoOfCompositesInMasterFeedbank
                            For lRwCtr = 0 To Me.grdFeedsImported.RowCount - 1
                                Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompName).Value = .CompositeName(lRwCtr)
                                ' Every row starts with the mill chosen by the caller rather than
                                ' any mill from the file; the user can change it in the combo.
                                Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompMillID).Value = Me.msSelectedMillID
                                Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompSourceID).Value = .CompositeSourceID(lRwCtr)
                                ' The stored composite index, not the row number, is what
                                ' btnImport_Click uses to write values back.
                                Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompIndex).Value = .CompositeIndex(lRwCtr)
                            Next lRwCtr
                            Call Me.ApplyColorSettings()
                        End With
                    End If
                End If
            End If
        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally
        End Try
        Return bOK
    End Function

    Private Sub ApplyColorSettings()
        Dim oColor As PriroZo.cColorSetting = New PriroZo.cColorSetting()
        Try
            oColor.ApplyColorSetting_ForGrid(Me.grdFeedsImported)
            oColor.ApplyColorSettings_ForReadOnlyColumn(Me.grdFeedsImported)

        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally
            oColor = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads the master feed list only once per form instance; later calls reuse it.
    ''' </summary>
    Private Sub GetFeedsFromMasterFeedbank()
        Try
            If moMasterFeeds Is Nothing Then
                moMasterFeeds = New LanriVex.cFeed_Master()
                moMasterFeeds.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
                moMasterFeeds.GetFeedDetails()
            End If

        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally

        End Try
    End Sub

#End Region

#Region "Control Events"


    ''' <summary>
    ''' Hands the importer, the master feeds, the mill, the accumulated mismatch positions and the
    ''' format to the missing-feeds form, then hides the link if that form reports the feeds as
    ''' mapped.
    ''' </summary>
    Private Sub lnkMissingFeeds_LinkClicked(ByVal sender As System.Object, _
                                            ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                            Handles lnkMissingFeeds.LinkClicked
        Call Me.GetFeedsFromMasterFeedbank()
        With My.Forms.frmMissingFeedsIncomposites
            .ImportData = moImportComposites
            .MasterFeeds = Me.moMasterFeeds
            .SelectedMillID = Me.msSelectedMillID

            .MisMatchIndexToShow = Me.msMisMatchFeedIndex

            If Me.optXF1.Checked = True Then
                .ImportSource = LanriVex.mGlobal.ImportExportData.XF1
            ElseIf Me.optXML.Checked = True Then
                .ImportSource = LanriVex.mGlobal.ImportExportData.XML
            ElseIf Me.optBMXML.Checked = True Then
                .ImportSource = LanriVex.mGlobal.ImportExportData.BMXML
            ElseIf Me.optXMLAsFed.Checked = True Then
                .ImportSource = LanriVex.mGlobal.ImportExportData.XMLAsFed
            End If
            Call mGlobal.ShowFormWithProperties(My.Forms.frmMissingFeedsIncomposites, _
                                                False)
        End With ' WithMy.Forms.frmMissingFeedsIncomposites
        If My.Forms.frmMissingFeedsIncomposites.IsMissingFeedsMapped = True Then
            Me.lnkMissingFeeds.Visible = False
        End If
        ' Setting the default instance to Nothing releases it, so the next click creates a fresh
        ' form.
        My.Forms.frmMissingFeedsIncomposites = Nothing
    End Sub

    ''' <summary>
    ''' Shared by the select-file and Load buttons. After a path is chosen, the importer gets the
    ''' file, mill, format and log path, and for XF1 also the price file and pricing unit index. A
    ''' successful ReadFile fills the grid; a failure clears it and shows the importer's error text.
    ''' </summary>
    Private Sub btnSelectFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectFile.Click
        Try
            mbImportingData = True
            Call SelectFileToImport()
            ' Lets the dialog close and the form repaint before the read starts.
            System.Windows.Forms.Application.DoEvents()
            If Me.lblSelectedFileForImport.Text <> "" Then
                With moImportComposites

                    .FileToImport = Me.lblSelectedFileForImport.Text
                    .SelectedMillID = Me.msSelectedMillID
                    If optXF1.Checked = True Then
                        .TypeOfImport = LanriVex.mGlobal.ImportExportData.XF1
                        .PriceFileToRead = Me.lblSelectedPricefile.Text
                        .PricingUnit = Me.cboPriceUnit.SelectedIndex
                    ElseIf optXML.Checked = True Then
                        .TypeOfImport = LanriVex.mGlobal.ImportExportData.XML
                    ElseIf optBMXML.Checked = True Then
                        .TypeOfImport = LanriVex.mGlobal.ImportExportData.BMXML
                    ElseIf optXMLAsFed.Checked = True Then
                        .TypeOfImport = LanriVex.mGlobal.ImportExportData.XMLAsFed
                    End If
                    .LogFileName = Application.StartupPath & "\ImportComposite.log"
                    If .ReadFile = True Then
                        Call AssignCompositesToScreen()
                    Else
                        Me.grdFeedsImported.Rows.Clear()
                        ' The rows were just cleared, so row 0 does not exist here and the call
                        ' takes the no-rows branch, disabling the buttons.
                        SetImportButtonStatus(0)
                        MessageBox.Show(.ErrorMessage, mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End With 'WithmoImportcomposites
            Else
                Me.grdFeedsImported.Rows.Clear()
                SetImportButtonStatus(0)
            End If
            System.Windows.Forms.Application.DoEvents()
            mbImportingData = False
            mbLoadPreviouslySavedFile = False
            ' After any attempt the stored path is no longer offered until the format changes and
            ' GetLastImportFile runs again.
            btnLoad.Visible = False
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets Value directly on each row and runs the mismatched-feed tracking once per row, so the
    ''' links reflect every composite.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim lRowIndex As Integer = 0
        Try
            Me.btnSelectAll.Enabled = False
            Me.btnUnSelectAll.Enabled = True
            Me.btnImport.Enabled = True

            For lRowIndex = 0 To grdFeedsImported.RowCount - 1
                grdFeedsImported.Rows(lRowIndex).Cells(miGridCol_Select).Value = True
                Call Me.CheckCompositeContainsMissingFeed(CInt(Me.grdFeedsImported.Rows(lRowIndex).Cells(miGridCol_CompIndex).Value), lRowIndex)
            Next
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After the per-row calls, the tracking is reset explicitly so the counter and list end at
    ''' their starting values whatever the per-row updates did.
    ''' </summary>
    Private Sub btnUnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSelectAll.Click
        Dim lRowIndex As Integer = 0
        Try
            Me.btnUnSelectAll.Enabled = False
            Me.btnSelectAll.Enabled = True
            Me.btnImport.Enabled = False
            For lRowIndex = 0 To grdFeedsImported.RowCount - 1
                grdFeedsImported.Rows(lRowIndex).Cells(miGridCol_Select).Value = False
                Call Me.CheckCompositeContainsMissingFeed(CInt(Me.grdFeedsImported.Rows(lRowIndex).Cells(miGridCol_CompIndex).Value), lRowIndex)
            Next
            Me.lnkMissingFeeds.Visible = False
            Me.msMisMatchFeedIndex = ","
            Me.miLinkAlreadyTrue = 0
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try
    End Sub

    Private Sub frmImportComposites_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mbImportingData = False Then
            Call DestroyCommonObjects()
        Else
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Order matters: captions, then columns, then pricing units, and only then the status call,
    ''' which with no rows disables the buttons before the last path is restored.
    ''' </summary>
    Private Sub frmImportComposites_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitializeCommonObjects()

        Try
            Call Me.LoadFormLanguageFile()

            Call AddColumnsToGrid()
            Call Me.FillPricingUnit()
            Call SetImportButtonStatus(-1)
            Me.lblSelectedPricefile.Text = ""
            Me.btnLoad.Visible = False
            GetLastImportFile()

        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Example: with an interval of 5, DoEvents runs on the 1st, 6th, 11th message and so on, while
    ''' the label updates on every message.
    ''' </summary>
    Private Sub moMasterFeeds_DisplayMessage(ByVal sMessage As String) Handles moMasterFeeds.DisplayMessage
        If mlEventInterval Mod miConst_eventInterval = 0 Then
            System.Windows.Forms.Application.DoEvents()
        End If
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
        mlEventInterval = mlEventInterval + 1
    End Sub

    ''' <summary>
    ''' Pumps messages on every status update so the label repaints during a long read or import.
    ''' </summary>
    Private Sub moImportComposites_DisplayStatus(ByVal sMessage As String) Handles moImportComposites.DisplayStatus
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' RowIndex of the Grid is passed as parameter and for that row SetImportButtonStatus fn is called. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdFeedsImported_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedsImported.CellContentClick
        Try
            ' Only clicks in the Select column change the buttons or the mismatch tracking.
            If e.ColumnIndex = miGridCol_Select Then
                Call SetImportButtonStatus(e.RowIndex)
            End If
        Catch ex As Exception
            Call moException.HandleException(ex)

        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Commits any pending edit, refuses to continue if the current cell leaves a name or mill
    ''' empty, then marks every composite for import or not by its stored index. Prices and pricing
    ''' unit are passed before ImportComposites runs, and only a successful import saves the path,
    ''' plus the unit text for XF1.
    ''' </summary>
    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        Dim lCompID As Integer = 0
        Dim lRwCtr As Integer = 0
        Dim oSelectedComposite As LanriVex.cComposite_Master = Nothing

        Try
            With Me.grdFeedsImported
                ' Without the commit, the value being typed would not yet be seen by the checks
                ' and write-back below.
                If .CurrentCell.IsInEditMode Then
                    .CommitEdit(DataGridViewDataErrorContexts.Commit)
                End If

                If .CurrentCell.ColumnIndex = miGridCol_CompName Then
                    If "" & Me.grdFeedsImported.CurrentCell.EditedFormattedValue <> "" Then
                    Else
                        .CurrentCell.Selected = True
                        Call MessageBox.Show(mGlobal.GetLangString(580), mGlobal.gsMessageBox_Title, _
                                             MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End If
                ElseIf .CurrentCell.ColumnIndex = miGridCol_CompMillID Then
                    If "" & Me.grdFeedsImported.CurrentCell.EditedFormattedValue <> "" Then

                    Else
                        .CurrentCell.Selected = True
                        Call MessageBox.Show(mGlobal.GetLangString(581), mGlobal.gsMessageBox_Title, _
                                             MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End With 'WithMe.grdFeedsImported

            For lRwCtr = 0 To Me.grdFeedsImported.RowCount - 1
                ' Shows each composite's name in the status bar as its row is processed.
                Me.lblStatus.Text = mGlobal.GetLangString(631) & Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompName).EditedFormattedValue
                Me.oStatusStrip.Refresh()

                ' Concatenating with "" turns a null cell value into an empty string before
                ' conversion.
                lCompID = CInt(moGlobalGen.CInt1("" & Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompIndex).Value))

                If Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_Select).EditedFormattedValue = True Then
                    ' For selected rows, the edited mill, source ID and name are written back to
                    ' MasterComposites at the row's composite index before ImportComposites runs.
                    moImportComposites.ImportComposite(lCompID) = True
                    moImportComposites.MasterComposites.CompositeMillID(lCompID) = Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompMillID).EditedFormattedValue
                    moImportComposites.MasterComposites.CompositeSourceID(lCompID) = Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompSourceID).EditedFormattedValue
                    moImportComposites.MasterComposites.CompositeName(lCompID) = Me.grdFeedsImported.Rows(lRwCtr).Cells(miGridCol_CompName).EditedFormattedValue

                Else
                    ' Unselected rows are set explicitly, so a flag left from an earlier import on
                    ' the same importer does not carry over.
                    moImportComposites.ImportComposite(lCompID) = False
                End If
            Next
            If Me.chkImportPrices.Checked = True Then
                moImportComposites.ImportWorkingPrice = True
            Else
                moImportComposites.ImportWorkingPrice = False
            End If
            moImportComposites.PricingUnit = Me.cboPriceUnit.SelectedIndex
            If moImportComposites.ImportComposites = True Then
                Me.btnImport.Enabled = False
                If Me.optXF1.Checked = True Then
                    mGlobal.SaveKeyToConfig(msLastXF1ImportFile, Me.lblSelectedFileForImport.Text)
                    mGlobal.SaveKeyToConfig(msLastSelectedPricingUnit, Me.cboPriceUnit.Text)
                ElseIf Me.optXMLAsFed.Checked = True Then
                    mGlobal.SaveKeyToConfig(msLastXMLAsFedImportFile, Me.lblSelectedFileForImport.Text)
                ElseIf Me.optXML.Checked = True Then
                    mGlobal.SaveKeyToConfig(msLastXMLImportFile, Me.lblSelectedFileForImport.Text)
                Else
                    mGlobal.SaveKeyToConfig(msLastBMXMLImportFile, Me.lblSelectedFileForImport.Text)
                End If
            End If
            ' Enabled whether or not the import succeeded, so the log can be read after a failure.
            Me.btnShowLog.Enabled = True
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnShowLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowLog.Click
        moImportComposites.ShowLogFile()
    End Sub

    ''' <summary>
    ''' Entering a read-only column, such as the hidden index column, sends Tab so focus moves on to
    ''' the next cell.
    ''' </summary>
    Private Sub grdFeedsImported_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedsImported.CellEnter
        If Me.grdFeedsImported.Columns(e.ColumnIndex).ReadOnly Then
            SendKeys.Send("{tab}")
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when XF1 gains and when it loses the check; either way the grid is
    ''' reset and the last path for the now-checked format is restored.
    ''' </summary>
    Private Sub optXF1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXF1.CheckedChanged
        If optXF1.Checked Then
            Me.lblSelectFile.Text = mGlobal.GetLangString(563)
            Me.pnlPrice.Enabled = True

            If Me.cboPriceUnit.Items.Count > 0 Then
                ' Index 2 is the same default FillPricingUnit selects.
                Me.cboPriceUnit.SelectedIndex = 2
            End If
        ElseIf optXML.Checked Then
            Me.lblSelectFile.Text = mGlobal.GetLangString(564)
        End If
        SetDefaultLocation()
        GetLastImportFile()
    End Sub

    ''' <summary>
    ''' Shared by the XML and XML-as-fed options; leaving the XF1 format disables the price panel
    ''' and clears the unit and price file.
    ''' </summary>
    Private Sub optXML_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optXML.CheckedChanged, optXMLAsFed.CheckedChanged
        If Me.optXF1.Checked Then
            Me.lblSelectFile.Text = mGlobal.GetLangString(563)
        ElseIf Me.optXML.Checked Or optXMLAsFed.Checked Then
            Me.lblSelectFile.Text = mGlobal.GetLangString(564)
            Me.pnlPrice.Enabled = False
            Me.cboPriceUnit.SelectedIndex = -1
            Me.lblSelectedPricefile.Text = ""
        End If
        SetDefaultLocation()
        GetLastImportFile()

    End Sub

    ''' <summary>
    ''' Opens in the application's startup folder. On OK the importer reads the price file right
    ''' away, using the pricing unit selected at that moment.
    ''' </summary>
    Private Sub btnSelectPriceFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectPriceFile.Click
        Dim Result As Integer
        Dim OpenFileDialog1 As New OpenFileDialog()
        Dim FullPath As String = ""

        Try
            With OpenFileDialog1
                OpenFileDialog1.Title = mGlobal.GetLangString(555)
                OpenFileDialog1.Filter = "XF1 Files(*.XF1)|*.XF1"
                OpenFileDialog1.InitialDirectory = System.Windows.Forms.Application.StartupPath
                Result = OpenFileDialog1.ShowDialog
            End With  'WithOpenFileDialog1
            If Result = Windows.Forms.DialogResult.OK Then
                FullPath = Path.GetFullPath(OpenFileDialog1.FileName)
                OpenFileDialog1.Dispose()
                Me.lblSelectedPricefile.Text = FullPath
                moImportComposites.PriceFileToRead = FullPath
                moImportComposites.PricingUnit = Me.cboPriceUnit.SelectedIndex
                moImportComposites.ReadPriceFile()
            Else
                Me.lblSelectedPricefile.Text = ""
            End If

        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally
            OpenFileDialog1 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds the six units from language strings, defaults to index 2, then selects the item whose
    ''' text equals the saved unit. Because the text is compared, a value saved under another
    ''' language matches nothing and the default stays.
    ''' </summary>
    Private Sub FillPricingUnit()
        Dim sTempLastPricingUnit As String = ""
        Dim iLoopIndex As Integer
        Try
            Call mGlobal.GetKeyValueFromConfig(msLastSelectedPricingUnit, sTempLastPricingUnit)

            Me.cboPriceUnit.Items.Clear()
            Me.cboPriceUnit.Items.Add(mGlobal.GetLangString(557))
            Me.cboPriceUnit.Items.Add(mGlobal.GetLangString(558))
            Me.cboPriceUnit.Items.Add(mGlobal.GetLangString(559))
            Me.cboPriceUnit.Items.Add(mGlobal.GetLangString(560))
            Me.cboPriceUnit.Items.Add(mGlobal.GetLangString(561))
            Me.cboPriceUnit.Items.Add(mGlobal.GetLangString(562))
            Me.cboPriceUnit.SelectedIndex = 2
            For iLoopIndex = 0 To Me.cboPriceUnit.Items.Count - 1
                If "" & Me.cboPriceUnit.Items(iLoopIndex) = "" & sTempLastPricingUnit Then
                    Me.cboPriceUnit.SelectedIndex = iLoopIndex
                    Exit For
                End If
            Next
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After the modal matching form closes, its MasterComposites replace the importer's, so any
    ''' feed matches made there are used by the next import.
    ''' </summary>
    Private Sub lnkMatchinFeed_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkMatchinFeed.LinkClicked
        With My.Forms.frmMatchingFeeds
            .ImportedComposites = moImportComposites
            .ShowDialog()
            moImportComposites.MasterComposites = My.Forms.frmMatchingFeeds.ImportedComposites.MasterComposites

        End With 'WithMy.Forms.frmMatchingFeeds
        My.Forms.frmMatchingFeeds = Nothing
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

    End Sub

    ''' <summary>
    ''' Name and mill may not be left empty; cancelling keeps focus in the cell until a value is
    ''' entered.
    ''' </summary>
    Private Sub grdFeedsImported_CellValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdFeedsImported.CellValidating
        If e.ColumnIndex = miGridCol_CompName Then
            If "" & Me.grdFeedsImported.CurrentCell.EditedFormattedValue <> "" Then

            Else
                MessageBox.Show(mGlobal.GetLangString(580), mGlobal.gsMessageBox_Title, _
                                      MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True

            End If
        ElseIf e.ColumnIndex = miGridCol_CompMillID Then
            If "" & Me.grdFeedsImported.CurrentCell.EditedFormattedValue <> "" Then

            Else
                MessageBox.Show(mGlobal.GetLangString(581), mGlobal.gsMessageBox_Title, _
                                      MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The grid reuses its editing TextBox, so the handler is removed before being added to keep it
    ''' from being attached more than once.
    ''' </summary>
    Private Sub grdFeedsImported_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdFeedsImported.EditingControlShowing
        Dim objTxtBx As TextBox = Nothing
        Dim objCmbBx As ComboBox = Nothing
        Try

            If TypeOf e.Control Is TextBox Then
                objTxtBx = DirectCast(e.Control, TextBox)
                RemoveHandler objTxtBx.KeyDown, AddressOf CheckKeyISAllowd
                AddHandler objTxtBx.KeyDown, AddressOf CheckKeyISAllowd

            End If
        Catch ex As Exception
            Call moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' In the name and mill columns, minus (keypad or main keyboard) and comma are suppressed; any
    ''' key pressed with Ctrl or Shift is let through unchanged.
    ''' </summary>
    Private Sub CheckKeyISAllowd(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        If Me.grdFeedsImported.CurrentCell.ColumnIndex = miGridCol_CompMillID Or Me.grdFeedsImported.CurrentCell.ColumnIndex = miGridCol_CompName Then
            If e.Control Or e.Shift Then
                Exit Sub
            ElseIf e.KeyCode = Keys.Subtract Or e.KeyCode = Keys.OemMinus Then
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = System.Windows.Forms.Keys.Oemcomma Then
                e.SuppressKeyPress = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' The unit can only be changed while prices are set to be imported.
    ''' </summary>
    Private Sub chkImportPrices_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkImportPrices.CheckedChanged
        If Me.chkImportPrices.Checked Then
            Me.cboPriceUnit.Enabled = True
        Else
            cboPriceUnit.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handles the BMXML option; like the XML branch it disables the price panel and clears the
    ''' unit and price file before resetting the grid.
    ''' </summary>
    Private Sub optBMXML_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optBMXML.CheckedChanged
        Try
            If Me.optXF1.Checked Then
                Me.lblSelectFile.Text = mGlobal.GetLangString(563)
            ElseIf Me.optXML.Checked Then
                Me.lblSelectFile.Text = mGlobal.GetLangString(564)
                Me.pnlPrice.Enabled = False
                Me.cboPriceUnit.SelectedIndex = -1
                Me.lblSelectedPricefile.Text = ""
            ElseIf Me.optBMXML.Checked Then
                Me.lblSelectFile.Text = mGlobal.GetLangString(564)
                Me.pnlPrice.Enabled = False
                Me.cboPriceUnit.SelectedIndex = -1
                Me.lblSelectedPricefile.Text = ""
            End If
            SetDefaultLocation()
            GetLastImportFile()
        Catch ex As Exception
            Call moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the flag first so the shared handler skips the file dialog and reads the path restored
    ''' from config.
    ''' </summary>
    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        mbLoadPreviouslySavedFile = True
        Call btnSelectFile_Click(sender, e)
    End Sub

#End Region

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFormLanguageFile()
        Try
            Me.Text = GetLangString(1019)
            lnkMissingFeeds.Text = GetLangString(1048)
            lblSelectType.Text = GetLangString(1042)
            lblPriceUnit.Text = GetLangString(1049)
            lblSelectPrice.Text = GetLangString(555)
            lnkMatchinFeed.Text = GetLangString(1050)
            chkImportPrices.Text = GetLangString(1051)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
