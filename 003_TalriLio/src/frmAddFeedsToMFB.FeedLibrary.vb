' Loads feeds from a user-chosen feed library file into the feed library grid, and checks feed
' chemical values against their configured upper limits. The library path lives in
' lblSelectFeeLibrary.Text, which SelectFeedLibrary or GetDefaultFeedLibrary fills.
' GetFeedFromLibrary then calls ValidateFeedLibraryFile on that path and, only when it passes,
' builds a fresh cFeed_Master with the type filter and search text and copies each returned feed
' into the grid. A failed validation clears the stored default library from config, so it is not
' offered again. CheckComponentValues runs group checks in a fixed order and stops at the first
' group whose value exceeds its limit.
Option Explicit On

Imports SSI.SSIExcelUtils
Imports SSI.SSIExcelUtilsNet
Imports SSI.SSIExcelUtilsNet.mSpreadsheet

Imports System.IO
Imports PriroZo.mCommonGlobals
Imports PriroZo

Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

#Region "Variable Declarations"

#Region "Property Variables"

#End Region

#Region "Object Variable Declarations"

#End Region

#End Region

#Region "Methods Declarations"

    ''' <summary>
    ''' Function to get Feeds from the selected feed library
    ''' </summary>
    ''' <remarks>
    ''' Handles reading feeds from the library
    ''' </remarks>
    Private Sub GetFeedFromLibrary()

        ' Grid index passed to AssignFeedToGrd, running from 0 up to the master's feed count.
        Dim nLoop As Integer = 0
        Dim dtImportFromLibrary As DataTable = Nothing
        Dim ldr As DataRow

        Try

            ' Holds the result of the library schema check; despite its name it records validity,
            ' not a change.
            Dim blnGetSerisChanged As Boolean

            'Check wheather Default feed library is valid one or not.
            blnGetSerisChanged = ValidateFeedLibraryFile()

            ' Feeds are only read when the selected file has all four required tables; otherwise
            ' the Else branch resets the form and forgets the default library.
            If blnGetSerisChanged Then
                ' A new master object is created on every call, so a feed type filter or results
                ' from an earlier load never carry over.
                moFeedsFromLibrary = New LanriVex.cFeed_Master()
                'Dont change feed type if all or default is selected
                If Not cmbFeedType.SelectedIndex = 0 And Not cmbFeedType.SelectedIndex = -1 Then

                    ' The filter is a one-column, one-row table carrying the library's fixed type
                    ' code. When index 0 or -1 is selected, no table is built and the fresh master
                    ' keeps whatever default filter it has.
                    dtImportFromLibrary = New DataTable()
                    dtImportFromLibrary.Columns.Add(New DataColumn(msCol_FeedType))
                    'add the type to the collection array
                    ldr = dtImportFromLibrary.NewRow

                    ' The combo shows localized text, so each entry is matched against its
                    ' language string and mapped to the English type code stored in the library.
                    ' If no string matches, the row is still added with its column left unset.
                    If cmbFeedType.Text.Equals(GetLangString(813)) Then
                        ldr.Item(0) = "COMPOSITE"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(870)) Then
                        ldr.Item(0) = "ADDITIVE"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(871)) Then
                        ldr.Item(0) = "AMINO ACID"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(872)) Then
                        ldr.Item(0) = "ANIMAL PROTEIN"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(885)) Then
                        ldr.Item(0) = "CALF LIQUID FEED"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(873)) Then
                        ldr.Item(0) = "COMMERCIAL FAT"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(874)) Then
                        ldr.Item(0) = "COMMERCIAL MIN/VIT"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(875)) Then
                        ldr.Item(0) = "COMMERCIAL PROTEIN"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(876)) Then
                        ldr.Item(0) = "ENERGY"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(104)) Then
                        ldr.Item(0) = "FAT"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(877)) Then
                        ldr.Item(0) = "GRAIN TYPE FORAGE"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(878)) Then
                        ldr.Item(0) = "HAY CROP FORAGE"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(879)) Then
                        ldr.Item(0) = "MIN/VIT"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(880)) Then
                        ldr.Item(0) = "PLANT PROTEIN"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(881)) Then
                        ldr.Item(0) = "TROPICAL ENERGY"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(882)) Then
                        ldr.Item(0) = "TROPICAL GRAIN FORAGE"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(883)) Then
                        ldr.Item(0) = "TROPICAL HAY CROP FORAGE"
                    ElseIf cmbFeedType.Text.Equals(GetLangString(884)) Then
                        ldr.Item(0) = "TROPICAL PROTEIN"
                    End If
                    ' The row is added after the chain whether or not a type code was assigned.
                    dtImportFromLibrary.Rows.Add(ldr)
                    moFeedsFromLibrary.FeedTypesToGetFeed = dtImportFromLibrary
                End If

                With moFeedsFromLibrary
                    ' Concatenating with an empty string guarantees a String value even if Text
                    ' were Nothing; an empty search string is passed through as is.
                    .FeedSearchString = "" & txtSearchFor.Text

                    ' The path comes from the label that SelectFeedLibrary or
                    ' GetDefaultFeedLibrary set, the same path ValidateFeedLibraryFile just
                    ' accepted.
                    .JALNENEXLibraryPath = lblSelectFeeLibrary.Text
                    .SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromFeedLibrary
                    If .GetFeedDetails() Then
                        ' The loop runs 0 To the count inclusive, so the count acts as the highest
                        ' index. A value of 2 calls AssignFeedToGrd for 0, 1 and 2, and a negative
                        ' value skips filling and just clears the grid.
                        If .NoOfFeedsInMasterFeedBank >= 0 Then
                            ' Clearing first keeps rows from an earlier load from mixing with the
                            ' new ones.
                            grdFeedLibrary.Rows.Clear()
                            For nLoop = 0 To .NoOfFeedsInMasterFeedBank
                                Call AssignFeedToGrd(nLoop)
                            Next
                        Else
                            grdFeedLibrary.Rows.Clear()
                        End If
                        ' On a successful fetch, any ErrorMessage text is written to the log file
                        ' rather than shown, so feeds still load while the message is kept.
                        If Not moFeedsFromLibrary.ErrorMessage = "" Then

                            Call WriteNotFoundLabEntriesToLog(moFeedsFromLibrary.ErrorMessage)

                        End If

                    Else
                        ' On a failed fetch the grid is emptied and the master's ErrorMessage is
                        ' shown in a stop box; nothing is logged.
                        grdFeedLibrary.Rows.Clear()
                        MessageBox.Show(moFeedsFromLibrary.ErrorMessage, gsMessageBox_Title, _
                                                  MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    End If

                End With

                ' Colors are reapplied after both success and failure, because the grid was
                ' rebuilt or cleared either way.
                Call ApplyColorSettings(grdFeedLibrary)
            Else
                ' For an invalid library, the type filter is reset and the grid emptied. The
                ' message is shown, the label is cleared, and the config key is blanked so
                ' GetDefaultFeedLibrary will not reload this file. Import All is then disabled.
                cmbFeedType.SelectedIndex = -1
                grdFeedLibrary.Rows.Clear()
                MessageBox.Show(GetLangString(579), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Stop)

                lblSelectFeeLibrary.Text = ""
                SaveKeyToConfig(msDefaultFeedLibrary, "")
                btnImportAll.Enabled = False

            End If

        Catch ex As Exception
            ' Any exception in loading goes to the shared handler; grid and label are left in
            ' whatever state they reached.
            moException.HandleException(ex)
        End Try

    End Sub


    ''' <summary>
    ''' write the not found lab entries to log.
    ''' </summary>
    ''' <param name="sMessage"></param>
    ''' <remarks></remarks>
    Private Sub WriteNotFoundLabEntriesToLog(ByVal sMessage As String)

        Try
            ' A new log object is built for each message and released in Finally, so no log handle
            ' is held between calls.
            moLog = New LanriVex.cLogDetails
            ' Appending means repeated calls add lines to the same file in the application folder
            ' instead of replacing it.
            moLog.AppendToFile = True
            moLog.LogFileName = LanriVex.cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLog.ApplicationName = "JALNENEX"
            moLog.AppProcessType = LanriVex.cLogDetails.ProcessType.Other
            ' The file must be opened before WriteLineIntoLogfile and closed after it; the calls
            ' follow that order.
            Call moLog.OpenLogFile()
            moLog.WriteLineIntoLogfile(sMessage, False)
            moLog.CloseLogFile()
            ' The flag is set only when open, write and close all finish without an exception.
            mbWriteLog = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Runs on both success and failure, dropping the reference even if opening or writing
            ' threw.
            moLog = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Retrieve Default Feed library
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDefaultFeedLibrary()

        ' Starts empty so a missing config value leaves the blank check true and nothing is
        ' displayed.
        Dim sDefaultLibrary As String = ""

        Try

            'Retrieve value for Default Feed Library from config file.
            GetKeyValueFromConfig(msDefaultFeedLibrary, sDefaultLibrary)

            'check whether default library is blank or not
            If sDefaultLibrary.Trim() <> "" Then
                'if not blank then check whether feedibrary exist in specified location or not 
                'if yes then display default feed library.
                If System.IO.File.Exists(sDefaultLibrary) Then
                    ' The label is set only when the stored path is non-blank and the file exists.
                    ' A stale path leaves the label unchanged, and the config value is not cleared
                    ' here.
                    lblSelectFeeLibrary.Text = sDefaultLibrary
                End If
            Else
            End If

        Catch ex As Exception
            ' Reset on error, although the label is not touched in this path.
            sDefaultLibrary = ""
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Select the default feed library
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectFeedLibrary()
        ' The dialog is created up front so the Finally block can dispose it on every path.
        Dim dlgOpen As OpenFileDialog = New OpenFileDialog
        Dim nReply As Integer
        Dim sDefaultLibrary As String = ""


        Try

            ' The title comes from the language table and the filter limits the choice to feed
            ' bank files.
            dlgOpen.Title = GetLangString(578)
            dlgOpen.Filter = "JALNENEX Feedbanks(*.jalnenex_feedbank)|*.jalnenex_feedbank"
            ' The dialog opens in the folder of the currently shown library, if any.
            dlgOpen.InitialDirectory = GetFolderFromFilePath(lblSelectFeeLibrary.Text)
            ' ShowDialog returns a DialogResult, kept as an Integer and compared against the OK
            ' value.
            nReply = dlgOpen.ShowDialog()
            If nReply = Windows.Forms.DialogResult.OK Then
                ' Replace drops the extension to get the feed bank name. For example,
                ' "Herd.jalnenex_feedbank" becomes "Herd". The match is case-sensitive, and every
                ' occurrence is removed.
                msUserFeedbankName = dlgOpen.SafeFileName.Replace(".jalnenex_feedbank", "")
                ' GetFullPath turns the chosen file name into an absolute path before it is shown
                ' and later used for the database connection.
                sDefaultLibrary = System.IO.Path.GetFullPath(dlgOpen.FileName)
                dlgOpen.Dispose()

                'Display Selected directory
                lblSelectFeeLibrary.Text = sDefaultLibrary

            Else
                ' A cancelled dialog clears the label, leaving no library path for
                ' GetFeedFromLibrary to use.
                lblSelectFeeLibrary.Text = ""
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Disposal also happens here so an exception before the earlier Dispose still releases
            ' the dialog.
            dlgOpen.Dispose()
            dlgOpen = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Check whether the selected file is a feed library
    ''' and read the feed bank version of the library
    ''' </summary>
    ''' <return>True if db is correct or false if db is not correct</return>
    ''' <remarks></remarks>
    Private Function ValidateFeedLibraryFile() As Boolean

        ' Receives each probe result; the returned tables are not inspected, only the connection's
        ' ErrorMsg.
        Dim dtReadOnlyFeeds As DataTable = Nothing
        Dim oDB As cDatabase = Nothing
        ' Starts False, so a failed connection or any missing table returns False without further
        ' steps.
        Dim bDbCorrect As Boolean = False
        Dim sSql As String = ""
        Try
            ' The library is opened as a password-protected Access database with a read-only
            ' connection, using the path shown in the label.
            oDB = New cDatabase()

            With oDB
                .MDBPath = lblSelectFeeLibrary.Text

                .DatabaseType = DataSourceType.Access
                .DatabasePassword = gsLibraryFeedbankPassword
                .OpenConnectionToReadData = True
                If .OpenConnection() Then

                    ' The WHERE 1<>1 condition matches no rows, so the query only tests that the
                    ' table can be read; an empty ErrorMsg afterwards is taken as proof the table
                    ' exists.
                    sSql = "SELECT count(*) FROM Feeds WHERE 1<>1"
                    dtReadOnlyFeeds = .GetDataTableUsingDataReader(sSql, "Feeds")

                    ' The four tables are checked in a fixed order: Feeds, Feeds_Chemical,
                    ' Feeds_Chemical_II and Feeds_DefaultJalnenex. The first missing one stops the
                    ' chain and leaves bDbCorrect False. The feed bank version is read only when
                    ' all four are present.
                    If .ErrorMsg = "" Then
                        'check for correct db
                        sSql = "SELECT count(*) FROM Feeds_Chemical WHERE 1<>1"
                        ' Each later probe reuses the same connection and table name; only
                        ' ErrorMsg decides whether the chain continues.
                        dtReadOnlyFeeds = .GetDataTableUsingDataReader(sSql, "Feeds")
                        If .ErrorMsg = "" Then

                            sSql = "SELECT count(*) FROM Feeds_Chemical_II WHERE 1<>1"
                            dtReadOnlyFeeds = .GetDataTableUsingDataReader(sSql, "Feeds")
                            If .ErrorMsg = "" Then

                                sSql = "SELECT Count(*) FROM Feeds_DefaultJalnenex WHERE 1<>1"
                                dtReadOnlyFeeds = .GetDataTableUsingDataReader(sSql, "Feeds")
                                If .ErrorMsg = "" Then
                                    bDbCorrect = True
                                    ' The version is read through the still-open connection into
                                    ' mnFeedbankVersion before the connection is closed below.
                                    GetFeedbankVersionofUserFeedbank(oDB, mnFeedbankVersion)
                                Else
                                End If
                            Else
                            End If
                        Else
                        End If
                    Else
                    End If
                    ' Closing happens only inside the branch where OpenConnection succeeded; a
                    ' connection that failed to open is never closed here.
                    .CloseConnection()
                Else
                End If
            End With

        Catch ex As Exception
            ' An exception during any probe makes the library invalid, even if earlier tables were
            ' found.
            bDbCorrect = False
            Call moException.HandleException(ex)
        Finally
            ' Assigning the return value in Finally means both the normal and the exception paths
            ' return bDbCorrect.
            ValidateFeedLibraryFile = bDbCorrect
        End Try

    End Function

#End Region

#Region "Methods Declarations For Feed Comparison Validation"

    ''' <summary>
    ''' Returns an Object that holds a Boolean. The groups run in order: general, mineral, amino
    ''' acid, additive, vitamin, rates, protein, CHO, fat, CHO/protein IDs, mycotoxin, fatty acid
    ''' IDs and bioavailability. Each check runs only while bIsValidValue is still True. For
    ''' example, if the mineral check fails, none of the later checks are called and the result is
    ''' False.
    ''' </summary>
    Private Function CheckComponentValues(ByVal oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Object

        Dim bIsValidValue As Boolean = False

        Try

            ' The general check alone sets the starting value; every later group can only keep it
            ' True or turn it False.
            If CheckGeneralComponentValue(oFeedChemicalComponent) Then
                bIsValidValue = True
            Else
                bIsValidValue = False
            End If

            If bIsValidValue Then
                If (CheckMineralComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
            If bIsValidValue Then
                If (CheckAAComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
            If bIsValidValue Then
                If (CheckAdditiveComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If (CheckVitaminComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If (CheckRatesComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
            If bIsValidValue Then
                If (CheckProteinComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
            If bIsValidValue Then
                If (CheckCHOComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If (CheckFATComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If (CheckIDs_CHO_PRTComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
            If bIsValidValue Then
                If (CheckMycotoxinComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If (CheckIDs_FAComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If (CheckBioAvailComponentValue(oFeedChemicalComponent)) Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

        Catch ex As Exception
            ' Unlike the group checks, this Catch does not reset bIsValidValue, so the result is
            ' whatever it held when the exception was thrown.
            moException.HandleException(ex)
        Finally
            ' The Finally assignment returns the accumulated flag on every path.
            CheckComponentValues = bIsValidValue
        End Try
    End Function

    ''' <summary>
    ''' Each general field is compared with the MaxLimit of its entry in General_ChemicalComponents,
    ''' found by the matching enum value. Only the upper bound is tested, so a value equal to the
    ''' limit passes and a negative value is never rejected. For example, with a limit of 100, 100
    ''' passes and 100.5 fails. The parameter is ByRef but only read.
    ''' </summary>
    Private Function CheckGeneralComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean

        ' Starts True but is overwritten by the first comparison, so the result is decided by the
        ' field values alone.
        Dim bIsValidValue As Boolean = True

        Try
            If oFeedChemicalComponent.General_DM <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_DM).MaxLimit Then
                bIsValidValue = True
            Else
                bIsValidValue = False
            End If
            ' Each comparison after the first is gated on the flag, so evaluation stops at the
            ' first field over its limit, and later fields are not compared.
            If bIsValidValue Then
                If oFeedChemicalComponent.General_Conc <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Conc).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Animal_Protein <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Animal_Protein).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_dNDF_In_Vitro_Hours <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_dNDF_In_Vitro_Hours).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_DNDF_X <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_DNDF_X).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_dStarch2 <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_dStarch2).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
            If bIsValidValue Then
                If oFeedChemicalComponent.General_dStarch7 <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_dStarch7).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Forage <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Forage).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Gosypol <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Gosypol).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Inputted_NEg <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Inputted_NEg).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Inputted_NEm <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Inputted_NEm).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
            If bIsValidValue Then
                If oFeedChemicalComponent.General_Inputted_TDN <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Inputted_TDN).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_NEl_3X <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_NEl_3X).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Salt <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Salt).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                ' NPN, calibration and the GPN/FPN fields use the same upper-bound rule as the
                ' fields above.
                If oFeedChemicalComponent.General_CP_NPN <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_CP_NPN).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Calibrate_Fiber <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Calibrate_Fiber).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_Calibrate_Starch <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_Calibrate_Starch).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_GPN <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_GPN).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.General_FPN <= LanriVex.cChemicalComponent.General_ChemicalComponents(LanriVex.cChemicalCompEnum.General_FPN).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

        Catch ex As Exception
            ' Any exception, for example from a limit table lookup, makes the whole general group
            ' fail.
            bIsValidValue = False
            moException.HandleException(ex)
        Finally
            ' Returned from Finally so the exception path also yields False.
            CheckGeneralComponentValue = bIsValidValue
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as the general check, but each mineral field is compared with the MaxLimit in
    ''' MINERAL_ChemicalComponents. Checking stops at the first mineral over its limit. Values at or
    ''' below the limit pass, including zero and negatives.
    ''' </summary>
    Private Function CheckMineralComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean

        Dim bIsValidValue As Boolean = True

        Try
            If oFeedChemicalComponent.Mineral_Calcium <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Calcium).MaxLimit Then
                bIsValidValue = True
            Else
                bIsValidValue = False
            End If
            ' Once a mineral has failed, each later block sees False and skips its comparison, so
            ' the False result is kept.
            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Chlorine <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Chlorine).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Cobolt <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Cobolt).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Copper <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Copper).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Iodine <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Iodine).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Iron <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Iron).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Magnesium <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Magnesium).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Manganese <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Manganese).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Molybdenum <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Molybdenum).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Organic_Fe <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Organic_Fe).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Selenium <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Selenium).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Sodium <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Sodium).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Sulfur <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Sulfur).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If

            If bIsValidValue Then
                If oFeedChemicalComponent.Mineral_Zinc <= LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(LanriVex.cChemicalCompEnum.Mineral_Zinc).MaxLimit Then
                    bIsValidValue = True
                Else
                    bIsValidValue = False
                End If
            End If
        Catch ex As Exception
            ' An exception during lookup or comparison fails the mineral group, which also stops
            ' every later group in CheckComponentValues.
            bIsValidValue = False
            moException.HandleException(ex)
        Finally

            ' Returned in Finally so both normal and exception paths give the accumulated result.
            CheckMineralComponentValue = bIsValidValue
        End Try

    End Function

#End Region

End Class
