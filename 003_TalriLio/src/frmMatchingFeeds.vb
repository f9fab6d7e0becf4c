''' <summary>
''' Lets the user choose one mill for each imported feed that has more than one mill available, and
''' writes those choices back into the composites object the caller supplies through
''' ImportedComposites. Load creates the helper objects, fills the mill table, builds the grid
''' columns and then fills one row per such feed, in that order. Each combo selection marks its row
''' in a hidden ValueAssigned column, and Accept is enabled only once every row is marked. Accept
''' and the Yes answer on closing both go through SaveChanges, which uses each row's hidden
''' composite and feed indexes to find where its mill belongs.
''' </summary>
Public Class frmMatchingFeeds

    ''' <summary>
    ''' Created in InitializeCommonObjects and cleared in DestroyCommonObjects; every handler's
    ''' Catch reports through it.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

    ''' <summary>
    ''' Filled by mHandleFeedForm.FillMills during Load and bound to the whole Mill combo column;
    ''' SetGrid then gives each cell its own narrower list.
    ''' </summary>
    Private moMillsData As DataTable = Nothing
    ''' <summary>
    ''' Both the source of the rows and the target of SaveChanges, so the caller sees the chosen
    ''' mills in the same object it passed in.
    ''' </summary>
    Private moComposites As LanriVex.cImportExportComposites = Nothing

    ''' <summary>
    ''' Decides whether FormClosing asks to save; it is only changed through IsChangesMade, which
    ''' keeps the Accept button in step.
    ''' </summary>
    Private mbChangesMade As Boolean = False

    '   List of Column Names in the selected feed/master feed grid 
    Private Const msCol_SourceID As String = "SourceID"
    ''' <summary>
    ''' Column names are the keys SetGrid, ChangesMade and SaveChanges use to address cells, so a
    ''' rename must match in all of them.
    ''' </summary>
    Private Const msCol_FeedName As String = "FeedName"
    Private Const msCol_CompIndex As String = "CompIndex"
    Private Const msCol_FeedIndex As String = "FeedIndex"
    Private Const msCol_MillID As String = "MillID"

    ''' <summary>
    ''' FillWeight values are relative: with Feed Name at 260 and the other two visible columns at
    ''' 120 each, Feed Name gets 260/500, about half the width.
    ''' </summary>
    Private Const miWidth_Feedname As Integer = 260
    Private Const miWidth_SourceID As Integer = 120

    ''' <summary>
    ''' Must be set before the form loads, since Load builds the rows from it; if it is Nothing the
    ''' grid stays empty.
    ''' </summary>
    Friend Property ImportedComposites() As LanriVex.cImportExportComposites
        Get
            ImportedComposites = moComposites
        End Get
        Set(ByVal Value As LanriVex.cImportExportComposites)
            moComposites = Value
        End Set
    End Property

    ''' <summary>
    ''' Called by SetGrid after the rows exist, so the colours reach them.
    ''' </summary>
    Private Sub ApplyColorSettings()

        Dim oColorSetting As PriroZo.cColorSetting = New PriroZo.cColorSetting

        Try
            oColorSetting.ApplyColorSetting_ForGrid(grdSelectedFeeds)
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(grdSelectedFeeds)
        Catch ex As Exception
            Me.moException.HandleException(ex)
        Finally
            oColorSetting = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Clearing first means a second call rebuilds the columns instead of duplicating them.
    ''' </summary>
    Private Sub AddColumnsToMasterFeedsGrid()

        Dim o_TextboxColumn As DataGridViewTextBoxColumn = Nothing
        Dim o_COMBOBOXColumn As DataGridViewComboBoxColumn = Nothing
        Dim o_ImageColumn As DataGridViewImageColumn = Nothing
        Try
            Me.grdSelectedFeeds.Columns.Clear()

            o_TextboxColumn = New DataGridViewTextBoxColumn
            With o_TextboxColumn
                .HeaderText = GetLangString(8) 'Feed_Name
                .Name = msCol_FeedName
                .FillWeight = miWidth_Feedname
                .MaxInputLength = 255
                .ReadOnly = True
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            Me.grdSelectedFeeds.Columns.Add(o_TextboxColumn)
            o_TextboxColumn = Nothing

            o_TextboxColumn = New DataGridViewTextBoxColumn
            With o_TextboxColumn
                .HeaderText = GetLangString(9) 'SourceID
                .Name = msCol_SourceID
                .FillWeight = miWidth_SourceID
                .MaxInputLength = 255
                .ReadOnly = True
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            Me.grdSelectedFeeds.Columns.Add(o_TextboxColumn)
            o_TextboxColumn = Nothing

            ' Mill ID is the only editable column; its column-level list is the full mill table,
            ' but each cell gets its own list in SetGrid.
            o_COMBOBOXColumn = New DataGridViewComboBoxColumn
            With o_COMBOBOXColumn
                .HeaderText = GetLangString(93) 'Mill_ID
                .Name = msCol_MillID
                .FillWeight = miWidth_SourceID
                .DataSource = Me.moMillsData
                .DisplayMember = "Mill_ID"
                .ValueMember = "Mill_ID"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            Me.grdSelectedFeeds.Columns.Add(o_COMBOBOXColumn)
            o_TextboxColumn = Nothing

            o_TextboxColumn = New DataGridViewTextBoxColumn
            With o_TextboxColumn
                .HeaderText = mGlobal.GetLangString("Feed Index") ' "CompositeIndex"
                .Name = msCol_CompIndex
                .ReadOnly = True
                .Visible = False
                .FillWeight = 20
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            Me.grdSelectedFeeds.Columns.Add(o_TextboxColumn)
            o_TextboxColumn = Nothing

            o_TextboxColumn = New DataGridViewTextBoxColumn
            With o_TextboxColumn
                .HeaderText = mGlobal.GetLangString(msCol_FeedIndex) ' "FeedIndex"
                .Name = msCol_FeedIndex
                .ReadOnly = True
                .Visible = False
                .FillWeight = 20
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            Me.grdSelectedFeeds.Columns.Add(o_TextboxColumn)
            o_TextboxColumn = Nothing

            ' Hidden marker that stays blank until a combo selection is made in the row;
            ' ChangesMade reads it to decide whether every row has been answered.
            o_TextboxColumn = New DataGridViewTextBoxColumn
            With o_TextboxColumn
                .HeaderText = mGlobal.GetLangString(msCol_FeedIndex) ' "FeedIndex"
                .Name = "ValueAssigned"
                .ReadOnly = True
                .Visible = False
                .FillWeight = 20
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            Me.grdSelectedFeeds.Columns.Add(o_TextboxColumn)
            o_TextboxColumn = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            o_TextboxColumn = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when an exception is caught; with no composites it adds nothing and still
    ''' returns True.
    ''' </summary>
    Private Function SetGrid() As Boolean
        SetGrid = False
        Dim oCell As DataGridViewComboBoxCell
        Dim oComposite As LanriVex.cComposite_Master = Nothing
        Dim iComp As Integer = 0
        Dim iFeed As Integer = 0
        Dim iRowIndex As Integer = 0
        Try
            If Not Me.moComposites Is Nothing Then
                oComposite = Me.moComposites.MasterComposites
                For iComp = 0 To oComposite.NoOfCompositesInMasterFeedbank - 1
                    For iFeed = 0 To oComposite.NoOfFeedsInComposites(iComp) - 1
                        ' AvailableMillsToAssign gives a comma-separated list; for example "M1,M2"
                        ' splits into two entries, while an empty list splits into one empty
                        ' entry.
                        Dim sMills As String() = Split(Me.moComposites.AvailableMillsToAssign(iComp, iFeed), ",")
                        ' Only feeds with a real choice get a row: "M1,M2" adds a row, while "M1"
                        ' or an empty list is skipped, so those feeds are never touched by
                        ' SaveChanges.
                        If sMills.Length > 1 Then
                            Dim orecMillIDs As DataTable = New DataTable
                            orecMillIDs.Columns.Add("Mill_ID")
                            For iCount As Integer = 0 To (sMills.Length) - 1
                                Dim oRow As DataRow = orecMillIDs.NewRow
                                oRow.Item("Mill_ID") = sMills(iCount)
                                orecMillIDs.Rows.Add(oRow)
                            Next iCount

                            iRowIndex = Me.grdSelectedFeeds.Rows.Add

                            With Me.grdSelectedFeeds.Rows(iRowIndex)
                                ' A per-cell DataSource limits this row's dropdown to the mills
                                ' available for this feed, rather than the full mill table.
                                oCell = .Cells(Me.msCol_MillID)
                                oCell.DataSource = orecMillIDs
                                oCell.DisplayMember = "Mill_ID"
                                oCell.ValueMember = "Mill_ID"

                                .Cells(Me.msCol_FeedName).Value = oComposite.FeedDetails(iComp).FeedName(iFeed)
                                .Cells(Me.msCol_SourceID).Value = oComposite.FeedDetails(iComp).FeedSourceID(iFeed)
                                ' The hidden feed and composite indexes are the only link from a
                                ' row back to its FeedDetails entry when saving.
                                .Cells(Me.msCol_FeedIndex).Value = iFeed ' display the feed index / number
                                .Cells(Me.msCol_CompIndex).Value = iComp

                            End With
                        End If
                    Next iFeed
                Next iComp
                Me.ApplyColorSettings()
            End If
            SetGrid = True

        Catch ex As Exception
            SetGrid = False
            moException.HandleException(ex)
        End Try
        Return SetGrid
    End Function

    ''' <summary>
    ''' Yes closes only if SaveChanges succeeds, otherwise the close is cancelled so the user can
    ''' finish; No clears the flag and lets the form close; Cancel keeps it open.
    ''' </summary>
    Private Sub frmMatchingFeeds_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim response As DialogResult

        Try
            If mbChangesMade = True Then
                'Prompt the user to save his changes before closing
                response = MessageBox.Show(mGlobal.GetLangString(32), mGlobal.gsMessageBox_Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                If (response = Windows.Forms.DialogResult.Yes) Then
                    'save the changes made
                    If SaveChanges() = True Then
                        DestroyCommonObjects()
                        Me.Hide()
                    Else
                        e.Cancel = True
                    End If
                ElseIf (response = Windows.Forms.DialogResult.No) Then
                    'discard the changes
                    IsChangesMade(False)
                    DestroyCommonObjects()
                ElseIf (response = Windows.Forms.DialogResult.Cancel) Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so Escape reaches the form from any control. The dialog's end raises
    ''' FormClosing, so pending changes are still asked about.
    ''' </summary>
    Private Sub frmMatchingFeeds_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Setting DialogResult on a modal form closes it.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Order matters: the helper objects must exist before any Catch uses them, the mill table must
    ''' be filled before the combo column binds to it, and the columns must exist before SetGrid
    ''' addresses cells by name.
    ''' </summary>
    Private Sub frmMatchingFeeds_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Try
            Me.InitializeCommonObjects()
            Me.LoadFromLanguageFile()
            ' The binding context is made before the first combo edit asks for it: Mono's grid rebinds
            ' when it appears, which ends that edit and moves the current cell.
            Me.BindingContext = New BindingContext

            ' Accept starts disabled because no mill has been chosen yet.
            Me.IsChangesMade(False)

            Call mHandleFeedForm.FillMills(Nothing, moMillsData)

            Call Me.AddColumnsToMasterFeedsGrid()
            Call Me.SetGrid()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click

        Try
            ' The flag is cleared before DialogResult closes the form, so FormClosing does not ask
            ' again.
            If SaveChanges() = True Then
                Me.IsChangesMade(False)
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub InitializeCommonObjects()

        Try
            moException = New PriroZo.cException
            moGlobalGen = New PriroZo.cGlobalGen
        Catch ex As Exception
        Finally
        End Try
    End Sub

    Private Sub DestroyCommonObjects()

        Try
            moException = Nothing
            moGlobalGen = Nothing
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The grid reuses one editing combo for every cell, so the handler is removed before it is
    ''' added, which stops it from being attached twice and firing twice.
    ''' </summary>
    Private Sub grdSelectedFeeds_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdSelectedFeeds.EditingControlShowing

        Try
            'as soon as the combo button is clicked, the SelectedIndexChanged event gets fired. So initially for each row, before the user makes a selection
            'one ValueChanged event is fired, i.e. before the user makes a selection. This is annoying.
            'so code in the EditingControlShowing event handler and check the type of control that is being displayed, if it is combo box, then add an event handler
            'for the SelectedIndexChanged event
            If TypeOf e.Control Is ComboBox Then
                Dim cmb As ComboBox = DirectCast(e.Control, ComboBox)
                RemoveHandler cmb.SelectedIndexChanged, AddressOf ChangesMade
                AddHandler cmb.SelectedIndexChanged, AddressOf ChangesMade
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every combo selection; it marks the current row and then enables Accept only if
    ''' every row is marked.
    ''' </summary>
    Private Sub ChangesMade(ByVal Sender As Object, ByVal e As EventArgs)

        Dim bChangesMade As Boolean = False
        Dim iCount As Integer = 0
        Dim dt As DataTable = Nothing

        Try
            ' Marks the row being edited as answered before the full check below.
            grdSelectedFeeds.CurrentRow.Cells("ValueAssigned").Value = "Y"

            'validate value in the grid
            If grdSelectedFeeds.CurrentCell.IsInEditMode() Then
                ' Commits the open edit so the cell holds the chosen mill, not the value it had
                ' before the selection.
                grdSelectedFeeds.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

            ' Stops at the first unmarked row; for example, with three rows and two marked the
            ' result is False and Accept stays disabled.
            For iCount = 0 To grdSelectedFeeds.RowCount - 1
                If "" & grdSelectedFeeds.Rows(iCount).Cells("ValueAssigned").FormattedValue <> "" Then
                    bChangesMade = True
                Else
                    bChangesMade = False
                    Exit For
                End If
            Next iCount

            IsChangesMade(bChangesMade)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' The single setter for the flag, so the flag and the Accept button cannot disagree.
    ''' </summary>
    Private Sub IsChangesMade(ByVal bFlag As Boolean)
        mbChangesMade = bFlag
        btnAccept.Enabled = bFlag
    End Sub

    Private Function SaveChanges() As Boolean
        SaveChanges = False
        Dim iCompIndex As Integer = 0
        Dim iFeedIndex As Integer = 0
        Dim iCount As Integer = 0
        Dim sMillID As String = ""

        Try
            'validate value in the grid
            If grdSelectedFeeds.CurrentCell.IsInEditMode() Then
                ' Commits an open combo edit so the current row's choice is counted by the loop.
                grdSelectedFeeds.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

            ' Starts as True; any row without a mill turns it to False, but rows that do have a
            ' mill are still written.
            SaveChanges = True

            For iCount = 0 To grdSelectedFeeds.RowCount - 1

                With grdSelectedFeeds.Rows(iCount)

                    sMillID = .Cells(msCol_MillID).FormattedValue

                    If "" & .Cells(msCol_MillID).FormattedValue <> "" Then

                        ' The hidden indexes written by SetGrid locate the composite and the feed
                        ' within it.
                        iCompIndex = moGlobalGen.CInt1("" & .Cells(Me.msCol_CompIndex).Value)
                        iFeedIndex = moGlobalGen.CInt1("" & .Cells(Me.msCol_FeedIndex).Value)

                        moComposites.MasterComposites.FeedDetails(iCompIndex).FeedMillID(iFeedIndex) = "" & .Cells(Me.msCol_MillID).FormattedValue

                    Else
                        ' An error box is shown for each empty row, so two unanswered rows give
                        ' two messages and the save reports failure.
                        SaveChanges = False
                        MessageBox.Show(GetLangString(842), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        'Return false since there are still some combos where the user has still
                        'not selected a MillID
                    End If

                End With
            Next iCount

        Catch ex As Exception
            SaveChanges = False
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' Only the window caption comes from here; the column headers are set in
            ' AddColumnsToMasterFeedsGrid.
            Me.Text = GetLangString(1050)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
