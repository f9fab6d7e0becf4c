' Runs a Windows Forms editor for labelled feed passwords: a grid lists the labels and passwords
' held by a cPasswordLabel object and lets the user add a label, type its password, delete labels
' and save. Load builds four columns, the visible label and password plus hidden IsChanged and
' Index bookkeeping columns, and fills them from cPasswordLabel. Typing marks a row changed.
' RowValidating, ValidateControls and SavePasswords then copy edited values into cPasswordLabel at
' each row's Index, and CheckPasswordExists writes the GetHashPassword value into the row and
' rejects one already held by another row. The flags mbHasChanges and mbRowValidate coordinate
' these handlers: the first blocks deleting and prompts on close, the second tells SavePasswords
' whether the current row still needs copying. Failures reach the user through msErrorMsg or
' cException.HandleException.
Imports DBModifyNet
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Windows.Forms.DataGridViewCell
Imports ZenroMex
Imports PriroZo
Imports LanriVex

Public Class frmFeedPasswords
#Region "Variables"
    Private moexception As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private moPasswords As DataTable = Nothing
    Private mocFeedPassword As cPasswordLabel = Nothing
    ''' <summary>
    ''' Holds the text of the latest failure; DeletePassword, SavePasswords and ValidateControls set
    ''' it, and their callers show whatever it holds when one of them returns False.
    ''' </summary>
    Private msErrorMsg As String
    ''' <summary>
    ''' True while the grid holds edits not yet saved: typing, the Delete key, CreatePassword and a
    ''' rejected row set it, while a successful Accept or a No on closing clears it. While True, row
    ''' deletion is blocked and closing prompts to save.
    ''' </summary>
    Private mbHasChanges As Boolean = False
    ''' <summary>
    ''' Checked by RowValidating, which holds a dirty row while it is True; FormClosing resets it to
    ''' False.
    ''' </summary>
    Private mbESCPressedOnGrid As Boolean = False
    ''' <summary>
    ''' Cleared by any cell value change and set once a row is validated or its password checked;
    ''' SavePasswords copies the current row into mocFeedPassword only while it is False.
    ''' </summary>
    Private mbRowValidate As Boolean = False

#Region "Const"
    ''' <summary>
    ''' Column positions, matching the order in which AddColumnsInGrid adds the columns; changing
    ''' that order means changing these.
    ''' </summary>
    Private Const miConst_grdColPwdLabel As Integer = 0
    Private Const miConst_grdColPassword As Integer = 1
    Private Const miConst_grdColIsChanged As Integer = 2
    Private Const miConst_grdColIndex As Integer = 3
    ''' <summary>
    ''' Maximum lengths for a typed password, applied to the password column during load, and for a
    ''' new label, passed to the input dialog and rechecked in CreatePassword.
    ''' </summary>
    Private Const miConst_PasswdMaxInputLen As Integer = 50
    Private Const miConst_LabelPwdMaxInputLength As Integer = 50
#End Region

#End Region


#Region "Initialization and load"
    ''' <summary>
    ''' Must run before anything reports through moexception, which is why Load calls it ahead of
    ''' its Try block.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moexception = New cException
        moGlobalGen = New cGlobalGen
        mocFeedPassword = New cPasswordLabel
    End Sub
#Region "Column Addition to Grid"
    ''' <summary>
    ''' Rebuilds the grid columns after applying permission entry 11. A value of 2 makes the
    ''' password column read-only and hides New and Delete. A value of 3 hides only Delete. Both
    ''' values also stop the grid from deleting rows itself.
    ''' </summary>
    Private Sub AddColumnsInGrid()

        Dim DTC_PasswordLabel As New DataGridViewTextBoxColumn
        Dim DTC_Password As New DataGridViewTextBoxColumn
        Dim DTC_IsChanged As New DataGridViewTextBoxColumn
        Dim DTC_Index As New DataGridViewTextBoxColumn

        Dim bIsReadOnly As Boolean = False

        Try
            If mGlobal.gsPermissions(11) = 2 Then
                'set appropriate flags
                bIsReadOnly = True

                'Hide unwanted tool strip buttons
                tsbDelete.Visible = False
                tsbNew.Visible = False

                'disable appropriate functionality
                grdFeedPassword.AllowUserToDeleteRows = False

            ElseIf mGlobal.gsPermissions(11) = 3 Then
                'disable appropriate functionality
                tsbDelete.Visible = False
                grdFeedPassword.AllowUserToDeleteRows = False
            End If

            'first clear all columns
            grdFeedPassword.Columns.Clear()

            With grdFeedPassword
                'create Password Label
                With DTC_PasswordLabel
                    .MinimumWidth = 15
                    .Width = 135
                    ' Both visible columns start at 32767 characters of input; Load then lowers
                    ' the password column to miConst_PasswdMaxInputLen.
                    .MaxInputLength = 32767
                    .HeaderText = mGlobal.GetLangString(39)
                    ' Labels are never edited in place; CellEnter tabs away from read-only cells,
                    ' so editing happens in the password cell.
                    .ReadOnly = True
                End With

                With DTC_Password
                    .MinimumWidth = 15
                    .Width = 295
                    .MaxInputLength = 32767
                    .HeaderText = mGlobal.GetLangString(40)
                    .ReadOnly = bIsReadOnly
                End With

                ' IsChanged holds the string "1" for rows with unsaved edits and "0" otherwise,
                ' and is compared as a string by ValidateControls and SavePasswords.
                With DTC_IsChanged
                    .MinimumWidth = 10
                    .HeaderText = "IsChanged"
                    .Visible = False
                End With
                ' Index holds the row's position in mocFeedPassword, set when the grid is filled
                ' and kept in step by DeletePassword.
                With DTC_Index
                    .MinimumWidth = 10
                    .HeaderText = "Index"
                    .Visible = False
                End With
                .Columns.Add(DTC_PasswordLabel)
                .Columns.Add(DTC_Password)
                .Columns.Add(DTC_IsChanged)
                .Columns.Add(DTC_Index)

                ' Rows come only from FillPasswordsToGrid and CreatePassword, never from the
                ' grid's blank new row.
                .AllowUserToAddRows = False
                .ColumnHeadersDefaultCellStyle.Font = New Font(grdFeedPassword.Font, FontStyle.Bold)
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
#End Region
    Private Sub ColumnsVisibility()
        grdFeedPassword.Columns(miConst_grdColIsChanged).Visible = False
        grdFeedPassword.Columns(miConst_grdColIndex).Visible = False
    End Sub

    ''' <summary>
    ''' Colors read-only columns and the grid through cColorSetting; runs after each fill so the
    ''' filled rows get the styling.
    ''' </summary>
    Private Sub SetColorSettings()
        Dim oColorSetting As New cColorSetting
        Try
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(grdFeedPassword)
            oColorSetting.ApplyColorSetting_ForGrid(grdFeedPassword)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

#Region "Fill Passwords in Grid"
    ''' <summary>
    ''' Sizes the grid to the label count and copies label i and password i into row i, with
    ''' IsChanged "0" and Index i; three labels give rows with Index "0", "1" and "2". With no
    ''' labels, only New is left enabled.
    ''' </summary>
    Private Function FillPasswordsToGrid() As Boolean
        Dim iIndex As Integer = Nothing
        Try
            If mocFeedPassword.NoOfPasswordLabels > 0 Then
                grdFeedPassword.RowCount = mocFeedPassword.NoOfPasswordLabels
                For iIndex = 0 To grdFeedPassword.RowCount - 1
                    With grdFeedPassword.Rows(iIndex)
                        .Cells(miConst_grdColPwdLabel).Value = mocFeedPassword.PasswordLabel(iIndex)
                        .Cells(miConst_grdColPassword).Value = mocFeedPassword.Password(iIndex)
                        .Cells(miConst_grdColIsChanged).Value = "0"
                        ' The first cell's RowIndex equals iIndex here, because nothing has been
                        ' sorted yet.
                        .Cells(miConst_grdColIndex).Value = grdFeedPassword.Rows(iIndex).Cells(0).RowIndex.ToString()
                    End With
                Next
            Else
                ToolStripButtonStatus(True, False)
            End If
            SetColorSettings()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Function
#End Region

    Private Sub frmFeedPasswords_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitializeCommonObjects()
        Try
            LoadFromLanguageFile()
            Call AddColumnsInGrid()
            ' Runs after AddColumnsInGrid, since that method clears and recreates the columns and
            ' would discard this limit.
            With DirectCast(grdFeedPassword.Columns(miConst_grdColPassword), DataGridViewTextBoxColumn)
                .MaxInputLength = miConst_PasswdMaxInputLen
            End With
            'Obtain information of feed password
            If mocFeedPassword.GetPasswordLabels(True) Then
                Call FillPasswordsToGrid()
            Else
                msErrorMsg = mocFeedPassword.ErrorMessage
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
            End If
            ' Accept stays disabled until a key press or the Delete key marks a row changed.
            btnAccept.Enabled = False
            ColumnsVisibility()
            ' Puts the caret on the first password cell so typing starts there.
            grdFeedPassword.CurrentCell = grdFeedPassword.Rows(0).Cells(miConst_grdColPassword)
            grdFeedPassword.CurrentCell.Selected = True
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Create and Save New Credentials"
    ''' <summary>
    ''' Asks for a new label, repeating the dialog until the text is at most
    ''' miConst_LabelPwdMaxInputLength characters, then adds it to mocFeedPassword and appends a red
    ''' row whose password cell is opened for editing. An empty answer adds nothing.
    ''' </summary>
    Private Sub CreatePassword()
        Dim iNewFeedPasswordID As Integer
        Dim sInputBoxUserdata As String
        Dim bIsFeedPassowrdCreated As Boolean
        Dim bIsInputInCorrect As Boolean

        Try
            Do
                'get the new Label
                My.Forms.frmInputBoxDialog.InputBoxCaption = mGlobal.GetLangString(29)
                My.Forms.frmInputBoxDialog.InputBoxTitle = mGlobal.gsMessageBox_Title
                My.Forms.frmInputBoxDialog.MaxInputLength = miConst_LabelPwdMaxInputLength
                My.Forms.frmInputBoxDialog.ShowDialog()
                sInputBoxUserdata = My.Forms.frmInputBoxDialog.ReturnValue                                                           'Get the values entered and return from the dialog
                ' Assigning Nothing to a My.Forms default instance disposes it, so each pass shows
                ' a newly created dialog; ReturnValue has already been read.
                My.Forms.frmInputBoxDialog = Nothing
                ' bIsInputInCorrect is True when the text fits; with a limit of 50, a 51-character
                ' label shows the error and returns to the dialog.
                bIsInputInCorrect = (sInputBoxUserdata.Length <= miConst_LabelPwdMaxInputLength)
                If bIsInputInCorrect Then
                    Exit Do
                Else
                    MsgBox(mGlobal.GetLangString(30), Microsoft.VisualBasic.MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)   'There is input exceed max length, please re type.
                End If
            Loop While sInputBoxUserdata.Length > miConst_LabelPwdMaxInputLength
            If (sInputBoxUserdata <> "") Then

                'Obtain information of feed password
                mocFeedPassword.PasswordLabelToGet = sInputBoxUserdata
                ' The label is looked up through PasswordLabelToGet; only a False result leads to
                ' adding it, while True shows the object's ErrorMessage.
                If mocFeedPassword.GetPasswordLabels(False) = False Then
                    ' The new entry's position is the current label count, e.g. 4 when labels 0 to
                    ' 3 exist, which matches the Index given to the new grid row below while the
                    ' grid holds one row per label.
                    iNewFeedPasswordID = mocFeedPassword.NoOfPasswordLabels
                    bIsFeedPassowrdCreated = mocFeedPassword.AddPasswordLabel(iNewFeedPasswordID, sInputBoxUserdata)
                    If bIsFeedPassowrdCreated Then

                        'update grid
                        grdFeedPassword.Rows.Add()
                        grdFeedPassword.Rows(grdFeedPassword.Rows.Count - 1).Cells(miConst_grdColPwdLabel).Style.ForeColor = Color.Red
                        grdFeedPassword.Rows(grdFeedPassword.Rows.Count - 1).Cells(miConst_grdColPassword).Style.ForeColor = Color.Red
                        grdFeedPassword.Rows(grdFeedPassword.Rows.Count - 1).Cells(miConst_grdColPwdLabel).Value = sInputBoxUserdata
                        grdFeedPassword.CurrentCell = grdFeedPassword.Rows(grdFeedPassword.Rows.Count - 1).Cells(miConst_grdColPassword)
                        grdFeedPassword.CurrentCell.Selected = True
                        grdFeedPassword.BeginEdit(False)
                        mbHasChanges = True

                        'Make this password dirty. This is for newly added password
                        grdFeedPassword.Rows(grdFeedPassword.Rows.Count - 1).Cells(miConst_grdColIsChanged).Value = "1"
                        grdFeedPassword.Rows(grdFeedPassword.Rows.Count - 1).Cells(miConst_grdColIndex).Value = grdFeedPassword.RowCount - 1
                        ' New and Delete both stay disabled until Accept saves.
                        ToolStripButtonStatus(False, False)
                    Else
                        MsgBox(mGlobal.GetLangString(31), MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                    End If

                Else
                    msErrorMsg = mocFeedPassword.ErrorMessage
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub ToolStripButtonStatus(ByVal bNew As Boolean, ByVal bDelete As Boolean)
        Try
            tsbNew.Enabled = bNew
            tsbDelete.Enabled = bDelete
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub tsbNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNew.Click
        Try
            Call CreatePassword()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current row into mocFeedPassword when it has not been validated since its last
    ''' change, then calls SavePassowrdLabel and, on success, marks every row saved with IsChanged
    ''' "0" and black text. The list is reloaded whether or not the save worked, and the result is
    ''' assigned in Finally, so an exception yields False.
    ''' </summary>
    Private Function SavePasswords() As Boolean
        Dim iIndex As Integer
        Dim bIsSuccessful As Boolean = False
        Dim msg As String = ""
        Dim iRow As Integer
        Dim oEditingControl As Control
        Dim tb_Edit As TextBox
        Try
            If (Not mbRowValidate) Then
                iRow = grdFeedPassword.CurrentRow.Index
                If (grdFeedPassword.Rows(iRow).Cells(miConst_grdColIsChanged).EditedFormattedValue = "1") Then
                    ' The Index column value gives the mocFeedPassword position; the grid row stays
                    ' iRow, since sorting by a column header reorders rows without updating
                    ' Index.
                    iIndex = moGlobalGen.CInt1(grdFeedPassword.Rows(iRow).Cells(miConst_grdColIndex).Value)
                    mocFeedPassword.PasswordLabel(iIndex) = grdFeedPassword.Rows(iRow).Cells(miConst_grdColPwdLabel).Value
                    grdFeedPassword.CurrentCell = grdFeedPassword.Rows(iRow).Cells(miConst_grdColPassword)
                    grdFeedPassword.CurrentCell.Selected = True
                    grdFeedPassword.BeginEdit(False)
                    oEditingControl = grdFeedPassword.EditingControl
                    tb_Edit = DirectCast(oEditingControl, TextBox)
                    tb_Edit.PasswordChar = "0"
                    ' The editor is loaded with the cell's stored value and that text is what goes
                    ' into mocFeedPassword, so the object receives the value the cell holds.
                    tb_Edit.Text = grdFeedPassword.Rows(iRow).Cells(miConst_grdColPassword).Value
                    mocFeedPassword.Password(iIndex) = tb_Edit.Text
                    grdFeedPassword.EndEdit()
                End If
                tb_Edit = Nothing
                ' Marks the row as copied so a second call does not copy it again.
                mbRowValidate = True
            End If
            If (mocFeedPassword.SavePassowrdLabel()) Then
                bIsSuccessful = True

                ' mark every password entry as old previously saved info
                For iIndex = 0 To grdFeedPassword.RowCount - 1
                    grdFeedPassword.Rows(iIndex).Cells(miConst_grdColIsChanged).Value = "0"
                    grdFeedPassword.Rows(iIndex).Cells(miConst_grdColPwdLabel).Style.ForeColor = Color.Black         'Mark it as black, which implies that it is saved in database
                    grdFeedPassword.Rows(iIndex).Cells(miConst_grdColPassword).Style.ForeColor = Color.Black         'Mark it as black, which implies that it is saved in database
                Next
                grdFeedPassword.EndEdit()
            Else
                bIsSuccessful = False
                msErrorMsg = mocFeedPassword.ErrorMessage
            End If
            ' Reloads the list after every attempt, successful or not.
            mocFeedPassword.GetPasswordLabels(True)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            SavePasswords = bIsSuccessful
        End Try
    End Function

    ''' <summary>
    ''' Commits any open edit so the typed text reaches the cell, then validates changed rows and
    ''' saves; Accept is disabled again only after a successful save.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            If grdFeedPassword.CurrentCell.IsInEditMode = True Then
                grdFeedPassword.CommitEdit(DataGridViewDataErrorContexts.CurrentCellChange)
            End If
            grdFeedPassword.EndEdit()
            If ValidateControls() Then

                If SavePasswords() Then
                    mbHasChanges = False
                    Call ToolStripButtonStatus(True, True)
                    btnAccept.Enabled = False
                Else
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                End If
            Else
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sending Tab moves focus past a read-only cell, so landing on the label column moves on to
    ''' the next cell.
    ''' </summary>
    Private Sub grdFeedPassword_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedPassword.CellEnter
        If grdFeedPassword.CurrentCell.ReadOnly Then
            SendKeys.Send("{tab}")
        Else
        End If
    End Sub

    ''' <summary>
    ''' The grid reuses its editing control across cells, so each handler is removed before being
    ''' added to keep one subscription per control.
    ''' </summary>
    Private Sub grdFeedPassword_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdFeedPassword.EditingControlShowing
        Try
            RemoveHandler e.Control.KeyPress, AddressOf grdFeedPwdKeyPress       'Remove to avoid multiple event handler
            AddHandler e.Control.KeyPress, AddressOf grdFeedPwdKeyPress          'Add event handler for KeyPress

            RemoveHandler e.Control.KeyDown, AddressOf grdFeedPwdKeyDown         'Remove to avoid multiple event handler
            AddHandler e.Control.KeyDown, AddressOf grdFeedPwdKeyDown            'Add event handler for Delete Key press
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The Delete key inside the editor counts as an edit: the row is marked changed, Accept is
    ''' enabled and the toolbar Delete is disabled while edits are pending.
    ''' </summary>
    Private Sub grdFeedPwdKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If (e.KeyCode = Keys.Delete) Then
                mbHasChanges = True
                grdFeedPassword.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
                btnAccept.Enabled = True
                tsbDelete.Enabled = False
                sender.ForeColor = cColorSetting.ValueChangedColor
                grdFeedPassword.CurrentCell.Style.ForeColor = cColorSetting.ValueChangedColor
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Any key typed in the editor masks the text with asterisks and marks the row changed; sender
    ''' is late-bound, so PasswordChar and ForeColor are set without a cast.
    ''' </summary>
    Private Sub grdFeedPwdKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            mbHasChanges = True
            sender.passwordchar = "*"
            grdFeedPassword.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
            btnAccept.Enabled = True
            sender.ForeColor = cColorSetting.ValueChangedColor
            grdFeedPassword.CurrentCell.Style.ForeColor = cColorSetting.ValueChangedColor
            Call ToolStripButtonStatus(True, False)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the password column as asterisks as long as the stored value, e.g. an 8-character
    ''' value shows as "********"; the cell value itself is untouched.
    ''' </summary>
    Private Sub grdFeedPassword_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grdFeedPassword.CellFormatting
        Try
            If (e.ColumnIndex = miConst_grdColPassword) Then
                If (Not e.Value Is Nothing) Then
                    e.Value = New String("*", e.Value.ToString.Length)
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Delete Feed Passwords newly or previosly saved"
    ''' <summary>
    ''' Copies the label, password and grid position of each selected row into a table sorted by
    ''' position descending, so deleting in that order removes the bottom-most rows first and
    ''' positions still to delete do not shift. For selected rows 1 and 3, row 3 goes first and row
    ''' 1 is still at position 1. Returns Nothing when no row is selected.
    ''' </summary>
    Private Function CreateDeletePasswordDataTable() As DataTable
        Dim oDT_DeletePassword As DataTable = Nothing
        Dim oDRow As DataRow
        Dim DT_Final As DataTable = Nothing
        Dim iIndexRow As Integer = Nothing
        Try
            oDT_DeletePassword = New DataTable
            oDT_DeletePassword.Columns.Add("PasswordLabel")
            oDT_DeletePassword.Columns.Add("Password")
            oDT_DeletePassword.Columns.Add("RowIndex", System.Type.GetType("System.Int32"))
            If grdFeedPassword.SelectedRows.Count > 0 Then
                For iIndexRow = grdFeedPassword.SelectedRows.Count - 1 To 0 Step -1
                    oDRow = oDT_DeletePassword.NewRow()
                    oDRow("PasswordLabel") = grdFeedPassword.SelectedRows(iIndexRow).Cells(miConst_grdColPwdLabel).Value
                    oDRow("Password") = grdFeedPassword.SelectedRows(iIndexRow).Cells(miConst_grdColPassword).Value
                    oDRow("RowIndex") = grdFeedPassword.SelectedRows(iIndexRow).Index
                    oDT_DeletePassword.Rows.Add(oDRow)
                Next
                oDT_DeletePassword.DefaultView.Sort = "RowIndex DESC"
                DT_Final = oDT_DeletePassword.DefaultView.ToTable
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            CreateDeletePasswordDataTable = DT_Final
        End Try
    End Function

    ''' <summary>
    ''' Deletes one label from mocFeedPassword by its text and, only if that succeeds, removes the
    ''' grid row; with Index values 0 to 3, deleting Index 1 turns the remaining 2 and 3 into 1 and
    ''' 2.
    ''' </summary>
    Private Function DeletePassword(ByVal dGridRow As DataGridViewRow) As Boolean
        Dim bIsSuccessful As Boolean = False
        Dim sPasswordLabel As String
        Dim iRowIndex As Integer
        Dim iDeletedIndex As Integer
        Try
            iRowIndex = dGridRow.Cells(0).RowIndex
            sPasswordLabel = dGridRow.Cells(miConst_grdColPwdLabel).Value
            iDeletedIndex = moGlobalGen.CInt1(dGridRow.Cells(miConst_grdColIndex).Value)
            If mocFeedPassword.DeletePassword(sPasswordLabel) Then
                grdFeedPassword.Rows.RemoveAt(iRowIndex)
                ' The labels after it move down one position in mocFeedPassword, and their Index with them.
                For Each oRow As DataGridViewRow In grdFeedPassword.Rows
                    If moGlobalGen.CInt1(oRow.Cells(miConst_grdColIndex).Value) > iDeletedIndex Then oRow.Cells(miConst_grdColIndex).Value = moGlobalGen.CInt1(oRow.Cells(miConst_grdColIndex).Value) - 1
                Next
                bIsSuccessful = True
            Else
                bIsSuccessful = False
                msErrorMsg = mocFeedPassword.ErrorMessage
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            DeletePassword = bIsSuccessful
        End Try
    End Function

    ''' <summary>
    ''' Asks for confirmation. On Yes, each selected label is deleted bottom row first, and a
    ''' failure shows its message while the loop carries on. Any other answer only clears the
    ''' selection.
    ''' </summary>
    Private Sub DeleteSelectedPasswords()
        Dim pResult As DialogResult
        Dim iIndexRow As Integer
        Dim Dt_FinalPasswords As DataTable
        Try
            If grdFeedPassword.SelectedRows.Count > 0 Then
                ' MsgBox returns a MsgBoxResult that is compared with DialogResult.Yes; both enums
                ' give Yes the value 6, so the comparison holds.
                pResult = (MsgBox(mGlobal.GetLangString(377), MsgBoxStyle.YesNoCancel, mGlobal.gsMessageBox_Title))
                If pResult = DialogResult.Yes Then
                    Dt_FinalPasswords = CreateDeletePasswordDataTable()
                    If Not Dt_FinalPasswords Is Nothing Then
                        If Dt_FinalPasswords.Rows.Count > 0 Then
                            For iIndexRow = 0 To Dt_FinalPasswords.Rows.Count - 1
                                ' The row is fetched by the position recorded in the table, which
                                ' is still correct because rows below it were removed first.
                                If DeletePassword(grdFeedPassword.Rows(Dt_FinalPasswords.Rows(iIndexRow).Item("RowIndex"))) = True Then
                                Else
                                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                                End If
                            Next
                        End If
                        grdFeedPassword.ClearSelection()
                        Call ToolStripButtonStatus(True, False)
                    End If
                Else
                    grdFeedPassword.ClearSelection()
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub tsbDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        Try
            Call DeleteSelectedPasswords()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The grid's own row removal is always cancelled. With no unsaved changes, deletion goes
    ''' through DeleteSelectedPasswords so it is confirmed and applied to mocFeedPassword. With
    ''' pending changes, nothing is deleted.
    ''' </summary>
    Private Sub grdFeedPassword_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdFeedPassword.UserDeletingRow
        Try
            If mbHasChanges = False Then
                Call DeleteSelectedPasswords()
                e.Cancel = True
            Else
                e.Cancel = True
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Destroy Common Objects and Form closing and cell validation"
    ''' <summary>
    ''' FormClosing calls this only when the close goes ahead, so a cancelled close keeps these
    ''' objects.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
        mocFeedPassword = Nothing
    End Sub

    ''' <summary>
    ''' Walks rows marked changed, opens each password cell and, if it has text, copies the label
    ''' and password into mocFeedPassword at the row's Index and checks the password against the
    ''' other rows. An empty or duplicate password stops the walk with msErrorMsg set and the cell
    ''' cleared. Returns True only when at least one changed row passed and none failed, and Finally
    ''' supplies the result even after Exit Function.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        Dim bIsValidated As Boolean = False
        Dim index As Integer
        Dim oEditingControl_Pass As Control = Nothing
        Dim oEditingControl_Label As Control = Nothing
        Dim tb As TextBox
        Dim iRowIndex As Integer
        Try
            If grdFeedPassword.RowCount > 0 Then
                For iRowIndex = 0 To grdFeedPassword.RowCount - 1
                    If grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColIsChanged).Value = "1" Then
                        grdFeedPassword.CurrentCell = grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColPassword)
                        grdFeedPassword.CurrentCell.Selected = True
                        grdFeedPassword.BeginEdit(False)
                        oEditingControl_Pass = grdFeedPassword.EditingControl
                        ' EditedFormattedValue reads the open editor's text, so a cell left empty
                        ' fails here.
                        If (grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColPassword).EditedFormattedValue <> "") Then
                            index = moGlobalGen.CInt1(grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColIndex).Value)
                            mocFeedPassword.PasswordLabel(index) = grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColPwdLabel).Value

                            tb = DirectCast(oEditingControl_Pass, TextBox)
                            tb.PasswordChar = "0"
                            tb.Text = grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColPassword).Value
                            mocFeedPassword.Password(index) = tb.Text
                            grdFeedPassword.EndEdit()

                            ' On success, CheckPasswordExists has also replaced this row's
                            ' password cell with its hash, which later checks compare against.
                            If CheckPasswordExists(iRowIndex, tb.Text) = False Then
                                ' Both branches accept the row; when changes are unsaved, the row
                                ' is kept marked "1".
                                If mbHasChanges Then
                                    grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColIsChanged).Value = "1"
                                    bIsValidated = True
                                Else
                                    bIsValidated = True
                                End If
                            Else
                                bIsValidated = False
                                msErrorMsg = mGlobal.GetLangString(294)
                                ' The duplicate is cleared and the editor reopened on that row so
                                ' it can be retyped.
                                grdFeedPassword.CurrentCell = grdFeedPassword.Rows(iRowIndex).Cells(miConst_grdColPassword)
                                grdFeedPassword.CurrentCell.Value = ""
                                grdFeedPassword.BeginEdit(False)
                                Exit Function
                            End If
                        Else
                            bIsValidated = False
                            msErrorMsg = mGlobal.GetLangString(57)                '"Label has no value. Please set value and update."
                            grdFeedPassword.CurrentCell.Value = ""
                            grdFeedPassword.CurrentCell.Selected = True
                            If oEditingControl_Pass IsNot Nothing Then
                                oEditingControl_Pass.Text = ""
                            End If
                            grdFeedPassword.CurrentRow.Cells(miConst_grdColPassword).Value = ""
                            Exit Function
                        End If
                        tb = Nothing
                    End If
                Next
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            oEditingControl_Pass = Nothing
            ValidateControls = bIsValidated
        End Try
    End Function

    ''' <summary>
    ''' With unsaved changes, Yes validates and saves and keeps the form open if either step fails,
    ''' No discards the edits and closes, and Cancel keeps the form open. Without changes, the form
    ''' closes without a prompt.
    ''' </summary>
    Private Sub frmFeedPasswords_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim bIsLostSave As Boolean = False
        Dim pResult As DialogResult
        Try
            If mbHasChanges Then
                pResult = (MsgBox(mGlobal.GetLangString(32), MsgBoxStyle.YesNoCancel, mGlobal.gsMessageBox_Title))   'Changes have been made but not saved. Save changes ?
                If pResult = DialogResult.Yes Then
                    If ValidateControls() Then
                        bIsLostSave = SavePasswords()
                        If bIsLostSave Then
                            mbHasChanges = False
                            e.Cancel = False
                        Else
                            MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                            e.Cancel = True
                        End If
                    Else
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                        e.Cancel = True
                    End If
                ElseIf pResult = DialogResult.No Then
                    mbHasChanges = False
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
            End If
            'Destroying the object before the form
            'is officially closed by the operating system.
            If Not e.Cancel Then
                Call DestroyCommonObjects()
            End If

            mbESCPressedOnGrid = False
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hashes sPassword and walks every row, reading each password cell's stored value.
    ''' A row other than iRowIndex whose value equals the hash counts as a duplicate, so this relies
    ''' on those cells already holding hashed values. The return type is undeclared (Object);
    ''' callers compare the result to False.
    ''' </summary>
    Private Function CheckPasswordExists(ByVal iRowIndex As Integer, ByVal sPassword As String)
        Dim bIsExists As Boolean = False
        Dim oEditingControl As Control
        Dim tb As TextBox
        Dim msg As String = ""
        Dim sHashVal As String = ""
        Dim iRow As Integer
        oEditingControl = Nothing
        sHashVal = ""
        Try
            ' The hash is compared with each other row's raw cell value, not its displayed
            ' asterisks.
            sHashVal = mocFeedPassword.GetHashPassword(sPassword)
            For iRow = 0 To grdFeedPassword.RowCount - 1
                ' The value is read directly, so CurrentCell stays where it was; this also works
                ' from RowValidating, where moving the current cell is not allowed.
                msg = grdFeedPassword.Rows(iRow).Cells(miConst_grdColPassword).Value

                ' Comparing positions skips the row being checked; that row receives the hash
                ' instead.
                If (grdFeedPassword.Rows(iRow).Index <> iRowIndex) Then
                    If (sHashVal = msg) Then
                        bIsExists = True
                        ' Because the loop stops at the first match, the row being checked gets
                        ' its hash only when no row before it matched.
                        Exit For
                    End If
                Else
                    ' Writing the hash raises CellValueChanged, which clears mbRowValidate; the
                    ' next lines set it back to True, so SavePasswords treats the row as already
                    ' copied.
                    grdFeedPassword.Rows(iRow).Cells(miConst_grdColPassword).Value = sHashVal
                    bIsExists = False
                    mbRowValidate = True
                End If
            Next
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            CheckPasswordExists = bIsExists
        End Try
    End Function

    ''' <summary>
    ''' When the row being left has pending edits, the editor text becomes that row's password in
    ''' mocFeedPassword and is checked for duplicates. An empty or duplicate password clears the
    ''' editor, reopens it on the same row and cancels validation so focus stays. While
    ''' mbESCPressedOnGrid is True, a dirty row is always held.
    ''' </summary>
    Private Sub grdFeedPassword_RowValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdFeedPassword.RowValidating
        Dim bIsSuccessful As Boolean = False
        Dim oEditingControl As Control = Nothing
        Dim sEditingTextBoxValue As String = ""
        Dim tb_Edit As TextBox = Nothing
        Dim iCurrentRowIndex As Integer
        Try
            If (grdFeedPassword.IsCurrentRowDirty) Then
                If Not mbESCPressedOnGrid Then
                    oEditingControl = grdFeedPassword.EditingControl
                    iCurrentRowIndex = grdFeedPassword.CurrentRow.Index
                    ' DirectCast of a missing editing control gives Nothing, and then the row is
                    ' let through unchecked.
                    tb_Edit = DirectCast(oEditingControl, TextBox)
                    If (tb_Edit IsNot Nothing) Then
                        tb_Edit.PasswordChar = "0"
                        tb_Edit.Text = grdFeedPassword.CurrentRow.Cells(miConst_grdColPassword).EditedFormattedValue
                        sEditingTextBoxValue = tb_Edit.Text
                        If sEditingTextBoxValue <> "" Then
                            ' The typed text is stored at the row's Index before the duplicate
                            ' check, so it reaches mocFeedPassword even when the check fails.
                            mocFeedPassword.Password(moGlobalGen.CInt1(grdFeedPassword.CurrentRow.Cells(miConst_grdColIndex).Value)) = sEditingTextBoxValue
                            If CheckPasswordExists(iCurrentRowIndex, sEditingTextBoxValue) = False Then
                                bIsSuccessful = True
                                If (mbHasChanges) Then
                                    Call ToolStripButtonStatus(True, False)
                                End If
                            Else
                                bIsSuccessful = False
                            End If
                        Else
                            bIsSuccessful = False
                        End If
                        If (Not bIsSuccessful) Then
                            grdFeedPassword.CurrentCell = grdFeedPassword.Rows(iCurrentRowIndex).Cells(miConst_grdColPassword)
                            grdFeedPassword.BeginEdit(False)
                            oEditingControl = grdFeedPassword.EditingControl
                            iCurrentRowIndex = grdFeedPassword.CurrentRow.Index
                            tb_Edit = DirectCast(oEditingControl, TextBox)
                            If (oEditingControl IsNot Nothing) Then
                                oEditingControl.Text = ""
                                ' Cancel is set only when an editor opened; otherwise the row may
                                ' be left.
                                e.Cancel = True
                            End If
                            mbHasChanges = True
                        End If
                    End If
                Else
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            oEditingControl = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Clicking a password cell opens it with the stored value masked and fully selected, so typing
    ''' replaces it.
    ''' </summary>
    Private Sub grdFeedPassword_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedPassword.CellContentClick
        Try
            If e.ColumnIndex = miConst_grdColPassword Then
                grdFeedPassword.CurrentCell = grdFeedPassword.CurrentRow.Cells(miConst_grdColPassword)
                grdFeedPassword.CurrentCell.Selected = True
                grdFeedPassword.BeginEdit(False)
                Dim tb As TextBox = DirectCast(grdFeedPassword.EditingControl, TextBox)
                tb.PasswordChar = "*"
                tb.Text = grdFeedPassword.CurrentRow.Cells(miConst_grdColPassword).Value
                tb.SelectAll()
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies colors for the clicked column after the grid's automatic sort has reordered the
    ''' rows.
    ''' </summary>
    Private Sub grdFeedPassword_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdFeedPassword.ColumnHeaderMouseClick
        Dim oColorSetting As New cColorSetting
        oColorSetting.ApplyColorSettings_AfterSortingColumn(grdFeedPassword, e.ColumnIndex)
    End Sub

    ''' <summary>
    ''' With nothing unsaved, Delete is enabled when the current row is selected; with edits
    ''' pending, it is disabled, matching the block in UserDeletingRow.
    ''' </summary>
    Private Sub grdFeedPassword_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdFeedPassword.SelectionChanged
        Dim iRow As Integer
        Try
            If mbHasChanges = False Then
                iRow = grdFeedPassword.CurrentRow.Index
                If (grdFeedPassword.Rows(iRow).Selected) Then
                    tsbDelete.Enabled = True
                End If
            Else
                If (grdFeedPassword.CurrentRow IsNot Nothing AndAlso grdFeedPassword.CurrentRow.Selected) Then
                    tsbDelete.Enabled = False
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' RowValidated and CellValueChanged together maintain mbRowValidate: finishing a row sets it
    ''' and any value change clears it.
    ''' </summary>
    Private Sub grdFeedPassword_RowValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedPassword.RowValidated
        mbRowValidate = True
    End Sub

    Private Sub grdFeedPassword_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedPassword.CellValueChanged
        mbRowValidate = False
    End Sub
#End Region
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' moexception must already exist here, which Load ensures by calling
            ' InitializeCommonObjects first.
            Me.Text = GetLangString(790)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
