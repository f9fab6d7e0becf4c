' Runs a Windows Forms screen for listing, adding, editing, deleting and choosing the default
' product type, with a DataGridView on top of a cProductTypes object that loads, holds and saves
' the data. Load builds the grid columns according to a permission level, fetches the types and
' copies them into rows, each with a hidden "changed" flag and a hidden slot number that ties the
' row back to its position in cProductTypes. Key presses in the cell editor, checkbox clicks and
' new rows set mbHasChanges, which enables Accept and disables New and Delete. Accept and closing
' both run ValidateControls and then SaveProductTypes, which copies only flagged rows back by
' slot. Deleting goes straight through cProductTypes and then reloads the grid.
Imports System.Windows.Forms
Imports System.Data
Imports PriroZo
Imports LanriVex

Public Class frmProductTypes

#Region "Common Variables and Objects Declarations"
    Private moexception As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private moProductTypes As DataTable = Nothing
    Private mocProductType As cProductTypes = Nothing
    ''' <summary>
    ''' Shared message slot: ValidateControls, SaveProductTypes and DeleteProductType write the text
    ''' here, and the calling handler shows it.
    ''' </summary>
    Private msErrorMsg As String
    ''' <summary>
    ''' Set by any edit, checkbox click or new row; cleared only by a successful save or by
    ''' discarding on close. While it is set, Delete stays off and closing asks whether to save.
    ''' </summary>
    Private mbHasChanges As Boolean = False
    ''' <summary>
    ''' Set for every Escape key that reaches ProcessDialogKey and cleared for any other key, so the
    ''' Finally block there closes the form only on Escape.
    ''' </summary>
    Private mbESCPressedOnGrid As Boolean = False


#End Region


#Region "Constants for Grid and Columns Indexs"
    ''' <summary>
    ''' These indices are positions in the grid's Columns collection, so they must match the order
    ''' in which AddColumnsInGrid adds the columns.
    ''' </summary>
    Private Const miConst_grdColProductTypeId As Integer = 0
    Private Const miConst_grdColProductType As Integer = 1
    Private Const miConst_grdColIsChanged As Integer = 4
    Private Const miConst_grdColIndex As Integer = 3
    Private Const miConst_grdColIsDefault As Integer = 2

#End Region


#Region "Constants for Grid Column Size"
    ''' <summary>
    ''' Limit on a product type name; Load applies it to the name column and CreateProductType
    ''' checks the dialog text against it.
    ''' </summary>
    Private Const miConst_NameMaxInputLen As Integer = 255
    ''' <summary>
    ''' Given to the input dialog as its maximum length when a new type is entered.
    ''' </summary>
    Private Const miConst_IDMaxInputLength As Integer = 255
#End Region

#Region "Common Functions and Procedures"

    ''' <summary>
    ''' Must run before any other member, because every Catch block calls moexception. This is why
    ''' Load calls it outside its Try.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        'Created the moException object
        moexception = New cException
        moGlobalGen = New cGlobalGen
        mocProductType = New cProductTypes
    End Sub
    Private Sub AddColumnsInGrid()
        Try
            Dim bIsReadOnly As Boolean = False

            ' Permission level 2 makes the list read-only: New and Delete are hidden and the name
            ' and default columns cannot be edited. Level 3 only removes deleting.
            If gsPermissions(35) = 2 Then
                bIsReadOnly = True
                Me.tsbDelete.Visible = False
                Me.tsbNew.Visible = False
                Me.grdProductTypes.AllowUserToDeleteRows = False
            ElseIf gsPermissions(35) = 3 Then
                Me.tsbDelete.Visible = False
                Me.grdProductTypes.AllowUserToDeleteRows = False
            End If


            'Clears all the columns from the grid
            With Me.grdProductTypes
                .Columns.Clear()

                Dim oTextBoxColumn1 As New DataGridViewTextBoxColumn

                With oTextBoxColumn1
                    .MinimumWidth = 15
                    .Width = 135
                    ' 32767 is the text box column default; Load later lowers the name column to
                    ' miConst_NameMaxInputLen. The ID column stays read-only, so its values come
                    ' only from code.
                    .MaxInputLength = 32767
                    .HeaderText = GetLangString(787)
                    .ReadOnly = True
                End With

                Dim oTextBoxColumn2 As New DataGridViewTextBoxColumn
                With oTextBoxColumn2
                    .MinimumWidth = 15
                    .Width = 200
                    .MaxInputLength = 32767
                    .HeaderText = GetLangString(788)
                    .ReadOnly = bIsReadOnly
                End With

                Dim oCheckBoxColumn As New DataGridViewCheckBoxColumn
                With oCheckBoxColumn
                    .MinimumWidth = 10
                    .HeaderText = GetLangString(789)
                    .Visible = True
                    .ReadOnly = bIsReadOnly
                End With

                Dim oTextBoxColumn4 As New DataGridViewTextBoxColumn
                With oTextBoxColumn4
                    .MinimumWidth = 10
                    .HeaderText = "IsChanged"
                    .Visible = False
                    .ReadOnly = bIsReadOnly
                End With

                Dim oTextBoxColumn5 As New DataGridViewTextBoxColumn
                With oTextBoxColumn5
                    .MinimumWidth = 10
                    .HeaderText = "Index"
                    .ReadOnly = bIsReadOnly
                    .Visible = False
                End With

                'Adds textbox column in the grid
                .Columns.Add(oTextBoxColumn1)
                'Adds textbox column in the grid
                .Columns.Add(oTextBoxColumn2)
                'Adds checkBox column in the grid
                .Columns.Add(oCheckBoxColumn)


                .Columns.Add(oTextBoxColumn4)
                .Columns.Add(oTextBoxColumn5)

                ' Rows are added only by FillProductTypesToGrid and CreateProductType, never
                ' through the grid's blank new row.
                .AllowUserToAddRows = False
                'Sets Column Header Font Style as Bold
                .ColumnHeadersDefaultCellStyle.Font = New Font(Me.grdProductTypes.Font, FontStyle.Bold)
            End With
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    Private Sub SetColorSettings()
        'Sets the color settings for the grid
        Dim moColorSetting As New cColorSetting
        Try
            moColorSetting.ApplyColorSettings_ForReadOnlyColumn(Me.grdProductTypes)
            moColorSetting.ApplyColorSetting_ForGrid(Me.grdProductTypes)
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    Private Sub ColumnsVisibility()
        Me.grdProductTypes.Columns(miConst_grdColIsChanged).Visible = False
        Me.grdProductTypes.Columns(miConst_grdColIndex).Visible = False
    End Sub
    Private Sub frmProductTypes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitializeCommonObjects()

        Try
            LoadFromLanguageFile()
            AddColumnsInGrid()
            Dim otextbox As DataGridViewTextBoxColumn
            ' The cast relies on the second column being a DataGridViewTextBoxColumn, as
            ' AddColumnsInGrid creates it.
            otextbox = Me.grdProductTypes.Columns(miConst_grdColProductType)
            otextbox.MaxInputLength = miConst_NameMaxInputLen

            ' If the load fails, the grid keeps its columns but no rows, and the error text from
            ' cProductTypes is shown.
            If mocProductType.GetProductTypes(True) Then
                Me.FillProductTypesToGrid()
            Else
                msErrorMsg = mocProductType.ErrorMessage
                MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
            End If

            ' Accept starts disabled until an edit enables it. That state also lets
            ' ToolStripButtonStatus enable New.
            btnAccept.Enabled = False

            Me.ColumnsVisibility()
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sizes the grid to NoOfProductTypes and fills row i from slot i of cProductTypes. Every row
    ''' is marked unchanged and gets i as its slot number, so any edits in the grid are overwritten.
    ''' Colours are reapplied afterwards.
    ''' </summary>
    Private Function FillProductTypesToGrid() As Boolean
        Dim iCount As Integer = 0
        Try
            'Check if any records are available for displaying in the grid
            If mocProductType.NoOfProductTypes > 0 Then
                Me.grdProductTypes.RowCount = mocProductType.NoOfProductTypes
                For iCount = 0 To Me.grdProductTypes.RowCount - 1
                    With Me.grdProductTypes.Rows(iCount)
                        .Cells(miConst_grdColProductTypeId).Value = mocProductType.ProductTypeID(iCount)
                        .Cells(miConst_grdColProductType).Value = mocProductType.ProductType(iCount)
                        .Cells(miConst_grdColIsChanged).Value = "0"
                        ' The slot number is stored as text in a hidden cell rather than taken
                        ' from the live row index. After the user sorts by a column header, the
                        ' row still points at its own slot in cProductTypes; SaveProductTypes and
                        ' DeleteProductType read it back.
                        .Cells(miConst_grdColIndex).Value = Me.grdProductTypes.Rows(iCount).Cells(miConst_grdColProductTypeId).RowIndex.ToString
                        .Cells(miConst_grdColIsDefault).Value = mocProductType.IsProductTypeSetAsDefault(iCount)
                    End With
                Next
            Else
                ' Runs only when there are no types, so New is enabled and the first one can be
                ' added.
                Me.ToolStripButtonStatus(True, False)
            End If

            Me.SetColorSettings()

        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Function
    Private Sub DestroyCommonObjects()
        'Sets the moException object to nothing
        moexception = Nothing
        moGlobalGen = Nothing
        mocProductType = Nothing

    End Sub
    ''' <summary>
    ''' New is enabled as asked only while Accept is disabled, meaning no unsaved edits; otherwise
    ''' it is forced off. Delete is always disabled here; only SelectionChanged turns it back on.
    ''' </summary>
    Private Sub ToolStripButtonStatus(ByVal bNew As Boolean,
                                      ByVal bDelete As Boolean)

        Try

            If btnAccept.Enabled = False Then
                tsbNew.Enabled = bNew
            Else
                tsbNew.Enabled = False
            End If

            tsbDelete.Enabled = False

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when the grid may be saved or a new row added. It returns True for an empty
    ''' grid. It returns False with an error message when a row has a blank name, or when no row is
    ''' marked as the default.
    ''' </summary>
    Private Function ValidateControls() As Boolean

        Dim bHasChanges As Boolean = False
        Dim iRowIndex As Integer
        Dim iBlankValueCount As Integer = 0
        Dim iResult As Integer = 0
        Try
            With Me.grdProductTypes
                'Clears selection in data grid.
                .ClearSelection()
                ' Commits any open cell edit, so the name checks below see what the user typed.
                .EndEdit()
                'Check if any values present in grid
                If Me.grdProductTypes.RowCount > 0 Then
                    For iRowIndex = 0 To Me.grdProductTypes.RowCount - 1
                        If (Trim(Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColProductType).Value) <> "") And
                            (Trim(Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColProductType).EditedFormattedValue) <> "") Then
                            ' While edits are pending, every row with a non-blank name is marked
                            ' changed, not only the rows that were edited, so SaveProductTypes
                            ' writes them all back.
                            If mbHasChanges Then
                                'If record is changed in the grid then mark IsChanged = 1 in the grid
                                grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIsChanged).Value = "1"
                                'Turn the flag as True
                                bHasChanges = True
                            Else
                                bHasChanges = True
                            End If
                            If bHasChanges = True Then
                                ' The counter goes up for each row that is not the default and
                                ' returns to 0 at a default row. It can therefore reach RowCount
                                ' only when no row is the default. Example with 3 rows: none
                                ' checked gives 1,2,3 = 3, which fails; row 1 checked gives 1,0,1
                                ' = 1, which passes.
                                If Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIsDefault).Value.ToString = "False" Or Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIsDefault).Value.ToString = "" Then
                                    iBlankValueCount = iBlankValueCount + 1
                                Else
                                    iBlankValueCount = 0
                                End If
                            End If

                        Else
                            ' A blank name stops the scan and leaves that cell current and
                            ' cleared, so the user lands on it. The counter is then below
                            ' RowCount, so the blank-name message is not replaced by the
                            ' no-default one.
                            bHasChanges = False
                            msErrorMsg = GetLangString(791)
                            Me.grdProductTypes.CurrentCell = Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColProductType)
                            Me.grdProductTypes.CurrentCell.Value = ""
                            Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColProductType).Selected = True
                            Exit For
                        End If
                    Next
                    If iBlankValueCount = Me.grdProductTypes.RowCount Then
                        bHasChanges = False
                        msErrorMsg = GetLangString(810)
                        Exit Try
                    End If
                Else
                    bHasChanges = True
                End If

            End With
        Catch Ex As Exception
            moexception.HandleException(Ex)
        Finally
            ValidateControls = bHasChanges
        End Try
    End Function
    ''' <summary>
    ''' Escape anywhere on the form, including inside the grid, closes the window after the base
    ''' processing has run. The close still goes through FormClosing and its save prompt.
    ''' </summary>
    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        Try
            'If user pressed Esc key then set the flag
            If keyData = Keys.Escape Then
                mbESCPressedOnGrid = True
                Return MyBase.ProcessDialogKey(keyData)
            Else
                mbESCPressedOnGrid = False
                Return MyBase.ProcessDialogKey(keyData)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            'If Esc key pressed then close the form
            If mbESCPressedOnGrid Then
                If keyData = Keys.Escape Then
                    Me.Close()
                End If
            End If
        End Try
    End Function
    Private Sub frmProductTypes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim iRet As DialogResult
        Dim bResult As Boolean = False
        Try
            ' With pending edits the user chooses: Yes validates and saves, and keeps the form
            ' open if either step fails; No discards and closes; Cancel keeps the form open.
            If mbHasChanges Then
                iRet = MsgBox(GetLangString(32), MsgBoxStyle.ApplicationModal + MsgBoxStyle.YesNoCancel, gsMessageBox_Title)
                If iRet = DialogResult.Yes Then
                    If Me.ValidateControls Then
                        bResult = SaveProductTypes()
                        If bResult Then
                            e.Cancel = False
                            mbHasChanges = False
                        Else
                            MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                            e.Cancel = True
                        End If
                    Else
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                        ' When the only problem is that no default is chosen, the grid is reloaded
                        ' from cProductTypes. This restores the stored default flags and clears
                        ' the changed marks.
                        If msErrorMsg = GetLangString(810) Then
                            FillProductTypesToGrid()
                        End If
                        e.Cancel = True
                    End If
                ElseIf iRet = DialogResult.No Then
                    mbHasChanges = False
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If
            ' The helper objects are released only when the close really happens, because a
            ' cancelled close leaves the form in use.
            If Not e.Cancel Then
                Me.DestroyCommonObjects()
            End If
            mbESCPressedOnGrid = False
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
#End Region

#Region "New ProductTypes Creation Functions and Event Procedures"
    ''' <summary>
    ''' Asks for the new type's text until it fits miConst_NameMaxInputLen, ignoring leading and
    ''' trailing spaces; an empty answer adds nothing. The text is looked up in cProductTypes first.
    ''' If that lookup does not return True, the type is added at position NoOfProductTypes and a
    ''' red, flagged row is appended with its name cell open for editing.
    ''' </summary>
    Private Sub CreateProductType()
        Dim iTypeID As Integer
        Dim sNewMatDesc As String

        Try
            'Validate description of ProductType
            Do
                'Display dialog to user to edit name of new ProductType
                frmInputBoxDialog.InputBoxCaption = GetLangString(792)
                frmInputBoxDialog.InputBoxTitle = gsMessageBox_Title
                frmInputBoxDialog.MaxInputLength = miConst_IDMaxInputLength
                frmInputBoxDialog.ShowDialog()
                sNewMatDesc = frmInputBoxDialog.ReturnValue.Trim()
                'Checks whether ProductTypeName length is less than or equal to miConst_NameMaxInputLen otherwise throw an error message
                If sNewMatDesc.Length <= miConst_NameMaxInputLen Then
                    Exit Do
                Else
                    MsgBox(GetLangString(794), MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                End If
            Loop While sNewMatDesc.Length > miConst_NameMaxInputLen
            If sNewMatDesc <> "" Then

                mocProductType.ProductTypeIDToGet = sNewMatDesc
                ' A True result blocks the add and shows cProductTypes' ErrorMessage instead.
                If Not mocProductType.GetProductTypes(False) Then

                    iTypeID = mocProductType.NoOfProductTypes
                    If mocProductType.AddProductType(iTypeID, sNewMatDesc) Then
                        grdProductTypes.Rows.Add()
                        Me.grdProductTypes.Rows(Me.grdProductTypes.Rows.Count - 1).Cells(miConst_grdColProductTypeId).Style.ForeColor = Color.Red
                        Me.grdProductTypes.Rows(Me.grdProductTypes.Rows.Count - 1).Cells(miConst_grdColProductType).Style.ForeColor = Color.Red

                        ' The entered text becomes the ID; the name cell is left empty and must be
                        ' filled in before ValidateControls will pass.
                        Me.grdProductTypes.Rows(grdProductTypes.Rows.Count - 1).Cells(miConst_grdColProductTypeId).Value = sNewMatDesc
                        Me.grdProductTypes.CurrentCell = Me.grdProductTypes.Rows(grdProductTypes.Rows.Count - 1).Cells(miConst_grdColProductType)
                        Me.grdProductTypes.Rows(Me.grdProductTypes.Rows.Count - 1).Cells(miConst_grdColIsDefault).Value = False
                        Me.grdProductTypes.CurrentCell.Selected = True
                        Me.grdProductTypes.BeginEdit(False)

                        mbHasChanges = True
                        grdProductTypes.Rows(grdProductTypes.Rows.Count - 1).Cells(miConst_grdColIsChanged).Value = "1"
                        ' The new row's slot is its grid position. For example, after four loaded
                        ' rows it gets 4, and SaveProductTypes writes to slot 4 of cProductTypes.
                        grdProductTypes.Rows(grdProductTypes.Rows.Count - 1).Cells(miConst_grdColIndex).Value = Me.grdProductTypes.RowCount - 1

                        Me.ToolStripButtonStatus(False, False)
                        ' The ID is fixed once entered, because it is the key DeleteProductType
                        ' passes to cProductTypes.
                        grdProductTypes.Rows(grdProductTypes.Rows.Count - 1).Cells(miConst_grdColProductTypeId).ReadOnly = True
                    Else
                        MsgBox(GetLangString(794), MsgBoxStyle.Exclamation + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                    End If
                Else
                    msErrorMsg = mocProductType.ErrorMessage
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                End If
            End If

        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    Private Sub tsbNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbNew.Click
        ' A new type can be added only when the current rows pass validation, so a list with no
        ' default blocks New.
        If ValidateControls() Then
            Me.CreateProductType()
        Else
            MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
        End If
    End Sub

#End Region

#Region "Saving ProductTypes Functions and Event Procedures"

    ''' <summary>
    ''' Copies each row flagged "1" into cProductTypes at the slot in its hidden index cell, then
    ''' asks cProductTypes to save. Only on success are all rows unflagged and their red text turned
    ''' black. On failure the flags stay, so the next attempt writes the same rows again.
    ''' </summary>
    Private Function SaveProductTypes() As Boolean
        Dim iRowIndex As Integer
        Dim iDeleteRowIndex As Integer
        Dim bSaved As Boolean = False
        Dim idx As Integer

        Try
            For iRowIndex = 0 To Me.grdProductTypes.RowCount - 1
                If Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIsChanged).Value = "1" Then
                    idx = moGlobalGen.CInt1(Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIndex).Value)
                    mocProductType.ProductTypeID(idx) = Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColProductTypeId).Value
                    ' EditedFormattedValue picks up text still in an open editor, which Value
                    ' would not yet hold.
                    mocProductType.ProductType(idx) = Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColProductType).EditedFormattedValue
                    ' A default cell that has never been set is treated as False, so the CBool
                    ' below does not fail on an empty string.
                    If Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIsDefault).Value.ToString = "" Then
                        Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIsDefault).Value = False
                    End If
                    mocProductType.IsProductTypeSetAsDefault(idx) = CBool(Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColIsDefault).EditedFormattedValue.ToString)
                End If

            Next

            If mocProductType.SaveProductTypes Then
                bSaved = True
                For iDeleteRowIndex = 0 To Me.grdProductTypes.RowCount - 1
                    grdProductTypes.Rows(iDeleteRowIndex).Cells(miConst_grdColIsChanged).Value = "0"
                    grdProductTypes.Rows(iDeleteRowIndex).Cells(miConst_grdColProductTypeId).Style.ForeColor = Color.Black
                    grdProductTypes.Rows(iDeleteRowIndex).Cells(miConst_grdColProductType).Style.ForeColor = Color.Black
                Next
                Me.grdProductTypes.EndEdit()
            Else
                bSaved = False
                msErrorMsg = mocProductType.ErrorMessage
            End If

        Catch Ex As Exception
            moexception.HandleException(Ex)
        Finally
            SaveProductTypes = bSaved
        End Try

    End Function
    ''' <summary>
    ''' A successful save clears the pending state, and New becomes available again through
    ''' ToolStripButtonStatus. The no-default failure reloads the grid, as FormClosing does.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim bResult As Boolean
        Try
            If Me.ValidateControls Then
                bResult = SaveProductTypes()
                If bResult Then
                    mbHasChanges = False
                    btnAccept.Enabled = False
                    Me.ToolStripButtonStatus(True, False)
                Else
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                End If
            Else
                MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                If msErrorMsg = GetLangString(810) Then
                    FillProductTypesToGrid()
                End If
            End If

        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
#End Region

#Region "Validating ProductTypes Functions and Event Procedures"

    ''' <summary>
    ''' Checks only the ID column, and only for real rows; the header row index is -1. A blank ID or
    ''' one used on another row cancels validation, so focus cannot leave the cell.
    ''' </summary>
    Private Sub grdProductTypes_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdProductTypes.CellValidating
        Try

            If (e.RowIndex <> -1) Then
                If e.ColumnIndex = miConst_grdColProductTypeId Then
                    If (Convert.ToString(Me.grdProductTypes.CurrentCell.Value).Trim() <> "") Then
                        If Not Me.IsProductTypeIdPresnt(e.RowIndex) Then

                        Else
                            e.Cancel = True
                            System.Windows.Forms.MessageBox.Show(GetLangString(795), gsMessageBox_Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    Else
                        System.Windows.Forms.MessageBox.Show(GetLangString(796), gsMessageBox_Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        e.Cancel = True
                    End If
                End If
            End If
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    Private Sub grdProductTypes_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdProductTypes.ColumnHeaderMouseClick
        ' Sorting reorders the rows, so the colours are reapplied for the new order. The hidden
        ' slot numbers move with their rows.
        Dim moColSet As New cColorSetting
        moColSet.ApplyColorSettings_AfterSortingColumn(Me.grdProductTypes, e.ColumnIndex)

        Me.ToolStripButtonStatus(True, False)
    End Sub
    ''' <summary>
    ''' The grid reuses one editing control across cells, so each handler is removed before being
    ''' added again. Without this, the handlers would stack up and run several times per key.
    ''' </summary>
    Private Sub grdProductTypes_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdProductTypes.EditingControlShowing
        Try
            RemoveHandler e.Control.KeyPress, AddressOf grdProductTypesKeyPress
            AddHandler e.Control.KeyPress, AddressOf grdProductTypesKeyPress
            RemoveHandler e.Control.KeyDown, AddressOf grdProductTypesKeyDown
            AddHandler e.Control.KeyDown, AddressOf grdProductTypesKeyDown
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    Private Sub grdProductTypesKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Delete inside the cell editor counts as an edit. The row is flagged, Accept is
            ' enabled and the text turns to the changed colour.
            If e.KeyCode = Keys.Delete Then
                mbHasChanges = True
                tsbDelete.Enabled = False
                grdProductTypes.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
                btnAccept.Enabled = True
                sender.ForeColor = cColorSetting.ValueChangedColor
                grdProductTypes.CurrentCell.Style.ForeColor = cColorSetting.ValueChangedColor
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
    ''' Any character typed in the editor marks the current row changed, enables Accept, and
    ''' disables New and Delete until the edit is saved.
    ''' </summary>
    Private Sub grdProductTypesKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            mbHasChanges = True
            grdProductTypes.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
            btnAccept.Enabled = True
            tsbDelete.Enabled = False
            sender.ForeColor = cColorSetting.ValueChangedColor
            grdProductTypes.CurrentCell.Style.ForeColor = cColorSetting.ValueChangedColor
            Me.ToolStripButtonStatus(False, False)
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Compares this row's typed ID, ignoring case, with the stored ID of every other row. For
    ''' example, "abc" on one row and "ABC" on another count as duplicates. An exception gives
    ''' False.
    ''' </summary>
    Private Function IsProductTypeIdPresnt(ByVal iRowIndex As Integer) As Boolean
        Dim bDupFound As Boolean = False
        Dim iRowCount As Integer = 0
        Try
            For iRowCount = 0 To Me.grdProductTypes.RowCount - 1
                If iRowCount <> iRowIndex Then
                    If Convert.ToString(Me.grdProductTypes.Rows(iRowCount).Cells(miConst_grdColProductTypeId).Value).ToUpper() = Convert.ToString(Me.grdProductTypes.Rows(iRowIndex).Cells(miConst_grdColProductTypeId).EditedFormattedValue).ToUpper() Then
                        bDupFound = True
                        Exit For
                    End If
                End If
            Next
        Catch Ex As Exception
            bDupFound = False
            moexception.HandleException(Ex)
        Finally
            IsProductTypeIdPresnt = bDupFound
        End Try
    End Function

#End Region

#Region "Deleting ProductType Function and Event Procedures"

    ''' <summary>
    ''' Removes one row's type through cProductTypes, using its ID, and then from the grid. A type
    ''' marked as default in cProductTypes, found by the row's slot, is refused. Failures add a new
    ''' line to msErrorMsg instead of replacing it, so one message can list every row that failed.
    ''' </summary>
    Private Function DeleteProductType(ByVal dGridRow As DataGridViewRow) As Boolean
        Dim sProductTypeID As String
        Dim iRowIndex As Integer
        Dim idx As Integer = 0
        Dim bDef As Boolean = False
        Dim bDeleted As Boolean = False
        Try
            iRowIndex = dGridRow.Cells(miConst_grdColProductTypeId).RowIndex
            sProductTypeID = dGridRow.Cells(miConst_grdColProductTypeId).Value
            idx = dGridRow.Cells(miConst_grdColIndex).Value
            bDef = mocProductType.IsProductTypeSetAsDefault(idx)
            If Not bDef Then
                If mocProductType.DeleteProductType(sProductTypeID) Then
                    grdProductTypes.Rows.RemoveAt(iRowIndex)
                    bDeleted = True
                Else
                    bDeleted = False
                    msErrorMsg = msErrorMsg & vbCrLf & mocProductType.ErrorMessage
                End If
            Else
                bDeleted = False
                msErrorMsg = msErrorMsg & vbCrLf & sProductTypeID & ":-" & GetLangString(797)
            End If
        Catch Ex As Exception
            moexception.HandleException(Ex)
        Finally
            If bDeleted = False Then
                ' The row that failed is deselected, so it is not caught up in a later delete.
                dGridRow.Selected = False
            End If
            DeleteProductType = bDeleted
        End Try
    End Function
    ''' <summary>
    ''' After confirmation, deletes each selected row from the highest row index down, then shows
    ''' any collected errors once. It then reloads the whole list from cProductTypes, because
    ''' removing rows leaves the remaining slot numbers out of step with it.
    ''' </summary>
    Private Sub DeleteSelectedProductTypes()
        Dim iRet As DialogResult
        Dim iCount As Integer
        Dim oProductTypeDataTable As DataTable

        Try
            If grdProductTypes.SelectedRows.Count > 0 Then
                iRet = MsgBox(GetLangString(798), MsgBoxStyle.YesNoCancel + MsgBoxStyle.ApplicationModal, gsMessageBox_Title)

                If iRet = DialogResult.Yes Then
                    ' Cleared first, because DeleteProductType only appends to it.
                    msErrorMsg = ""
                    oProductTypeDataTable = Me.CreateDeleteProductTypeDataTable
                    If Not oProductTypeDataTable Is Nothing Then
                        If oProductTypeDataTable.Rows.Count > 0 Then
                            For iCount = 0 To oProductTypeDataTable.Rows.Count - 1
                                ' Rows are removed by index in descending order, so each removal
                                ' leaves the indices still to be used unchanged. With rows 1 and 3
                                ' selected, removing 3 first keeps row 1 at index 1; removing 1
                                ' first would move old row 3 to index 2.
                                If DeleteProductType(Me.grdProductTypes.Rows(CInt(oProductTypeDataTable.Rows(iCount)("RowIndex")))) = True Then
                                Else
                                End If
                            Next
                            If msErrorMsg.Trim <> "" Then
                                MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                            End If
                            If mocProductType.GetProductTypes(True) Then
                                Me.FillProductTypesToGrid()
                            Else
                                msErrorMsg = mocProductType.ErrorMessage
                                MsgBox(msErrorMsg, MsgBoxStyle.Critical + MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, gsMessageBox_Title)
                            End If
                        End If
                    End If
                    'Clears selection in data grid.
                    grdProductTypes.ClearSelection()
                    Me.ToolStripButtonStatus(True, False)
                End If
            Else
                'Clears selection in data grid.
                grdProductTypes.ClearSelection()
            End If
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a table of the selected rows' ID, name and grid index, sorted by index in descending
    ''' order for DeleteSelectedProductTypes. Returns Nothing when no row is selected or an error
    ''' occurs.
    ''' </summary>
    Private Function CreateDeleteProductTypeDataTable() As DataTable
        Dim oTempDT As DataTable = Nothing
        Dim oSelectedDT As DataTable = Nothing
        Dim iCount As Integer
        Dim oDR As DataRow

        Try
            oTempDT = New DataTable
            oTempDT.Columns.Add("ProductTypeID")
            oTempDT.Columns.Add("ProductType")
            oTempDT.Columns.Add("RowIndex", System.Type.GetType("System.Int32"))

            If grdProductTypes.SelectedRows.Count > 0 Then

                For iCount = grdProductTypes.SelectedRows.Count - 1 To 0 Step -1
                    oDR = oTempDT.NewRow
                    oDR("ProductTypeID") = grdProductTypes.SelectedRows(iCount).Cells(miConst_grdColProductTypeId).Value
                    oDR("ProductType") = grdProductTypes.SelectedRows(iCount).Cells(miConst_grdColProductType).Value
                    oDR("RowIndex") = grdProductTypes.SelectedRows(iCount).Index()
                    oTempDT.Rows.Add(oDR)
                Next
                ' The sort is applied through the default view and copied out with ToTable, since
                ' SelectedRows does not follow grid order.
                oTempDT.DefaultView.Sort = "RowIndex DESC"
                oSelectedDT = oTempDT.DefaultView.ToTable
            End If

        Catch Ex As Exception
            moexception.HandleException(Ex)
        Finally
            CreateDeleteProductTypeDataTable = oSelectedDT
        End Try

    End Function
    Private Sub tsbDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        Try
            Me.DeleteSelectedProductTypes()

        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub
#End Region

#Region "Closing Form Event"
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "Cell Value Changed Event for changing CheckBox Value"

    ''' <summary>
    ''' A click on a default checkbox counts as an edit. When the box has just been ticked, every
    ''' other ticked row is cleared and flagged changed, so at most one row is the default.
    ''' EditedFormattedValue is read because the click has not yet been committed to Value.
    ''' </summary>
    Private Sub grdProductTypes_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdProductTypes.CellContentClick
        Try
            If e.RowIndex >= 0 AndAlso e.ColumnIndex = miConst_grdColIsDefault Then
                mbHasChanges = True
                Me.ToolStripButtonStatus(False, False)
                btnAccept.Enabled = True
                ' The default column is editable unless the list is read-only, because its
                ' ReadOnly setting follows the permission level.
                If e.ColumnIndex = miConst_grdColIsDefault Then
                    If Me.grdProductTypes.CurrentCell.EditedFormattedValue = True Then
                        For Each oRow As DataGridViewRow In Me.grdProductTypes.Rows
                            If oRow.Index <> e.RowIndex Then
                                If oRow.Cells(miConst_grdColIsDefault).EditedFormattedValue = True Or oRow.Cells(miConst_grdColIsDefault).Value = True Then
                                    oRow.Cells(miConst_grdColIsDefault).Value = False
                                    oRow.Cells(miConst_grdColIsChanged).Value = "1"
                                    Me.ToolStripButtonStatus(False, False)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The grid's own row removal is always cancelled. With no unsaved edits the Delete key runs
    ''' the normal confirm-and-delete path; with edits pending it does nothing.
    ''' </summary>
    Private Sub grdProductTypes_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdProductTypes.UserDeletingRow
        Try
            If Not mbHasChanges Then
                Me.DeleteSelectedProductTypes()
                e.Cancel = True
            Else
                e.Cancel = True
            End If
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub

#End Region

#Region "Value Changed Event"

    ''' <summary>
    ''' Delete is offered only when there are no unsaved edits and the current row is selected; it
    ''' is never turned back on while edits are pending.
    ''' </summary>
    Private Sub grdProductTypes_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdProductTypes.SelectionChanged
        Dim iRowCount As Integer
        Try
            If Not mbHasChanges Then
                iRowCount = grdProductTypes.CurrentRow.Index
                If grdProductTypes.Rows(iRowCount).Selected Then
                    tsbDelete.Enabled = True
                End If
            Else

            End If
        Catch Ex As Exception
            moexception.HandleException(Ex)
        End Try
    End Sub


#End Region

#Region "DataError event procedures"
    ''' <summary>
    ''' Handling this event, even with an empty body, keeps the grid from showing its default error
    ''' dialog when a cell value cannot be formatted or committed.
    ''' </summary>
    Private Sub grdProductTypes_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdProductTypes.DataError


    End Sub

#End Region


    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' The window caption is the only text set here; the column headers come from
            ' AddColumnsInGrid.
            Me.Text = GetLangString(903)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
