' Shows the mills from a cMill object in a grid and lets the user add, rename, set plant codes
' for, save and delete them. Load builds the columns and fills one row per cMill entry. Each row
' carries two hidden cells: Index, which points back to the row's cMill entry, and an IsChanged
' flag of "0" or "1". Key handlers on the cell editor set mbHasChanges and the row flag, and these
' gate the Accept, New and Delete buttons. Accept or closing validates the current row, then
' SaveMills copies flagged rows into cMill and saves them. Delete removes the selected rows from
' the bottom up, then reloads the grid from cMill.
Imports LanriVex
Imports PriroZo

Public Class frmMills
    Private moexception As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private moMills As DataTable = Nothing
    ''' <summary>
    ''' Holds the mill list. Grid rows reach their entry through the hidden Index cell, not through
    ''' the row position. It is created in InitializeCommonObjects and set to Nothing when the form
    ''' really closes.
    ''' </summary>
    Private mocMill As cMill = Nothing

    ''' <summary>
    ''' Holds the last validation or save error, which the caller shows. DeleteMill appends one line
    ''' per failed row, so DeleteSelectedMills clears it before deleting.
    ''' </summary>
    Private msErrorMsg As String
    ''' <summary>
    ''' Set by any key typed in a cell editor, even if the value ends up the same. It is cleared
    ''' only after a successful save or when the user declines to save on close. While it is True,
    ''' deleting is blocked.
    ''' </summary>
    Private mbHasChanges As Boolean = False
    ''' <summary>
    ''' Records whether the latest dialog key was Escape. RowValidating reads it so that leaving the
    ''' row is cancelled, and FormClosing resets it.
    ''' </summary>
    Private mbESCPressedOnGrid As Boolean = False

    ''' <summary>
    ''' These must match the order in which AddColumnsInGrid adds the columns: ID 0, name 1,
    ''' IsChanged 2, Index 3, plant code 4. Plant code is added last even though it is declared
    ''' third.
    ''' </summary>
    Private Const miConst_grdColMillId As Integer = 0
    Private Const miConst_grdColMillName As Integer = 1
    Private Const miConst_grdColPlantCode As Integer = 4
    Private Const miConst_grdColIsChanged As Integer = 2
    Private Const miConst_grdColIndex As Integer = 3
    Private Const miConst_NameMaxInputLen As Integer = 255
    ''' <summary>
    ''' CreateMill checks the typed mill text against this limit; the name and plant code limits are
    ''' applied to the grid columns in Load.
    ''' </summary>
    Private Const miConst_IDMaxInputLength As Integer = 255
    Private Const miConst_PlantCodeMaxInputLen As Integer = 5

    ''' <summary>
    ''' Load calls this outside its Try block and before anything else, because every handler's
    ''' Catch goes through moexception.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moexception = New cException
        moGlobalGen = New cGlobalGen
        mocMill = New cMill
    End Sub
    ''' <summary>
    ''' Permission entry 10 sets the editing level. A value of 2 makes every editable column
    ''' read-only and hides New and Delete. A value of 3 hides only Delete. Any other value leaves
    ''' everything editable. The ID column is read-only in all cases, so IDs enter the grid only
    ''' through CreateMill.
    ''' </summary>
    Private Sub AddColumnsInGrid()
        Dim MillID As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim MillName As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim MillPlantCode As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim IsChanged As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim Index As New DataGridViewTextBoxColumn
        Dim bReadOnly As Boolean = False

        Try
            If gsPermissions(10) = 2 Then
                bReadOnly = True
                Me.tsbDelete.Visible = False
                Me.tsbNew.Visible = False
                Me.grdMills.AllowUserToDeleteRows = False
            ElseIf gsPermissions(10) = 3 Then
                'Will not be able to delete. Can only add new mill. 
                Me.tsbDelete.Visible = False
                Me.grdMills.AllowUserToDeleteRows = False
            End If

            ' Clearing first keeps the column positions equal to the miConst_grdCol constants when
            ' the method runs again.
            Me.grdMills.Columns.Clear()

            With Me.grdMills
                With MillID
                    .MinimumWidth = 15
                    .Width = 120
                    ' 32767 is a placeholder width; Load narrows the name and plant code columns
                    ' to their real limits once the columns exist.
                    .MaxInputLength = 32767
                    .HeaderText = GetLangString(25)
                    .ReadOnly = True
                End With

                With MillName
                    .MinimumWidth = 15
                    .Width = 300
                    .MaxInputLength = 32767
                    .HeaderText = GetLangString(26)
                    .ReadOnly = bReadOnly
                End With

                With IsChanged
                    .MinimumWidth = 10
                    .HeaderText = "IsChanged"
                    .Visible = False
                    .ReadOnly = bReadOnly
                End With
                With Index
                    .MinimumWidth = 10
                    .HeaderText = "Index"
                    .ReadOnly = bReadOnly
                    .Visible = False
                End With

                With MillPlantCode
                    .MinimumWidth = 15
                    .Width = 120
                    .MaxInputLength = 32767
                    .HeaderText = GetLangString(195)
                    .ReadOnly = bReadOnly
                    .Visible = True
                End With

                .Columns.Add(MillID)
                .Columns.Add(MillName)
                .Columns.Add(IsChanged)
                .Columns.Add(Index)
                .Columns.Add(MillPlantCode)
                ' New rows come only from CreateMill, which also sets their ID, flag and Index
                ' cells.
                .AllowUserToAddRows = False
                .ColumnHeadersDefaultCellStyle.Font = New Font(grdMills.Font, FontStyle.Bold)

            End With

        Catch ex As Exception
            moexception.HandleException(ex)

        End Try
    End Sub
    Private Sub SetColorSettings()
        Dim oColorSetting As cColorSetting = New cColorSetting
        Try
            ' The read-only colouring is applied before the general grid colours.
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(Me.grdMills)
            oColorSetting.ApplyColorSetting_ForGrid(Me.grdMills)

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    Private Sub ColumnsVisibility()
        ' Hidden again after loading, because these are plain text columns that must never be
        ' shown to the user.
        Me.grdMills.Columns(miConst_grdColIsChanged).Visible = False
        Me.grdMills.Columns(miConst_grdColIndex).Visible = False
    End Sub
    ''' <summary>
    ''' The order matters. Captions come first, then the columns, then the length limits, which need
    ''' the columns to exist, and only then the data. Accept stays disabled until an edit happens.
    ''' </summary>
    Private Sub frmMills_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitializeCommonObjects()
        Try
            Call LoadFromLanguageFile()
            AddColumnsInGrid()

            'Set Max input length for few columns
            Dim oDataGridViewTextBoxColumn As DataGridViewTextBoxColumn = CType(grdMills.Columns(miConst_grdColMillName), DataGridViewTextBoxColumn)  'Mill Name
            oDataGridViewTextBoxColumn.MaxInputLength = miConst_NameMaxInputLen

            oDataGridViewTextBoxColumn = CType(grdMills.Columns(miConst_grdColPlantCode), DataGridViewTextBoxColumn)  'Plant Code
            oDataGridViewTextBoxColumn.MaxInputLength = miConst_PlantCodeMaxInputLen

            ' If the load fails, cMill's error text is shown and the grid keeps its columns but no
            ' rows.
            If mocMill.GetMills(True) Then
                FillMillsToGrid()
            Else
                msErrorMsg = mocMill.ErrorMessage
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If

            btnAccept.Enabled = False
            ColumnsVisibility()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sizes the grid to NoOfMills and writes each entry into the row at the same position. For the
    ''' third mill the Index cell gets "2", which SaveMills and DeleteMill later use to reach that
    ''' same cMill entry. Every IsChanged flag is reset to "0". With no mills, New is enabled and
    ''' Delete disabled.
    ''' </summary>
    Private Function FillMillsToGrid() As Boolean
        Dim iCount As Integer = 0

        Try
            If mocMill.NoOfMills > 0 Then
                Me.grdMills.RowCount = mocMill.NoOfMills

                For iCount = 0 To Me.grdMills.RowCount - 1
                    With grdMills.Rows(iCount)
                        .Cells(miConst_grdColMillId).Value = mocMill.MillID(iCount)
                        .Cells(miConst_grdColMillName).Value = mocMill.MillName(iCount)
                        .Cells(miConst_grdColIsChanged).Value = "0"
                        ' Right after the grid is filled, the row index equals iCount; the value
                        ' is kept as text.
                        .Cells(miConst_grdColIndex).Value = Me.grdMills.Rows(iCount).Cells(0).RowIndex.ToString
                        .Cells(miConst_grdColPlantCode).Value = mocMill.PlantCode(iCount)
                    End With
                Next
            Else
                ' An empty list leaves nothing to delete, so only New stays usable.
                ToolStripButtonStatus(True, False)
            End If

            SetColorSettings()

        Catch ex As Exception
            moexception.HandleException(ex)

        End Try

    End Function
    ''' <summary>
    ''' FormClosing calls this only when the close is not cancelled, so the objects survive a
    ''' cancelled close.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
        mocMill = Nothing
    End Sub
    Private Sub ToolStripButtonStatus(ByVal bNew As Boolean, ByVal bDelete As Boolean)
        Try
            tsbNew.Enabled = bNew
            tsbDelete.Enabled = bDelete

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Checks only the current row. The name must be non-empty, and then the trimmed plant code
    ''' must be non-empty. On failure, the error goes into msErrorMsg, the offending cell is blanked
    ''' and put into edit mode so the user lands on it. With unsaved changes the row is flagged "1"
    ''' so SaveMills picks it up. An empty grid counts as valid, and an exception yields False
    ''' because the result is assigned in Finally.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        Dim bReturn As Boolean = False

        Try
            If grdMills.RowCount > 0 Then
                ' The name is compared untrimmed here, while the plant code below is trimmed.
                If grdMills.CurrentRow.Cells(miConst_grdColMillName).EditedFormattedValue <> "" Then
                    If mbHasChanges = True Then
                        grdMills.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
                        bReturn = True
                    Else
                        bReturn = True
                    End If
                Else
                    bReturn = False
                    msErrorMsg = GetLangString(36) '"Mill Name cannot be blank."
                    grdMills.CurrentRow.Cells(miConst_grdColMillName).Value = ""
                    grdMills.CurrentRow.Cells(miConst_grdColMillName).Selected = True
                    grdMills.CurrentCell = grdMills.CurrentRow.Cells(miConst_grdColMillName)
                    grdMills.BeginEdit(False)
                End If

                ' The plant code is checked only when the name passed, so msErrorMsg holds a
                ' single message.
                If bReturn Then
                    If Trim(grdMills.CurrentRow.Cells(miConst_grdColPlantCode).EditedFormattedValue) = "" Then
                        bReturn = False
                        msErrorMsg = GetLangString(859)
                        grdMills.CurrentRow.Cells(miConst_grdColPlantCode).Value = ""
                        grdMills.CurrentRow.Cells(miConst_grdColPlantCode).Selected = True
                        grdMills.CurrentCell = grdMills.CurrentRow.Cells(miConst_grdColPlantCode)
                        grdMills.BeginEdit(False)
                    Else
                        If mbHasChanges = True Then
                            grdMills.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
                            bReturn = True
                        Else
                            bReturn = True
                        End If
                    End If
                End If
            Else
                bReturn = True
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ValidateControls = bReturn
        End Try
    End Function
    ''' <summary>
    ''' The base call's result is returned first, and the Finally block then runs. On Escape the
    ''' form is closed, which still goes through FormClosing and its save prompt.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If (keyData = Keys.Escape) Then
                mbESCPressedOnGrid = True
                Return MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnGrid = False
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            If mbESCPressedOnGrid Then
                If keyData = Keys.Escape Then
                    Me.Close()
                End If
            End If
        End Try
    End Function
    ''' <summary>
    ''' Prompts only when there are unsaved changes. Yes validates and saves, and keeps the form
    ''' open with a message if either step fails. No discards the changes. Cancel keeps the form
    ''' open. The shared objects are released only when the close goes ahead.
    ''' </summary>
    Private Sub frmMills_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim bSaveSuccess As Boolean = False
        Dim oResult As Windows.Forms.DialogResult
        Try

            If mbHasChanges Then
                oResult = MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, gsMessageBox_Title) '"Do you want to save changes?"
                If oResult = Windows.Forms.DialogResult.Yes Then
                    If ValidateControls() Then
                        bSaveSuccess = SaveMills()
                        If bSaveSuccess Then
                            e.Cancel = False
                            mbHasChanges = False
                        Else
                            MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                            e.Cancel = True
                        End If
                    Else
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                        e.Cancel = True
                    End If
                ElseIf oResult = Windows.Forms.DialogResult.No Then
                    mbHasChanges = False
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If

            If e.Cancel = False Then
                DestroyCommonObjects()
            End If

            ' Reset so that a cancelled close does not leave later row validation stuck in the
            ' Escape path.
            mbESCPressedOnGrid = False

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Prompts until the trimmed text is within miConst_IDMaxInputLength, and adds nothing when the
    ''' text is empty. The text becomes the mill ID, and a False result from GetMills(False) is what
    ''' leads to AddMill. The new cMill index is NoOfMills. For example, with four mills loaded the
    ''' new entry gets index 4, which is also the new last grid row while the grid and list stay in
    ''' step.
    ''' </summary>
    Private Sub CreateMill()
        Dim sMill As String
        Dim sMillID As Integer

        Try
            'Get the mill name from the user.
            Do
                frmInputBoxDialog.InputBoxCaption = GetLangString(33) 'Enter Mill Name:"
                frmInputBoxDialog.InputBoxTitle = gsMessageBox_Title
                frmInputBoxDialog.MaxInputLength = miConst_NameMaxInputLen
                frmInputBoxDialog.ShowDialog()
                ' The returned text is trimmed before the length check, so leading and trailing
                ' spaces do not count toward the limit.
                sMill = frmInputBoxDialog.ReturnValue.Trim()

                If sMill.Length <= miConst_IDMaxInputLength Then
                    Exit Do
                End If
                MsgBox(GetLangString(37), MsgBoxStyle.Critical, gsMessageBox_Title)
            Loop While sMill.Length > miConst_IDMaxInputLength

            'Add the row
            If sMill <> "" Then

                mocMill.MillIDToGet = sMill
                If mocMill.GetMills(False) = False Then
                    sMillID = mocMill.NoOfMills
                    If mocMill.AddMill(sMillID, sMill) Then
                        grdMills.Rows.Add()
                        ' The ID and name are drawn in red to mark a row that has not been saved
                        ' yet; SaveMills turns them black again.
                        grdMills.Rows(grdMills.Rows.Count() - 1).Cells(miConst_grdColMillId).Style.ForeColor = Color.Red
                        grdMills.Rows(grdMills.Rows.Count() - 1).Cells(miConst_grdColMillName).Style.ForeColor = Color.Red
                        grdMills.Rows(grdMills.Rows.Count() - 1).Cells(miConst_grdColMillId).Value = sMill
                        grdMills.Rows(grdMills.Rows.Count() - 1).Cells(miConst_grdColIsChanged).Value = "1"
                        ' This is the same position that was passed to AddMill as the cMill index.
                        ' SaveMills reads it back through moGlobalGen.CInt1.
                        grdMills.Rows(grdMills.Rows.Count() - 1).Cells(miConst_grdColIndex).Value = grdMills.RowCount - 1
                        ' Moves straight into editing the name, because the row is not valid until
                        ' it has a name and a plant code.
                        grdMills.CurrentCell = grdMills.Rows(grdMills.Rows.Count - 1).Cells(miConst_grdColMillName)
                        grdMills.CurrentCell.Selected = True
                        grdMills.BeginEdit(False)
                        mbHasChanges = True
                        ' New and Delete stay off until the new row is saved.
                        ToolStripButtonStatus(False, False)
                    Else
                        MsgBox(GetLangString(34), MsgBoxStyle.Information, gsMessageBox_Title)
                    End If
                Else
                    msErrorMsg = mocMill.ErrorMessage
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)

                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The current row must be valid before another mill can be added, so only one unfinished row
    ''' exists at a time.
    ''' </summary>
    Private Sub tsbNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbNew.Click
        If ValidateControls() Then
            CreateMill()
        Else
            MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
        End If
    End Sub
    ''' <summary>
    ''' Copies every row flagged "1" into cMill at the position stored in its Index cell, which
    ''' stays correct after the grid is re-sorted. It then asks cMill to save. On success, every
    ''' flag goes back to "0" and the red text to black. On failure, cMill's error is put in
    ''' msErrorMsg. The result is set in Finally.
    ''' </summary>
    Private Function SaveMills() As Boolean
        Dim bReturn As Boolean = False
        Dim iIndex As Integer
        Dim i As Integer

        Try
            For i = 0 To grdMills.RowCount - 1
                If grdMills.Rows(i).Cells(miConst_grdColIsChanged).EditedFormattedValue = "1" Then
                    iIndex = moGlobalGen.CInt1(grdMills.Rows(i).Cells(miConst_grdColIndex).Value)

                    mocMill.MillID(iIndex) = grdMills.Rows(i).Cells(miConst_grdColMillId).Value
                    mocMill.MillName(iIndex) = grdMills.Rows(i).Cells(miConst_grdColMillName).EditedFormattedValue

                    mocMill.PlantCode(iIndex) = grdMills.Rows(i).Cells(miConst_grdColPlantCode).EditedFormattedValue


                    ' When the grid holds exactly one row, that mill is marked central and
                    ' default; DeleteMill refuses to delete such mills.
                    If grdMills.RowCount = 1 Then
                        mocMill.IsMillCentral(iIndex) = True
                        mocMill.IsMillSetAsDefault(iIndex) = True
                    End If
                End If
            Next

            If mocMill.SaveMills() Then
                bReturn = True
                For i = 0 To grdMills.RowCount - 1
                    grdMills.Rows(i).Cells(miConst_grdColIsChanged).Value = "0"
                    grdMills.Rows(i).Cells(miConst_grdColMillId).Style.ForeColor = Color.Black
                    grdMills.Rows(i).Cells(miConst_grdColMillName).Style.ForeColor = Color.Black
                Next
                ' Commits the open edit so the cell's shown text matches what was just saved.
                grdMills.EndEdit()
            Else
                bReturn = False
                msErrorMsg = mocMill.ErrorMessage
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            SaveMills = bReturn
        End Try

    End Function
    ''' <summary>
    ''' Only a successful save clears the pending state, re-enables New and Delete, and disables
    ''' Accept again.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            If ValidateControls() Then
                If SaveMills() Then
                    mbHasChanges = False
                    ToolStripButtonStatus(True, True)
                    btnAccept.Enabled = False
                Else
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                End If
            Else
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Ignores the header row (index -1). In the ID column, a blank ID or one matching another
    ''' row's ID is rejected and focus stays in the cell. In the plant code column, only a blank
    ''' value is rejected here.
    ''' </summary>
    Private Sub grdMills_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdMills.CellValidating
        Try
            If e.RowIndex <> -1 Then
                If e.ColumnIndex = miConst_grdColMillId Then
                    ' The blank test reads the cell's committed value, but the duplicate test
                    ' compares the edited value.
                    If Convert.ToString(grdMills.CurrentCell.Value).Trim <> "" Then
                        If IsMillIDPresnt(e.RowIndex) = False Then

                        Else
                            e.Cancel = True
                            MessageBox.Show(GetLangString(429), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information) 'Mill ID already present.
                        End If
                    Else
                        MessageBox.Show(GetLangString(430), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information) 'Mill ID can not be left blank
                        e.Cancel = True
                    End If

                ElseIf e.ColumnIndex = miConst_grdColPlantCode Then
                    If Convert.ToString(grdMills.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue).Trim <> "" Then
                    Else
                        MessageBox.Show(GetLangString(860), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                    End If

                End If
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    Private Sub grdMills_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdMills.ColumnHeaderMouseClick
        Dim oColorSetting As cColorSetting = New cColorSetting
        ' Sorting moves the rows, so the colours are applied again; the Index cells still point at
        ' the same cMill entries.
        Call oColorSetting.ApplyColorSettings_AfterSortingColumn(Me.grdMills, e.ColumnIndex)
    End Sub
    Private Sub grdMills_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdMills.EditingControlShowing

        Try
            ' The grid reuses one editor control for many cells. Removing the handler before
            ' adding it keeps exactly one subscription, so a key is handled only once.
            RemoveHandler e.Control.KeyPress, AddressOf grdMillsKeyPress
            AddHandler e.Control.KeyPress, AddressOf grdMillsKeyPress
            RemoveHandler e.Control.KeyDown, AddressOf grdMillsKeyDown
            AddHandler e.Control.KeyDown, AddressOf grdMillsKeyDown
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The Delete key can empty a cell without raising KeyPress, so it is counted as a change here.
    ''' Comma and the quote key, with or without Shift, are suppressed so those characters cannot be
    ''' typed.
    ''' </summary>
    Private Sub grdMillsKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Delete Then
                mbHasChanges = True
                tsbDelete.Enabled = False 'Because text can be removed by delete key. 
                'If any change is there in the grid data then HasChnages will be true irrespective of actually any data in the column is modified or not
                grdMills.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
                btnAccept.Enabled = True
                sender.ForeColor = PriroZo.cColorSetting.ValueChangedColor
                grdMills.CurrentCell.Style.ForeColor = PriroZo.cColorSetting.ValueChangedColor
            ElseIf e.KeyCode = Keys.Oemcomma Then
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.OemQuotes Then
                e.SuppressKeyPress = True
            ElseIf e.KeyCode = Keys.OemQuotes And e.Shift = True Then
                e.SuppressKeyPress = True
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Every typed character counts as a change. It flags the row, enables Accept, colours both the
    ''' editor and the cell, and disables Delete while keeping New available.
    ''' </summary>
    Private Sub grdMillsKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'If any change is there in the grid data then HasChnages will be true irrespective of actually any data in the column is modified or not
        Try
            mbHasChanges = True
            grdMills.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
            btnAccept.Enabled = True
            tsbDelete.Enabled = False 'There are changes to be accepted first
            sender.ForeColor = PriroZo.cColorSetting.ValueChangedColor
            grdMills.CurrentCell.Style.ForeColor = PriroZo.cColorSetting.ValueChangedColor
            ToolStripButtonStatus(True, False)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Compares the row's edited ID with the committed IDs of all other rows, ignoring case. For
    ''' example, "mx1" against an existing "MX1" counts as present. On an exception it returns
    ''' False.
    ''' </summary>
    Private Function IsMillIDPresnt(ByVal iRowIndex As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim i As Integer = 0
        Try
            For i = 0 To grdMills.RowCount - 1
                If i = iRowIndex Then
                    Continue For
                End If

                If Convert.ToString(grdMills.Rows(i).Cells(miConst_grdColMillId).Value).ToUpper = Convert.ToString(grdMills.Rows(iRowIndex).Cells(miConst_grdColMillId).EditedFormattedValue).ToUpper Then
                    bReturn = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            bReturn = False
            moexception.HandleException(ex)
        Finally
            IsMillIDPresnt = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Checks whether the the plant code is already existing in the grid view for another mill 
    ''' </summary>
    Private Function IsPlantCodePresent(ByVal iRowIndex As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim i As Integer = 0
        Try
            For i = 0 To grdMills.RowCount - 1
                If i = iRowIndex Then
                    Continue For
                End If

                ' Both sides are upper-cased, so codes that differ only in case count as the same;
                ' the row's own edited value is compared with the other rows' committed values.
                If Convert.ToString(grdMills.Rows(i).Cells(miConst_grdColPlantCode).Value).ToUpper = Convert.ToString(grdMills.Rows(iRowIndex).Cells(miConst_grdColPlantCode).EditedFormattedValue).ToUpper Then
                    bReturn = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            bReturn = False
            moexception.HandleException(ex)
        Finally
            IsPlantCodePresent = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Refuses to delete a mill that cMill marks as central or default, and appends "ID:-message"
    ''' to msErrorMsg so that one box can report every failure. Otherwise it deletes the mill
    ''' through cMill and removes the grid row. A row that fails is deselected.
    ''' </summary>
    Private Function DeleteMill(ByVal dGridRow As DataGridViewRow) As Boolean
        Dim bReturn As Boolean = False
        Dim sMillID As String
        Dim iMillIndex As Integer = 0
        Dim iCurRowIndex As Integer
        Dim bIsMillSetAsDefault As Boolean = False
        Dim bIsMillCentral As Boolean = False

        Try
            ' This is the row's grid position when the call is made. Callers go from the highest
            ' position down, so removing this row never shifts a row that is still waiting.
            iCurRowIndex = dGridRow.Cells(0).RowIndex
            sMillID = dGridRow.Cells(miConst_grdColMillId).Value
            ' The Index cell addresses cMill, which can differ from the grid position after
            ' sorting.
            iMillIndex = dGridRow.Cells(miConst_grdColIndex).Value
            bIsMillSetAsDefault = mocMill.IsMillSetAsDefault(iMillIndex)
            bIsMillCentral = mocMill.IsMillCentral(iMillIndex)
            If bIsMillCentral = False Then
                If bIsMillSetAsDefault = False Then
                    If mocMill.DeleteMill(sMillID) Then
                        grdMills.Rows.RemoveAt(iCurRowIndex)
                        bReturn = True
                    Else
                        bReturn = False
                        msErrorMsg = msErrorMsg + vbCrLf + mocMill.ErrorMessage
                    End If
                Else
                    bReturn = False
                    msErrorMsg = msErrorMsg + vbCrLf + sMillID + ":-" + GetLangString(147)
                End If
            Else
                bReturn = False
                msErrorMsg = msErrorMsg + vbCrLf + sMillID + ":-" + GetLangString(148)
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            If bReturn = False Then
                dGridRow.Selected = False
            End If
            DeleteMill = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Asks for confirmation, then deletes each selected row from the highest grid position down.
    ''' It reports the collected errors and reloads from cMill. It finishes with no selection, New
    ''' enabled and Delete disabled. Without a selection it only clears the selection.
    ''' </summary>
    Private Sub DeleteSelectedMills()
        Dim Result As Windows.Forms.DialogResult
        Dim iMillIndex As Integer
        Dim dtDeleteMillDetails As DataTable


        Try
            If grdMills.SelectedRows.Count > 0 Then
                Result = CType(MsgBox(GetLangString(379), MsgBoxStyle.YesNoCancel, gsMessageBox_Title), Windows.Forms.DialogResult)
                If Result = Windows.Forms.DialogResult.Yes Then
                    msErrorMsg = ""
                    dtDeleteMillDetails = CreateDeleteMillDataTable()
                    If Not dtDeleteMillDetails Is Nothing Then
                        If dtDeleteMillDetails.Rows.Count > 0 Then
                            For iMillIndex = 0 To dtDeleteMillDetails.Rows.Count - 1
                                ' Failures need no handling here, because DeleteMill has already
                                ' added them to msErrorMsg.
                                If DeleteMill(grdMills.Rows(dtDeleteMillDetails.Rows(iMillIndex).Item("RowIndex"))) Then
                                Else

                                End If
                            Next
                            If msErrorMsg.Trim <> "" Then
                                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                            End If
                            ' Reloading and refilling makes each remaining Index cell match the
                            ' position in the freshly loaded list again.
                            If mocMill.GetMills(True) Then
                                FillMillsToGrid()
                            Else
                                msErrorMsg = mocMill.ErrorMessage
                                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                            End If
                        End If
                    End If
                    grdMills.ClearSelection()
                    ToolStripButtonStatus(True, False)
                End If
            Else
                grdMills.ClearSelection()
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Records the ID, name and grid position of each selected row, sorted by position from highest
    ''' to lowest. For example, selected rows 1, 4 and 2 come out as 4, 2, 1. It returns Nothing
    ''' when nothing is selected or an exception occurs.
    ''' </summary>
    Private Function CreateDeleteMillDataTable() As DataTable
        Dim dtDeleteMiil As DataTable = Nothing
        Dim oDataRow As DataRow
        Dim dtDeleteMillSorted As DataTable = Nothing
        Dim i As Integer

        Try
            dtDeleteMiil = New DataTable
            dtDeleteMiil.Columns.Add("Mill_ID")
            dtDeleteMiil.Columns.Add("Mill")
            ' Typed as Int32 so the sort is numeric. As text, "9" would sort before "10" in
            ' descending order and would break the bottom-up deletion.
            dtDeleteMiil.Columns.Add("RowIndex", Type.GetType("System.Int32"))
            If grdMills.SelectedRows.Count > 0 Then
                For i = grdMills.SelectedRows.Count - 1 To 0 Step -1
                    oDataRow = dtDeleteMiil.NewRow()
                    oDataRow("Mill_ID") = grdMills.SelectedRows(i).Cells(miConst_grdColMillId).Value 'Mill ID
                    oDataRow("Mill") = grdMills.SelectedRows(i).Cells(miConst_grdColMillName).Value 'Mill Name
                    oDataRow("RowIndex") = grdMills.SelectedRows(i).Index 'Index in the grid
                    dtDeleteMiil.Rows.Add(oDataRow) 'add the datarow to datatable 
                Next i
                'Sort by RowIndex in descending order
                dtDeleteMiil.DefaultView.Sort = "RowIndex DESC"
                dtDeleteMillSorted = dtDeleteMiil.DefaultView.ToTable()
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            CreateDeleteMillDataTable = dtDeleteMillSorted
        End Try
    End Function
    Private Sub tsbDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        Try
            DeleteSelectedMills()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Unless Escape was pressed, this blocks leaving a row whose edited name is empty, or whose
    ''' plant code is empty once the name passes. It does so by blanking the editor and cancelling,
    ''' which only happens while a cell is being edited. An invalid row sets mbHasChanges, so Delete
    ''' stays off and closing prompts to save.
    ''' </summary>
    Private Sub grdMills_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdMills.RowValidating
        Dim bValidRow As Boolean = False
        Dim oControl As Control = Nothing
        Dim sMillName As String = ""
        Dim sPlantCode As String = ""

        Try
            If mbESCPressedOnGrid = False Then
                oControl = grdMills.EditingControl

                sMillName = grdMills.CurrentRow.Cells(miConst_grdColMillName).EditedFormattedValue
                sPlantCode = grdMills.CurrentRow.Cells(miConst_grdColPlantCode).EditedFormattedValue

                If sMillName <> "" Then
                    bValidRow = True
                    If mbHasChanges = True Then
                        ToolStripButtonStatus(True, False)
                    End If
                Else
                    bValidRow = False
                End If

                If bValidRow = False Then
                    If Not oControl Is Nothing Then
                        oControl.Text = ""
                        e.Cancel = True
                    End If
                    mbHasChanges = True
                End If

                If bValidRow = True Then
                    If sPlantCode <> "" Then
                        bValidRow = True
                        If mbHasChanges = True Then
                            ToolStripButtonStatus(True, False)
                        End If
                    Else
                        bValidRow = False
                    End If

                    If bValidRow = False Then
                        If Not oControl Is Nothing Then
                            oControl.Text = ""
                            e.Cancel = True
                        End If
                        mbHasChanges = True
                    End If
                End If
            Else
                ' After Escape the row is kept instead of validated; ProcessDialogKey then closes
                ' the form.
                e.Cancel = True
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            oControl = Nothing
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Goes through FormClosing, so unsaved changes are still offered for saving.
        Me.Close()
    End Sub

    Private Sub grdMills_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdMills.CellContentClick

        Try
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    Private Sub frmMills_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress


    End Sub

    ''' <summary>
    ''' The grid's own removal is always cancelled. With no pending changes, DeleteSelectedMills
    ''' confirms and removes the rows itself. With pending changes, the Delete key removes nothing.
    ''' </summary>
    Private Sub grdMills_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdMills.UserDeletingRow
        Try
            If mbHasChanges = False Then
                DeleteSelectedMills()
                e.Cancel = True
            Else
                e.Cancel = True
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' With no pending changes, selecting the current row enables Delete. With pending changes it
    ''' disables Delete, so deleting waits until the changes are saved.
    ''' </summary>
    Private Sub grdMills_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdMills.SelectionChanged
        Dim iRowIndex As Integer
        Try
            If Not mbHasChanges Then
                iRowIndex = grdMills.CurrentRow.Index
                If grdMills.Rows(iRowIndex).Selected Then tsbDelete.Enabled = True
            Else
                'Allow delete only after saving are done
                If grdMills.CurrentRow IsNot Nothing AndAlso grdMills.CurrentRow.Selected Then tsbDelete.Enabled = False
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' Runs during Load before the grid exists; the column headers are set separately in
            ' AddColumnsInGrid.
            Me.Text = GetLangString(226)
            tsbNew.ToolTipText = GetLangString(1059)
            tsbDelete.ToolTipText = GetLangString(1060)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
