''' <summary>
''' Imports translated messages from an Excel sheet into a .Lang language file, either creating a
''' new file or merging into an existing one. The pickers, the mode buttons and the column box each
''' call SetAcceptStatus, which enables Accept only when every input it needs is filled. Accept
''' first reads the program id and language id from the language file's name through
''' ValidateLanguageFile, then imports the sheet and checks its language id against the name. After
''' that it opens the log, runs LangImport and closes the log, in that order. The id fields are
''' filled during validation and read by Accept and the public properties, and the log handle is
''' shared by the log methods.
''' </summary>
Public Class frmImport
    Private moException As New cException
    Private moDataSet As DataSet
    ''' <summary>
    ''' Filled only by ValidateLanguageFile from the file title, so it is blank until Accept has
    ''' validated a file.
    ''' </summary>
    Private msProgramId As String
    Private msLanguageId As String
    Private msLanuageFilePath As String
    ''' <summary>
    ''' Handle from FreeFile, set by OpenLogFile and used by WriteToLog and CloseLogFile; it is
    ''' valid only between those calls.
    ''' </summary>
    Private miLogFileHandle As Integer
    Private moGlobalGen As New cGlobalGen

    Public ReadOnly Property ProgramId() As String
        Get
            Return msProgramId
        End Get
    End Property
    Public ReadOnly Property LanguageId() As String
        Get
            Return msLanguageId
        End Get
    End Property
    ''' <summary>
    ''' Picks the path to match the selected mode: the typed target path for a new file, the chosen
    ''' existing file for a merge, or an empty string if neither mode is selected.
    ''' </summary>
    Public ReadOnly Property LanguageFilePath() As String
        Get

            If rdbNew.Checked = True Then
                Return txtTargetLangPath.Text

            ElseIf rdbMerge.Checked = True Then
                Return lblExisingLangFile.Text
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property DisplayLanguage() As Boolean
        Get
            Return chkDisplay.Checked
        End Get
    End Property
    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Dim loFile As New OpenFileDialog
        Dim lsExcelFile As String = ""

        Try
            With loFile
                .Filter = "Excel Files(*.xls)|*.xls"
                .FileName = ""
                ' The filter asks for .xls files but existence is not enforced here; the label is
                ' only updated when the chosen file really exists, so the Accept check still sees
                ' an empty label for a missing file.
                .CheckFileExists = False
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    lsExcelFile = .FileName
                    If IO.File.Exists(lsExcelFile) = True Then
                        lblExcelFileDisplay.Text = lsExcelFile
                    End If
                End If
            End With
            loFile = Nothing
            ' Runs even when the dialog is cancelled, so the Accept state always reflects the
            ' current label.
            SetAcceptStatus()
        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub
    Private Sub btnSelectExistingLangFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectExistingLangFile.Click
        Dim loFile As New OpenFileDialog
        Dim lsLangFile As String = ""

        Try
            With loFile
                .Filter = "Language Files(*.Lang)|*.Lang"
                .FileName = ""
                .CheckFileExists = True
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    lsLangFile = .FileName
                    If IO.File.Exists(lsLangFile) = True Then
                        ' SetAcceptStatus is not called here; the label's TextChanged handler runs
                        ' it instead.
                        lblExisingLangFile.Text = lsLangFile
                    End If
                End If
            End With
            loFile = Nothing
        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub
    Private Sub btnSelectTargetLangFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectTargetLangFile.Click
        Dim loFile As New SaveFileDialog
        Dim lsLangFile As String = ""

        Try
            With loFile
                .Filter = "Language Files(*.Lang)|*.Lang"
                .FileName = ""
                .CheckFileExists = False
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    lsLangFile = .FileName
                    ' A save dialog is used because the target may not exist yet; whether an
                    ' existing file can be written is checked later in ValidateLanguageFile.
                    txtTargetLangPath.Text = lsLangFile
                End If
            End With
            loFile = Nothing
        Catch oEx As Exception
            moException.HandleException(oEx)
        End Try
    End Sub
    ''' <summary>
    ''' The two radio buttons are exclusive, so handling only rdbNew covers both changes: new mode
    ''' enables the target path controls, and any other state enables the existing-file picker.
    ''' </summary>
    Private Sub rdbNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbNew.CheckedChanged
        If rdbNew.Checked = False Then
            btnSelectExistingLangFile.Enabled = True
            btnSelectTargetLangFile.Enabled = False
            txtTargetLangPath.Enabled = False
        Else
            btnSelectExistingLangFile.Enabled = False
            btnSelectTargetLangFile.Enabled = True
            txtTargetLangPath.Enabled = True
        End If
        SetAcceptStatus()
    End Sub

    ''' <summary>
    ''' Gate for the Accept menu item: it starts True and any missing input turns it off. For
    ''' example, merge mode with a sheet and column but no existing file gives False.
    ''' </summary>
    Private Sub SetAcceptStatus()
        Dim lblnAccept As Boolean = True
        If lblExcelFileDisplay.Text = "" Then
            lblnAccept = False
        End If
        If rdbMerge.Checked = True And lblExisingLangFile.Text = "" Then
            lblnAccept = False
        End If
        If rdbNew.Checked = True And txtTargetLangPath.Text = "" Then
            lblnAccept = False
        End If
        If txtExcelCol.Text = "" Then
            lblnAccept = False
        End If

        mnuAccept.Enabled = lblnAccept

    End Sub

    ''' <summary>
    ''' Keeps only letters A to Z in either case and backspace (code 8), because the column is given
    ''' as a letter name; any other key is replaced with Chr(0).
    ''' </summary>
    Private Sub ValidateExcelCol(ByRef sKeyChar As Char)

        If Asc(sKeyChar) <> 8 Then
            If InStr("abcdefghijklmnopqrstuvwxyz", LCase(sKeyChar)) = 0 Then
                sKeyChar = Chr(0)
            End If
        End If

    End Sub
    Private Sub txtExcelCol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtExcelCol.KeyPress
        ' KeyChar is a property passed ByRef, so VB copies the changed value back into the event
        ' args after the call.
        ValidateExcelCol(e.KeyChar)
    End Sub

    Private Sub txtExcelCol_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExcelCol.TextChanged
        SetAcceptStatus()
    End Sub

    Private Sub txtTargetLangPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTargetLangPath.TextChanged
        SetAcceptStatus()
    End Sub

    Private Sub lblExisingLangFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblExisingLangFile.TextChanged
        SetAcceptStatus()
    End Sub
    ''' <summary>
    ''' Returns False and shows a message on the first failed check, so later checks run only while
    ''' the result is still True. On success it splits the file title into program id and language
    ''' id for Accept.
    ''' </summary>
    Private Function ValidateLanguageFile() As Boolean
        Dim lsFilePath As String
        Dim lsFileName As String
        Dim lblnRet As Boolean
        Dim lsPath As String = ""
        Dim lsFile As String = ""

        Try
            lblnRet = True
            If rdbNew.Checked = True Then
                lsFilePath = txtTargetLangPath.Text
            Else
                lsFilePath = lblExisingLangFile.Text
            End If
            ' A file that does not exist is allowed here, because new mode may point at a file
            ' that is yet to be created.
            If IO.File.Exists(lsFilePath) = True Then
                If (IO.File.GetAttributes(lsFilePath) And IO.FileAttributes.ReadOnly) <> 0 Then
                    lblnRet = False
                    MessageBox.Show("Please check attributes of " & lsFilePath)
                End If
            End If
            If lblnRet = True Then
                ' Only merge mode requires the file to exist already.
                If rdbMerge.Checked = True And IO.File.Exists(lsFilePath) = False Then
                    MessageBox.Show("Invalid language file path '" & lsFilePath & "'")
                    lblnRet = False
                End If
            End If
            If lblnRet = True Then
                'Check if path is valid
                If CheckFile(lsFilePath, lsPath, lsFile) = True Then
                    'get program id
                    If lsFile.Length > 8 Then
                        ' The last eight characters of the title are taken as a three-letter
                        ' language id plus ".Lang". For "MyProgENG.Lang" (14 chars) this gives
                        ' Substring(6,3) = "ENG" and program id Substring(0,6) = "MyProg". A title
                        ' of eight characters or fewer is rejected.
                        msLanguageId = lsFile.Substring(lsFile.Length - 8, 3)
                        msLanuageFilePath = lsPath
                        msProgramId = lsFile.Substring(0, lsFile.Length - 8)
                    Else
                        MessageBox.Show("Invalid language file title '" & lsFile & "'")
                        lblnRet = False
                    End If
                Else
                    MessageBox.Show("Invalid language file path '" & lsFilePath & "'")
                    lblnRet = False
                End If
            End If

        Catch oEx As Exception
            lblnRet = False
            moException.HandleException(oEx)
        Finally
            ValidateLanguageFile = lblnRet
        End Try
    End Function
    ''' <summary>
    ''' Splits a full path into folder and file name through the ByRef parameters. It returns True
    ''' only when the folder exists, and returns False on any exception, such as a malformed path.
    ''' </summary>
    Public Function CheckFile(ByVal sCheckPath As String, ByRef sPath As String, ByRef sFileName As String) As Boolean
        Dim lblnRet As Boolean

        Try
            lblnRet = True
            sPath = ""
            sFileName = ""
            sPath = IO.Path.GetDirectoryName(sCheckPath)
            sFileName = IO.Path.GetFileName(sCheckPath)
            If IO.Directory.Exists(sPath) = False Then
                lblnRet = False
            End If
        Catch ex As Exception
            lblnRet = False
        Finally
            CheckFile = lblnRet
        End Try
    End Function
    ''' <summary>
    ''' Checks the imported sheet before anything is written. The cell in row index 1, column 0 must
    ''' be a three-character language id that equals the one from the file name, ignoring case. Any
    ''' exception, such as a sheet with fewer than two rows, gives False without a message.
    ''' </summary>
    Private Function ValidateLanguageImport(ByVal oDataSet As DataSet) As Boolean
        Dim lblnRet As Boolean
        Dim lsLanguageId As String

        Try
            lblnRet = True
            lsLanguageId = Trim("" & oDataSet.Tables(0).Rows(1)(0))
            If lsLanguageId.Length <> 3 Then
                lblnRet = False
                MessageBox.Show("Excel file format is incorrect, Invalid language id found")
            End If
            If lblnRet = True Then
                If lsLanguageId.ToUpper <> msLanguageId.ToUpper Then
                    MessageBox.Show("Language id mismatch '" & lsLanguageId & "','" & msLanguageId & "'")
                    lblnRet = False
                End If
            End If
            If lblnRet = True Then
                'Remove unwanted rows
                oDataSet.Tables(0).Rows.RemoveAt(0)
                oDataSet.Tables(0).Rows.RemoveAt(0)
                oDataSet.Tables(0).Rows.RemoveAt(0)
            End If
        Catch oEx As Exception
            lblnRet = False
        Finally
            ValidateLanguageImport = lblnRet
        End Try
    End Function

    Private Sub WriteToLog(ByVal sMsg As String)
        Try
            ' Writes to the handle opened by OpenLogFile; calling it before OpenLogFile or after
            ' CloseLogFile fails and shows the error text.
            PrintLine(miLogFileHandle, sMsg)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The log sits beside the executable and is opened in Append mode, so each import adds a block
    ''' unless the overwrite box is checked, in which case the old file is deleted first. A
    ''' read-only log stops the import.
    ''' </summary>
    Private Function OpenLogFile() As Boolean
        Dim lblnRet As Boolean
        Dim lsFile As String

        Try
            lblnRet = True
            lsFile = Application.StartupPath & "\LanguageImport.Log"
            If IO.File.Exists(lsFile) = True Then
                If (IO.File.GetAttributes(lsFile) And IO.FileAttributes.ReadOnly) <> 0 Then
                    lblnRet = False
                    MessageBox.Show("Please check attributes of " & lsFile)
                Else
                    If chkOverwriteLog.Checked Then
                        IO.File.Delete(lsFile)
                    End If
                End If
            End If
            If lblnRet = True Then
                ' FreeFile returns a handle number not currently in use, which is needed before
                ' FileOpen.
                miLogFileHandle = FreeFile()
                FileOpen(miLogFileHandle, lsFile, OpenMode.Append)
            End If
        Catch oEx As Exception
            lblnRet = False
            moException.HandleException(oEx)
        Finally
            OpenLogFile = lblnRet
        End Try

    End Function
    Private Sub CloseLogFile()
        FileClose(miLogFileHandle)
    End Sub
    ''' <summary>
    ''' Opens the import log in Notepad from the Windows folder, showing a message if the log or
    ''' Notepad is missing.
    ''' </summary>
    Private Function ShowLogFile() As Boolean
        Dim lsFilePath As String
        Dim lblnRet As Boolean
        Dim lsMessage As String
        Dim lsApplicationPath As String = ""
        Dim lsApplicationFileName As String = ""

        lsMessage = ""
        lsFilePath = Application.StartupPath & "\LanguageImport.Log"
        Try
            If IO.File.Exists(lsFilePath) = True Then
                'get windows directory
                lsApplicationPath = GetWindowsDirectory()
                lsApplicationFileName = moGlobalGen.GetFilename(lsApplicationPath, "Notepad.exe")
                If IO.File.Exists(lsApplicationFileName) = True Then
                    'call application
                    ExecuteEXE(lsApplicationFileName, lsFilePath)
                Else
                    lsMessage = lsApplicationFileName & " file not found. Cannot display file: " & lsFilePath
                    MessageBox.Show(lsMessage)
                End If
            Else
                'Show error message
                lsMessage = "Log file : " & lsFilePath & " not found."
                MessageBox.Show(lsMessage)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

        Return lblnRet
    End Function

    Private Function GetWindowsDirectory() As String
        Dim lsPath As String = ""

        Try
            ' Takes the parent of the system directory; for example "C:\Windows\System32" gives
            ' "C:\Windows".
            lsPath = System.IO.Path.GetDirectoryName(Environment.SystemDirectory)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetWindowsDirectory = lsPath
        End Try
    End Function
    Private Sub ExecuteEXE(ByVal sApplicationFileName As String, ByVal sParameter As String)
        Try
            If IO.File.Exists(sApplicationFileName) Then
                System.Diagnostics.Process.Start(sApplicationFileName, sParameter)
            Else
                MessageBox.Show(sApplicationFileName & " Not found")
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the imported rows into objLang. In each row, column 0 is the message id, converted
    ''' with CShort, and column 1 is the message text. Element 0 of Messages is never filled or
    ''' searched; messages start at index 1.
    ''' </summary>
    Private Sub LangImport(ByVal objLang As ZenroMex.ClsLangMaint, ByVal oDataSet As DataSet)
        Dim lblnMatch As Boolean
        Dim liNewRecCount As Integer
        Dim liOverwriteCount As Integer
        Dim liMsgCount As Integer
        Dim liTotalMsgCount As Integer
        Dim liCount2 As Integer
        Dim liCount As Integer
        Dim lsMsg As String

        Try
            lsMsg = "**************************************************"
            WriteToLog(lsMsg)
            lsMsg = "Import Started :" & Now
            WriteToLog(lsMsg)

            If rdbNew.Checked = True Then
                'Create new lang file
                Dim ObjLangMsg(oDataSet.Tables(0).Rows.Count) As ClsLangMaint.MessageRcd
                objLang.Messages = ObjLangMsg

                For liMsgCount = 0 To oDataSet.Tables(0).Rows.Count - 1
                    objLang.Messages(liMsgCount + 1).MessageID = CShort(oDataSet.Tables(0).Rows(liMsgCount)(0))
                    objLang.Messages(liMsgCount + 1).Message = CType("" & oDataSet.Tables(0).Rows(liMsgCount)(1), Char())
                    objLang.Messages(liMsgCount + 1).MessageDate = Now
                Next
                objLang.LanguageFile = txtTargetLangPath.Text
                ' A new file always starts at version 1 and every message date is the time of the
                ' import.
                objLang.VersionNo = 1
                If objLang.SaveLanguageFile = True Then
                    lsMsg = "Total Records Found=" & CType(oDataSet.Tables(0).Rows.Count, String)
                    WriteToLog(lsMsg)
                    lsMsg = "Total Records Imported=" & CType(oDataSet.Tables(0).Rows.Count, String)
                    WriteToLog(lsMsg)
                    lsMsg = "Language File Created At " & txtTargetLangPath.Text
                    WriteToLog(lsMsg)
                Else
                    lsMsg = "Error occurred while saving language file"
                    WriteToLog(lsMsg)
                    MessageBox.Show(lsMsg)
                End If
            Else
                'Try to load lang file
                If objLang.LoadLanguageFileNewFormat Then
                    'Merge
                    '   -If key does not exist then add
                    '   -If key exist then overwrite but log it
                    liOverwriteCount = 0
                    liTotalMsgCount = 0
                    For liMsgCount = 0 To oDataSet.Tables(0).Rows.Count - 1
                        lblnMatch = False
                        ' Linear search from index 1 for an existing id; the first match is
                        ' overwritten and the search stops. Its MessageDate is left unchanged.
                        For liCount = 1 To objLang.Messages.Length - 1
                            If CShort("" & oDataSet.Tables(0).Rows(liMsgCount)(0)) = objLang.Messages(liCount).MessageID Then
                                'overwrite
                                objLang.Messages(liCount).Message = CType("" & oDataSet.Tables(0).Rows(liMsgCount)(1), Char())
                                lsMsg = "Message overwritten for id=" & objLang.Messages(liCount).MessageID
                                WriteToLog(lsMsg)
                                lblnMatch = True
                                liOverwriteCount = liOverwriteCount + 1

                                Exit For
                            End If
                        Next
                        If lblnMatch = False Then
                            'Id does not exsit so add
                            liTotalMsgCount = liTotalMsgCount + 1
                            liCount2 = objLang.Messages.Length
                            ' Grows the array by one element: with 6 elements (0 to 5), ReDim
                            ' Preserve to upper bound 6 gives 7, and the new message goes in index
                            ' 6.
                            ReDim Preserve objLang.Messages(liCount2)
                            objLang.Messages(objLang.Messages.Length - 1).MessageID = CShort(oDataSet.Tables(0).Rows(liMsgCount)(0))
                            objLang.Messages(objLang.Messages.Length - 1).Message = CType("" & oDataSet.Tables(0).Rows(liMsgCount)(1), Char())
                            objLang.Messages(objLang.Messages.Length - 1).MessageDate = Now
                        End If
                    Next
                Else
                    lsMsg = "Error occurred while loading language file"
                    WriteToLog(lsMsg)
                    MessageBox.Show(lsMsg)
                    mnuLog.Enabled = True
                    ' Leaves before the completion lines are written; mnuLog is enabled first so
                    ' the failure can still be read in the log.
                    Exit Sub
                End If
                ' Saved once after all rows are merged, so a failure part way through the loop
                ' leaves the file on disk as it was.
                If objLang.SaveLanguageFile = True Then
                    lsMsg = "Total Records Found=" & CType(oDataSet.Tables(0).Rows.Count, String)
                    WriteToLog(lsMsg)
                    lsMsg = "Total Records Added=" & CType(liTotalMsgCount, String)
                    WriteToLog(lsMsg)
                    lsMsg = "Total Records Overwritten=" & CType(liOverwriteCount, String)
                    WriteToLog(lsMsg)
                    lsMsg = "Language File Updated At " & lblExisingLangFile.Text
                    WriteToLog(lsMsg)
                Else
                    lsMsg = "Error occurred while saving language file"
                    WriteToLog(lsMsg)
                    MessageBox.Show(lsMsg)
                End If
            End If

            lsMsg = "Import completed :" & Now
            WriteToLog(lsMsg)
            lsMsg = "**************************************************"
            WriteToLog(lsMsg)
            mnuLog.Enabled = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub frmImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing only hides the form. The instance and its fields survive, so the public
        ' properties can still be read after the dialog closes and the form can be shown again.
        ' A modal dialog's close is not cancelled: it hides the dialog too, and under Mono only
        ' a close enables the editor again.
        Me.Hide()
        e.Cancel = Not Me.Modal
    End Sub

    Private Sub frmImport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim loToolTip As New ToolTip

        Try
            With loToolTip
                .SetToolTip(btnSelectExistingLangFile, "Select File")
                .SetToolTip(btnSelectTargetLangFile, "Select File")
                .SetToolTip(btnSelectFile, "Select File")
            End With
            mnuLog.ToolTipText = "View Log File"
            mnuAccept.ToolTipText = "Accept"
            mnuClose.ToolTipText = "Close"
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    Private Sub mnuLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLog.Click
        ShowLogFile()
    End Sub

    ''' <summary>
    ''' Runs the whole import. It converts the column letter to a number, validates the language
    ''' file to get the ids, imports the sheet, validates its content, and only then opens the log,
    ''' merges or creates the file, and closes the log. mnuLog stays disabled unless LangImport
    ''' enables it.
    ''' </summary>
    Private Sub mnuAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccept.Click

        Dim loListFile As New ClsLangMaint
        Dim loDataSet As DataSet
        Dim lsFilePath As String
        Dim liExcelColNo As Integer

        Try
            Cursor.Current = Cursors.WaitCursor
            mnuLog.Enabled = False
            ' GetExcelColNo turns the typed letters into a column number; any result of 0 or less
            ' is reported as an invalid column.
            liExcelColNo = CType(ClsLangMaint.ExcelExport.GetExcelColNo(txtExcelCol.Text), Integer)
            If liExcelColNo > 0 Then
                lsFilePath = lblExcelFileDisplay.Text
                'Validate param
                If ValidateLanguageFile() = True Then
                    With ClsLangMaint.ExcelExport
                        ' The ids come from the fields that ValidateLanguageFile just filled, so
                        ' it must succeed before these lines run.
                        loListFile.LanguageFileID = UCase(msLanguageId)
                        loListFile.ProgramID = msProgramId
                        loListFile.LanguageFilePath = msLanuageFilePath
                        loListFile.LanguageID = UCase(msLanguageId)
                        ' The chosen column and the one after it are passed, matching the id
                        ' column and text column that LangImport reads as 0 and 1. loDataSet is
                        ' filled by this call.
                        If .FastImport(lsFilePath, loDataSet, 1, 1, , liExcelColNo, liExcelColNo + 1) = True Then
                            'Validate excel file for wrong import
                            If ValidateLanguageImport(loDataSet) = True Then
                                If OpenLogFile() Then
                                    LangImport(loListFile, loDataSet)
                                    ' Runs after LangImport even when LangImport exits early,
                                    ' because LangImport catches its own errors and returns
                                    ' normally.
                                    CloseLogFile()
                                    MessageBox.Show("Import completed.")
                                End If
                            End If
                        Else
                            MessageBox.Show(CType(.ErrorMessage, String))
                        End If
                    End With
                End If
            Else
                MessageBox.Show("Invalid excel column no '" & txtExcelCol.Text & "'")
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            moException.HandleException(ex)
            ' On error the form's cursor is reset, while the normal path resets Cursor.Current
            ' instead.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        ' Close raises FormClosing, which hides the form.
        Me.Close()
    End Sub
End Class
