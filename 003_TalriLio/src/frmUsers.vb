Imports PriroZo
Imports LanriVex

''' <summary>
''' Lists users in a grid with four columns: name, hidden password, an IsChanged flag ("0" or "1")
''' and the row's index into the cUser arrays. Changes are written to the database only through
''' SaveUserDetails, and deletes go straight to the database.
''' </summary>
Public Class frmUsers

#Region " Common Variables "

    'Exception class reference
    Private moexception As cException = Nothing

    'GlobalGen class reference
    Private moGlobalGen As cGlobalGen = Nothing

    'Will contain all users data in a data table
    Private moUserData As DataTable = Nothing

    'cUser class reference of LanriVex.dll
    Private mocUser As cUser = Nothing

    'to keep error msg for displaying
    Private msErrorMsg As String = ""

    'if user made any changes without saving then it will be True; otherwise false.
    Private mbHasChanges As Boolean = False

    'To see, does user pressed "ESC" key on Grid?
    Private mbESCPressedOnGrid As Boolean = False

#End Region

#Region " Column Constants "

    'Represents which constant will be used for which columns on Grid 
    Private Const miConst_grdColUserName As Integer = 0
    ''' <summary>
    ''' These positions must match the order in which AddColumnsInGrid adds the columns.
    ''' </summary>
    Private Const miConst_grdColPassword As Integer = 1
    Private Const miConst_grdColIsChanged As Integer = 2
    Private Const miConst_grdColIndex As Integer = 3

#End Region

#Region " input length constants "

    ' input length constants
    Private Const miConst_NameMaxInputLen As Integer = 20
    Private Const miConst_IDMaxInputLength As Integer = 20

#End Region

#Region " Form Methods "

    ''' <summary>
    ''' Will initialize the common objects that are used in this form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeCommonObjects()

        moexception = New cException
        moGlobalGen = New cGlobalGen
        mocUser = New cUser

    End Sub

    ''' <summary>
    ''' Add columns in the grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddColumnsInGrid()

        Dim UserNameCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim PasswordCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim IsChangedCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn
        Dim IndexCol As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn

        Try

            ' Clearing first means a repeated call does not add a second set of columns.
            grdUsers.Columns.Clear()

            With grdUsers

                With UserNameCol
                    .MinimumWidth = 15
                    .Width = 420
                    .MaxInputLength = 32767
                    .HeaderText = GetLangString(140)
                    .ReadOnly = True
                End With

                With PasswordCol
                    .MinimumWidth = 15
                    ' The password column is hidden but still holds the value that is saved and
                    ' compared. Its width is the least the column takes (Mono refuses one below MinimumWidth).
                    .Width = .MinimumWidth
                    .MaxInputLength = 32767
                    .HeaderText = GetLangString(26)
                    .ReadOnly = True
                    .Visible = False
                End With


                With IsChangedCol
                    .MinimumWidth = 10
                    .HeaderText = "IsChanged"
                    .Visible = False
                End With

                With IndexCol
                    .MinimumWidth = 10
                    .HeaderText = "Index"
                    .Visible = False
                End With

                ' The order of these calls fixes the column indexes used by the miConst_grdCol
                ' constants.
                .Columns.Add(UserNameCol)
                .Columns.Add(PasswordCol)
                .Columns.Add(IsChangedCol)
                .Columns.Add(IndexCol)
                .AllowUserToAddRows = False
                .ColumnHeadersDefaultCellStyle.Font = New Font(grdUsers.Font, FontStyle.Bold)
            End With

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Will set the visibility of columns to true/false
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ColumnsVisibility()

        With grdUsers
            .Columns(miConst_grdColIsChanged).Visible = False
            .Columns(miConst_grdColIndex).Visible = False
        End With

    End Sub

    ''' <summary>
    ''' Will set the visibility of New/Delete options.
    ''' </summary>
    ''' <param name="bNew"></param>
    ''' <param name="bDelete"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonStatus(ByVal bNew As Boolean, ByVal bDelete As Boolean)

        Try
            tsbNew.Enabled = bNew
            tsbDelete.Enabled = bDelete
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the color settings and border
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetColorSettings()

        Dim oColorStetting As New cColorSetting

        Try
            oColorStetting.ApplyColorSettings_ForReadOnlyColumn(grdUsers)
            oColorStetting.ApplyColorSetting_ForGrid(grdUsers)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Will fill the user details to the grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillUserDetailsToGrid()

        Dim iCntr As Integer = 0

        Try
            If mocUser.NoOfUsers > 0 Then
                ' Setting RowCount creates exactly one grid row per user loaded into mocUser.
                grdUsers.RowCount = mocUser.NoOfUsers
                For iCntr = 0 To (grdUsers.RowCount - 1)
                    With grdUsers.Rows(iCntr)
                        .Cells(miConst_grdColUserName).Value = mocUser.UserName(iCntr)
                        .Cells(miConst_grdColPassword).Value = mocUser.UserPassword(iCntr)
                        .Cells(miConst_grdColIsChanged).Value = "0"
                        ' For rows filled in order, RowIndex equals iCntr. So row iCntr stores
                        ' "iCntr" as its index into the mocUser arrays. For example, the third
                        ' user gets "2".
                        .Cells(miConst_grdColIndex).Value = grdUsers.Rows(iCntr).Cells(0).RowIndex.ToString
                    End With
                Next
            Else
                'when no user, so only "New" option should be available
                ToolStripButtonStatus(True, False)
            End If

            ' Colors are applied after the rows exist so the settings cover them.
            SetColorSettings()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' When form gets opened
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'this Sub will initialize the common objects
        InitializeCommonObjects()

        Try

            'To add columns in the grid
            AddColumnsInGrid()

            'To load the language
            LoadFromLanguageFile()

            'if Users then fill the details in the grid
            If mocUser.GetUsers(True) Then FillUserDetailsToGrid()

            'all the rows will be in unchanged state while opening, so disable the accept button in case there are not changes
            btnAccept.Enabled = False

            'set the visibility of some of the columns to false
            ColumnsVisibility()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Destroy the objects
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DestroyCommonObjects()
        ' After this, handlers that use mocUser cannot run, so it is called only when the form is
        ' really closing.
        moexception = Nothing
        moGlobalGen = Nothing
        mocUser = Nothing
    End Sub

    ''' <summary>
    ''' When form closes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub frmUsers_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim bSaveErr As Boolean = False
        Dim eResult As DialogResult

        Try
            If mbHasChanges Then
                eResult = CType(MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, gsMessageBox_Title), DialogResult)
                If eResult = DialogResult.Yes Then
                    ' SaveUserDetails returns True on success, so bSaveErr being True means the
                    ' save worked.
                    bSaveErr = SaveUserDetails()
                    If bSaveErr Then
                        mbHasChanges = False
                        e.Cancel = False
                    Else
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                        e.Cancel = True
                    End If
                ElseIf eResult = DialogResult.No Then
                    mbHasChanges = False
                    e.Cancel = False
                Else
                    ' Cancel, or closing the message box, keeps the form open with the changes
                    ' still pending.
                    e.Cancel = True
                End If
            End If

            ' Objects are released only when the close goes ahead, so a cancelled close leaves the
            ' form usable.
            If Not e.Cancel Then
                DestroyCommonObjects()
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

#End Region

#Region " Grid Events "

    ''' <summary>
    ''' cell formatting event for Password column
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdUsers_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles grdUsers.CellFormatting

        Try
            ' This only changes the displayed value, with one asterisk per character. For example,
            ' "secret" shows as "******". The cell value stays the plain password used for saving.
            If e.ColumnIndex = miConst_grdColPassword Then
                If Not e.Value Is Nothing Then
                    e.Value = New String("*"c, e.Value.ToString().Length)
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Used to save the changed/new user.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SaveUserDetails() As Boolean

        Dim bSuccess As Boolean = False
        Dim iRowCntr As Integer
        Dim iIndexOrig As Integer

        Try

            'traversing the grid to see, which all rows are changed/new.
            For iCntr As Integer = 0 To (grdUsers.RowCount - 1)
                'will check for changed or New rows only.
                If grdUsers.Rows(iCntr).Cells(miConst_grdColIsChanged).EditedFormattedValue = "1" Then

                    'fetching index to be used for class property which was set while loading the data in class via GetAll
                    iIndexOrig = moGlobalGen.CInt1(grdUsers.Rows(iCntr).Cells(miConst_grdColIndex).Value)

                    'Putting the values in the class for saving..
                    mocUser.UserName(iIndexOrig) = grdUsers.Rows(iCntr).Cells(miConst_grdColUserName).Value
                    mocUser.UserPassword(iIndexOrig) = grdUsers.Rows(iCntr).Cells(miConst_grdColPassword).Value
                    'the new/changed row will always be a Temp User; so here stating it. For Admin there can't be any changes
                    If iIndexOrig <> 0 Then mocUser.UserType(iIndexOrig) = "U" Else mocUser.UserType(iIndexOrig) = "A"

                End If
            Next

            'Will save the user in class to the DB.
            If mocUser.SaveUsers() Then
                bSuccess = True

                'marking the grd rows as original(i.e. Isnew= 0 )after saving
                For iRowCntr = 0 To (grdUsers.RowCount - 1)
                    grdUsers.Rows(iRowCntr).Cells(miConst_grdColIsChanged).Value = "0"
                    grdUsers.Rows(iRowCntr).Cells(miConst_grdColUserName).Style.ForeColor = Color.Black
                    grdUsers.Rows(iRowCntr).Cells(miConst_grdColPassword).Style.ForeColor = Color.Black
                Next

                grdUsers.EndEdit()
            Else
                bSuccess = False
                ' The message is kept for the caller to show.
                msErrorMsg = mocUser.ErrorMessage
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ' Set in Finally, so an exception makes the function return False.
            SaveUserDetails = bSuccess
        End Try

    End Function

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            If SaveUserDetails() Then
                ' The flag is cleared only on success, so closing the form still prompts while a
                ' save has failed.
                mbHasChanges = False
                btnAccept.Enabled = False
            Else
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Will create a table of the selected users to delete.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateDeleteUserDataTable() As DataTable

        Dim oOrigDT As DataTable = Nothing
        Dim oSortedDT As DataTable = Nothing
        Dim ordrUserData As DataRow

        Try

            oOrigDT = New DataTable
            oOrigDT.Columns.Add("UserID")
            oOrigDT.Columns.Add("UserPassword")
            oOrigDT.Columns.Add("UesrType")
            oOrigDT.Columns.Add("RowIndex", System.Type.GetType("System.Int32"))

            If grdUsers.SelectedRows.Count > 0 Then
                ' The selection is read backwards, but that order does not matter, because the
                ' sort below sets the final order.
                For iCntr As Integer = (grdUsers.SelectedRows.Count - 1) To 0 Step -1
                    ordrUserData = oOrigDT.NewRow
                    ordrUserData("UserID") = grdUsers.SelectedRows(iCntr).Cells(miConst_grdColUserName).Value
                    ordrUserData("UserPassword") = grdUsers.SelectedRows(iCntr).Cells(miConst_grdColPassword).Value
                    ' Every row is tagged "U" here. The real administrator check is made later in
                    ' DeleteUser from mocUser.UserType.
                    ordrUserData("UesrType") = "U"
                    ordrUserData("RowIndex") = grdUsers.SelectedRows(iCntr).Index
                    oOrigDT.Rows.Add(ordrUserData)
                Next

                ' Rows are sorted by grid index, highest first, so DeleteSelectedUsers removes the
                ' bottom rows first. Each RemoveAt then leaves the lower row indexes unchanged.
                ' For example, with rows 2 and 5 selected, removing 5 first leaves row 2 still at
                ' index 2.
                oOrigDT.DefaultView.Sort = "RowIndex DESC"
                oSortedDT = oOrigDT.DefaultView.ToTable
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ' Returns Nothing when no row is selected or an exception occurred, so the caller must
            ' check for Nothing.
            CreateDeleteUserDataTable = oSortedDT
        End Try

    End Function

    ''' <summary>
    ''' Will delete the user which is specified in DataGrid
    ''' </summary>
    ''' <param name="dGridRow"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeleteUser(ByVal dGridRow As DataGridViewRow) As Boolean

        Dim bSuccess As Boolean = False
        Dim iRowIndex As Integer = 0
        Dim iIndexOrig As Integer
        Dim sUserName, sUserPwd As String
        Dim sUserType As String = ""
        Dim bDeleteErr As Boolean


        Try

            'Fetching username
            iRowIndex = dGridRow.Cells(miConst_grdColUserName).RowIndex
            sUserName = dGridRow.Cells(miConst_grdColUserName).Value
            iIndexOrig = dGridRow.Cells(miConst_grdColIndex).Value

            sUserType = mocUser.UserType(iIndexOrig)

            ' Administrator rows are never deleted; message 138 is kept for display instead.
            If sUserType <> "A" Then

                'checking if the user is in the DB
                bDeleteErr = mocUser.DeleteUser(sUserName)

                'IF the username is successfully deleted from the DB, then putting the same in the class
                If bDeleteErr Then
                    ' The grid row is removed only after the database delete succeeded, so the
                    ' grid never loses a user that is still stored.
                    grdUsers.Rows.RemoveAt(iRowIndex)
                    bSuccess = True
                Else
                    bSuccess = False
                    msErrorMsg = mocUser.ErrorMessage
                End If

            Else
                msErrorMsg = GetLangString(138)
                bSuccess = False
            End If


        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ' Rows that could not be deleted are deselected, so they are not left highlighted
            ' after the operation.
            If Not bSuccess Then dGridRow.Selected = False
            DeleteUser = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' Will delete the selected users and update the grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteSelectedUsers()

        Dim bError As Boolean
        Dim iRowCntr As Integer
        Dim eUserAction As MsgBoxResult
        Dim oDeleteUserDT As DataTable

        Try

            ' Only Yes proceeds. No and Cancel both just clear the selection.
            eUserAction = CType(MsgBox(GetLangString(378), MsgBoxStyle.YesNoCancel, gsMessageBox_Title), MsgBoxResult)

            If eUserAction = MsgBoxResult.Yes Then

                If grdUsers.SelectedRows.Count > 0 Then

                    oDeleteUserDT = CreateDeleteUserDataTable()

                    If Not oDeleteUserDT Is Nothing Then

                        If oDeleteUserDT.Rows.Count > 0 Then

                            msErrorMsg = ""
                            For iRowCntr = 0 To (oDeleteUserDT.Rows.Count - 1)
                                ' Each failing row overwrites msErrorMsg, so only the last failure
                                ' message is shown below.
                                bError = DeleteUser(grdUsers.Rows(CInt(oDeleteUserDT.Rows(iRowCntr).Item("RowIndex"))))
                                If bError Then
                                Else
                                End If
                            Next

                            'to avoid any error msg to be shown which is set in other class layer
                            If Not msErrorMsg.Trim() = "" Then
                                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                            End If

                            'After delete operation performed, again fill the grid with all users in DB
                            If mocUser.GetUsers(True) Then
                                FillUserDetailsToGrid()
                            Else
                                msErrorMsg = mocUser.ErrorMessage
                                MsgBox(msErrorMsg, MsgBoxStyle.Critical, gsMessageBox_Title)
                            End If
                        End If
                    End If

                    ' After a delete nothing is selected, so only New stays enabled.
                    grdUsers.ClearSelection()
                    ToolStripButtonStatus(True, False)
                End If
            Else
                'Deselecting all selected rows from Grid. 
                grdUsers.ClearSelection()
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' When delete option in toolstrip is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click

        Try
            DeleteSelectedUsers()
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    Private Sub tsbNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNew.Click

        Dim oAddUserFrm As frmAddUser = Nothing
        Dim iRowIndex As Integer

        Try

            oAddUserFrm = New frmAddUser
            oAddUserFrm.UserDetails = mocUser

            ShowFormWithProperties(oAddUserFrm, False)

            ' A row is added only when the dialog returns both a name and a password. If either is
            ' empty, nothing is added.
            If oAddUserFrm.UserName <> "" And oAddUserFrm.Password <> "" Then

                grdUsers.Rows.Add()
                ' This works because AllowUserToAddRows is False, so there is no placeholder row
                ' and RowCount - 1 is the row just added. For example, with 5 loaded users the new
                ' row gets Index "5".
                iRowIndex = grdUsers.RowCount

                With grdUsers.Rows(iRowIndex - 1)
                    .Cells(miConst_grdColUserName).Value = oAddUserFrm.UserName
                    .Cells(miConst_grdColPassword).Value = oAddUserFrm.Password
                    ' A flag of "1" makes SaveUserDetails write this row into mocUser.
                    .Cells(miConst_grdColIsChanged).Value = "1"
                    .Cells(miConst_grdColIndex).Value = (grdUsers.Rows.Count - 1).ToString
                End With


            End If

            oAddUserFrm = Nothing
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the associated record in the Add Users form when the user clicks a row header cell in the DataGridView control.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub grdUsers_RowHeaderMousesingleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdUsers.RowHeaderMouseClick

        Dim bIsReadOnlyProfile As Boolean = False
        Dim iRowIndex, iUpdatedRowIndex As Integer
        Dim ctrl As System.Windows.Forms.Control
        Dim oAddUserFrm As frmAddUser
        Dim txt As TextBox

        Try

            'This function Will check the Permissions while row clicking event
            If gsPermissions(10) = 2 Then
                'the logged user is Read only user (Read Only User configured in MultiUserMaintenance form)

                'just instructing to avoid any changes to execute
                bIsReadOnlyProfile = True

                'incase user of read only profile, Delete functionality will be disabled.
                tsbDelete.Visible = False

                'beside deletion functionality, Existing User Modification functionality will be disabled
                tsbNew.Visible = False

                'Read only user doesn't have any permissions for Creation, Modification, Deletion. The corresponding sections
                'will be visible and will be disabling the events corresponsing to those sections.

                'Rows can't be deleted from the grid
                grdUsers.AllowUserToDeleteRows = False

            ElseIf gsPermissions(10) = 3 Then
                'the logged user is Editor profile user 

                'only Delete functionality needs to be disabled in case editor user

                tsbDelete.Visible = False
                grdUsers.AllowUserToDeleteRows = False

            End If

            If bIsReadOnlyProfile = False Then


                'storing the selected rows index
                iRowIndex = grdUsers.CurrentRow.Index
                oAddUserFrm = New frmAddUser

                oAddUserFrm.UserDetails = mocUser
                oAddUserFrm.UserName = grdUsers.Rows.Item(iRowIndex).Cells(miConst_grdColUserName).Value
                oAddUserFrm.Password = grdUsers.Rows.Item(iRowIndex).Cells(miConst_grdColPassword).Value

                ShowFormWithProperties(oAddUserFrm, False)

                If (oAddUserFrm.UserName <> "") And (oAddUserFrm.Password <> "") Then

                    ' The row is marked changed only when the password differs. A changed name
                    ' with the same password is not written to the grid.
                    If oAddUserFrm.Password <> grdUsers.CurrentRow.Cells(miConst_grdColPassword).Value Then

                        With grdUsers.CurrentRow
                            .Cells(miConst_grdColUserName).Value = oAddUserFrm.UserName
                            iUpdatedRowIndex = .Index

                            ' BeginEdit only creates the editing TextBox for a visible, writable
                            ' current cell. So the password column is opened up for this edit and
                            ' closed again at the end of the block.
                            grdUsers.Columns(miConst_grdColPassword).Visible = True
                            grdUsers.CurrentCell = .Cells(miConst_grdColPassword)
                            grdUsers.Columns(miConst_grdColPassword).ReadOnly = False
                            grdUsers.BeginEdit(False)
                            ctrl = grdUsers.EditingControl
                            txt = CType(ctrl, TextBox)
                            txt.PasswordChar = "0"c
                            txt.Text = oAddUserFrm.Password
                            ' The text box text is copied into the cell so the new password is
                            ' stored before EndEdit runs.
                            .Cells(miConst_grdColPassword).Value = txt.Text
                            .Cells(miConst_grdColIsChanged).Value = "1"
                            .Cells(miConst_grdColIndex).Value = grdUsers.CurrentRow.Index.ToString

                            grdUsers.EndEdit()
                            grdUsers.Columns(miConst_grdColPassword).Visible = False
                            grdUsers.Columns(miConst_grdColPassword).ReadOnly = True
                        End With
                    End If

                End If
                oAddUserFrm = Nothing

            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try


    End Sub

    Private Sub grdUsers_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdUsers.UserDeletingRow
        Try

            If Not mbHasChanges Then
                'Deleting the selected users
                DeleteSelectedUsers()

                'As we are deleting the rows from the Grid itself, cancel event should be true
                e.Cancel = True

            Else
                'If there are any changes pending, then don't allow to delete the rows.
                e.Cancel = True
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub grdUsers_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdUsers.SelectionChanged

        Dim iCurrRowIndex As Integer
        Try
            'process will only be carried out when no changes in 
            If Not mbHasChanges Then
                ' Delete is enabled only when there are no pending changes and the current row is
                ' selected.
                iCurrRowIndex = grdUsers.CurrentRow.Index
                If grdUsers.Rows(iCurrRowIndex).Selected Then
                    ToolStripButtonStatus(True, True)
                End If
            Else
                iCurrRowIndex = grdUsers.CurrentRow.Index
                If grdUsers.Rows(iCurrRowIndex).Selected Then
                    ToolStripButtonStatus(True, False)
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            Me.Text = GetLangString(27)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
