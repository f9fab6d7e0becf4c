' Provides the application's startup and housekeeping routines. They sort the SourceID column of a
' grid, read and write appSettings keys, restore the main window's bounds, and make sure the
' config file and the nutrient max-values file are present. They also load that nutrient file into
' a shared DataTable, check the database settings and the report-data version, and convert stored
' DHA and EPA values once, inside a transaction. The nutrient data must be loaded in this order:
' CheckNutrientMaxValueDatFile calls GetNutrientMaxValues, which builds
' gDataTable_NutrientMaxLimits, and then ReadDatFile fills it. Only after a successful read is the
' table handed to cNutrientsMaxLimits. Option Strict Off is relied on throughout, for example
' where ExtractNumInString returns a String that callers store as a Single.
Option Strict Off

Imports PriroZo.mCommonGlobals
Imports PriroZo.cEnglishMetric
Imports PriroZo.cnsPrecision
Imports System.IO
Imports LanriVex

Partial Public Module mGlobal

#Region "Variables"

#End Region

#Region "Functions"
    ''' <summary>
    ''' SortCompare handler for a DataGridView. It sets e.SortResult and e.Handled only for the
    ''' SourceID column, and any exception is swallowed so the grid keeps its own ordering.
    ''' </summary>
    Friend Sub CustomSortCompare(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs)

        Dim bNumStringPrefixed As Boolean = False
        Dim bTextStringPrefixed As Boolean = False

        Dim sText1 As String = ""
        Dim sText2 As String = ""

        Dim fNum1 As Single = 0
        Dim fNum2 As Single = 0

        Try
            ' For other columns e.Handled stays False, so the grid uses its default comparison.
            If e.Column.Name = "SourceID" Then
                If Not e.CellValue1 Is Nothing Then fNum1 = moGlobalGen.CSng1(e.CellValue1)
                If Not e.CellValue2 Is Nothing Then fNum2 = moGlobalGen.CSng1(e.CellValue2)
                ' Both cells are compared as plain numbers only when neither conversion gives
                ' zero. Otherwise the digits are pulled out of each string and compared instead.
                If fNum1 <> 0 And fNum2 <> 0 Then
                    e.SortResult = fNum1.CompareTo(fNum2)
                    e.Handled = True
                Else
                    ' Each call fills its own ByRef flag, which starts False. The flag becomes
                    ' True only when the cell text ends in a non-digit or has no digits at all.
                    fNum1 = ExtractNumInString(e.CellValue1, bNumStringPrefixed)
                    fNum2 = ExtractNumInString(e.CellValue2, bTextStringPrefixed)
                    ' When one cell is flagged and the other is not, e.Handled stays False and the
                    ' grid's default comparison decides the order.
                    If bNumStringPrefixed = bTextStringPrefixed Then
                        'the string that has '-' as prefix for the number is the smallest string
                        If fNum1 = fNum2 And fNum1 <> 0 And fNum2 <> 0 Or bNumStringPrefixed Then
                            ' And binds tighter than Or here. Plain text comparison is used either
                            ' when both extracted numbers are equal and nonzero, or when both
                            ' cells are flagged. For example, "12A" and "12B" both extract 12 and
                            ' are both flagged, so they are ordered as text.
                            sText1 = e.CellValue1
                            sText2 = e.CellValue2

                            e.SortResult = sText1.CompareTo(sText2)
                        Else
                            ' Numeric ordering of the extracted digits keeps, for example, "A9"
                            ' (9) ahead of "A10" (10), whereas a text comparison would put "A10"
                            ' first.
                            e.SortResult = fNum1.CompareTo(fNum2)
                        End If

                        e.Handled = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Collects every character that IsNumeric accepts on its own, such as a digit, and joins them
    ''' in their original order. It returns the result converted by CSng1 and reports through
    ''' bPrefix whether a non-numeric character came after the last digit.
    ''' </summary>
    Private Function ExtractNumInString(ByVal sText As String, ByRef bPrefix As Boolean) As String

        Dim sChar As String
        Dim iTextLen As Integer = 0
        Dim iPosChar As Integer
        Dim sExtractNumToReturn As String = ""
        Dim iCount As Integer

        Try
            If Not sText Is Nothing Then
                iTextLen = sText.Length
            End If

            ' Mid is 1-based, so the scan runs from the last character back to the first. Nothing
            ' or an empty string gives a length of zero, so the loop is skipped and zero is
            ' returned.
            For iPosChar = iTextLen To 1 Step -1
                sChar = Mid(sText, iPosChar, 1)

                If IsNumeric(sChar) Then
                    iCount += 1
                    ' Prepending while scanning backwards restores the left-to-right order.
                    ' Non-numeric characters are skipped without ending the scan, so "A1B2" yields
                    ' "12".
                    sExtractNumToReturn = Mid(sText, iPosChar, 1) + sExtractNumToReturn

                    If IsNumeric(sExtractNumToReturn) Then
                        'only consider '-' prefix for now and ignore '+' prefix
                        If moGlobalGen.CSng1(sExtractNumToReturn) < 0 Then Exit For
                    End If

                    If iCount = 0 Then bPrefix = False
                Else
                    ' iCount is still zero only before the first digit is met from the end. So
                    ' "12A" sets bPrefix True, while "A12" leaves it as the caller set it.
                    If iCount = 0 Then bPrefix = True
                End If
                If iCount = 1 And sExtractNumToReturn <> Nothing Then sExtractNumToReturn = moGlobalGen.CSng1(Mid(sExtractNumToReturn, 1, 1))
            Next iPosChar
        Catch ex As Exception

        Finally
            ' The value is assigned in Finally, so a result is returned even after an exception.
            ' The Single from CSng1 becomes the String return value, and the caller turns it back
            ' into a Single.
            ExtractNumInString = moGlobalGen.CSng1(sExtractNumToReturn)
        End Try

    End Function

    ''' <summary>
    ''' Writes one key/value pair to the application's own exe.config appSettings and saves the
    ''' file. It returns True only when the save completes; exceptions go to moException and give
    ''' False.
    ''' </summary>
    Friend Function SaveKeyToConfig(ByVal sKeyName As String, ByVal sKeyValue As String) As Boolean

        Dim bSaked As Boolean = False
        Dim oConfig As System.Configuration.Configuration
        Dim sStrPath As String = ""

        Try

            oConfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

            sStrPath = oConfig.FilePath
            If oConfig.AppSettings.Settings.Count = 0 Then

            Else
                ' Removing the key before Add leaves it holding only the new value. Removing a key
                ' that is not present does nothing.
                oConfig.AppSettings.Settings.Remove(sKeyName)
            End If

            oConfig.AppSettings.Settings.Add(sKeyName, sKeyValue)
            oConfig.Save()
            bSaked = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SaveKeyToConfig = bSaked
            oConfig = Nothing
        End Try


    End Function
    ''' <summary>
    ''' Runs the property setup for the selected data source, Access or SQL Server, and then tests
    ''' the connection. sErrorMsg carries the message from whichever step failed.
    ''' </summary>
    Friend Function SetDatabaseProperties(ByRef sErrorMsg As String) As Boolean
        '--------------------------------------------------------------------------------------------
        'Routine Name       : SetDatabaseProperties   
        'Function           : 
        '
        ' Args                  Type        I/O         Description
        '=========             ======      ======      ============ 
        ' <sErrorMsg>          String            O    Error message
        '
        'Notes              : This function will be called for the first time by the current database type.
        '                   : Either Access or SQL Server
        '
        'Returns            : True if sucess, False if fail 
        '--------------------------------------------------------------------------------------------
        Dim bValidated As Boolean = False

        Try
            Select Case guUserSelectedDatabase
                Case PriroZo.mCommonGlobals.DataSourceType.Access
                    bValidated = SetAccessDatabaseProperties(sErrorMsg)
                Case PriroZo.mCommonGlobals.DataSourceType.SQLServer
                    bValidated = SetSQLServerDatabaseProperties(sErrorMsg)
                Case Else
                    bValidated = False
                    sErrorMsg = "Database is not set"
            End Select

            ' The connection is validated only after the provider-specific setup succeeds. Any
            ' exception is swallowed, and the value of bValidated at that moment is returned.
            If bValidated Then
                bValidated = ValidateConnection(sErrorMsg)
            Else
            End If

        Catch ex As Exception
        Finally
            SetDatabaseProperties = bValidated
        End Try

    End Function

    ''' <summary>
    ''' Checks the client report-data file against the expected version "1.0". If they differ, it
    ''' offers the user an update from the master file. It returns True when the version already
    ''' matches or the update succeeds.
    ''' </summary>
    Private Function CheckSSIReportData(ByRef sErrorMsg As String) As Boolean
        '--------------------------------------------------------------------------------------------
        'Routine Name       : CheckSSIReportData
        'Function           : This function checks the SSIReportsData file version number and 
        '                   : gives the option to update the Wizard Data File or not
        'Args                  Type        I/O         Description
        '=========             ======      ======      ============ 
        ' <sErrorMsg>          String          O     Error encountered with the file updation


        'Notes              : This function should be called only once at the start of the program
        '
        'Returns            : True if sucess, False if fail 
        '--------------------------------------------------------------------------------------------

        Dim oSSIReportsDBCheck As ElsaNix.cDBCheck
        Dim sClientDBFilePath As String = ""
        Dim sMasterDBVersion As String = ""
        Dim sCurClientDBMasterVersion As String = ""
        Dim sTmpMasterDBVersion As String = ""
        Dim sTmpClientDBMasterVersion As String = ""
        Dim sCurClientDBVersion As String = ""
        Dim bFileValidated As Boolean = False
        Dim bValidated As Boolean = False

        Try

            ' The version this code expects. It is passed to ValidReportDataVersion, used as the
            ' target in the master comparison, and written as ReportDataVersion before
            ' UpdateReportData.
            sCurClientDBVersion = "1.0"

            oSSIReportsDBCheck = New ElsaNix.cDBCheck
            sClientDBFilePath = Application.StartupPath & msSSIReport_ClientMDB
            oSSIReportsDBCheck.ClientDatabasePath = sClientDBFilePath
            oSSIReportsDBCheck.MasterDatabasePath = Application.StartupPath & msSSIReport_MasterMDB

            ' A missing or rejected client file ends the check with False, and sErrorMsg holds the
            ' text set by ValidateFile.
            If ValidateFile(sErrorMsg, sClientDBFilePath) Then
                bFileValidated = True
            Else
                bFileValidated = False
            End If

            If bFileValidated Then
                If Not oSSIReportsDBCheck.ValidReportDataVersion(sCurClientDBVersion) Then
                    ' If the user answers No, the function returns False and leaves sErrorMsg
                    ' unset.
                    If MsgBox(GetLangString(387) & " " & sCurClientDBVersion & vbCrLf & GetLangString(388), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                        If oSSIReportsDBCheck.GetMasterRptDataVersion(sMasterDBVersion, sCurClientDBMasterVersion) Then
                            sTmpMasterDBVersion = sCurClientDBVersion
                            sTmpClientDBMasterVersion = oSSIReportsDBCheck.CurrentDBVersion

                            ' All four version strings go through ChangeForCompare before they are
                            ' compared. Both versions read from the files and both expected values
                            ' are treated the same way.
                            oSSIReportsDBCheck.ChangeForCompare(sTmpMasterDBVersion)
                            oSSIReportsDBCheck.ChangeForCompare(sTmpClientDBMasterVersion)
                            oSSIReportsDBCheck.ChangeForCompare(sMasterDBVersion)
                            oSSIReportsDBCheck.ChangeForCompare(sCurClientDBMasterVersion)

                            ' The update runs only when the master file's version equals 1.0
                            ' numerically and CurrentDBVersion matches the client's recorded
                            ' master version. Otherwise the message names the master file path.
                            If moGlobalGen.CSng1(sMasterDBVersion) = moGlobalGen.CSng1(sTmpMasterDBVersion) And sTmpClientDBMasterVersion = sCurClientDBMasterVersion Then
                                oSSIReportsDBCheck.ReportDataVersion = sCurClientDBVersion
                                If Not oSSIReportsDBCheck.UpdateReportData() Then
                                    sErrorMsg = oSSIReportsDBCheck.ErrorMessage
                                    bValidated = False
                                Else
                                    MsgBox(GetLangString(389))
                                    bValidated = True
                                End If
                            Else
                                sErrorMsg = GetLangString(390) & vbCrLf & GetLangString(391) & vbCrLf & Application.StartupPath & msSSIReport_MasterMDB
                                bValidated = False
                            End If
                        End If
                    End If
                Else
                    bValidated = True
                End If
            End If
        Catch ex As Exception
            bValidated = False
        Finally
            oSSIReportsDBCheck = Nothing
            CheckSSIReportData = bValidated
        End Try


    End Function
    ''' <summary>
    ''' Returns True only when the file exists and CheckFileAttributes accepts it. A missing file
    ''' puts GetLangString(500) and the path into sErrMsg.
    ''' </summary>
    Private Function ValidateFile(ByRef sErrMsg As String, ByVal sFilePath As String) As Boolean
        '--------------------------------------------------------------------------------------------
        'Routine Name       : ValidateFile
        'Function           : This funnction will validate the File 
        '
        ' Args                  Type        I/O         Description
        '=========             ======      ======      ============ 
        ' <sErrMsg>            String        O         Error description
        ' <sFilePath>          String        I         File name with Path
        '
        'Returns            : True if sucess, False if fail 
        '--------------------------------------------------------------------------------------------

        Dim bFileExists As Boolean = False
        Dim bValidated As Boolean = False

        Try
            bFileExists = System.IO.File.Exists(sFilePath)

            If Not bFileExists Then
                sErrMsg = GetLangString(500) & " : " & sFilePath
            Else
                If CheckFileAttributes(sFilePath, sErrMsg) Then
                    bValidated = True
                End If
            End If
        Catch ex As Exception
            ' An exception is shown directly to the user and the function returns False, leaving
            ' sErrMsg unchanged.
            MessageBox.Show(ex.Message, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ValidateFile = bValidated
        End Try
    End Function

    ''' <summary>
    ''' Restores the main form's window state, size and position from config keys. Any key that
    ''' comes back blank keeps the form's current value.
    ''' </summary>
    Friend Sub RestoreFormLastStatus()
        Dim iHeight As Integer
        Dim iWidth As Integer
        Dim iTop As Integer
        Dim iLeft As Integer
        Dim sValue As String = ""
        Dim fw As FormWindowState

        With frmMasterFeedbank
            ' The minimum size keeps restored bounds from going below miMinWidth by miMinHeight.
            ' Manual start position makes Windows Forms honour the Top and Left values set below.
            .MinimumSize = New System.Drawing.Size(miMinWidth, miMinHeight)
            .StartPosition = FormStartPosition.Manual
            .FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable

            ' sValue is cleared before each lookup, so a lookup that leaves it untouched reads as
            ' blank rather than as the previous key's value.
            sValue = ""
            GetKeyValueFromConfig("MainWindowState", sValue)

            If sValue <> "" Then
                ' The state is stored as the integer value of FormWindowState. CInt throws on
                ' non-numeric text, and with no Try here the exception reaches the caller.
                fw = CInt(sValue)
            Else
                fw = .WindowState
            End If

            sValue = ""
            GetKeyValueFromConfig("MainHeight", sValue)
            If sValue <> "" Then
                iHeight = moGlobalGen.CInt1(sValue)
            Else
                iHeight = .Height
            End If

            sValue = ""
            GetKeyValueFromConfig("MainWidth", sValue)
            If sValue <> "" Then
                iWidth = moGlobalGen.CInt1(sValue)
            Else
                iWidth = .Width
            End If

            sValue = ""
            GetKeyValueFromConfig("MainTop", sValue)
            If sValue <> "" Then
                iTop = moGlobalGen.CInt1(sValue)
            Else
                iTop = .Top
            End If

            sValue = ""
            GetKeyValueFromConfig("MainLeft", sValue)

            If sValue <> "" Then
                iLeft = moGlobalGen.CInt1(sValue)
            Else
                iLeft = .Left
            End If

            sValue = ""

            ' The bounds are applied before the window state, so a maximized or minimized state is
            ' set on top of the restored normal bounds.
            .Height = iHeight
            .Width = iWidth
            .Top = iTop
            .Left = iLeft
            .WindowState = fw

        End With


    End Sub
    ''' <summary>
    ''' When the program's config file is missing, it is recreated from the backup copy in the
    ''' startup folder. If the backup is missing too, the user is told which file was not found.
    ''' </summary>
    Public Sub CheckAppConfigFile()
        Dim sConfigPrevFile As String = ""
        Dim sConfigCopyFile As String = ""

        Try

            sConfigPrevFile = Application.StartupPath & "\OBVEVEX.1.exe.config"
            sConfigCopyFile = Application.StartupPath & "\OBVEVEX.1Cpy.exe.config"
            If Not File.Exists(sConfigPrevFile) Then
                If File.Exists(sConfigCopyFile) Then
                    ' File.Copy without overwrite is enough here because the target was just
                    ' checked to be absent.
                    System.IO.File.Copy(sConfigCopyFile, sConfigPrevFile)
                Else
                    MsgBox("Config File " & vbCrLf & sConfigCopyFile & vbCrLf & "Not Found", , gsMessageBox_Title)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Loads MaxNutVals.Dat from the startup folder and, on success, hands the filled table to
    ''' cNutrientsMaxLimits. A missing file only raises a critical message.
    ''' </summary>
    Public Sub CheckNutrientMaxValueDatFile()
        Dim bPresent As Boolean
        Dim sNutrntValsDatFile As String = ""

        bPresent = False
        Try
            sNutrntValsDatFile = Application.StartupPath & "\MaxNutVals.Dat"

            If IO.File.Exists(sNutrntValsDatFile) Then
                bPresent = GetNutrientMaxValues(sNutrntValsDatFile)

                If bPresent Then
                    ' The table is handed over only when the read succeeds, so a failed read
                    ' leaves cNutrientsMaxLimits with whatever table it had before.
                    cNutrientsMaxLimits.MaxLimitDataTable = gDataTable_NutrientMaxLimits
                End If
            Else
                MsgBox(sNutrntValsDatFile & vbCrLf & GetLangString(157), MsgBoxStyle.Critical, gsMessageBox_Title)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Creates a fresh two-column table in the shared global and fills it from the file. It returns
    ''' ReadDatFile's result.
    ''' </summary>
    Friend Function GetNutrientMaxValues(ByVal sDatFile As String) As Boolean

        Dim bNutMaxValsRead As Boolean = False
        Dim sErrorMsg As String = ""
        Dim bFileValidated As Boolean

        Try
            ' Each call replaces the global table and discards earlier rows. ReadDatFile adds rows
            ' to this global, so the table must be created first.
            gDataTable_NutrientMaxLimits = New System.Data.DataTable
            gDataTable_NutrientMaxLimits.Columns.Add("ComponentDBName", Type.GetType("System.String"))
            gDataTable_NutrientMaxLimits.Columns.Add("MaxLimit", Type.GetType("System.Single"))

            bFileValidated = CheckFileAttributes(sDatFile, sErrorMsg)

            ' A rejected file produces a message only, and reading still goes ahead.
            If Not bFileValidated And sErrorMsg <> "" Then
                MessageBox.Show(sErrorMsg, gsMessageBox_Title, MessageBoxButtons.OK)
            End If

            bNutMaxValsRead = ReadDatFile(sDatFile)



        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetNutrientMaxValues = bNutMaxValsRead
        End Try

    End Function

    ''' <summary>
    ''' Reads key=value lines into gDataTable_NutrientMaxLimits and warns if FileVersion is not 3.
    ''' It returns False only when an exception occurs.
    ''' </summary>
    Friend Function ReadDatFile(ByVal sDatFile As String) As Boolean
        Dim oStreamReader As IO.StreamReader = Nothing
        Dim sLineText As String = ""
        Dim fileVersion As Integer
        Dim nutrDataRow As DataRow
        Dim bResultVal As Boolean = False

        Try
            oStreamReader = New IO.StreamReader(sDatFile)
            ' MaxNutVals.Dat file has two parts:       
            ' 1. FileVersion
            ' 2. Componets Max values. Every line coonects component DB name and its max value. 
            'Ex: FileVersion=3
            '   FAT=25. It means that a maximum value of Fat is 25%
            While True
                ' ReadLine returns Nothing at end of file, which ends the loop. Lines without "="
                ' are skipped.
                sLineText = oStreamReader.ReadLine
                'Use characher '=' to find the value of Max nutrient value
                If sLineText Is Nothing Then
                    Exit While
                Else
                    Dim nfi As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
                    If sLineText.Contains("=") Then
                        nutrDataRow = gDataTable_NutrientMaxLimits.NewRow()
                        ' The key is the text before the first "=" and the value is the text
                        ' between the first and second "=". Any text after a second "=" is
                        ' dropped.
                        nutrDataRow("ComponentDBName") = sLineText.Split("=").GetValue(0)
                        ' The FileVersion line is also stored as an ordinary row, with its number
                        ' in MaxLimit.
                        If sLineText.Split("=").GetValue(0) = "FileVersion" Then
                            Select Case nfi.NumberDecimalSeparator
                                Case "."
                                    fileVersion = sLineText.Split("=").GetValue(1)
                                Case ","
                                    fileVersion = sLineText.Split("=").GetValue(1).ToString.Replace(".", ",")
                            End Select
                        End If
                        ' The MaxLimit column is Single, so the text is adapted to the current
                        ' culture before it is stored. Under a comma-decimal culture, "FAT=25.5"
                        ' becomes "25,5", which is stored as 25.5. With any other separator
                        ' neither case matches, and MaxLimit is left empty.
                        Select Case nfi.NumberDecimalSeparator
                            Case "."
                                nutrDataRow("MaxLimit") = sLineText.Split("=").GetValue(1)
                            Case ","
                                nutrDataRow("MaxLimit") = sLineText.Split("=").GetValue(1).ToString.Replace(".", ",")
                        End Select
                        gDataTable_NutrientMaxLimits.Rows.Add(nutrDataRow)
                    End If

                    nfi = Nothing
                End If
            End While

            ' A wrong or missing version, which leaves fileVersion at 0, only shows a warning; the
            ' function still returns True.
            If fileVersion <> 3 Then
                MsgBox(GetLangString(759), MsgBoxStyle.Critical, gsMessageBox_Title)
            End If
            bResultVal = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The reader is closed on every path. Rows added before an exception stay in the
            ' table.
            If Not oStreamReader Is Nothing Then oStreamReader.Close()
            ReadDatFile = bResultVal
        End Try

    End Function
    ''' <summary>
    ''' Returns the full path of the folder containing an existing file. It returns an empty string
    ''' for an empty path, a file that does not exist, or an exception.
    ''' </summary>
    Friend Function GetFolderFromFilePath(ByVal sFilePath As String) As String
        Dim sPathToReturn As String = ""

        Try
            If sFilePath <> "" Then
                If IO.File.Exists(sFilePath) Then
                    sPathToReturn = IO.Directory.GetParent(sFilePath).FullName
                End If
            End If

        Catch ex As Exception
            sPathToReturn = ""
            moException.HandleException(ex)
        Finally
            GetFolderFromFilePath = sPathToReturn
        End Try

    End Function

    ''' <summary>
    ''' Rescales DHA and EPA in Feeds_Data_3 using TFA_EE and EE from the matching Feeds_Data_1 row.
    ''' It then records DBDate and the two flags, all in one transaction.
    ''' </summary>
    Private Function UpdateDHAAndEPAValuesToPerTFA(ByRef sErrorMsg As String) As Boolean
        '--------------------------------------------------------------------------------------------
        'Routine Name       : UpdateDHAAndEPAValuesToPerTFA
        'Function           : The ovjective of this function is to update DHA and EPA values of Feeds_Data_3 table so
        '                     the values should come up to the right meaning. The DHA and EPA should be %TFA
        '
        ' Args      Type        I/O         Description
        '=========  ======      ======      ============ 
        ' <sErrorMsg>  String         O     Error message
        '
        'Notes       : It checks if the database has already been updated.
        '
        'Returns: True - If sucess, False - otherwise.
        '--------------------------------------------------------------------------------------------

        Dim oDatabase As PriroZo.cDatabase
        Dim sQuery As String = ""
        Dim bDHA_Updated As String = ""
        Dim bEPA_Updated As String = ""
        Dim bUpdated As Boolean = False
        Dim bConnOpen As Boolean = False

        Dim oDataTable As DataTable = Nothing
        Dim oDataRows() As DataRow
        Dim oNewDataRow As DataRow

        Dim dNow As DateTime
        Dim sNow As String = ""

        Try
            oDatabase = cInit.Database
            If oDatabase.OpenConnection() Then
                bConnOpen = True

                sQuery = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2DHA Updated", False)
                ' Concatenating with "" turns a missing row (Nothing) into an empty string before
                ' the TRUE test below.
                bDHA_Updated = "" & oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sQuery)

                sQuery = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2EPA Updated", False)
                bEPA_Updated = "" & oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sQuery)

                ' Runs the conversion only when neither DBInfo flag reads TRUE, ignoring case and
                ' surrounding spaces. If either one does, nothing is changed and True is returned.
                ' Running it again would divide the stored values a second time, so both updates
                ' and the flags are kept or dropped together.
                If Not UCase(bDHA_Updated.Trim()) = "TRUE" And Not UCase(bEPA_Updated.Trim()) = "TRUE" Then
                    ' The transaction starts before the first UPDATE, so both conversions and the
                    ' DBInfo changes are committed or rolled back together.
                    oDatabase.BeginTrans()
                    If cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                        ' This SQL statement only applies for Access.
                        '- Convert DHA to %TFA basis by first dividing by %TFA then multiplying by EE (all divided by 100)
                        '- Convert EPA to %TFA basis by first dividing by %TFA then multiplying by EE (all divided by 100)
                        sQuery = "UPDATE Feeds_Data_3 INNER JOIN Feeds_Data_1 " &
                            " ON (Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID) AND (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID) AND (Feeds_Data_3.Name = Feeds_Data_1.Name) " &
                            " SET Feeds_Data_3.DHA = ((Feeds_Data_3.DHA / ((Feeds_Data_1.TFA_EE / 100) * Feeds_Data_1.EE)) * 100)" &
                            " WHERE (Feeds_Data_1.TFA_EE <> 0 AND Feeds_Data_3.DHA <> 0 AND Feeds_Data_1.EE <> 0)"
                    ElseIf cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                        ' SQL Server needs UPDATE ... FROM where Access uses UPDATE ... INNER JOIN
                        ' ... SET. The rows are matched on the same Mill_ID, SourceID and Name,
                        ' and the same formula is applied.
                        sQuery = "UPDATE Feeds_Data_3 SET Feeds_Data_3.DHA = ((Feeds_Data_3.DHA / ((Feeds_Data_1.TFA_EE / 100) * Feeds_Data_1.EE)) * 100) " &
                            " from  Feeds_Data_1 where(Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID) And (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID) AND (Feeds_Data_3.Name = Feeds_Data_1.Name) and (Feeds_Data_1.TFA_EE != 0 AND Feeds_Data_3.DHA != 0 AND Feeds_Data_1.EE != 0) "
                    End If
                    ' Worked example: with DHA 0.5, TFA_EE 80 and EE 5, the divisor is (80/100)*5
                    ' = 4, so DHA becomes 0.5/4*100 = 12.5. Rows with a zero in any of the three
                    ' are left alone, which avoids division by zero.
                    oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                    ' An empty ErrorMsg after a step is taken as success, and any other text ends
                    ' the run with a rollback.
                    If oDatabase.ErrorMsg = "" Then
                        bUpdated = True
                    Else
                        bUpdated = False
                        sErrorMsg = oDatabase.ErrorMsg
                        sErrorMsg = sErrorMsg + vbCrLf + vbCrLf + GetLangString("Error occured while updating DHA values  ")
                    End If

                    ' EPA is converted only after the DHA update succeeded.
                    If bUpdated Then
                        If cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                            sQuery = "UPDATE Feeds_Data_3 INNER JOIN Feeds_Data_1 " &
                               " ON (Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID) AND (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID) AND (Feeds_Data_3.Name = Feeds_Data_1.Name)" &
                               " SET Feeds_Data_3.EPA = ((Feeds_Data_3.EPA /((Feeds_Data_1.TFA_EE / 100) * Feeds_Data_1.EE)) * 100)" &
                               " WHERE (Feeds_Data_1.TFA_EE <> 0 AND Feeds_Data_3.EPA <> 0 AND Feeds_Data_1.EE <> 0)"
                        ElseIf cInit.Database.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                            sQuery = "UPDATE Feeds_Data_3 SET Feeds_Data_3.EPA = ((Feeds_Data_3.EPA / ((Feeds_Data_1.TFA_EE / 100) * Feeds_Data_1.EE)) * 100) " &
                        " from  Feeds_Data_1 where(Feeds_Data_3.Mill_ID = Feeds_Data_1.Mill_ID) And (Feeds_Data_3.SourceID = Feeds_Data_1.SourceID) AND (Feeds_Data_3.Name = Feeds_Data_1.Name) and (Feeds_Data_1.TFA_EE != 0 AND Feeds_Data_3.EPA != 0 AND Feeds_Data_1.EE != 0) "
                        End If
                        oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sQuery)
                        If oDatabase.ErrorMsg = "" Then
                            bUpdated = True
                        Else
                            bUpdated = False
                            sErrorMsg = oDatabase.ErrorMsg
                            sErrorMsg = sErrorMsg + vbCrLf + vbCrLf + GetLangString("Error occured while updating EPA values  ")
                        End If
                    End If

                    If bUpdated Then
                        sQuery = "SELECT * FROM DBInfo"
                        ' All of DBInfo is loaded so the date change and the new flag rows can be
                        ' sent back as changes to this table.
                        oDataTable = oDatabase.GetDataTableUsingDataReader(sQuery, "DBInfo")

                        If Not oDataTable Is Nothing Then

                            'update DBDate to Now in DBInfo
                            If oDataTable.Rows.Count > 0 Then
                                ' DBDate is set to today's date, converted to text.
                                oDataRows = oDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate", False))
                                If oDataRows.Length > 0 Then
                                    dNow = Now
                                    sNow = dNow.Date
                                    oDataRows(0).Item("DBValue") = sNow
                                    oDataRows = Nothing
                                End If
                            End If
                            'insert rows marking DHA and EPA as updated
                            oNewDataRow = oDataTable.NewRow()
                            ' The flags are added as new rows. Their TRUE value is what makes
                            ' later calls skip the conversion.
                            oNewDataRow.Item("DBKey") = "2DHA Updated"
                            oNewDataRow.Item("DBValue") = "True"
                            oDataTable.Rows.Add(oNewDataRow)
                            oNewDataRow = Nothing

                            oNewDataRow = oDataTable.NewRow()
                            oNewDataRow.Item("DBKey") = "2EPA Updated"
                            oNewDataRow.Item("DBValue") = "True"
                            oDataTable.Rows.Add(oNewDataRow)
                            oNewDataRow = Nothing

                        End If
                        ' GetChanges passes only the modified and added rows, together with the
                        ' select text that loaded them.
                        oDatabase.Save_To_Database(oDataTable.GetChanges(), sQuery)
                        If oDatabase.ErrorMsg = "" Then
                            bUpdated = True
                        Else
                            bUpdated = False
                            sErrorMsg = oDatabase.ErrorMsg
                        End If
                    End If
                    If bUpdated Then
                        ' The result of CommitTrans becomes the return value, and any earlier
                        ' failure rolls back both conversions.
                        bUpdated = oDatabase.CommitTrans()
                    Else
                        oDatabase.RollbackTrans()
                    End If

                Else
                    bUpdated = True
                End If
            Else
                bUpdated = False
                sErrorMsg = oDatabase.ErrorMsg
            End If
        Catch ex As Exception
            bUpdated = False
            moException.HandleException(ex)
        Finally
            ' The connection is closed only if it was opened, and the result is set in Finally so
            ' it is returned even after an exception.
            If bConnOpen Then oDatabase.CloseConnection()
            oDatabase = Nothing
            UpdateDHAAndEPAValuesToPerTFA = bUpdated
        End Try
    End Function
#End Region

End Module
