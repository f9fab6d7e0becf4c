' Implements a language-file editor form: it loads a language file into a grid bound to the table
' held by a ClsLangMaint object, lets the user edit messages, and writes the changes back through
' that object. Opening a file goes through ReadFile, which binds the grid and enables menus. Edits
' are tracked as DataRow states and by mbKeyPressed/mbSaveFile, and SaveLangFile copies added and
' modified rows into the ClsLangMaint arrays before saving. The close handlers check those flags
' and row states to decide whether to prompt. A second file can be loaded beside the first as a
' read-only compare column, and the grid can be searched, navigated, sorted and exported to
' spreadsheet files.
Imports System.IO
Imports System.ComponentModel

Public Class frmLangMaint
    ''' <summary>
    ''' Holds the loaded file's message arrays and its bound table, mFillDataTable; every open,
    ''' save, compare and export goes through this instance, and opening a file replaces it.
    ''' </summary>
    Private mobjLangMaint As ClsLangMaint
    Private mDataTable As DataTable
    ''' <summary>
    ''' Row of the last Find or Find Next match; Find Next compares IDs against it, and
    ''' cmdNext/cmdPrevious start from it while mbLastRowSelected is set.
    ''' </summary>
    Private mlastRow As DataGridViewRow
    ''' <summary>
    ''' mbKeyPressed marks a typed edit in the current cell, mbChangeId a pending ID change for
    ''' Save, and mbSaveFile that nothing needs saving, which lets the close handlers skip the save
    ''' prompt.
    ''' </summary>
    Private mbLastRowSelected, mbKeyPressed, mbChangeId, mbSaveFile As Boolean
    ''' <summary>
    ''' mbColorSettings and mbSpellCheck record at load whether the ClsLangMaint helpers exist;
    ''' every call to those helpers is guarded by them.
    ''' </summary>
    Private mbSpellChecked, mbColorSettings, mbSpellCheck, mbGoToFirst, mbFileLoaded As Boolean
    Private msLastSearch, msFullPath, msLangPath, msFilename, msLangId, msProgramid As String
    Private msSpelling, msProductVersion As String
    ''' <summary>
    ''' Language IDs of the main and compare files, passed to cExcel to name the two message columns
    ''' in the spreadsheet export.
    ''' </summary>
    Private msCompareMessage_LangId, msMessage_LangId As String
    ''' <summary>
    ''' Column positions in mFillDataTable and the grid: ID, date, message, and the optional compare
    ''' message added when a compare file is opened.
    ''' </summary>
    Private Const miID As Integer = 0
    Private Const miDate As Integer = 1
    Private Const miMessage As Integer = 2
    Private Const miCompMessage As Integer = 3
    ''' <summary>
    ''' Every handler routes caught exceptions here, except the compare-file opener, which shows the
    ''' message directly.
    ''' </summary>
    Private moException As New cException

    ''' <summary>
    ''' Lets the caller replace the exception handler after construction; the form itself never
    ''' reads this property.
    ''' </summary>
    Friend WriteOnly Property Exception() As cException
        Set(ByVal value As cException)
            moException = value
        End Set
    End Property

    ''' <summary>
    ''' Copies pending grid edits into the ClsLangMaint message arrays and saves the file.
    ''' mbSaveFile tells the caller whether the save went through: it is cleared first and set only
    ''' after a successful write and AcceptChanges, so an exception or failed write leaves it False.
    ''' </summary>
    Private Sub SaveLangFile()
        Dim dtRows As DataTable
        Dim dtModfiedRows As DataTable
        Dim drData As DataRow
        Dim bSave As Boolean
        Dim iMsgCount As Integer

        Try
            ' Each GetChanges call returns Nothing when no row is in that state, so a file with no
            ' edits never reaches SaveLanguageFile and still ends with mbSaveFile True.
            dtRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Added)
            dtModfiedRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Modified)

            mbSaveFile = False
            ' The count is saved before any new slots are opened so that a failed write can roll
            ' MessageCount back to it.
            iMsgCount = mobjLangMaint.MessageCount
            If Not dtRows Is Nothing Then
                bSave = True
                For Each drData In dtRows.Rows
                    ' Each added row gets a new slot and is written at index MessageCount, so new
                    ' rows fill the slots after the saved count in the order they appear in the
                    ' changes table.
                    mobjLangMaint.AddLanguageId()
                    mobjLangMaint.MessageId(mobjLangMaint.MessageCount) = CShort(drData("Id"))
                    ' Concatenating with "" turns a DBNull message into an empty string rather
                    ' than failing the assignment.
                    mobjLangMaint.Message(mobjLangMaint.MessageCount) = "" & drData("Message")
                    mobjLangMaint.MessageDate(mobjLangMaint.MessageCount) = CDate(drData("Date"))
                Next drData
            End If
            If Not dtModfiedRows Is Nothing Then
                bSave = True
                For Each drData In dtModfiedRows.Rows
                    ' Modified rows are written back at the index given by their ID column, so IDs
                    ' are treated as 1-based positions in the message arrays.
                    mobjLangMaint.Message(CInt(drData("ID"))) = drData("Message").ToString()
                    mobjLangMaint.MessageDate(CInt(drData("ID"))) = CDate(drData("Date"))
                Next drData
            End If
            If bSave = True Then
                If Not mobjLangMaint.SaveLanguageFile() Then
                    ' A failed write keeps the row states, so the edits are still prompted for.
                    ' The rows added above are taken back, so the next save adds them once.
                    mobjLangMaint.MessageCount = iMsgCount
                    mobjLangMaint.UpdateMessageId()
                    Exit Sub
                End If
            End If
            ' Clearing the row states here stops the next save or close from seeing these rows as
            ' changes again.
            mobjLangMaint.mFillDataTable.AcceptChanges()
            mbSaveFile = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Converts a .lng file by loading it with the old-format reader and saving it through a fresh
    ''' ClsLangMaint. Only the version number differs between the overwrite branch and the
    ''' first-conversion branch.
    ''' </summary>
    Private Sub OpenfileToConvert()
        Dim sFileName As String
        Dim sProgramName As String
        Dim sLangId As String
        Dim sLangPath As String
        Dim sProgramId As String
        Try
            OpenFileDialog1.Filter = "Language files (*.lng)|*.lng"
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.CheckFileExists = False
            OpenFileDialog1.ShowDialog()
            If OpenFileDialog1.FileName <> "" Then
                ' Dir returns an empty string for a missing path, so a typed name that does not
                ' exist does nothing.
                If Dir(OpenFileDialog1.FileName) <> "" Then
                    sFileName = OpenFileDialog1.FileName
                    sLangPath = Path.GetDirectoryName(sFileName)
                    sProgramName = Path.GetFileNameWithoutExtension(sFileName)
                    ' The last three characters of the base name are the language ID and the rest
                    ' is the program ID; for example "ABCXYZ.lng" gives program "ABC" and language
                    ' "XYZ". A base name shorter than three characters makes Substring throw, and
                    ' the handler catches it.
                    sLangId = sProgramName.Substring(Len(sProgramName) - 3, 3)
                    sProgramId = sProgramName.Substring(0, Len(sProgramName) - 3)
                    If File.Exists(Path.GetFileNameWithoutExtension(sFileName) & UCase(".lang")) Then
                        If MsgBox("File already converted. Do you want to ovewrite it?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                            Exit Sub
                        Else
                            mobjLangMaint = New ClsLangMaint
                            LoadFileToConvert(sProgramId, sLangId, sLangPath, False)
                            If Not mbFileLoaded Then Exit Sub
                            ' The overwrite branch saves with version 1.01, while the
                            ' first-conversion branch below saves with version 1.
                            mobjLangMaint.mnVersionNo = 1.01
                            mobjLangMaint.SaveLanguageFile()
                            MsgBox(sProgramName & ".lng file is converted to " & sProgramName & ".lang")
                        End If
                    Else
                        mobjLangMaint = New ClsLangMaint
                        LoadFileToConvert(sProgramId, sLangId, sLangPath, False)
                        If Not mbFileLoaded Then Exit Sub
                        mobjLangMaint.mnVersionNo = 1
                        mobjLangMaint.SaveLanguageFile()
                        MsgBox(sProgramName & ".lng file is converted to " & sProgramName & ".lang")
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads an old-format file into mobjLangMaint for conversion. mbFileLoaded stays False when
    ''' the file is not found and bNewFile is False, and the conversion caller stops on that flag.
    ''' </summary>
    Private Sub LoadFileToConvert(ByVal sProgramId As String, _
                             ByVal sLangId As String, _
                             ByVal sLangPath As String, _
                             ByVal bNewFile As Boolean)
        Try
            mbFileLoaded = False
            mDataTable = New DataTable("Language")
            mobjLangMaint.ProgramID = sProgramId
            mobjLangMaint.LanguageID = sLangId
            mobjLangMaint.LanguageFilePath = sLangPath

            ' When the load fails and bNewFile is True, the method still sets mbFileLoaded, so the
            ' caller goes on with an empty object.
            If mobjLangMaint.LoadLanguageFile = False Then
                If bNewFile = False Then
                    MsgBox("Language File Not Found", MsgBoxStyle.Critical, "Language Editor")
                    Exit Sub
                End If
            End If
            mbFileLoaded = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads a new-format file (or starts a new one) into mobjLangMaint, binds its table to the
    ''' grid, formats the columns and enables the editing menus. mbFileLoaded is set only at the
    ''' end, so every early exit reports failure to OpenToolStripMenuItem_Click.
    ''' </summary>
    Private Sub ReadFile(ByVal sProgramId As String, _
                         ByVal sLangId As String, _
                         ByVal sLangPath As String, _
                         ByVal bNewFile As Boolean)
        Try
            mbFileLoaded = False
            With mobjLangMaint
                .ProgramID = sProgramId
                .LanguageID = sLangId
                .LanguageFilePath = sLangPath
            End With
            ' Saved for the spreadsheet export, which turns it into a column heading.
            msMessage_LangId = sLangId

            ' For a new file, a failed load is expected: execution continues to the create prompt
            ' instead of showing the error.
            If mobjLangMaint.LoadLanguageFileNewFormat() = False Then
                If bNewFile = False Then
                    MsgBox("Language File Not Found", MsgBoxStyle.Critical, "Language Editor")
                    Exit Sub
                End If
            End If

            If bNewFile = True Then
                ' Answering No leaves mbFileLoaded False and the grid untouched.
                If MsgBox("Do you want to create new file?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If
            ' For a new file, OpenToolStripMenuItem_Click overwrites this label text afterwards.
            lblVersion.Text = mobjLangMaint.msDisplayString
            If bNewFile Then
                ' A new file starts marked as saved, so closing it before any typed edit does not
                ' prompt.
                mbSaveFile = True
                mobjLangMaint.CreateDataTable(sLangId)
            End If

            With grdLanguage
                .DataSource = mobjLangMaint.mFillDataTable
                .Columns(miID).Width = 50
                .Columns(miDate).Width = 150
                .Columns(miMessage).Width = 350
                ' The compare column takes the message column's width but stays hidden until a
                ' compare file is opened.
                .Columns(miCompMessage).Width = grdLanguage.Columns(miMessage).Width
                .Columns(miCompMessage).Visible = False
                ' ID and date cannot be typed into; txt_Leave stamps the date itself by briefly
                ' lifting read-only on the table column.
                .Columns(miID).ReadOnly = True
                .Columns(miDate).ReadOnly = True
                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With
            ' Open and Convert are disabled while a file is loaded; Save, Open Compare, Change ID,
            ' Increment Version and Close are enabled.
            FileMenuStatus(False, True, True, False, False, True, True, True)
            OtherMenuStatus(True, True, True, True, True)
            NavigationButtonStatus(True, True, True, True)
            If mbColorSettings Then
                mobjLangMaint.ColorSettings.ApplyColorSetting_ForGrid(grdLanguage)
                mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
            End If
            mbFileLoaded = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unbinds the grid and returns the menus to the no-file state. mobjLangMaint and its table are
    ''' kept.
    ''' </summary>
    Private Sub On_FileClosing()
        Try
            lblVersion.Text = ""
            ' Binding an empty DataTable clears the grid without leaving it pointed at the old
            ' file's table.
            grdLanguage.DataSource = New DataTable
            FileMenuStatus(True, False, False, False, True, False, False, False)
            OtherMenuStatus(False, False, False, False, False)
            NavigationButtonStatus(False, False, False, False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same reset as On_FileClosing, but it also drops mobjLangMaint.
    ''' </summary>
    Private Sub On_FormClosing()
        Try
            lblVersion.Text = ""
            grdLanguage.DataSource = New DataTable
            mobjLangMaint = Nothing
            FileMenuStatus(True, False, False, False, True, False, False, False)
            OtherMenuStatus(False, False, False, False, False)
            NavigationButtonStatus(False, False, False, False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The four navigation buttons get hover captions.
    ''' </summary>
    Private Sub SetToolTip()
        Dim ToolTip As New System.Windows.Forms.ToolTip

        Try
            'Toolbar
            ToolTip.SetToolTip(cmdFirst, "First")
            ToolTip.SetToolTip(cmdLast, "Last")
            ToolTip.SetToolTip(cmdPrevious, "Previous")
            ToolTip.SetToolTip(cmdNext, "Next")

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the File menu from eight flags, in the order open, save, open compare, close compare,
    ''' convert, change ID, increment version, close.
    ''' </summary>
    Private Sub FileMenuStatus(ByVal bOpenMenu As Boolean, _
                               ByVal bSaveMenu As Boolean, _
                               ByVal bOpenCompFileMenu As Boolean, _
                               ByVal bCloseCompFileMenu As Boolean, _
                               ByVal bConvertLangFileMenu As Boolean, _
                               ByVal bChangeIdMenu As Boolean, _
                               ByVal bIncrementVersionMenu As Boolean, _
                               ByVal bCloseMenu As Boolean)
        Try
            OpenToolStripMenuItem.Enabled = bOpenMenu
            SaveToolStripMenuItem.Enabled = bSaveMenu
            OpenCompareFileToolStripMenuItem.Enabled = bOpenCompFileMenu
            CloseCompareFileToolStripMenuItem.Enabled = bCloseCompFileMenu
            ConverLangFileToolStripMenuItem.Enabled = bConvertLangFileMenu
            ChangeIdToolStripMenuItem.Enabled = bChangeIdMenu
            IncrementVersionToolStripMenuItem.Enabled = bIncrementVersionMenu
            CloseToolStripMenuItem.Enabled = bCloseMenu
            ' Export follows Save, and Import is its inverse, so Import is offered only when no
            ' file is open.
            mnuExport.Enabled = bSaveMenu
            mnuImport.Enabled = Not (bSaveMenu)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Find, Find Next and the three sort items are switched together by the open and close paths.
    ''' </summary>
    Private Sub OtherMenuStatus(ByVal bFindMenu As Boolean, _
                                ByVal bFindNext As Boolean, _
                                ByVal bIdMenu As Boolean, _
                                ByVal bDateMenu As Boolean, _
                                ByVal bMessageMenu As Boolean)
        Try
            FindToolStripMenuItem.Enabled = bFindMenu
            FindNextToolStripMenuItem.Enabled = bFindNext
            IdToolStripMenuItem.Enabled = bIdMenu
            DateToolStripMenuItem.Enabled = bDateMenu
            MessageToolStripMenuItem.Enabled = bMessageMenu
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The open paths enable all four navigation buttons together, and the close paths disable them
    ''' together.
    ''' </summary>
    Private Sub NavigationButtonStatus(ByVal bFirst As Boolean, _
                                       ByVal bLast As Boolean, _
                                       ByVal bPrevious As Boolean, _
                                       ByVal bNext As Boolean)
        Try
            cmdFirst.Enabled = bFirst
            cmdLast.Enabled = bLast
            cmdPrevious.Enabled = bPrevious
            cmdNext.Enabled = bNext
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens an existing .lang file or, when the chosen name does not exist, starts a new file
    ''' after asking for a language ID. A new ClsLangMaint is created each time, so the previous
    ''' file's table is replaced.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Dim sFileName As String
        Dim sProgramName As String
        Dim sLangId As String
        Dim sLangPath As String
        Dim sProgramId As String
        Dim bFileSelected As Boolean = False
        Try

            mobjLangMaint = New ClsLangMaint
            With OpenFileDialog1
                ' CheckFileExists is off so that a new file name can be typed into the dialog.
                .Filter = "Language files (*.lang)|*.lang"
                .FileName = ""
                .CheckFileExists = False
                .ShowDialog()
            End With

            If Not OpenFileDialog1.FileName = "" Then
                ' The extension check ignores case, so ".LANG" and ".lang" are both accepted.
                If LCase(Path.GetExtension(OpenFileDialog1.FileName)) <> ".lang" Then
                    MsgBox("File name is not valid.")
                Else
                    If Dir(OpenFileDialog1.FileName) <> "" Then
                        sFileName = OpenFileDialog1.FileName
                        sLangPath = Path.GetDirectoryName(sFileName)
                        sProgramName = Path.GetFileNameWithoutExtension(sFileName)
                        ' Same split as in conversion: the last three characters of the base name
                        ' are the language ID and the rest is the program ID.
                        sLangId = sProgramName.Substring(Len(sProgramName) - 3, 3)
                        sProgramId = sProgramName.Substring(0, Len(sProgramName) - 3)
                        ' These fields are used later by Save (read-only check, message text) and
                        ' by Import.
                        msFullPath = sFileName
                        msLangPath = sLangPath
                        msFilename = sProgramName
                        msLangId = sLangId
                        msProgramid = sProgramId
                        If mbColorSettings Then
                            mobjLangMaint.ColorSettings.ApplyColorSetting_ForGrid(grdLanguage)
                            mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
                        End If
                        Call ReadFile(sProgramId, sLangId, sLangPath, False)
                        bFileSelected = True
                    Else
                        ' An empty or cancelled input box returns "", which leaves nothing opened.
                        sLangId = InputBox("Enter Language Id.", "New Language File")
                        If Trim(sLangId) <> "" Then
                            sFileName = OpenFileDialog1.FileName
                            ' For a new file the whole base name becomes the program ID, because
                            ' the language ID comes from the prompt instead.
                            sProgramId = Path.GetFileNameWithoutExtension(sFileName)
                            sLangPath = Path.GetDirectoryName(sFileName)
                            msFullPath = sFileName
                            msProgramid = sProgramId
                            msLangPath = sLangPath

                            If mbColorSettings Then
                                mobjLangMaint.ColorSettings.ApplyColorSetting_ForGrid(grdLanguage)
                                mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
                            End If
                            Call ReadFile(sProgramId, sLangId, sLangPath, True)
                            If Not mbFileLoaded Then Exit Sub
                            ' The label is rebuilt from the typed parts as "PROGRAM
                            ' :PATH\PROGRAMLANG.LANG Version: 1.01", the format that Change ID and
                            ' Increment Version edit in place.
                            mobjLangMaint.mbCreateNewFile = True
                            lblVersion.Text = UCase(sProgramId) & " :" & UCase(sLangPath) & "\" & UCase(sProgramId) & UCase(sLangId) & ".LANG Version: 1.01"
                            mobjLangMaint.mnVersionNo = 1.01
                            bFileSelected = True
                        End If
                    End If
                End If
            End If
            ' Enables the spreadsheet export, which disables itself after each use.
            If bFileSelected Then
                mnuExportToExcel.Enabled = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the open file, refusing when the file on disk has the read-only attribute. Moving the
    ''' current cell to a neighbouring row and back ends the grid's row edit, so the row being typed
    ''' into is committed to mFillDataTable before SaveLangFile reads its changes.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Try
            If File.Exists(msFullPath) Then
                If (File.GetAttributes(msFullPath) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    MsgBox("" & msFilename & ".LANG File is read only. Can not save the changes.", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            End If
            ' Row 0 has no row above it, so the cell moves down and back; any other row moves up
            ' and back.
            If grdLanguage.CurrentCell.RowIndex = 0 Then
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex + 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
                SaveLangFile()
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex - 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
            Else
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex - 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
                SaveLangFile()
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex + 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
            End If
            ' A changed ID is not a row change, so it is written by a separate save even when
            ' SaveLangFile found nothing to write.
            If mbChangeId Then
                mobjLangMaint.SaveLanguageFile()
                mbChangeId = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads the cell values into the editor when the user cancels a row edit with Escape.
    ''' </summary>
    Private Sub grdLanguage_CancelRowEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.QuestionEventArgs) Handles grdLanguage.CancelRowEdit
        Try
            grdLanguage.RefreshEdit()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Having a handler stops the grid's default error dialog, so this message is the user's only
    ''' feedback when a value is rejected.
    ''' </summary>
    Private Sub grdLanguage_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles grdLanguage.DataError
        Try
            MsgBox("Message already entered hence removed.")
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' RowCount includes the new-row placeholder, so with five data rows the new row gets ID 6.
    ''' </summary>
    Private Sub grdLanguage_DefaultValuesNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles grdLanguage.DefaultValuesNeeded
        Try
            With e.Row
                .Cells("Id").Value = grdLanguage.RowCount
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The grid reuses one TextBox editing control, so each handler is removed before it is added;
    ''' otherwise every edit would stack another copy of txt_KeyPress and txt_Leave.
    ''' </summary>
    Private Sub grdLanguage_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdLanguage.EditingControlShowing
        Try
            If TypeOf e.Control Is TextBox Then
                With CType(e.Control, TextBox)
                    RemoveHandler .KeyPress, AddressOf txt_KeyPress
                    RemoveHandler .Leave, AddressOf txt_Leave
                    AddHandler .KeyPress, AddressOf txt_KeyPress
                    AddHandler .Leave, AddressOf txt_Leave
                    ' Typed cell text is capped at 80 characters.
                    .MaxLength = 80
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only typing sets this flag; entering and leaving a cell without a key press changes neither
    ''' the date nor the save state.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        mbKeyPressed = True
        If mbColorSettings Then mobjLangMaint.ColorSettings.ApplyColor_ForGridCellValueChange(grdLanguage)
    End Sub

    ''' <summary>
    ''' On leaving a typed-in cell, clears mbSaveFile so that closing prompts. When the cell is a
    ''' message, stamps the date and optionally spell-checks the text.
    ''' </summary>
    Private Sub txt_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If Not (mbKeyPressed) Then Exit Sub
            If mbKeyPressed Then
                mbSaveFile = False
                ' Column 2 is the message column; edits in other columns do not touch the date.
                If grdLanguage.CurrentCell.ColumnIndex = 2 Then
                    ' The date column is read-only in the table, so it is opened just long enough
                    ' to write the timestamp.
                    mobjLangMaint.mFillDataTable.Columns(1).ReadOnly = False
                    grdLanguage(1, grdLanguage.CurrentCell.RowIndex).Value = Date.Now()
                    mobjLangMaint.mFillDataTable.Columns(1).ReadOnly = True
                    ' Spell check runs only when the menu item is checked and the helper exists;
                    ' when SpellCheck returns True, msSpelling is written back into the editing
                    ' box.
                    If mbSpellChecked Then
                        msSpelling = sender.Text
                        If mbSpellCheck Then
                            If mobjLangMaint.SpellCheck.SpellCheck(msSpelling) Then
                                sender.Text = msSpelling
                            End If
                        End If
                    End If

                End If
                If mbColorSettings Then
                    mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
                End If
                ' Resetting the flag makes a later leave without typing skip all of this.
                mbKeyPressed = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a search text, case-insensitively, and selects the first row whose message contains
    ''' it, remembering the row for Find Next and the navigation buttons.
    ''' </summary>
    Private Sub FindToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindToolStripMenuItem.Click
        Try
            Dim sSearch As String
            Dim MyRow As DataGridViewRow

            ' The last search is offered as the default; cancelling returns "" and keeps both the
            ' previous search and the match.
            sSearch = InputBox("Enter string to search for : ", "Find Message", msLastSearch)
            If sSearch = "" Then
                Exit Sub
            Else
                msLastSearch = sSearch
                ' The old match is cleared first, so with no hit Find Next starts again from the
                ' top.
                mlastRow = Nothing
                For Each MyRow In grdLanguage.Rows
                    With MyRow.Cells(2)
                        ' InStr returns the 1-based position of the match, or 0 when there is
                        ' none, so any nonzero result counts as found.
                        If InStr(LCase(.Value), LCase(sSearch)) Then
                            grdLanguage.FirstDisplayedScrollingRowIndex = MyRow.Index
                            grdLanguage.Refresh()
                            MyRow.Selected = True
                            mlastRow = MyRow
                            mbLastRowSelected = True
                            Exit For
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts by ID, toggling the direction. The direction is chosen from the grid's current sort
    ''' order, whatever column that order belongs to; after an ascending date sort, this gives a
    ''' descending ID sort.
    ''' </summary>
    Private Sub IdToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IdToolStripMenuItem.Click
        Try
            If grdLanguage.Rows.Count > 0 Then
                If grdLanguage.SortOrder = SortOrder.Ascending Then
                    grdLanguage.Sort(grdLanguage.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                Else
                    grdLanguage.Sort(grdLanguage.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts by date with the same toggle rule as the ID sort.
    ''' </summary>
    Private Sub DateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateToolStripMenuItem.Click
        Try
            If grdLanguage.Rows.Count > 0 Then
                If grdLanguage.SortOrder = SortOrder.Ascending Then
                    grdLanguage.Sort(grdLanguage.Columns(1), System.ComponentModel.ListSortDirection.Descending)
                Else
                    grdLanguage.Sort(grdLanguage.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sorts by message with the same toggle rule as the ID sort.
    ''' </summary>
    Private Sub MessageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MessageToolStripMenuItem.Click
        Try
            If grdLanguage.Rows.Count > 0 Then
                If grdLanguage.SortOrder = SortOrder.Ascending Then
                    grdLanguage.Sort(grdLanguage.Columns(2), System.ComponentModel.ListSortDirection.Descending)
                Else
                    grdLanguage.Sort(grdLanguage.Columns(2), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Continues the last search. It scans rows in display order and takes the first match whose ID
    ''' is greater than the last match's ID, or the first match at all when cmdFirst was used or no
    ''' match is held. For example, with the last match at ID 7 and matches at IDs 3 and 12 in
    ''' ascending order, it selects 12.
    ''' </summary>
    Private Sub FindNextToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNextToolStripMenuItem.Click
        Try
            Dim MyRow As DataGridViewRow

            If msLastSearch <> "" Then
                For Each MyRow In grdLanguage.Rows
                    If mbGoToFirst = True OrElse mlastRow Is Nothing Then
                        ' Clearing mlastRow keeps every later row on this from-the-top branch
                        ' until a match is found.
                        mlastRow = Nothing
                        With MyRow.Cells(2)
                            If InStr(LCase(.Value), LCase(msLastSearch)) Then
                                grdLanguage.FirstDisplayedScrollingRowIndex = MyRow.Index
                                grdLanguage.Refresh()
                                MyRow.Selected = True
                                mlastRow = MyRow
                                mbLastRowSelected = True
                                ' The reset makes the next Find Next continue forward from this
                                ' match instead of restarting.
                                mbGoToFirst = False
                                Exit For
                            End If
                        End With
                    Else
                        With MyRow.Cells(2)
                            ' The ID check is what moves the search past the previous hit; rows
                            ' are compared by ID, not by grid position.
                            If InStr(LCase(.Value), LCase(msLastSearch)) And MyRow.Cells(miID).Value > mlastRow.Cells(miID).Value Then
                                grdLanguage.FirstDisplayedScrollingRowIndex = MyRow.Index
                                grdLanguage.Refresh()
                                MyRow.Selected = True
                                mlastRow = MyRow
                                mbLastRowSelected = True
                                Exit For
                            End If
                        End With
                    End If
                Next
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the open file, asking whether to save when rows are still added or modified. Yes
    ''' saves and closes only if the save succeeded, Cancel keeps the file open, and No closes
    ''' without saving.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Dim dtRows As DataTable
        Dim dtModfiedRows As DataTable
        Dim intReturn As Integer

        Try
            ' Clearing both IDs keeps the next file's export from using this file's language
            ' names.
            msCompareMessage_LangId = ""
            msMessage_LangId = ""
            ' When mbSaveFile is set, nothing has been typed since the last save or load, so the
            ' file closes without checking row states.
            If mbSaveFile Then
                Call On_FileClosing()
                Exit Sub
            End If
            ' As in Save, the current cell is moved off its row to commit a pending row edit
            ' before GetChanges runs.
            If grdLanguage.CurrentCell.RowIndex = 0 Then
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex + 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
                If mobjLangMaint.mFillDataTable Is Nothing Then
                    Exit Sub
                Else
                    dtRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Added)
                    dtModfiedRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Modified) 'create datatable 
                    If dtRows Is Nothing = False Or dtModfiedRows Is Nothing = False Then
                        intReturn = MsgBox("Do you want to save changes ?", MsgBoxStyle.YesNoCancel, "Language Editor")
                        If intReturn = MsgBoxResult.Yes Then
                            Call SaveLangFile()
                            ' A failed save leaves the file open so the edits are not lost.
                            If Not mbSaveFile Then Exit Sub
                            Call On_FileClosing()
                        ElseIf intReturn = MsgBoxResult.Cancel Then
                            Exit Sub
                        Else
                            Call On_FileClosing()
                        End If
                    Else
                        Call On_FileClosing()
                    End If
                End If
            Else
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex - 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
                If mobjLangMaint.mFillDataTable Is Nothing Then
                    Exit Sub
                Else
                    dtRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Added) 'create datatable 
                    dtModfiedRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Modified)
                    If dtRows Is Nothing = False Or dtModfiedRows Is Nothing = False Then
                        intReturn = MsgBox("Do you want to save changes ?", MsgBoxStyle.YesNoCancel, "Language Editor")
                        If intReturn = MsgBoxResult.Yes Then
                            Call SaveLangFile()
                            If Not mbSaveFile Then Exit Sub
                            Call On_FileClosing()
                        ElseIf intReturn = MsgBoxResult.Cancel Then
                            Exit Sub
                        Else
                            Call On_FileClosing()
                        End If
                    Else
                        Call On_FileClosing()
                    End If
                End If
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the start-up state: no file open, spell check off, saved font applied, title with
    ''' product and internal versions, and flags showing which ClsLangMaint helpers are present.
    ''' </summary>
    Private Sub frmLangMaint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim font As System.Drawing.Font
        Dim sInternalVersion As String = ""
        Try
            ' CheckOnClick toggles the item on each click; SpellCheckToolStripMenuItem_Click
            ' copies the new state into mbSpellChecked.
            SpellCheckToolStripMenuItem.CheckOnClick = True
            SpellCheckToolStripMenuItem.Checked = False
            If Not (SpellCheckToolStripMenuItem.Checked) Then
                mbSpellChecked = False
            Else
                mbSpellChecked = True
            End If
            FileMenuStatus(True, False, False, False, True, False, False, False)
            OtherMenuStatus(False, False, False, False, False)
            NavigationButtonStatus(False, False, False, False)
            SetToolTip()
            msProductVersion = Application.ProductVersion
            Me.Text = "Language Editor     Version: " & msProductVersion
            mobjLangMaint = New ClsLangMaint()
            ' The font is the one FontToolStripMenuItem_Click last saved into the user settings.
            font = My.Settings.FontSetting
            MenuStrip1.Font = font
            grdLanguage.Font = font
            lblVersion.Font = font
            lblVersion.Width = grdLanguage.Width

            mbKeyPressed = False
            ' ColorSettings and SpellCheck are checked here once, and the resulting flags guard
            ' every later use of those helpers.
            If Not (mobjLangMaint.ColorSettings Is Nothing) Then
                mbColorSettings = True
            Else
                mbColorSettings = False
            End If
            If Not (mobjLangMaint.SpellCheck Is Nothing) Then
                mbSpellCheck = True
            Else
                mbSpellCheck = False
            End If
            ' The internal version from the text file, when there is one, is appended to the
            ' window title.
            ReadInternalVersion(sInternalVersion)
            If Trim(sInternalVersion) <> "" Then
                Me.Text = Me.Text & " " & sInternalVersion
            End If
            msCompareMessage_LangId = ""
            msMessage_LangId = ""
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the first line of LangEditorIntVersion.txt in the application folder into the ByRef
    ''' argument. When the file is missing the argument keeps its value; on any error it is reset to
    ''' "" so the title is left unchanged.
    ''' </summary>
    Private Sub ReadInternalVersion(ByRef sInternalVersion As String)
        Dim lFileNumber As Integer
        Dim sFileName As String = ""
        Try
            sFileName = Application.StartupPath & "\LangEditorIntVersion.txt"
            lFileNumber = FreeFile()
            If File.Exists(sFileName) Then
                lFileNumber = FreeFile()
                FileOpen(lFileNumber, sFileName, OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
                ' Eight spaces separate the internal version from the product version in the
                ' title.
                sInternalVersion = Space(8) & LineInput(lFileNumber)
                FileClose(lFileNumber)
            End If
        Catch ex As Exception
            sInternalVersion = ""
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a font, applies it to the menu, grid and version label, and stores it in
    ''' the user settings so that the next start uses it.
    ''' </summary>
    Private Sub FontToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontToolStripMenuItem.Click
        Try
            Dim FontDialog As New FontDialog()
            FontDialog.Font = My.Settings.FontSetting
            If FontDialog.ShowDialog() = DialogResult.OK Then
                MenuStrip1.Font = FontDialog.Font
                grdLanguage.Font = FontDialog.Font
                lblVersion.Font = FontDialog.Font
                My.Settings.FontSetting = FontDialog.Font
                My.Settings.Save()
            End If
            FontDialog = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the last data row. The grid's final row is the new-row placeholder, so the last data
    ''' row is Count - 2; with 10 rows that is index 8. With two rows or fewer nothing happens.
    ''' </summary>
    Private Sub cmdLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLast.Click
        Try

            If grdLanguage.Rows.Count > 2 Then
                Dim iLastRow As Integer = grdLanguage.Rows.Count - 2
                grdLanguage.FirstDisplayedScrollingRowIndex = grdLanguage.Rows(iLastRow).Index
                grdLanguage.Refresh()
                grdLanguage.CurrentCell = grdLanguage.Rows(iLastRow).Cells(2)
                grdLanguage.Rows(iLastRow).Selected = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first row and sets mbGoToFirst, so the next Find Next searches from the top.
    ''' </summary>
    Private Sub cmdFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFirst.Click
        Try
            If grdLanguage.Rows.Count > 0 Then
                Dim iFirstRow As Integer = 0
                grdLanguage.FirstDisplayedScrollingRowIndex = grdLanguage.Rows(iFirstRow).Index
                grdLanguage.Refresh()
                grdLanguage.CurrentCell = grdLanguage.Rows(iFirstRow).Cells(2)
                grdLanguage.Rows(iFirstRow).Selected = True
                mbGoToFirst = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection one row down, starting from the last Find match if one is pending,
    ''' otherwise from the current cell. It stops before the new-row placeholder at index Count - 1.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Dim iNextRow As Integer
        Try
            iNextRow = 0
            ' A pending Find match is used only once; after that, navigation follows the current
            ' cell.
            If mbLastRowSelected Then
                iNextRow = mlastRow.Index
                mbLastRowSelected = False
            Else
                iNextRow = grdLanguage.CurrentCell.RowIndex
            End If

            If grdLanguage.Rows.Count > 2 Then
                iNextRow = iNextRow + 1
                ' With 10 rows, moving from index 8 gives 9, the placeholder, so the move is
                ' dropped.
                If iNextRow = (grdLanguage.Rows.Count - 1) Then Exit Sub
                grdLanguage.Refresh()
                grdLanguage.CurrentCell = grdLanguage.Rows(iNextRow).Cells(2)
                grdLanguage.Rows(iNextRow).Selected = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the selection one row up from the pending Find match or the current cell, and does
    ''' nothing at the top row.
    ''' </summary>
    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        Dim iprevRow As Integer
        Try
            iprevRow = 0
            If mbLastRowSelected Then
                iprevRow = mlastRow.Index
                mbLastRowSelected = False
            Else
                iprevRow = grdLanguage.CurrentCell.RowIndex
            End If

            If grdLanguage.Rows.Count > 0 Then
                iprevRow = iprevRow - 1
                ' Row 0 has no row above it.
                If iprevRow = -1 Then Exit Sub
                grdLanguage.Refresh()
                grdLanguage.CurrentCell = grdLanguage.Rows(iprevRow).Cells(2)
                grdLanguage.Rows(iprevRow).Selected = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a new language file ID in upper case and rewrites the label's leading part to show it.
    ''' The ID is saved by the next Save, and only when the label contained a colon, because
    ''' mbChangeId is set only then.
    ''' </summary>
    Private Sub mnuChangeId_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeIdToolStripMenuItem.Click
        Dim nLoc As Integer
        Dim sChangeId As String
        Try
            sChangeId = InputBox("Enter Language File ID.")
            sChangeId = UCase(Trim(sChangeId))
            If Len(sChangeId) > 0 Then
                mobjLangMaint.msLangFileID = sChangeId
                nLoc = InStr(1, lblVersion.Text, ":", vbTextCompare)
                If nLoc <> 0 Then
                    ' Mid$ keeps the text from one character before the colon. For "ABC :PATH..."
                    ' the colon is at 5, so the new text is the new ID followed by " :PATH...".
                    lblVersion.Text = sChangeId & Mid$(lblVersion.Text, nLoc - 1)
                    mbChangeId = True
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raises the version by 0.01, saves the file at once, and rewrites the label after "Version:
    ''' ".
    ''' </summary>
    Private Sub mnuIncVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncrementVersionToolStripMenuItem.Click
        Dim nLoc As Integer
        Try

            mobjLangMaint.mnVersionNo = mobjLangMaint.mnVersionNo + 0.01
            mobjLangMaint.SaveLanguageFile()

            nLoc = InStr(1, lblVersion.Text, "Version: ", vbTextCompare)
            If nLoc <> 0 Then
                ' nLoc + 8 is the last character of the nine-character "Version: ", so the old
                ' number is cut off and the new one appended; "... Version: 1.01" becomes "...
                ' Version: 1.02".
                lblVersion.Text = Mid(lblVersion.Text, 1, nLoc + 8) & mobjLangMaint.mnVersionNo
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a second language file into its own ClsLangMaint and shows its messages and dates
    ''' beside the open file's messages in the compare column. Row i of the open table receives
    ''' message i of the compare file, so the open table is first padded to at least the compare
    ''' file's message count.
    ''' </summary>
    Private Sub OpenCompareFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenCompareFileToolStripMenuItem.Click
        Dim drData As DataRow
        Dim bStatus As Boolean
        Dim nCount As Integer
        Dim objLangMaint As ClsLangMaint
        Try
            bStatus = False

            OpenFileDialog1.Filter = "Language Files (*.lang)|*.lang"
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.CheckFileExists = False
            OpenFileDialog1.ShowDialog()


            If Not OpenFileDialog1.FileName = "" Then
                If Dir(OpenFileDialog1.FileName) <> "" Then
                    Dim sFileName As String = OpenFileDialog1.FileName
                    Dim sLangPath As String = Path.GetDirectoryName(sFileName)
                    Dim sProgramName As String = Path.GetFileNameWithoutExtension(sFileName)
                    Dim sLangId As String = sProgramName.Substring(Len(sProgramName) - 3, 3)
                    Dim sProgramId As String = sProgramName.Substring(0, Len(sProgramName) - 3)
                    objLangMaint = New ClsLangMaint
                    With objLangMaint
                        .ProgramID = sProgramId
                        .LanguageID = sLangId
                        .LanguageFilePath = sLangPath
                    End With
                    ' The date column is opened so the compare file's dates can be written into
                    ' it; it is made read-only again after filling.
                    mobjLangMaint.mFillDataTable.Columns(miDate).ReadOnly = False

                    msCompareMessage_LangId = sLangId
                    If objLangMaint.LoadLanguageFileNewFormat() Then
                        ' Row states are recorded before the fill, because the AcceptChanges
                        ' further down clears them and these lists are used to restore them.
                        Dim lstAdded As New List(Of DataRow)
                        Dim lstModified As New List(Of DataRow)
                        For Each drData In mobjLangMaint.mFillDataTable.Rows
                            If drData.RowState = DataRowState.Added Then lstAdded.Add(drData)
                            If drData.RowState = DataRowState.Modified Then lstModified.Add(drData)
                        Next drData
                        ' Each padding row gets the next ID after MessageCount, and AddLanguageId
                        ' is called to open a matching slot in the message arrays.
                        If objLangMaint.MessageCount > mobjLangMaint.MessageCount Then
                            For nCount = 1 To objLangMaint.MessageCount - mobjLangMaint.MessageCount
                                Try
                                    drData = mobjLangMaint.mFillDataTable.NewRow
                                    drData("Id") = mobjLangMaint.MessageCount + 1
                                    mobjLangMaint.mFillDataTable.Rows.Add(drData)
                                    mobjLangMaint.AddLanguageId()
                                Catch exp As Exception
                                    ' When the row cannot be added, its message is set to a marker
                                    ' containing the loop count and the add is tried again.
                                    drData("Message") = "*** Duplicate message found hence Removed " & CStr(nCount)
                                    mobjLangMaint.mFillDataTable.Rows.Add(drData)
                                End Try
                            Next nCount
                        End If
                        If mobjLangMaint.mFillDataTable.Columns.Count = 3 Then
                            mobjLangMaint.mFillDataTable.Columns.Add()
                        End If
                        ' Rows are matched by position: row nCount - 1 gets the compare file's
                        ' entry nCount, and its date comes from the compare object's default
                        ' indexed member.
                        For nCount = 1 To objLangMaint.MessageCount
                            drData = mobjLangMaint.mFillDataTable.Rows(nCount - 1)
                            drData("Date") = objLangMaint(nCount)
                            drData("Compare Message") = Trim("" & objLangMaint.Message(nCount))
                        Next nCount
                        grdLanguage.Columns(miCompMessage).Visible = True
                        mobjLangMaint.mFillDataTable.Columns(miDate).ReadOnly = True
                        mobjLangMaint.mFillDataTable.Columns(miCompMessage).ReadOnly = True
                        grdLanguage.Columns(miCompMessage).ReadOnly = True
                        ' AcceptChanges clears the row states set while filling the compare column
                        ' and padding rows, so those values are not prompted for or written as
                        ' edits by SaveLangFile. Rows added or edited before the compare file was
                        ' opened get their state back.
                        mobjLangMaint.mFillDataTable.AcceptChanges()
                        For Each drData In lstAdded
                            drData.SetAdded()
                        Next drData
                        For Each drData In lstModified
                            drData.SetModified()
                        Next drData

                        grdLanguage.DataSource = mobjLangMaint.mFillDataTable
                        grdLanguage.Refresh()
                        bStatus = True
                    End If
                    ' While a compare file is open, Open Compare and Convert are disabled and
                    ' Close Compare is enabled.
                    FileMenuStatus(False, True, False, True, False, True, True, True)
                    OtherMenuStatus(True, True, True, True, True)
                    NavigationButtonStatus(True, True, True, True)
                    If bStatus Then
                        ' Plain export is turned off while the compare column is shown; the
                        ' spreadsheet export stays available.
                        mnuExport.Enabled = False
                        mnuExportToExcel.Enabled = True
                    End If

                End If
            End If
        Catch Exp As Exception
            ' Errors here are shown directly rather than passed to moException.
            MsgBox(Exp.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Hides the compare column and restores the single-file menus. The column and its values stay
    ''' in the table, hidden, until the file is reopened.
    ''' </summary>
    Private Sub CloseCompareFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseCompareFileToolStripMenuItem.Click
        Try
            grdLanguage.Columns(miCompMessage).Visible = False
            mobjLangMaint.mFillDataTable.Columns(miCompMessage).ReadOnly = False
            FileMenuStatus(False, True, True, False, False, True, True, True)
            OtherMenuStatus(True, True, True, True, True)
            NavigationButtonStatus(True, True, True, True)
            mnuExport.Enabled = True
            mnuExportToExcel.Enabled = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Mirrors the menu's checked state, toggled by CheckOnClick, into the flag that txt_Leave
    ''' tests.
    ''' </summary>
    Private Sub SpellCheckToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpellCheckToolStripMenuItem.Click
        Try
            If Not (SpellCheckToolStripMenuItem.Checked) Then
                mbSpellChecked = False
            Else
                mbSpellChecked = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        MsgBox("Language Editor. All Rights Reserved New Version.", MsgBoxStyle.Information, "Language Editor")
    End Sub

    Private Sub mnuConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConverLangFileToolStripMenuItem.Click
        Call OpenfileToConvert()
    End Sub

    Private Sub frmLangMaint_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            Me.Close()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' When the form closes, asks to save pending row changes the same way as Close. Setting
    ''' e.Cancel keeps the form open when the user cancels or the save fails.
    ''' </summary>
    Private Sub frmLangMaint_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim dtRows As DataTable
        Dim dtModfiedRows As DataTable
        Dim intReturn As Integer

        Try

            ' No current cell means no data is shown, so there is nothing to check.
            If mbSaveFile = True OrElse grdLanguage.CurrentCell Is Nothing Then
                Call On_FormClosing()
                Exit Sub
            End If
            If grdLanguage.CurrentCell.RowIndex = 0 Then
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex + 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
                If mobjLangMaint.mFillDataTable Is Nothing = True Then
                    Exit Sub
                Else
                    dtRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Added) 'create datatable 
                    dtModfiedRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Modified)
                    If dtRows Is Nothing = False Or dtModfiedRows Is Nothing = False Then
                        intReturn = MsgBox("Do you want to save changes ?", MsgBoxStyle.YesNoCancel, "Language Editor")
                        If intReturn = MsgBoxResult.Yes Then
                            Call SaveLangFile()
                            If Not mbSaveFile Then
                                e.Cancel = True
                                Exit Sub
                            End If
                            Call On_FormClosing()
                        ElseIf intReturn = MsgBoxResult.Cancel Then
                            e.Cancel = True
                            Exit Sub
                        Else
                            Call On_FormClosing()
                        End If
                    Else
                        Call On_FormClosing()
                    End If
                End If
            Else
                grdLanguage.CurrentCell = grdLanguage.Rows(grdLanguage.CurrentCell.RowIndex - 1).Cells(grdLanguage.CurrentCell.ColumnIndex)
                If mobjLangMaint.mFillDataTable Is Nothing Then
                    Exit Sub
                Else
                    dtRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Added) 'create datatable 
                    dtModfiedRows = mobjLangMaint.mFillDataTable.GetChanges(DataRowState.Modified)
                    If dtRows Is Nothing = False Or dtModfiedRows Is Nothing = False Then
                        intReturn = MsgBox("Do you want to save changes ?", MsgBoxStyle.YesNoCancel, "Language Editor")
                        If intReturn = MsgBoxResult.Yes Then
                            Call SaveLangFile()
                            If Not mbSaveFile Then
                                e.Cancel = True
                                Exit Sub
                            End If
                            Call On_FormClosing()

                        ElseIf intReturn = MsgBoxResult.Cancel Then
                            e.Cancel = True
                            Exit Sub
                        Else
                            Call On_FormClosing()

                        End If
                    Else
                        Call On_FormClosing()
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Header clicks sort the grid, so the grid colours are applied again; RowIndex -1 identifies
    ''' the header row.
    ''' </summary>
    Private Sub grdLanguage_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdLanguage.ColumnHeaderMouseClick
        Try
            If mbColorSettings Then
                If e.RowIndex = -1 Then
                    mobjLangMaint.ColorSettings.ApplyColorSettings_AfterSortingColumn(grdLanguage, e.ColumnIndex)
                End If
            End If
            If mbColorSettings Then
                mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Read-only column colours are applied again after each click.
    ''' </summary>
    Private Sub grdLanguage_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdLanguage.CellClick
        If mbColorSettings Then
            mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
        End If
    End Sub

    ''' <summary>
    ''' New rows, including the placeholder, receive the read-only column colours.
    ''' </summary>
    Private Sub grdLanguage_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdLanguage.RowsAdded
        If mbColorSettings Then
            mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
        End If
    End Sub

    ''' <summary>
    ''' Writes the open file to an .xls file in the application folder, named program ID plus
    ''' language ID. The first table is a three-row heading (file and version, language ID, column
    ''' captions), followed by a copy of the data keeping only ID and message. An existing file is
    ''' deleted first, after confirmation and a read-only check.
    ''' </summary>
    Private Sub mnuExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        Dim bFilePresent As Boolean
        Dim lCount As Integer
        Dim objDataSet As DataSet = New DataSet
        Dim objDataTable As DataTable = New DataTable
        Dim objClonedTable As DataTable
        Dim sExcelFilepath As String
        Dim sMessage As String
        Dim sFileName As String = ""
        Dim sAlreadyExists As String

        Try
            If grdLanguage.Rows.Count > 0 Then
                If Not mobjLangMaint.mFillDataTable Is Nothing Then
                    sFileName = mobjLangMaint.ProgramID & mobjLangMaint.LanguageID
                    ' This flag means "go ahead with the export"; each refusal or failure below
                    ' sets it False.
                    bFilePresent = True
                    sExcelFilepath = Application.StartupPath & "\" & sFileName & ".xls"
                    If System.IO.File.Exists(sExcelFilepath) = True Then

                        sAlreadyExists = "'" & sExcelFilepath & "'" & " Already exists. Do you want to overwrite?"
                        If System.Windows.Forms.MessageBox.Show(sAlreadyExists, "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            If (System.IO.File.GetAttributes(sExcelFilepath) And FileAttributes.ReadOnly) <> 0 Then
                                sMessage = "Please check attributes of '" & sExcelFilepath & "'"
                                System.Windows.Forms.MessageBox.Show(sMessage)
                                bFilePresent = False
                            Else
                                ' DeleteFile returns False instead of throwing when the file
                                ' cannot be removed.
                                bFilePresent = DeleteFile(sExcelFilepath)
                                If Not bFilePresent Then
                                    System.Windows.Forms.MessageBox.Show("Unable to overwrite '" & sExcelFilepath & "'. File already in use.")
                                End If
                            End If
                        Else
                            bFilePresent = False
                        End If
                    End If

                    If bFilePresent Then

                        objDataTable.Columns.Add("LangeInfo1", Type.GetType("System.String"))
                        objDataTable.Columns.Add("LangeInfo2", Type.GetType("System.String"))
                        objDataTable.Rows.Add()
                        objDataTable.Rows(0).Item(0) = "File : " & sFileName & ".Lang"
                        objDataTable.Rows(0).Item(1) = "Version : " & mobjLangMaint.VersionNo
                        objDataTable.Rows.Add()
                        objDataTable.Rows(1).Item(0) = mobjLangMaint.LanguageID
                        objDataTable.Rows.Add()
                        objDataTable.Rows(2).Item(0) = "ID"
                        objDataTable.Rows(2).Item(1) = "Message"
                        objDataSet.Tables.Add(objDataTable)
                        ' The export works on a copy, so removing columns leaves the bound table
                        ' and the grid untouched.
                        objClonedTable = mobjLangMaint.mFillDataTable.Copy()
                        ' Columns are removed from the end so that each removal leaves the indexes
                        ' still to be visited unchanged; with ID, Date, Message and Compare, index
                        ' 3 and then index 1 go, leaving ID and Message.
                        For lCount = objClonedTable.Columns.Count - 1 To 0 Step -1
                            If lCount > 2 Or lCount = 1 Then
                                objClonedTable.Columns.RemoveAt(lCount)
                            End If
                        Next lCount
                        objDataSet.Tables.Add(objClonedTable)
                        ' ExcelExport is reached through the class itself, so the path is set on
                        ' that shared object before the send.
                        ClsLangMaint.ExcelExport.ExcelExportPath = sExcelFilepath
                        If ClsLangMaint.ExcelExport.SendDataToExcel(objDataSet, 1, 1, 3) = True Then

                        Else
                            System.Windows.Forms.MessageBox.Show(ClsLangMaint.ExcelExport.ErrorMessage)
                        End If
                    End If
                End If
            Else
                System.Windows.Forms.MessageBox.Show("No data to export")
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the import dialog and, when it reports a language to display, opens the resulting file
    ''' through ReadFile using the path, language ID and program ID it supplies.
    ''' </summary>
    Private Sub mnuImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuImport.Click
        Dim objfrmImport As frmImport = New frmImport()
        Try

            objfrmImport.ShowDialog()
            If objfrmImport.DisplayLanguage = True Then
                msFullPath = objfrmImport.LanguageFilePath
                msLangPath = Path.GetDirectoryName(objfrmImport.LanguageFilePath)
                msFilename = Path.GetFileNameWithoutExtension(objfrmImport.LanguageFilePath)
                msLangId = objfrmImport.LanguageId
                msProgramid = objfrmImport.ProgramId
                objfrmImport = Nothing

                If mbColorSettings Then
                    mobjLangMaint.ColorSettings.ApplyColorSetting_ForGrid(grdLanguage)
                    mobjLangMaint.ColorSettings.ApplyColorSettings_ForReadOnlyColumn(grdLanguage)
                End If
                ' The import reuses the current mobjLangMaint instead of creating a new one as
                ' Open does.
                Call ReadFile(msProgramid, msLangId, msLangPath, False)
            Else
                objfrmImport = Nothing
                Exit Sub
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes a file and reports the outcome as a Boolean; any exception becomes False, and the
    ''' Finally block sets the function result.
    ''' </summary>
    Private Function DeleteFile(ByVal sPath As String) As Boolean
        Dim bDeleted As Boolean
        Try
            File.Delete(sPath)
            bDeleted = True
        Catch ex As Exception
            bDeleted = False
        Finally
            DeleteFile = bDeleted
        End Try
    End Function


    ''' <summary>
    ''' Sends the bound table to a spreadsheet through cExcel, with the two message columns named
    ''' from the main and compare language IDs, then disables its own menu until a file or compare
    ''' file is opened again.
    ''' </summary>
    Private Sub mnuExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExportToExcel.Click
        Dim objExcel As cExcel = New cExcel

        Dim objDataSet As DataSet = New DataSet
        Dim objDataTable As DataTable
        Try
            objDataTable = New DataTable
            ' The bound table itself is added, not a copy, so it must be released from the DataSet
            ' afterwards.
            objDataTable = mobjLangMaint.mFillDataTable
            objDataSet = New DataSet
            objDataSet.Tables.Add(objDataTable)
            ' With the compare column hidden, the compare language ID is cleared so the second
            ' column name is looked up from an empty ID.
            If (grdLanguage.Columns(miCompMessage).Visible = False) Then
                msCompareMessage_LangId = ""
            End If

            Dim sFileName As String = String.Concat(mobjLangMaint.ProgramID, mobjLangMaint.LanguageID)

            With objExcel
                .LangNames(0) = .GetLanguageName(msMessage_LangId)
                .LangNames(1) = .GetLanguageName(msCompareMessage_LangId)
                .ExcelExportPath = String.Concat(Application.StartupPath, "\", sFileName, ".xls")
                If (.SendDataToExcel(objDataSet, 1, 1, cExcel.EnumExcelExportOptions.ShowOnly) = True) Then
                Else
                    If .ErrorMessage <> "" Then
                        MsgBox(.ErrorMessage, MsgBoxStyle.Critical)
                    End If
                End If
            End With

            mnuExportToExcel.Enabled = False

            ' A DataTable can belong to only one DataSet; removing it here lets the next export
            ' add the same table again instead of failing.
            objDataSet.Tables.RemoveAt(0)
        Catch e1 As Exception
            moException.HandleException(e1)
        Finally
            objDataSet = Nothing
            objExcel = Nothing
        End Try
    End Sub
End Class
