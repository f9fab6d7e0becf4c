' Lets an operator pick a user, edit that user's access level for each application menu in a grid,
' and store the levels through a user-security object. Load builds a parent/child menu table,
' wires key handlers, creates the grid columns and the two permission lists, then opens the user
' lookup. If no user comes back from the lookup, Load closes the form. GetUserSecurity fetches the
' stored levels, rebuilds the grid rows and copies each level into the menu table. The combo
' handler reads that table through ReturnParent and ReturnChild to push a choice down to child
' menus. Saving runs ValidateUserSecurity, AssignDataToSave, then the object's SaveUserSecurity,
' while mbChangesDone drives the save prompts on close and on a user change.
Imports System.Windows.Forms
Imports PriroZo.mGlobal


Public Class frmUserSecurity
  ''' <summary>
  ''' Every Catch block in the form passes its exception here instead of rethrowing, so a failing
  ''' step ends that method quietly and the caller carries on.
  ''' </summary>
  Private moException As PriroZo.cException = New PriroZo.cException
  ''' <summary>
  ''' Supplies CInt1, which turns grid cell values into integers. It is created in InitCommonObjects
  ''' and dropped in CloseCommonObjects.
  ''' </summary>
  Private mocGlobalGen As PriroZo.cGlobalGen
  ''' <summary>
  ''' Holds the current user id and the UserPermissions array, indexed by menu index, and does the
  ''' loading and saving. It exists only from Load until the form closes.
  ''' </summary>
  Private mocUserSecurity As LanriVex.cUserSecurity = Nothing
  ''' <summary>
  ''' Menu captions indexed by menu index. Index 0 stays unused, and an entry left empty produces no
  ''' grid row.
  ''' </summary>
  Private msaMenuList() As String = Nothing
  ''' <summary>
  ''' Set true by a combo selection made while no rows are loading. The close and user-change
  ''' prompts test it before offering to save.
  ''' </summary>
  Private mbChangesDone As Boolean = False
  ''' <summary>
  ''' Level choices 1 to 4 (No Access to Read/Write/Delete), bound to the combos of ordinary menus.
  ''' </summary>
  Private moDataTable_PermissionsGroup1 As DataTable = Nothing
  ''' <summary>
  ''' Level choices 1 and 5 only, bound to the combos of the menus listed in FillMenuList's first
  ''' Case.
  ''' </summary>
  Private moDataTable_PermissionsGroup2 As DataTable = Nothing
  ''' <summary>
  ''' Both key flags are cleared on every KeyDown; mbKeyPressed is passed to IsKeyAllowed for the
  ''' user id box.
  ''' </summary>
  Private mbKeyAllowed As Boolean = False
  Private mbKeyPressed As Boolean = False
  ''' <summary>
  ''' True only while FillMenuList adds rows, so combo events raised by binding do not count as user
  ''' changes.
  ''' </summary>
  Private mbDataLoading As Boolean = False
  ''' <summary>
  ''' Parent/child menu table built by CreateMenuDatatable. ReturnParent reads levels from it, and
  ''' GetUserSecurity and SetPermissions keep its SecurityEnum column in step with the grid.
  ''' </summary>
  Private moMenuDataTable As DataTable
  ''' <summary>
  ''' Scratch table with the menu table's schema. It is refilled on each combo choice with the
  ''' chosen menu and all its descendants, which SetPermissions then walks.
  ''' </summary>
  Private moChildTable As DataTable
  ''' <summary>
  ''' The user id shown before the current change of the text box. txtUserId_TextChanged saves
  ''' pending edits under this id, so they reach the user whose grid was edited.
  ''' </summary>
  Private msUserName As String = ""
  ''' <summary>
  ''' These five indices must match the order in which AddColumnsToGrid adds the columns.
  ''' </summary>
  Private Const miConst_GridColIdx_SrNo As Integer = 0
  Private Const miConst_GridColIdx_MenuIdx As Integer = 1
  Private Const miConst_GridColIdx_MenuName As Integer = 2
  Private Const miConst_GridColIdx_AccessPerm As Integer = 3
  Private Const miConst_GridColIdx_AccessPermId As Integer = 4

  ''' <summary>
  ''' Load calls this before anything touches mocUserSecurity or CInt1.
  ''' </summary>
  Private Sub InitCommonObjects()
    mocGlobalGen = New PriroZo.cGlobalGen
    mocUserSecurity = New LanriVex.cUserSecurity(100)
  End Sub
  ''' <summary>
  ''' Runs from FormClosing only on the paths where the close goes ahead.
  ''' </summary>
  Private Sub CloseCommonObjects()
    mocUserSecurity = Nothing
    mocGlobalGen = Nothing
  End Sub
  ''' <summary>
  ''' Walks the control tree recursively. Load calls it once; a second call would attach every
  ''' handler again, so each key would be handled twice.
  ''' </summary>
  Private Sub AcceptChanges(ByVal oContainer As Control)
    Try
      For Each oControl As Control In oContainer.Controls
        ' Labels are skipped; every other control, containers included, gets the Enter-to-Tab
        ' handler.
        If TypeOf (oControl) Is Label Then
        Else
          AddHandler oControl.KeyDown, AddressOf SetFocusToNextControl
        End If
        If TypeOf (oControl) Is TextBox Then
          AddHandler oControl.KeyDown, AddressOf txt_KeyDown
          AddHandler oControl.KeyPress, AddressOf txt_KeyPress
        End If
        ' Recursion reaches controls inside group boxes and other containers.
        If oControl.Controls.Count > 0 Then
          AcceptChanges(oControl)
        End If
      Next
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Turns Enter into a Tab keystroke, so Enter moves focus through the form in tab order.
  ''' </summary>
  Private Sub SetFocusToNextControl(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Try
      If e.KeyCode = Keys.Enter Then
        System.Windows.Forms.SendKeys.Send("{TAB}")
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Only the user id box consults IsKeyAllowed. For any other text box Handled is left false on
  ''' both branches, whatever the user id holds.
  ''' </summary>
  Private Sub txt_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    mbKeyAllowed = False
    mbKeyPressed = False
    Try
      Dim txtText As TextBox = CType(sender, TextBox)
      If txtText.Name = txtUserId.Name Then
        If mGlobal.IsKeyAllowed(e, mbKeyPressed) Then
          mbKeyAllowed = True
        Else
          e.Handled = False
        End If
      Else
        If Trim(txtUserId.Text) = "" Then
          e.Handled = False
        Else
          e.Handled = False
        End If
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' The user id box gets a 20-character limit on each keypress. Any other text box has every typed
  ''' character replaced by Chr(0), so it takes no input whether or not a user id is set.
  ''' </summary>
  Private Sub txt_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Try
      Dim txtText As TextBox = CType(sender, TextBox)
      If txtText.Name = txtUserId.Name Then
        txtText.MaxLength = 20
      Else
        If Trim(txtUserId.Text) = "" Then
          e.KeyChar = Chr(0)
        Else
          e.KeyChar = Chr(0)
        End If
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Keeps the changed flag and the Save button in step, so Save is enabled exactly while unsaved
  ''' edits exist.
  ''' </summary>
  Private Sub ChangesDone(ByVal bChangesDone As Boolean)
    mbChangesDone = bChangesDone
    btnSave.Enabled = bChangesDone
  End Sub
  ''' <summary>
  ''' State with no user loaded: the id controls are usable, the grid has no rows and nothing counts
  ''' as changed.
  ''' </summary>
  Private Sub EnableStatusDefault()
    Try
      ' inital form state
      txtUserId.Enabled = True
      btnSelectUserId.Enabled = True
      grdUserSecurity.Rows.Clear()
      ChangesDone(False)
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Looks the typed id up and returns True only if the fetch succeeds and the first user's type is
  ''' "A". A failed fetch or an exception leaves it False.
  ''' </summary>
  Private Function CheckUserIsAdmin() As Boolean
    CheckUserIsAdmin = False
    Dim oUsers As LanriVex.cUser = Nothing
    Try
      oUsers = New LanriVex.cUser
      oUsers.UserNameToGet(0) = txtUserId.Text.Trim
      If oUsers.GetUsers(False) Then
        If oUsers.UserType(0) = "A" Then
          CheckUserIsAdmin = True
        Else
          CheckUserIsAdmin = False
        End If
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    Finally
      oUsers = Nothing
    End Try
  End Function
  ''' <summary>
  ''' For an admin user the whole grid becomes read-only and the colour settings are reapplied; for
  ''' any other user the grid is editable.
  ''' </summary>
  Private Sub EnableStatusForEdit()
    Try
      txtUserId.Enabled = True
      btnSelectUserId.Enabled = True
      If CheckUserIsAdmin() Then
        grdUserSecurity.ReadOnly = True
        ApplyColorSettingsToGrid()
      Else
        grdUserSecurity.ReadOnly = False
      End If
      ChangesDone(False)
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' With a user id, every row gets a default level; without one, every level is blanked. The grid
  ''' is then scrolled back to its first row.
  ''' </summary>
  Private Sub ResetPermissionsFromGrid()
    Try
      If Trim(txtUserId.Text) <> "" Then
        For iLoop As Integer = 0 To grdUserSecurity.Rows.Count - 1
          Select Case mocGlobalGen.CInt1(grdUserSecurity.Item(miConst_GridColIdx_MenuIdx, iLoop).Value)
            ' Example: menu 25 is in this list, so its row gets 5 in both columns; menu 3 is not,
            ' so it gets 4.
            Case 20, 23, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34
              grdUserSecurity.Item(miConst_GridColIdx_AccessPermId, iLoop).Value = 5
              grdUserSecurity.Item(miConst_GridColIdx_AccessPerm, iLoop).Value = "5"
            Case Else
              grdUserSecurity.Item(miConst_GridColIdx_AccessPermId, iLoop).Value = 4
              grdUserSecurity.Item(miConst_GridColIdx_AccessPerm, iLoop).Value = "4"
          End Select
        Next
      Else
        For iLoop As Integer = 0 To grdUserSecurity.Rows.Count - 1
          grdUserSecurity.Item(miConst_GridColIdx_AccessPermId, iLoop).Value = ""
          grdUserSecurity.Item(miConst_GridColIdx_AccessPerm, iLoop).Value = ""
        Next
      End If
      ' Setting the first displayed row on an empty grid throws, so it is guarded by the row
      ' count.
      If grdUserSecurity.Rows.Count > 0 Then
        grdUserSecurity.FirstDisplayedScrollingRowIndex = 0
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Blanking the id raises txtUserId_TextChanged with an empty id, which skips the save prompt,
  ''' and then the reset sees no id and blanks every level.
  ''' </summary>
  Private Sub ClearControls()
    txtUserId.Text = ""
    ResetPermissionsFromGrid()
  End Sub
  Private Sub GetUserSecurity()
    Dim bOK As Boolean = False
    Dim sErrorMsg As String = ""
    Dim iPermission As Int32 = 0
    Dim iLoop As Int32 = 0
    Dim iMenuIndex As Int32 = 0
    Try
      If txtUserId.Text <> "" Then
        ' set user security object
        mocUserSecurity.UserId = Trim(txtUserId.Text)
        ' The id was copied into mocUserSecurity above because ClearControls empties the text box.
        ClearControls()
        ' The blanked grid holds no edits now, so setting the id below raises no save prompt,
        ' which would read the blanks as level 0 and save them over the user's levels.
        ChangesDone(False)
        mocUserSecurity.NoOfSecurity = 100
        ' Writing the id back below raises TextChanged again, but mbChangesDone is already False,
        ' so no prompt appears.
        If mocUserSecurity.GetUserSecurity Then
          ' set user id
          txtUserId.Text = mocUserSecurity.UserId
          ' get menu list
          GetMenuList()
          ' FillMenuList rebuilds the columns and every row on each load, so nothing from the
          ' previous user's grid survives.
          FillMenuList()
          iPermission = 0
          ' Each row's menu index comes from the hidden column, and the user's stored level for it
          ' is shown in both permission columns.
          For iLoop = 0 To grdUserSecurity.Rows.Count - 1
            iMenuIndex = mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Item(miConst_GridColIdx_MenuIdx, iLoop).Value))
            If iMenuIndex > 0 Then
              ' These are the menus whose combos offer only 1 and 5. Any other stored level is
              ' raised to 5 in mocUserSecurity itself, so the shown value is in the list and a
              ' later save stores 5. Example: a stored 3 for menu 25 becomes 5, while a stored 1
              ' stays 1.
              If iMenuIndex = 25 Or
                 iMenuIndex = 32 Or
                 iMenuIndex = 23 Or
                 iMenuIndex = 26 Or
                 iMenuIndex = 27 Or
                 iMenuIndex = 29 Or
                 iMenuIndex = 33 Or
                 iMenuIndex = 34 Or
                 iMenuIndex = 15 Or
                 iMenuIndex = 17 Or
                 iMenuIndex = 16 Or
                 iMenuIndex = 30 Or
                 iMenuIndex = 31 Or
                 iMenuIndex = 20 Or
                 iMenuIndex = 28 Then
                If mocUserSecurity.UserPermissions(iMenuIndex) = 1 Or
                   mocUserSecurity.UserPermissions(iMenuIndex) = 5 Then
                  ' do nothing
                Else
                  ' set permissions for other menus
                  mocUserSecurity.UserPermissions(iMenuIndex) = 5
                End If
              End If

              ' set grid permissions
              grdUserSecurity.Item(miConst_GridColIdx_AccessPermId, iLoop).Value = mocUserSecurity.UserPermissions(iMenuIndex)
              grdUserSecurity.Item(miConst_GridColIdx_AccessPerm, iLoop).Value = mocUserSecurity.UserPermissions(iMenuIndex).ToString
            End If
            ' This keeps SecurityEnum in moMenuDataTable, by menu id, equal to the loaded
            ' level, so ReturnParent compares against real access levels.
            For Each oMenuRow As DataRow In moMenuDataTable.Select("MenuID=" & iMenuIndex)
              oMenuRow.Item(1) = mocUserSecurity.UserPermissions(iMenuIndex)
            Next
          Next
          bOK = True
          EnableStatusForEdit()
        Else
          ' Prefers the object's own error text and falls back to language string 217.
          If mocUserSecurity.ErrorMsg <> "" Then
            sErrorMsg = mocUserSecurity.ErrorMsg
          Else
            ' 217 = Error in fetching the User Security.()
            sErrorMsg = GetLangString(217)
          End If
        End If
        ' A failed load shows one warning. An empty user id skips the whole method without a
        ' message.
        If Not bOK AndAlso sErrorMsg <> "" Then
          MessageBox.Show(sErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Lists all users in the lookup dialog, and the picked user's first column becomes the user id
  ''' that is then loaded.
  ''' </summary>
  Private Sub ShowLookUp_UserSecurity()
    Dim ocUser As New LanriVex.cUser
    Dim ocLookup As New PriroZo.cLookup
    Dim bOK As Boolean = False

    Try
      ' If the user list cannot be fetched, no lookup is shown and the text box keeps its value.
      If ocUser.GetUsers(True) Then
        With ocLookup
          .AllowMultiSelect = False
          .ButtonsPosition = PriroZo.mGlobal.SetButtonsPosition.OnBottom
          .DataSet = ocUser.UserDataSet
          ' 473 = Users
          .Caption = GetLangString(473)
          .FormIcon = Me
          .ShowSearchMenu = False
          .ShowSortedColumnLabel = True
          If Not .DataSet Is Nothing Then
            ' Columns 1 to 4 are hidden, so the user list must have at least five columns; with no
            ' rows the columns are left as they are.
            If .DataSet.Tables(0).Columns.Count > 0 Then
              If .DataSet.Tables(0).Rows.Count > 0 Then
                ' change column names
                .DataSet.Tables(0).Columns(0).ColumnName = GetLangString(214)
                .HiddenColumnName(0) = .DataSet.Tables(0).Columns(1).ColumnName
                .HiddenColumnName(1) = .DataSet.Tables(0).Columns(2).ColumnName
                .HiddenColumnName(2) = .DataSet.Tables(0).Columns(3).ColumnName
                .HiddenColumnName(3) = .DataSet.Tables(0).Columns(4).ColumnName
              End If
            End If
          End If
          If .ShowLookup Then
            If Not .SelectedDataSet Is Nothing Then
              ' The previous id is kept before the new one is written, because that write raises
              ' TextChanged, which saves pending edits under msUserName.
              msUserName = txtUserId.Text
              ' Prefixing "" turns a DBNull first cell into an empty string rather than failing
              ' the assignment.
              txtUserId.Text = "" & .SelectedDataSet.Tables(0).Rows(0).Item(0)
              GetUserSecurity()
            End If
          End If
        End With
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Opens the user lookup; Load also calls this directly to open it on start-up.
  ''' </summary>
  Private Sub btnSelectUserId_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectUserId.Click
    ShowLookUp_UserSecurity()
  End Sub
  ''' <summary>
  ''' Both tables are built with untyped columns, so they hold strings. That is why the code writes
  ''' the Access cell as a string such as "5", to match a ValueMember entry, and keeps the number in
  ''' AccessId.
  ''' </summary>
  Private Sub GetPermissions()
    Dim oDr As DataRow = Nothing
    Try
      moDataTable_PermissionsGroup1 = New DataTable
      moDataTable_PermissionsGroup1.Columns.Add("PermissionId")
      moDataTable_PermissionsGroup1.Columns.Add("Permission")

      oDr = moDataTable_PermissionsGroup1.NewRow
      oDr("PermissionId") = 1
      oDr("Permission") = GetLangString(260) '"No Access"
      moDataTable_PermissionsGroup1.Rows.Add(oDr)

      oDr = moDataTable_PermissionsGroup1.NewRow
      oDr("PermissionId") = 2
      oDr("Permission") = GetLangString(261) '"Read Only"
      moDataTable_PermissionsGroup1.Rows.Add(oDr)
      oDr = moDataTable_PermissionsGroup1.NewRow
      oDr("PermissionId") = 3
      oDr("Permission") = GetLangString(262) '"Read/Write"
      moDataTable_PermissionsGroup1.Rows.Add(oDr)
      oDr = moDataTable_PermissionsGroup1.NewRow
      oDr("PermissionId") = 4
      'Read/Write/Delete
      oDr("Permission") = GetLangString(263) '"Read/Write/Delete"
      moDataTable_PermissionsGroup1.Rows.Add(oDr)

      ' Second list: 1 and 5 are the only two levels offered for the two-choice menus.
      moDataTable_PermissionsGroup2 = New DataTable
      moDataTable_PermissionsGroup2.Columns.Add("PermissionId")
      moDataTable_PermissionsGroup2.Columns.Add("Permission")

      oDr = moDataTable_PermissionsGroup2.NewRow
      oDr("PermissionId") = 1
      oDr("Permission") = GetLangString(260) '"No Access"
      moDataTable_PermissionsGroup2.Rows.Add(oDr)

      oDr = moDataTable_PermissionsGroup2.NewRow
      oDr("PermissionId") = 5
      'Read/Write/Delete
      oDr("Permission") = GetLangString(264) '"Read/Write/Delete"
      moDataTable_PermissionsGroup2.Rows.Add(oDr)
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Captions are stored by menu index, the same index used by the grid's hidden column and by
  ''' UserPermissions. Entries 1 to 35 are all filled, so as long as no caption is empty the grid
  ''' has 35 rows and row r holds menu r+1.
  ''' </summary>
  Private Sub GetMenuList()
    Try
      ' resize the String array
      ReDim msaMenuList(100)
      ' Menu Options
      msaMenuList(1) = GetLangString(218) '"Settings"
      msaMenuList(2) = GetLangString(218) + " - " + GetLangString(219) '"Settings - Preferences"
      msaMenuList(3) = GetLangString(219) + " - " + GetLangString(220) '"Preferences - Company Information"
      msaMenuList(4) = GetLangString(219) + " - " + GetLangString(221) '"Preferences - JALNENEX Settings"
      msaMenuList(5) = GetLangString(219) + " - " + GetLangString(222) '"Preferences - Program Settings"
      msaMenuList(6) = GetLangString(219) + " - " + GetLangString(223) '"Preferences - Feedbank Settings"
      msaMenuList(7) = GetLangString(219) + " - " + GetLangString(224) '"Preferences - Mill Settings"
      msaMenuList(8) = GetLangString(219) + " - " + GetLangString(225) '"Preferences - Report Settings"
      msaMenuList(9) = GetLangString(219) + " - " + GetLangString(163) '"Preferences - Set Component Mapping"
      msaMenuList(10) = GetLangString(219) + " - " + GetLangString(27) '"Preferences - Users"
      msaMenuList(11) = GetLangString(219) + " - " + GetLangString(226) '"Preferences - Mills"
      msaMenuList(35) = GetLangString(219) + " - " + GetLangString(790) '"Preferences - Feed Password"
      msaMenuList(12) = GetLangString(227) '"Feedbank"
      msaMenuList(13) = GetLangString(227) + " - " + GetLangString(178) '"Feedbank - Masterfeedbank"
      msaMenuList(14) = GetLangString(178) + " - " + GetLangString(229) '"Masterfeedbank - Update current company's Masterfeedbank"
      msaMenuList(15) = GetLangString(178) + " - " + GetLangString(230) '"Masterfeedbank - Add required Feeds to Masterfeedbank"
      msaMenuList(16) = GetLangString(178) + " - " + GetLangString(231) '"Masterfeedbank - Import Data"
      msaMenuList(17) = GetLangString(178) + " - " + GetLangString(232) '"Masterfeedbank - Import Analysis Information"
      msaMenuList(18) = GetLangString(178) + " - " + GetLangString(768)
      msaMenuList(19) = GetLangString(233) '"User's Feedbank"
      msaMenuList(20) = GetLangString(233) + " - " + GetLangString(234) '"User's Feedbank - Create JALNENEX User's Feedbank"
      msaMenuList(22) = GetLangString(233) + " - " + GetLangString(235) '"User's Feedbank - Create Feed List"
      msaMenuList(23) = GetLangString(233) + " - " + GetLangString(236) '"User's Feedbank - Update JALNENEX User's Feedbank"
      msaMenuList(24) = GetLangString(180) '"Create Composites"
      msaMenuList(25) = GetLangString(177) '"Reports"
      msaMenuList(26) = GetLangString(177) + " - " + GetLangString(237) '"Reports - Composite Analysis Reports"
      msaMenuList(27) = GetLangString(177) + " - " + GetLangString(238) '"Reports - Feedbank Reports"
      msaMenuList(28) = GetLangString(177) + " - " + GetLangString(508) '"Reports - ManageReports"
      msaMenuList(29) = GetLangString(169) '"User Log"
      msaMenuList(31) = GetLangString(169) + " - " + GetLangString(239) '"User Log - UserLogReport"
      msaMenuList(30) = GetLangString(169) + " - " + GetLangString(514) '"User Log - Archive Log"
      msaMenuList(32) = GetLangString(181) '"Backup"
      msaMenuList(33) = GetLangString(181) + " - " + GetLangString(240) '"Backup - Backup Company Feed Library"
      msaMenuList(34) = GetLangString(181) + " - " + GetLangString(241) '"Backup - Restore Company Feed Library Backup"
      ' Assignment order does not matter: FillMenuList walks the array by index, so menu 21 still
      ' appears between 20 and 22.
      msaMenuList(21) = GetLangString(233) + " - " + GetLangString(653) '"Users Feedbank - Autocalculate Feedbank data"
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Clears and re-adds the five columns in the order of the index constants. Load calls it, and
  ''' FillMenuList calls it again on every user load.
  ''' </summary>
  Private Sub AddColumnsToGrid()
    Try
      ' The grid is reset to editable here; EnableStatusForEdit sets read-only again for an admin
      ' after the rows are filled.
      grdUserSecurity.ReadOnly = False
      grdUserSecurity.Columns.Clear()
      ' add columns programatically
      ' Sr no
      Dim oColumn As New DataGridViewTextBoxColumn
      oColumn.Name = "SrNo"
      ' 290 = Sr. No.
      oColumn.HeaderText = GetLangString(290)
      grdUserSecurity.Columns.Add(oColumn)
      ' Menu index
      oColumn = New DataGridViewTextBoxColumn
      oColumn.Name = "MenuIndex"
      grdUserSecurity.Columns.Add(oColumn)
      ' Menu name
      oColumn = New DataGridViewTextBoxColumn
      oColumn.Name = "MenuName"
      ' 291 = Menu
      oColumn.HeaderText = GetLangString(291)
      grdUserSecurity.Columns.Add(oColumn)
      ' Access
      Dim oComboBoxColumn As New DataGridViewComboBoxColumn
      oComboBoxColumn.Name = "Access"
      oComboBoxColumn.ReadOnly = False
      oComboBoxColumn.HeaderText = GetLangString(292) '"Access"
      grdUserSecurity.Columns.Add(oComboBoxColumn)
      'AccessId
      oColumn = New DataGridViewTextBoxColumn
      oColumn.Name = "AccessId"
      grdUserSecurity.Columns.Add(oColumn)

      grdUserSecurity.ColumnHeadersDefaultCellStyle.Font = New Font(grdUserSecurity.Font, FontStyle.Bold)
      grdUserSecurity.DefaultCellStyle.Font = New Font(grdUserSecurity.Font, FontStyle.Bold)
      grdUserSecurity.AllowUserToAddRows = False
      grdUserSecurity.AllowUserToOrderColumns = False
      grdUserSecurity.AllowUserToResizeRows = False
      grdUserSecurity.AllowUserToResizeColumns = False
      grdUserSecurity.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
      grdUserSecurity.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

      grdUserSecurity.MultiSelect = False
      grdUserSecurity.AllowUserToDeleteRows = False
      grdUserSecurity.ScrollBars = ScrollBars.Both

      ' SetGrid runs after the columns exist and replaces the header captions set above.
      SetGrid()
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Reapplied after the grid is rebuilt or its read-only state changes, so the colours follow the
  ''' current state.
  ''' </summary>
  Private Sub ApplyColorSettingsToGrid()

    Dim oColorSetting = New PriroZo.cColorSetting()
    Try
      ' Color code for Read only Columns
      oColorSetting.ApplyColorSettings_ForReadOnlyColumn(grdUserSecurity)
      ' Apply color seting to grid
      oColorSetting.ApplyColorSetting_ForGrid(grdUserSecurity)

    Catch ex As Exception
      moException.HandleException(ex)
    Finally
      oColorSetting = Nothing
    End Try
  End Sub
  ''' <summary>
  ''' Sorting is switched off so row order stays tied to menu order, which row-to-menu arithmetic
  ''' elsewhere depends on.
  ''' </summary>
  Private Sub SetGrid()
    Try
      For iLoop As Integer = 0 To grdUserSecurity.Columns.Count - 1
        grdUserSecurity.Columns(iLoop).SortMode = DataGridViewColumnSortMode.NotSortable
      Next
      ' Sr no
      ' 249 = Sr. No.
      grdUserSecurity.Columns(miConst_GridColIdx_SrNo).HeaderText = GetLangString(249)
      grdUserSecurity.Columns(miConst_GridColIdx_MenuName).HeaderText = GetLangString(250)
      grdUserSecurity.Columns(miConst_GridColIdx_AccessPerm).HeaderText = GetLangString(251)

      ' The two hidden columns carry the numbers the code reads: the menu index and the numeric
      ' level.
      grdUserSecurity.Columns(miConst_GridColIdx_MenuIdx).Visible = False
      grdUserSecurity.Columns(miConst_GridColIdx_AccessPermId).Visible = False

      ' set read only property
      grdUserSecurity.Columns(miConst_GridColIdx_SrNo).ReadOnly = True
      grdUserSecurity.Columns(miConst_GridColIdx_MenuName).ReadOnly = True
      ' set width
      grdUserSecurity.Columns(miConst_GridColIdx_SrNo).Width = 50
      grdUserSecurity.Columns(miConst_GridColIdx_MenuName).Width = 310
      grdUserSecurity.Columns(miConst_GridColIdx_AccessPerm).Width = 140

      ApplyColorSettingsToGrid()
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Adds one row per non-empty caption, in index order, and binds each Access cell to the level
  ''' list its menu allows.
  ''' </summary>
  Private Sub FillMenuList()
    Dim iLoop As Integer = 0
    Dim iRowIdx As Integer = 0
    Dim ocComboCell As DataGridViewComboBoxCell = Nothing
    Try
      AddColumnsToGrid()
      ' The flag stays set while rows and combo lists are bound, so the SelectedIndexChanged
      ' handler does not mark these as user changes.
      mbDataLoading = True
      iRowIdx = 0
      For iLoop = 1 To msaMenuList.Length - 1
        If Convert.ToString(msaMenuList(iLoop)) <> "" Then

          grdUserSecurity.Rows.Add()
          ' Sr No counts shown rows from 1, while the hidden column keeps the real menu index, so
          ' the two differ if any caption is empty.
          grdUserSecurity.Rows(iRowIdx).Cells(miConst_GridColIdx_SrNo).Value = iRowIdx + 1
          grdUserSecurity.Rows(iRowIdx).Cells(miConst_GridColIdx_MenuIdx).Value = iLoop
          grdUserSecurity.Rows(iRowIdx).Cells(miConst_GridColIdx_MenuName).Value = msaMenuList(iLoop)
          ocComboCell = New DataGridViewComboBoxCell
          ocComboCell = grdUserSecurity.Rows(iRowIdx).Cells(miConst_GridColIdx_AccessPerm)
          Select Case iLoop
            ' The same fifteen menus that GetUserSecurity forces to 1 or 5 get the two-entry list
            ' here.
            Case 15, 16, 17, 20, 23, 25, 26, 27,
                 28, 29, 30, 31, 32, 33, 34
              ocComboCell.DataSource = moDataTable_PermissionsGroup2
              ocComboCell.ValueMember = moDataTable_PermissionsGroup2.Columns("PermissionId").ColumnName
              ocComboCell.DisplayMember = moDataTable_PermissionsGroup2.Columns("Permission").ColumnName
            Case Else
              ' Ordinary menus get the four-level list, which GetPermissions has already built
              ' during Load.
              If Not moDataTable_PermissionsGroup1 Is Nothing Then
                ocComboCell.DataSource = moDataTable_PermissionsGroup1
                ocComboCell.ValueMember = moDataTable_PermissionsGroup1.Columns("PermissionId").ColumnName
                ocComboCell.DisplayMember = moDataTable_PermissionsGroup1.Columns("Permission").ColumnName
              End If
          End Select
          iRowIdx += 1
        End If
      Next
      mbDataLoading = False
      ApplyColorSettingsToGrid()
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' The order matters: objects and the menu table must exist before the lookup loads a user, and
  ''' GetPermissions must run before FillMenuList binds the lists.
  ''' </summary>
  Private Sub frmUserSecurity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      'assign Parent (MDI container) icon to child windows icon 
      Me.Icon = frmMainScreen.Icon
      'Initialize variables
      InitCommonObjects()
      ' The binding context is made before the first combo edit asks for it: Mono's grid rebinds
      ' when it appears, which ends that edit and moves the current cell.
      Me.BindingContext = New BindingContext
      'Create List Datatable
      CreateMenuDatatable()
      ' The key handlers are attached once, before any control gets input.
      AcceptChanges(Me)
      LoadFromLanguage()
      EnableStatusDefault()
      AddColumnsToGrid()
      GetPermissions()
      mbChangesDone = False
      ' Opens the lookup at start-up. If it is cancelled or the user list cannot be fetched, the
      ' id stays empty and the form closes at once.
      btnSelectUserId_Click(sender, e)
      If txtUserId.Text = "" Then
        Close()
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Asks to save only when edits are pending. Yes saves and cancels the close if the save fails;
  ''' No closes without saving.
  ''' </summary>
  Private Sub frmUserSecurity_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    Dim sMsg As String = ""
    Dim iResult As DialogResult
    Try
      ' 32 = Do you want to save the changes?
      sMsg = GetLangString(32)
      If mbChangesDone Then
        iResult = MessageBox.Show(sMsg, gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If iResult = Windows.Forms.DialogResult.Yes Then
          If SaveUserSecurity() Then
            CloseCommonObjects()
          Else
            e.Cancel = True
          End If
        ElseIf iResult = Windows.Forms.DialogResult.No Then
          ' proceed with the normal flow
          CloseCommonObjects()
        ElseIf iResult = Windows.Forms.DialogResult.Cancel Then
          e.Cancel = True
        End If
      Else
        CloseCommonObjects()
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Records the id on entry, so typing that changes the text saves pending edits under the id
  ''' shown before editing began.
  ''' </summary>
  Private Sub txtUserId_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserId.Enter
    Try
      msUserName = txtUserId.Text
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Runs when focus leaves the id box. An unknown id gets a message and resets the form, a known
  ''' id reloads its levels, and an empty id blanks the grid.
  ''' </summary>
  Private Sub txtUserId_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtUserId.Validating
    Dim sMsg As String = ""
    Try
      If Trim(txtUserId.Text) <> "" Then
        If Not mocUserSecurity.CheckUserIdExists(Trim(txtUserId.Text)) Then
          ' 265 = Invalid User Id entered.(There is no such User Id in the company.)
          sMsg = GetLangString(265)
          MessageBox.Show(sMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
          ClearControls()
          EnableStatusDefault()
        Else
          grdUserSecurity.ReadOnly = False
          EnableStatusForEdit()
          ' GetUserSecurity calls EnableStatusForEdit again once the rows exist, so the admin
          ' read-only state covers the new rows.
          GetUserSecurity()
          ApplyColorSettingsToGrid()
        End If
      Else
        ClearControls()
        EnableStatusDefault()
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Copies each row's numeric level into mocUserSecurity by menu index. It returns False with a
  ''' message when no id is set, and False without a message when the grid is empty.
  ''' </summary>
  Private Function ValidateUserSecurity() As Boolean
    Dim bOK As Boolean = False
    Dim iIndex As Int32 = 0
    Dim sErrorMsg As String = ""
    Dim iMenuIndex As Int32 = 0
    Try
      ' end current edit operation
      If grdUserSecurity.IsCurrentCellInEditMode Then
        grdUserSecurity.EndEdit()
      End If
      If Trim(txtUserId.Text) = "" Then
        ' 242 = Please enter the User Id.
        sErrorMsg = GetLangString(242)
        txtUserId.Focus()
      Else
        If grdUserSecurity.Rows.Count <= 0 Then
          ' Exit Try still runs the Finally block, so the result is False.
          Exit Try
        Else
          For iIndex = 0 To grdUserSecurity.Rows.Count - 1
            iMenuIndex = mocGlobalGen.CInt1("" & grdUserSecurity.Rows(iIndex).Cells(miConst_GridColIdx_MenuIdx).EditedFormattedValue)
            If iMenuIndex > 0 Then
              ' The level is read from the hidden AccessId column, which SetPermissions updates
              ' alongside the combo text.
              mocUserSecurity.UserPermissions(iMenuIndex) = mocGlobalGen.CInt1("" & grdUserSecurity.Rows(iIndex).Cells(miConst_GridColIdx_AccessPermId).EditedFormattedValue)
            End If
          Next
          bOK = True
        End If
      End If
      If Not bOK AndAlso sErrorMsg <> "" Then
        MessageBox.Show(sErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    Finally
      ' Set in Finally, so an exception during the copy also yields False.
      ValidateUserSecurity = bOK
    End Try
  End Function
  ''' <summary>
  ''' Sets the user id to save under; it fails only if an exception occurs, and then it shows
  ''' message 243.
  ''' </summary>
  Private Function AssignDataToSave() As Boolean
    Dim bOK As Boolean = False
    Dim sErrorMsg As String = ""
    Try
      mocUserSecurity.UserId = Trim(txtUserId.Text)
      bOK = True
    Catch ex As Exception
      ' 243 = Error in assigning Users data.
      sErrorMsg = GetLangString(243)
      moException.HandleException(ex)
    Finally
      If Not bOK AndAlso sErrorMsg <> "" Then
        MessageBox.Show(sErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
      AssignDataToSave = bOK
    End Try
  End Function
  ''' <summary>
  ''' Runs validation and assignment, then the object's save. It returns True only when the object
  ''' reports a successful save, which also clears the changed flag.
  ''' </summary>
  Private Function SaveUserSecurity() As Boolean
    Dim bOK As Boolean = False
    Dim bSaved As Boolean = False
    Dim sMsg As String = ""
    Try
      If ValidateUserSecurity() Then
        If AssignDataToSave() Then
          bOK = True
        End If
      End If
      If bOK Then
        If mocUserSecurity.SaveUserSecurity Then
          ' set saved ok flag
          bSaved = True
          ChangesDone(False)
        Else
          ' Prefers the object's error text and falls back to language string 244.
          If mocUserSecurity.ErrorMsg <> "" Then
            sMsg = mocUserSecurity.ErrorMsg
          Else
            ' 244 = Error in saving Users data.
            sMsg = GetLangString(244)
          End If
        End If
      End If
      If Not bSaved AndAlso sMsg <> "" Then
        MessageBox.Show(sMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    Finally
      SaveUserSecurity = bSaved
    End Try
  End Function
  ''' <summary>
  ''' After a successful save the edit state is refreshed, so admin read-only handling and the id
  ''' controls match the saved user.
  ''' </summary>
  Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
    Try
      If SaveUserSecurity() Then
        EnableStatusForEdit()
        txtUserId.Enabled = True
        btnSelectUserId.Enabled = True
        ChangesDone(False)
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Read-only cells such as Sr No and Menu are passed over with a Tab, so the keyboard moves on
  ''' towards the Access column.
  ''' </summary>
  Private Sub grdUserSecurity_CellEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdUserSecurity.CellEnter
    If grdUserSecurity.CurrentCell.ReadOnly Then
      System.Windows.Forms.SendKeys.Send("{TAB}")
    End If
  End Sub

  ''' <summary>
  ''' The grid reuses one editing combo, so the handler is removed and re-added to keep a single
  ''' subscription. Setting the value between the two calls raises no handler and marks no change.
  ''' </summary>
  Private Sub grdUserSecurity_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdUserSecurity.EditingControlShowing
    Dim oComboBox As System.Windows.Forms.ComboBox = Nothing
    Try
      If TypeOf (e.Control) Is ComboBox Then
        oComboBox = CType(e.Control, ComboBox)
        RemoveHandler oComboBox.SelectedIndexChanged, AddressOf GridCellComboBox_SelectedIndexChanged
        ' Mono's editing combo opens on its first item; it shows the cell's level, as on .NET.
        oComboBox.SelectedValue = grdUserSecurity.CurrentCell.Value
        AddHandler oComboBox.SelectedIndexChanged, AddressOf GridCellComboBox_SelectedIndexChanged
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Lowers rows 13 to 17, which hold menus 14 to 18, to iSecurityId wherever their level is
  ''' higher. Example: with 2, a row holding 4 becomes "2" and 2, while a row holding 1 stays.
  ''' </summary>
  Private Sub AssignAccessToFeedbank(ByVal iSecurityId As Int32)
    If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(13).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
      grdUserSecurity.Rows(13).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
      grdUserSecurity.Rows(13).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
    End If
    If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(14).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
      grdUserSecurity.Rows(14).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
      grdUserSecurity.Rows(14).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
    End If
    If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(15).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
      grdUserSecurity.Rows(15).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
      grdUserSecurity.Rows(15).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
    End If
    If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(16).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
      grdUserSecurity.Rows(16).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
      grdUserSecurity.Rows(16).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
    End If
    If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(17).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
      grdUserSecurity.Rows(17).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
      grdUserSecurity.Rows(17).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
    End If
  End Sub
  ''' <summary>
  ''' The same capping for rows 2 to 10 and 34, which hold menus 3 to 11 and 35.
  ''' </summary>
  Private Sub AssignAccessToSettings(ByVal iSecurityId As Int32)
    Try
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(2).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(2).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(2).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(3).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(3).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(3).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(4).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(4).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(4).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(5).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(5).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(5).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(6).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(6).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(6).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(7).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(7).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(7).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(8).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(8).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(8).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(9).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(9).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(9).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(10).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(10).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(10).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If
      If mocGlobalGen.CInt1(Convert.ToString(grdUserSecurity.Rows(34).Cells(miConst_GridColIdx_AccessPermId).Value)) > iSecurityId Then
        grdUserSecurity.Rows(34).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityId.ToString
        grdUserSecurity.Rows(34).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityId
      End If

    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Handles a level choice in an Access combo and cascades it to the chosen menu's descendants,
  ''' unless the parent has No Access.
  ''' </summary>
  Private Sub GridCellComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim iMenuId As Integer = 0
    Dim iParentId As Integer = 0
    Dim iSecurityIndexSelected As Integer = 0
    Dim iLoop As Integer = 0
    Dim aoPermissions As DataRow() = Nothing
    Dim oLoopPermissions As DataRow = Nothing
    Dim oLoopChildPermissions As DataRow = Nothing
    Try
      If Not grdUserSecurity.CurrentCell Is Nothing Then
        If grdUserSecurity.CurrentCell.ColumnIndex = miConst_GridColIdx_AccessPerm Then
          If TypeOf sender Is DataGridViewComboBoxEditingControl Then
            ' Values of 0 or blank, as seen while the combo is being bound, are ignored.
            If mocGlobalGen.CInt1(Convert.ToString(sender.selectedvalue)) > 0 Then
              ' iMenuId receives the row index; the menu id is that plus one, because row r holds
              ' menu r+1.
              iMenuId = grdUserSecurity.CurrentCell.RowIndex
              iSecurityIndexSelected = sender.selectedValue

              'get all values from modatatable i.e. MenuDatatable for that row
              aoPermissions = moMenuDataTable.Select("MenuID=" & iMenuId + 1)
              'loop through this datatable, assign values to child datatable and add to child datatable
              If moChildTable Is Nothing Then
                moChildTable = moMenuDataTable.Clone
              Else
                moChildTable.Rows.Clear()
              End If
              'Create chidltable structure
              'MenuId, menuname, accesspermission,menuindx, permissionId,Securityenum,MenuParentID
              For Each oLoopPermissions In aoPermissions
                oLoopChildPermissions = moChildTable.NewRow
                oLoopChildPermissions.ItemArray = oLoopPermissions.ItemArray
                moChildTable.Rows.Add(oLoopChildPermissions)
              Next
              ' ReturnParent gives the parent's current level, or 0 for a top-level menu or one
              ' without a table row.
              iParentId = ReturnParent(iMenuId)
              If iParentId > 0 Then
                ' If the menu id has no row in the menu table, indexing the empty result throws
                ' and the Catch below takes it.
                ReturnChild(aoPermissions(0).Item(0))
                ' Example: with the parent at 2 and a choice of 4, the choice is higher, but the
                ' parent is not 1, so 4 still cascades. Only a parent at 1 (No Access) blocks a
                ' higher choice.
                If sender.selectedValue <= iParentId Then
                  SetPermissions(sender.selectedvalue)
                Else
                  If iParentId <> 1 Then
                    SetPermissions(sender.selectedvalue)
                  Else
                    ' get the parent value
                    sender.selectedValue = iParentId
                  End If
                End If
              Else
                ReturnChild(aoPermissions(0).Item(0))
                SetPermissions(sender.selectedvalue)
              End If
            End If
          End If
        End If
      End If
      ' The change is counted for any index change outside loading, even when the value was
      ' filtered out above.
      If Not mbDataLoading Then
        ChangesDone(True)
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Writes the level into the grid and the menu table for every menu collected in moChildTable,
  ''' matching grid rows by the hidden menu index.
  ''' </summary>
  Private Sub SetPermissions(ByVal iSecurityIndex As Int32)
    Dim iLoop As Integer = 0
    Dim jLoop As Integer = 0
    Dim oComboBox As ComboBox = Nothing
    Try
      'While looping, set te permissions of the loopmenu to iSecurityIndex
      For iLoop = 0 To moChildTable.Rows.Count - 1
        For jLoop = 0 To grdUserSecurity.RowCount - 1
          'Find out the row corresponding to row number in moChildtable
          If moChildTable.Rows(iLoop).Item("MenuID") = grdUserSecurity.Rows(jLoop).Cells(miConst_GridColIdx_MenuIdx).Value Then
            grdUserSecurity.Rows(jLoop).Cells(miConst_GridColIdx_AccessPerm).Value = iSecurityIndex.ToString
            grdUserSecurity.Rows(jLoop).Cells(miConst_GridColIdx_AccessPermId).Value = iSecurityIndex
            ' moMenuDataTable is addressed by menu id here. ReturnParent reads SecurityEnum from
            ' it to limit later child choices.
            For Each oMenuRow As DataRow In moMenuDataTable.Select("MenuID=" & moChildTable.Rows(iLoop).Item("MenuID"))
              oMenuRow.Item(1) = iSecurityIndex
            Next
            'handle rows which can have only 3 level permissions, but which are having 5 level permissions
            If jLoop = 22 Or
               jLoop = 14 Or
               jLoop = 16 Or
               jLoop = 15 Or
               jLoop = 30 Or
               jLoop = 29 Or
               jLoop = 28 Or
               jLoop = 27 Or
               jLoop = 19 Then
              ' Only the row being edited has a live editing combo, and its text is set so the
              ' editor shows the same level as the cell.
              If jLoop = grdUserSecurity.CurrentCell.RowIndex Then
                oComboBox = CType(grdUserSecurity.EditingControl, ComboBox)
              Else
                oComboBox = Nothing
              End If
              If iSecurityIndex > 1 Then
                If Not oComboBox Is Nothing Then oComboBox.Text = GetLangString(264) '"Read/Write/Delete")
                grdUserSecurity.Rows(jLoop).Cells(miConst_GridColIdx_AccessPerm).Value = "5"
              Else
                If Not oComboBox Is Nothing Then oComboBox.Text = GetLangString(260) '"No Access")
                grdUserSecurity.Rows(jLoop).Cells(miConst_GridColIdx_AccessPerm).Value = "1"
              End If
            End If
          End If

        Next
      Next

    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Having a handler at all stops the grid's default error dialog for data errors, such as an
  ''' Access value not found in the cell's list.
  ''' </summary>
  Private Sub grdUserSecurity_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdUserSecurity.DataError
    Try
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Takes a grid row index, finds menu row index+1, and returns the SecurityEnum of that menu's
  ''' parent. It returns 0 for a top-level menu, a menu without a table row, or an exception.
  ''' </summary>
  Private Function ReturnParent(ByVal iCurrentRowIndex As Integer) As Integer
    'moMenuDatatable has a child parent relationship, by referring iCurrentRowIndex, findout if there is a parent
    Dim aoParentPermissions As DataRow() = Nothing
    Dim iParent As Integer
    Dim iSecurityEnum As Integer
    Try
      'find the securityIndex of current menu, it also geives the parent, if exist, of the current menu
      aoParentPermissions = moMenuDataTable.Select("MenuID=" & iCurrentRowIndex + 1)
      If aoParentPermissions.Length > 0 Then
        iParent = aoParentPermissions(0).Item("MenuParentID")
      End If
      If iParent <> 0 Then
        'forget current menu and use parentid to select parent permissions from mylatdatatable(MenuDatatable)
        'aoParentsPermission contains parent's menupermission
        aoParentPermissions = moMenuDataTable.Select("MenuID=" & iParent)
        If aoParentPermissions.Length > 0 Then
          ' resture the parents permissions, and find the  maximum permision of the parent.
          iSecurityEnum = aoParentPermissions(0).Item("SecurityEnum")
        End If
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
    Return iSecurityEnum
  End Function
  ''' <summary>
  ''' Appends every descendant of the given menu id to moChildTable, depth first, each parent before
  ''' its children. The return value is never set; callers use moChildTable.
  ''' </summary>
  Private Function ReturnChild(ByVal iCurrentRowIndex As Integer) As DataTable
    Dim aoChildPermissions As DataRow() = Nothing
    Dim oDr As DataRow
    Dim oLoopChildPermissions As DataRow
    Try
      'moMenuDataTable is a child parent relationship, by referring iCurrentRowIndex, findout if there is a child
      'if there is a child
      aoChildPermissions = moMenuDataTable.Select("MenuParentID=" & iCurrentRowIndex)
      If aoChildPermissions.Length > 0 Then
        'loop through the array of childpermiossion, set values to mychildtable.
        For Each oLoopChildPermissions In aoChildPermissions
          oDr = moChildTable.NewRow
          oDr.ItemArray = oLoopChildPermissions.ItemArray
          moChildTable.Rows.Add(oDr)
          'Call ReturnChild
          ReturnChild(oLoopChildPermissions.Item(0))
        Next
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Function


  ''' <summary>
  ''' The table holds one row per menu: MenuID, SecurityEnum and MenuParentID, where 0 marks a
  ''' top-level menu. SecurityEnum starts as the menu's own id and is replaced by the user's level
  ''' once a user is loaded. Rows are found by MenuID, so their order need not follow the grid's.
  ''' </summary>
  Private Sub CreateMenuDatatable()
    Dim oDr As DataRow
    Try
      moMenuDataTable = New DataTable
      ' Typed Int32 columns make filters such as "MenuID=5" compare numbers.
      moMenuDataTable.Columns.Add(New DataColumn("MenuID", Type.[GetType]("System.Int32")))
      moMenuDataTable.Columns.Add(New DataColumn("SecurityEnum", Type.[GetType]("System.Int32")))
      moMenuDataTable.Columns.Add(New DataColumn("MenuParentID", Type.[GetType]("System.Int32")))
      With moMenuDataTable
        'Create Parent tree
        oDr = .NewRow
        'Parent = 0
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Settings
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Settings 'MenuPermission
        oDr.Item(2) = 0 'MenuParent
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_SeetingsandPref
        oDr.Item(1) = JALNENEXUserSecurity.Menu_SeetingsandPref
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Settings
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_CompanyInfo
        oDr.Item(1) = JALNENEXUserSecurity.Menu_CompanyInfo
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_ProgramSettings
        oDr.Item(1) = JALNENEXUserSecurity.Menu_ProgramSettings
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_FeedbankSettings
        oDr.Item(1) = JALNENEXUserSecurity.Menu_FeedbankSettings
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_MillSettings
        oDr.Item(1) = JALNENEXUserSecurity.Menu_MillSettings
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_ReportSettings
        oDr.Item(1) = JALNENEXUserSecurity.Menu_ReportSettings
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_SetComponentMapping
        oDr.Item(1) = JALNENEXUserSecurity.Menu_SetComponentMapping
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Users
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Users
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Mills
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Mills
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_FeedPasswords
        oDr.Item(1) = JALNENEXUserSecurity.Menu_FeedPasswords
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)

        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_ProductTypes
        oDr.Item(1) = JALNENEXUserSecurity.Menu_ProductTypes
        oDr.Item(2) = JALNENEXUserSecurity.Menu_SeetingsandPref
        .Rows.Add(oDr)

        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Feedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Feedbank
        oDr.Item(2) = 0
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Masterfeedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Masterfeedbank
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Feedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_UpdateCompanyMasterFeedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_UpdateCompanyMasterFeedbank
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Masterfeedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_AddFeedsToMasterFeedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_AddFeedsToMasterFeedbank
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Masterfeedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_ImportData
        oDr.Item(1) = JALNENEXUserSecurity.Menu_ImportData
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Masterfeedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_ImportAnalysis
        oDr.Item(1) = JALNENEXUserSecurity.Menu_ImportAnalysis
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Masterfeedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_SingleMillImportPriceCSv
        oDr.Item(1) = JALNENEXUserSecurity.Menu_SingleMillImportPriceCSv
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Masterfeedbank
        .Rows.Add(oDr)

        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_UserFeedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_UserFeedbank
        oDr.Item(2) = 0
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_CreateJALNENEXUserFeedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_CreateJALNENEXUserFeedbank
        oDr.Item(2) = JALNENEXUserSecurity.Menu_UserFeedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_CreateFeedList
        oDr.Item(1) = JALNENEXUserSecurity.Menu_CreateFeedList
        oDr.Item(2) = JALNENEXUserSecurity.Menu_UserFeedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_UpdateJALNENEXUserFeedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_UpdateJALNENEXUserFeedbank
        oDr.Item(2) = JALNENEXUserSecurity.Menu_UserFeedbank
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_EmailUserFeedbank
        oDr.Item(1) = JALNENEXUserSecurity.Menu_EmailUserFeedbank
        oDr.Item(2) = JALNENEXUserSecurity.Menu_UserFeedbank
        .Rows.Add(oDr)

        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Composites
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Composites
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Feedbank
        .Rows.Add(oDr)

        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Reports
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Reports
        oDr.Item(2) = 0
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_CompositeAnalysisReport
        oDr.Item(1) = JALNENEXUserSecurity.Menu_CompositeAnalysisReport
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Reports
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_FeedbankReport
        oDr.Item(1) = JALNENEXUserSecurity.Menu_FeedbankReport
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Reports
        .Rows.Add(oDr)

        ' This entry is listed under Reports, so it takes levels cascaded from Reports, not from
        ' User Log.
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_UserLogReport
        oDr.Item(1) = JALNENEXUserSecurity.Menu_UserLogReport
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Reports
        .Rows.Add(oDr)

        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_UserLog
        oDr.Item(1) = JALNENEXUserSecurity.Menu_UserLog
        oDr.Item(2) = 0
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_ClearLog
        oDr.Item(1) = JALNENEXUserSecurity.Menu_ClearLog
        oDr.Item(2) = JALNENEXUserSecurity.Menu_UserLog
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_ArchiveLog
        oDr.Item(1) = JALNENEXUserSecurity.Menu_ArchiveLog
        oDr.Item(2) = JALNENEXUserSecurity.Menu_UserLog
        .Rows.Add(oDr)

        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_Backup
        oDr.Item(1) = JALNENEXUserSecurity.Menu_Backup
        oDr.Item(2) = 0
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_BackupCompanyFeedLibrary
        oDr.Item(1) = JALNENEXUserSecurity.Menu_BackupCompanyFeedLibrary
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Backup
        .Rows.Add(oDr)
        oDr = .NewRow
        oDr.Item(0) = JALNENEXUserSecurity.Menu_RestoreCompanyFeedLibraryBackup
        oDr.Item(1) = JALNENEXUserSecurity.Menu_RestoreCompanyFeedLibraryBackup
        oDr.Item(2) = JALNENEXUserSecurity.Menu_Backup
        .Rows.Add(oDr)
      End With
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub
  ''' <summary>
  ''' Runs on every change of the id text, including keystrokes and code writes. It prompts only
  ''' when the id is non-empty, the grid has rows and edits are pending.
  ''' </summary>
  Private Sub txtUserId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserId.TextChanged
    Dim sMsg As String = ""
    Dim sUserId As String = ""
    Dim iResult As DialogResult
    Dim sErrorMsg As String = ""
    Try
      sUserId = txtUserId.Text
      If sUserId <> "" And grdUserSecurity.Rows.Count > 0 Then
        ' 32 = Do you want to save the changes?
        sMsg = GetLangString(32)
        If mbChangesDone Then
          iResult = MessageBox.Show(sMsg, gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
          If iResult = Windows.Forms.DialogResult.Yes Then
            ' Yes copies the grid into the object and stores it under msUserName when the id has
            ' changed. For example, edits made for "a" are saved under "a" after the text becomes
            ' "b".
            If ValidateUserSecurity() Then
              If sUserId = msUserName Then
                mocUserSecurity.UserId = sUserId
              Else
                mocUserSecurity.UserId = msUserName
              End If
            End If
            ' The save is attempted after the Yes answer, and its error text from the object is
            ' shown with MsgBox.
            If mocUserSecurity.SaveUserSecurity Then
              ChangesDone(False)
            Else
              sErrorMsg = mocUserSecurity.ErrorMsg
              MsgBox(sErrorMsg, MsgBoxStyle.OkOnly, gsMessageBox_Title)
            End If
          ElseIf iResult = Windows.Forms.DialogResult.No Then
            ' Choosing No drops the unsaved edits by clearing the changed flag and every grid row.
            ChangesDone(False)
            grdUserSecurity.Rows.Clear()
          End If
        End If
      End If
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

  Private Sub grdUserSecurity_CellStyleChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdUserSecurity.CellStyleChanged
    Dim iLoop As Int32 = 0
  End Sub

  ''' <summary>
  ''' Repaints the whole grid on every scroll step.
  ''' </summary>
  Private Sub grdUserSecurity_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles grdUserSecurity.Scroll
    grdUserSecurity.Refresh()
  End Sub
  ''' <summary>
  ''' Sets the captions of the screen from the language file.
  ''' </summary>
  Private Sub LoadFromLanguage()
    Try
      Me.Text = GetLangString(902)
      grpLoginDetails.Text = GetLangString(1074)
      lblUserId.Text = GetLangString(140)
      grpUserAccess.Text = GetLangString(251)
    Catch ex As Exception
      moException.HandleException(ex)
    End Try
  End Sub

End Class
