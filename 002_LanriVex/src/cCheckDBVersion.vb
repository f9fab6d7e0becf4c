' Checks the version number stored in the DBInfo table against an expected version and, for a user
' feed library database, applies a series of one-time schema and data upgrades. DatabaseToValidate
' must be set (and ValidateForUserFeedbank too, for a user library) before ValidateDBVersion is
' called. ValidateDBVersion runs CheckDbVersion, which reads the stored DBVersion text through
' GetDBVersion and compares it numerically with the constant 3.1 or 2.6. When the stored value is
' not lower and the user-library flag is set, CheckDbVersion calls the upgrade steps in a fixed
' order and stops at the first one that reports an error text. Each step guards itself with its
' own DBInfo key holding "True", so a later validation skips finished steps and resumes from the
' one that failed. Every step works through the single cDatabase object in moDatabse and opens its
' connection itself; one step also opens a separate ADODB connection for ADOX.
Imports ZenroMex
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports PriroZo.cGlobalGen
Imports PriroZo.cException
Imports ADODB
Imports ADOX
''' <summary>
''' Holds the expected version constants, the database handle and the user-library switch for one
''' validation. Nearly every upgrade method repeats one shape: read a DBInfo flag, run SQL
''' statements through moDatabse while ErrorMsg stays empty, then stamp the DBDate row and append
''' the flag row in one saved change set.
''' </summary>
Public Class cCheckDBVersion
    ''' <summary>
    ''' Expected version when ValidateForUserFeedbank is False. CheckDbVersion normalises it with
    ''' ReplaceDecimalSymbol and CSng1 exactly as it does the stored value, so a stored "3.1"
    ''' compares equal and a stored "3.0" compares lower.
    ''' </summary>
    Private Const msCurrentVersion As String = "3.1"
    ''' <summary>
    ''' Expected version for a user library database. It is also returned as a number by
    ''' UserFeedbankDBVersion and printed as text in the out-of-date message, so changing it changes
    ''' all three.
    ''' </summary>
    Private Const msUserFeedbankVersion As String = "2.6"

    ''' <summary>
    ''' Supplies QuotedString for the DBInfo key literals in the WHERE clauses and DataTable
    ''' filters, CSng1 for turning version text into numbers, and CInt1 for the row counts read
    ''' before the DHA/EPA drops.
    ''' </summary>
    Private moGlobalGen As New cGlobalGen
    ''' <summary>
    ''' Shared exception reporter for every Catch block in this class; the constructor sets its
    ''' ShowMessage to True before any method can run.
    ''' </summary>
    Private moException As New cException
    ''' <summary>
    ''' Holds the stored version, not the expected one: GetDBVersion writes the most recently read
    ''' DBInfo DBVersion here. It stays 0 until a read succeeds, so CurrentDBVersion is meaningful
    ''' only after a validation has run.
    ''' </summary>
    Private mnCurrentVersion As Single = 0.0
    ''' <summary>
    ''' Database handle that every step and GetDBVersion work through. No method here creates one,
    ''' so it must be assigned through DatabaseToValidate first; without it, the first member access
    ''' throws inside a Try and is reported through moException instead of a version result.
    ''' </summary>
    Private moDatabse As cDatabase
    ''' <summary>
    ''' Switches CheckDbVersion to the 2.6 expected version and enables the upgrade chain. It
    ''' defaults to False, so a plain validation only compares versions and changes nothing in the
    ''' database.
    ''' </summary>
    Private mbValidateForUserFeedbank As Boolean = False

    'Property to pass cDatabase class
    Public WriteOnly Property DatabaseToValidate() As cDatabase
        Set(ByVal Value As cDatabase)
            ' Only keeps the reference; no connection is opened and nothing is read until
            ' ValidateDBVersion runs.
            moDatabse = Value
        End Set
    End Property

    'Property to get the current DB version
    Public ReadOnly Property CurrentDBVersion() As Single
        Get
            ' Returns the field GetDBVersion fills, so read it after ValidateDBVersion: a stored
            ' "2.6" gives 2.6 here, while before any validation it gives 0.
            Return mnCurrentVersion
        End Get
    End Property

    'Property to get the Userfeedbank DB current version
    Public ReadOnly Property UserFeedbankDBVersion() As Single
        Get
            ' Converted from the constant on every read; nothing here touches the database.
            Return CSng(msUserFeedbankVersion)
        End Get
    End Property

    'property to pass the true value if the DB used by userfeedbank
    Public WriteOnly Property ValidateForUserFeedbank() As Boolean
        Set(ByVal Value As Boolean)
            ' Must be set before ValidateDBVersion, because CheckDbVersion reads the field several
            ' times within one run to choose the expected version, the message format and whether
            ' the upgrade chain runs.
            mbValidateForUserFeedbank = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when the stored version is below the expected one and no automatic version
    ''' update applied, or when a step of the user library's upgrade chain failed; sErrormsg then
    ''' holds the message for the user. Otherwise a stored version equal to or above the expected
    ''' one returns False, and for the user library this also runs the upgrade chain.
    ''' </summary>
    Private Function CheckDbVersion(ByRef sErrormsg As String) As Boolean
        ' Starts False, so an exception thrown before the comparison makes the method report the
        ' database as current.
        Dim bReturnVal As Boolean = False
        ' Receives the raw DBVersion text from GetDBVersion. The non-user-library message later
        ' shows this text exactly as stored, before any decimal normalisation.
        Dim sSelect As String = ""
        Dim nDBVersion As Single = 0.0
        Dim nCurrentVersion As Single = 0.0
        Dim sVersionNo As String = ""
        Dim sSql As String = ""
        ' Shared by every upgrade step call below. Each step writes its error text into it by
        ' reference, and the chain tests this string rather than the Boolean each step returns.
        Dim sStepErrorMsg As String = ""

        Dim mnDBVersionDecimal As Single = 0.0

        Try

            ' GetDBVersion opens and closes its own connection and, as a side effect, updates
            ' mnCurrentVersion, which is what CurrentDBVersion returns afterwards.
            GetDBVersion(sSelect)
            ' ReplaceDecimalSymbol changes sSelect in place before CSng1 converts it; the expected
            ' version text below gets the same treatment, so both sides of the comparison are
            ' converted alike.
            cGlobalGen.ReplaceDecimalSymbol(sSelect)
            nDBVersion = moGlobalGen.CSng1(sSelect)

            ' The flag picks which constant counts as current: 3.1 for the main database, 2.6 for
            ' a user library.
            If mbValidateForUserFeedbank = False Then
                sVersionNo = msCurrentVersion
            Else
                sVersionNo = msUserFeedbankVersion
            End If

            cGlobalGen.ReplaceDecimalSymbol(sVersionNo)
            ' From here on nCurrentVersion holds the expected version as a Single, produced by the
            ' same conversion as nDBVersion.
            nCurrentVersion = moGlobalGen.CSng1(sVersionNo)

            If nDBVersion > nCurrentVersion Then
                'Update the Db versin if it is part of old update due to empty columns in Feeds_Chemical table
                If mbValidateForUserFeedbank = True And nCurrentVersion.ToString = "1.3" Then
                    moDatabse.OpenConnection()
                    sSql = "UPDATE DBInfo SET DBValue =" & "'" & 1.2 & "'" & " WHERE DBKey =" & moGlobalGen.QuotedString("DBVersion")
                    moDatabse.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                    If moDatabse.ErrorMsg = "" Then
                    End If
                    moDatabse.CloseConnection()

                    GetDBVersion(sSelect)
                    cGlobalGen.ReplaceDecimalSymbol(sSelect)
                    nDBVersion = moGlobalGen.CSng1(sSelect)
                End If
            End If

            ' Worked case for a user library: a stored "2.5" gives 2.5 < 2.6, so the result is
            ' True and the out-of-date message is built; a stored "2.6" or "3.0" is not lower and
            ' falls through to the upgrade chain instead.
            If nDBVersion < nCurrentVersion Then
                ' True here means the database is older than expected; the caller reads this
                ' together with sErrormsg.
                bReturnVal = True
                If (mbValidateForUserFeedbank = True And nCurrentVersion.ToString = "1.8") Then
                    moDatabse.OpenConnection()
                    sSql = "UPDATE Feeds SET Purchased =True"
                    moDatabse.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                    If moDatabse.ErrorMsg = "" Then
                    End If

                    sSql = "UPDATE CompositeFeeds SET Purchased =True"
                    moDatabse.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                    If moDatabse.ErrorMsg = "" Then
                    End If

                    If nDBVersion >= 1.6 Then
                        sSql = "UPDATE DBInfo SET DBValue =" & "'" & nCurrentVersion & "'" & " WHERE DBKey =" & moGlobalGen.QuotedString("DBVersion")
                        moDatabse.ExecuteQuery(CommandType.ExecuteNonQuery, sSql)
                        If moDatabse.ErrorMsg = "" Then
                        End If
                    End If
                    moDatabse.CloseConnection()

                    GetDBVersion(sSelect)
                    cGlobalGen.ReplaceDecimalSymbol(sSelect)
                    nDBVersion = moGlobalGen.CSng1(sSelect)

                    bReturnVal = False
                Else
                    If mbValidateForUserFeedbank = False Then
                        ' Lang strings 240, 241 and 242 frame the message on three lines; the
                        ' stored value appears as the raw text read from DBInfo, and the expected
                        ' value as the constant's text.
                        sErrormsg = mGlobal.GetLangString(240) & vbCrLf & mGlobal.GetLangString(241) & ":" & sSelect & vbCrLf & mGlobal.GetLangString(242) & ":" & msCurrentVersion
                    Else
                        ' For a user library the stored version is reformatted with "#0.0"
                        ' instead: 2 shows as "2.0", 2.5 as "2.5", and 12.34 rounds to "12.3".
                        sErrormsg = mGlobal.GetLangString(240) & vbCrLf & mGlobal.GetLangString(241) & ":" & Format(nDBVersion, "#0.0") & vbCrLf & mGlobal.GetLangString(242) & ":" & msUserFeedbankVersion
                    End If
                End If
            Else
                ' Perform post version update validations
                If mbValidateForUserFeedbank Then
                    ' Each step below is called only while sStepErrorMsg is still empty, so the
                    ' first failure stops the chain. Because a step writes its DBInfo key only
                    ' after its own work succeeds, the next validation skips the finished steps
                    ' and starts again at the one that failed.
                    AlterFeedsTableMFFeed_JALNENEX_ID(sStepErrorMsg)
                    If sStepErrorMsg = "" Then
                        ' Repeats the ID move for CompositeFeeds. It runs before the composite
                        ' defaults step, so that step sees the copied JALNENEX_SourceID values
                        ' when it looks for empty strings.
                        AlterCompositeFeedsTableMFAMTS_ID(sStepErrorMsg)
                        If sStepErrorMsg = "" Then
                            ' Fills Feeds.Display_Formula from the old column. It has to come
                            ' before UpdateDisplayFormulaInCompositeFeeds at the end of the chain,
                            ' which copies Feeds.Display_Formula into matching composite rows and
                            ' would otherwise copy unfilled values.
                            AlterFeedsTableMFDisplay_Nutrient_Specs(sStepErrorMsg)
                            If sStepErrorMsg = "" Then
                                ' Runs after the JALNENEX_ID copy, so 'NONE' fills only rows whose
                                ' copied ID was null. Run before it, the copy would overwrite the
                                ' default.
                                UpdateDefaultJALNENEXSourceIDAndName(sStepErrorMsg)
                                If sStepErrorMsg = "" Then
                                    ' Matches empty strings, not nulls, in CompositeFeeds SourceID
                                    ' and Name, after the composite ID copy has already filled
                                    ' SourceID from JALNENEX_ID.
                                    UpdateDefaultCompositeFeedsJALNENEXSourceIDAndName(sStepErrorMsg)
                                    If sStepErrorMsg = "" Then
                                        ' Works only on CompositeFeeds.Product_Type; the Feeds
                                        ' counterpart runs two steps later under its own DBInfo
                                        ' key, so either can finish without the other.
                                        UpdateDefaultTAGAndProductType(sStepErrorMsg)
                                        If sStepErrorMsg = "" Then
                                            ' Zero-fills the thirteen new nutrient columns in both
                                            ' _II tables, only for rows where all thirteen are
                                            ' still null.
                                            UpdateNewNutrientValues(sStepErrorMsg)
                                            If sStepErrorMsg = "" Then
                                                ' Feeds counterpart of the composite Product_Type
                                                ' default, guarded by the ProductTypeInFeeds key.
                                                UpdateDefaultProductTypeInFeeds(sStepErrorMsg)
                                                If sStepErrorMsg = "" Then
                                                    ' Copies DHA and EPA from Feeds_Chemical_II into
                                                    ' Feeds_Chemical and then drops them from the _II
                                                    ' table. The percent-of-TFA conversion for
                                                    ' Feeds_Chemical runs later in the chain, so it
                                                    ' divides the copied values rather than the ones
                                                    ' that were there before.
                                                    AlterFeeds_Chemical_II(sStepErrorMsg)
                                                    If sStepErrorMsg = "" Then
                                                        ' Same copy-then-drop for the composite tables,
                                                        ' placed before the composite DHA/EPA conversion for
                                                        ' the same reason.
                                                        AlterCompositeFeeds_Chemical_II(sStepErrorMsg)
                                                        If sStepErrorMsg = "" Then
                                                            ' Rescales Feeds_Chemical DHA and EPA to percent of
                                                            ' total fatty acids. Its two DBInfo keys stop a
                                                            ' second pass, so the copied values are divided
                                                            ' once.
                                                            UpdateDHAAndEPAValuesToPerTFA(sStepErrorMsg)
                                                            If sStepErrorMsg = "" Then
                                                                ' Composite counterpart of the rescaling, with its
                                                                ' own pair of DBInfo keys.
                                                                UpdateDHAAndEPACompositeFeedsValues(sStepErrorMsg)
                                                                If sStepErrorMsg = "" Then
                                                                    ' Zero-fills C18_4 and DPA where both are null. It
                                                                    ' precedes UpdateOtherLipidValues, whose
                                                                    ' 100-minus-sum expression would be null for those
                                                                    ' rows if the nulls were still there.
                                                                    UpdateDefaultValuesToNewNutrient(sStepErrorMsg)
                                                                    If sStepErrorMsg = "" Then
                                                                        ' Copies OtherLipid_ID into the four fatty-acid ID
                                                                        ' columns of both chemical tables.
                                                                        UpdateMasterFeedbank_IDFAs_Values(sStepErrorMsg)
                                                                        If sStepErrorMsg = "" Then
                                                                            ' Computes OtherLipid from the DHA and EPA values
                                                                            ' already converted to percent of TFA and from the
                                                                            ' C18_4/DPA zeros filled two steps earlier.
                                                                            UpdateOtherLipidValues(sStepErrorMsg)
                                                                            If sStepErrorMsg = "" Then
                                                                                ' Changes column properties through ADOX on a second
                                                                                ' connection rather than through SQL statements.
                                                                                UpdateStringColumnsAllowZeroLength(sStepErrorMsg)
                                                                                If sStepErrorMsg = "" Then
                                                                                    ' Last step: copies Feeds.Display_Formula, filled
                                                                                    ' earlier in the chain, into the matching
                                                                                    ' CompositeFeeds rows.
                                                                                    UpdateDisplayFormulaInCompositeFeeds(sStepErrorMsg)
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' A step that failed leaves its text in sStepErrorMsg. The database is then
                    ' reported as not current, with that text.
                    If sStepErrorMsg <> "" Then
                        sErrormsg = sStepErrorMsg
                        bReturnVal = True
                    End If
                    ' A step whose key is already set leaves the connection open, so it is closed here
                    ' once the chain has run.
                    moDatabse.CloseConnection()
                End If
            End If

        Catch ex As Exception
            ' An exception leaves the result at whatever bReturnVal held when it was thrown, and
            ' sErrormsg may still be empty.
            moException.HandleException(ex)
        Finally
            ' Assigning the function name inside Finally makes this the returned value on both the
            ' normal and the exception path.
            CheckDbVersion = bReturnVal
        End Try

    End Function

    ''' <summary>
    ''' Moves Feeds.JALNENEX_ID into JALNENEX_SourceID and drops JALNENEX_ID, once per database,
    ''' guarded by the DBInfo key AlterFeedsTbl. Returns True when the move is done now or was done
    ''' earlier. Returns False with sErrorMsg when a step fails or the connection cannot open.
    ''' </summary>
    Private Function AlterFeedsTableMFFeed_JALNENEX_ID(ByRef sErrorMsg As String) As Boolean

        ' Starts False, so a path that sets nothing else reports failure.
        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                ' A False from OpenConnection skips all work and hands back the database object's
                ' ErrorMsg as the step error.
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AlterFeedsTbl")
                    ' Prefixing "" turns a missing DBInfo row into an empty string, which is not
                    ' TRUE, so a first run goes on to the move.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    ' Trimmed, case-insensitive test: "True", "TRUE" and " true " all count as
                    ' done, while any other text, such as "1" or "Yes", makes the step run again.
                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        ' No WHERE clause: every Feeds row gets its JALNENEX_ID copied, replacing
                        ' whatever JALNENEX_SourceID held before.
                        sSelect = "UPDATE Feeds SET JALNENEX_SourceID = JALNENEX_ID"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        ' Success is judged from ErrorMsg after the call, not from anything
                        ' ExecuteQuery returns.
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            ' The database message comes first, then a blank line, then lang
                            ' strings 296 and 299 joined by a single space.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(296) & Space(1) & mGlobal.GetLangString(299)
                        End If

                        ' The drop runs only if the copy succeeded, so a failed copy leaves
                        ' JALNENEX_ID in place for the next run.
                        If bReturnVal Then
                            sSelect = "ALTER TABLE Feeds DROP COLUMN JALNENEX_ID"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                ' A failed drop is reported with lang string 301 after the
                                ' database text, and no flag row is written, so the whole move is
                                ' tried again on the next run.
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(301)
                            End If
                        End If

                        ' Once the column is dropped, repeating the copy would name a column that
                        ' no longer exists, so writing the flag below is what keeps later runs
                        ' from failing at the copy.
                        If bReturnVal Then
                            ' Loads the whole DBInfo table so the DBDate row can be edited and the
                            ' flag row appended in memory, then saved together as one change set.
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    ' DataTable.Select filters the loaded rows in memory; if
                                    ' several rows carry the DBDate key, only the first is
                                    ' stamped.
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        ' Now.Date is today at midnight; assigning it to a String
                                        ' converts it to text using the current culture's date
                                        ' format.
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                ' The flag row is added even when DBInfo came back with no rows,
                                ' because this sits outside the Rows.Count test.
                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "AlterFeedsTbl"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            ' GetChanges passes only the edited DBDate row and the new flag row,
                            ' so unchanged DBInfo rows are not written back.
                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        ' Closes the connection after the move whether it succeeded or failed.
                        .CloseConnection()
                    Else
                        ' The key already reads TRUE: this counts as success and no SQL is run.
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    ' The connection never opened, so the database object's own message is the
                    ' only detail available.
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            ' The exception text becomes the step error, so the chain in CheckDbVersion stops at
            ' this step as well.
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            AlterFeedsTableMFFeed_JALNENEX_ID = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Moves CompositeFeeds.JALNENEX_ID into JALNENEX_SourceID and drops JALNENEX_ID, once per
    ''' database, guarded by the AlterCompositeFeedsTblMFAMTS_ID key. It returns True when the move
    ''' is done now or was done earlier; on a failed step it returns False with the database text
    ''' plus lang string 296 or 302 and 300 in sErrorMsg.
    ''' </summary>
    Private Function AlterCompositeFeedsTableMFAMTS_ID(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AlterCompositeFeedsTblMFAMTS_ID")
                    ' A missing key reads as an empty string and lets the move run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        ' No WHERE clause: every CompositeFeeds row is overwritten, and a failed
                        ' copy skips the drop, leaving JALNENEX_ID in place for the next run.
                        sSelect = "UPDATE CompositeFeeds SET JALNENEX_SourceID = JALNENEX_ID"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(296) & Space(1) & mGlobal.GetLangString(300)
                        End If

                        If bReturnVal Then
                            ' Runs only after the copy succeeded, because dropping first would
                            ' lose the values the copy reads.
                            sSelect = "ALTER TABLE CompositeFeeds DROP COLUMN JALNENEX_ID"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(302) & Space(1) & mGlobal.GetLangString(300)
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            ' Reloads DBInfo so the DBDate stamp and the new flag row can be saved
                            ' in one change set.
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' Writing this key is what makes the next validation skip the
                                ' copy, which could no longer run once the column is gone.
                                nDataRow.Item("DBKey") = "AlterCompositeFeedsTblMFAMTS_ID"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            ' Only the modified and added DBInfo rows are handed to
                            ' Save_To_Database.
                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        ' Already done on an earlier run; no SQL is run and the result is success.
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            AlterCompositeFeedsTableMFAMTS_ID = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Copies Feeds.Display_Nutrient_Specs into Display_Formula for every row, drops
    ''' Display_Nutrient_Specs, and records the Display_Nutrient_Specs key. It uses the same flag,
    ''' error text and connection handling as the two ID moves.
    ''' </summary>
    Private Function AlterFeedsTableMFDisplay_Nutrient_Specs(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("Display_Nutrient_Specs")
                    ' A missing key reads as an empty string, so a first run proceeds to the copy.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        ' No WHERE clause: Display_Formula is replaced in every Feeds row,
                        ' including rows where it already held a value.
                        sSelect = "UPDATE Feeds SET Display_Formula = Display_Nutrient_Specs"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            ' A failed copy is reported with lang string 303 and leaves both
                            ' columns in place.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(303)
                        End If

                        If bReturnVal Then
                            ' The drop follows a successful copy only, so the old values are kept
                            ' until they have been moved.
                            sSelect = "ALTER TABLE Feeds DROP COLUMN Display_Nutrient_Specs"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                ' A failed drop appends lang strings 304 and 299, and no flag is
                                ' written, so the copy and drop are repeated next time.
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(304) & Space(1) & mGlobal.GetLangString(299)
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' The flag key shares its name with the dropped column; a value of
                                ' True marks the move as finished.
                                nDataRow.Item("DBKey") = "Display_Nutrient_Specs"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            ' Saves the DBDate stamp and the new flag row together.
                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        ' Already flagged, so the step reports success without touching Feeds.
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            AlterFeedsTableMFDisplay_Nutrient_Specs = bReturnVal
        End Try
    End Function

    Private Function UpdatedDefaultTAGIDSetToBlank(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("TAGBlank")
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        sSelect = "UPDATE Feeds SET TAG_ID = '' WHERE TAG_ID IS NULL"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(294)
                        End If

                        If bReturnVal Then
                            sSelect = "UPDATE CompositeFeeds SET TAG_ID = '' WHERE TAG_ID IS NULL"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(295)
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "TAGBlank"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            UpdatedDefaultTAGIDSetToBlank = bReturnVal
        End Try
    End Function


    ''' <summary>
    ''' Fills defaults for null JALNENEX source fields in Feeds, guarded by JALNENEXSourceNameDate.
    ''' Only nulls are replaced; existing values, including empty strings, stay.
    ''' </summary>
    Private Function UpdateDefaultJALNENEXSourceIDAndName(ByRef sErrorMsg As String) As Boolean
        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                ' The step's SQL runs only after the connection opens; otherwise the database
                ' error is returned at once.
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("JALNENEXSourceNameDate")
                    ' A missing JALNENEXSourceNameDate row reads as an empty string and lets the
                    ' defaults run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then
                        ' Update the created date column in feeds and compositefeeds table
                        sSelect = "UPDATE Feeds SET JALNENEX_SourceID = 'NONE' where JALNENEX_SourceID IS NULL"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            ' A failed SourceID default appends lang strings 296 and 299 after the
                            ' database text and stops the remaining statements.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(296) & Space(1) & mGlobal.GetLangString(299)
                        End If

                        If bReturnVal Then
                            ' Same placeholder for the name; existing names, including empty
                            ' strings, are not matched by IS NULL and stay as they are.
                            sSelect = "UPDATE Feeds SET JALNENEX_Name = 'NONE' where JALNENEX_Name IS NULL"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(297) & Space(1) & mGlobal.GetLangString(299)
                            End If
                        End If

                        If bReturnVal Then
                            If .DatabaseType = DataSourceType.SQLServer Then
                                sSelect = "UPDATE Feeds SET JALNENEX_CreateDate = '1/1/1900' where JALNENEX_CreateDate IS NULL"
                            End If

                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(298) & Space(1) & mGlobal.GetLangString(299)
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' Writing this key stops the three defaults from running again on
                                ' later validations.
                                nDataRow.Item("DBKey") = "JALNENEXSourceNameDate"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If
                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDefaultJALNENEXSourceIDAndName = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Composite counterpart, guarded by CompFeedsJALNENEXSourceNameDate. SourceID and Name are
    ''' matched on an empty string rather than null, so null values there stay. The create date is
    ''' matched on null.
    ''' </summary>
    Private Function UpdateDefaultCompositeFeedsJALNENEXSourceIDAndName(ByRef sErrorMsg As String) As Boolean
        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("CompFeedsJALNENEXSourceNameDate")
                    ' A missing CompFeedsJALNENEXSourceNameDate row reads as an empty string and
                    ' lets the defaults run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then
                        ' Update the created date column in feeds and compositefeeds table
                        sSelect = "UPDATE CompositeFeeds SET JALNENEX_SourceID = 'NONE' where JALNENEX_SourceID = ''"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(296) & Space(1) & mGlobal.GetLangString(300)
                        End If

                        If bReturnVal Then
                            ' The name is matched the same way, so only blank names become 'NONE'.
                            sSelect = "UPDATE CompositeFeeds SET JALNENEX_Name = 'NONE' where JALNENEX_Name = ''"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(297) & Space(1) & mGlobal.GetLangString(300)
                            End If
                        End If

                        If bReturnVal Then
                            ' Unlike the two text columns, the create date is tested with IS NULL;
                            ' rows with any existing date keep it.
                            sSelect = "UPDATE CompositeFeeds SET JALNENEX_CreateDate = '1/1/1900' where JALNENEX_CreateDate IS NULL"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(297) & Space(1) & mGlobal.GetLangString(300)
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' The composite defaults have their own key, separate from the
                                ' Feeds defaults, so either can complete on its own.
                                nDataRow.Item("DBKey") = "CompFeedsJALNENEXSourceNameDate"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If
                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDefaultCompositeFeedsJALNENEXSourceIDAndName = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Fills CompositeFeeds.Product_Type with 'Supplement' where it is null and records the
    ''' TAGProductType key; no TAG column is changed here.
    ''' </summary>
    Private Function UpdateDefaultTAGAndProductType(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("TAGProductType")
                    ' A missing TAGProductType row reads as an empty string and lets the default
                    ' run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        ' Only null types are filled; an empty string or any other existing type
                        ' stays as it is.
                        sSelect = "UPDATE CompositeFeeds SET Product_Type = 'Supplement' where Product_Type is null"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            ' A failure appends lang strings 305 and 300, and no flag is written,
                            ' so the default is attempted again next time.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(305) & Space(1) & mGlobal.GetLangString(300)
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' Once this key is True the composite default is not applied
                                ' again, even to rows added later with a null type.
                                nDataRow.Item("DBKey") = "TAGProductType"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDefaultTAGAndProductType = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Fills Feeds.Product_Type with 'Supplement' where it is null and records the
    ''' ProductTypeInFeeds key, using the same read-flag, update, stamp and save pattern as the
    ''' composite version.
    ''' </summary>
    Private Function UpdateDefaultProductTypeInFeeds(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("ProductTypeInFeeds")
                    ' A missing ProductTypeInFeeds row reads as an empty string and lets the
                    ' default run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        ' Rows whose Product_Type is already set, including to an empty string,
                        ' are not matched by IS NULL.
                        sSelect = "UPDATE Feeds SET Product_Type = 'Supplement' WHERE Product_Type IS NULL"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            ' A failure appends lang strings 305 and 299, so the composite and
                            ' Feeds versions share the first part of the message.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(305) & Space(1) & mGlobal.GetLangString(299)
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' After this key is written, later validations skip the Feeds
                                ' default entirely.
                                nDataRow.Item("DBKey") = "ProductTypeInFeeds"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDefaultProductTypeInFeeds = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Zero-fills thirteen nutrient columns, first in Feeds_Chemical_II and then in
    ''' CompositeFeeds_Chemical_II, guarded by the NewNutValues key. A failure in the first table
    ''' skips the second, and no flag is written.
    ''' </summary>
    Private Function UpdateNewNutrientValues(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("NewNutValues")
                    ' A missing NewNutValues row reads as an empty string and lets both updates
                    ' run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        ' The WHERE requires all thirteen columns to be null: a row with CP_NPN =
                        ' 1.5 and the other twelve null is left unchanged, nulls included.
                        sSelect = "UPDATE Feeds_Chemical_II SET CP_NPN = 0,BMD=0,Sulfamethazine=0,Laidlomycin=0,Poloxalene=0,Ractopamine=0,Menadione=0,Vit_C=0,Riboflavin=0,PantothenicAcid=0,Pyridoxine=0,FolicAcid=0,Vit_B12=0 where CP_NPN is null and BMD is null and Sulfamethazine is null and Laidlomycin is null and Poloxalene is null and Ractopamine is null and Menadione is null and Vit_C is null and Riboflavin is null and PantothenicAcid is null and Pyridoxine is null and FolicAcid is null and Vit_B12 is null"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            ' A failure on the feed table appends lang strings 306 and 307.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(306) & Space(1) & mGlobal.GetLangString(307)
                        End If

                        If bReturnVal Then
                            ' Same all-null rule on the composite table; a failure there appends
                            ' lang strings 306 and 308.
                            sSelect = "UPDATE CompositeFeeds_Chemical_II SET CP_NPN = 0,BMD=0,Sulfamethazine=0,Laidlomycin=0,Poloxalene=0,Ractopamine=0,Menadione=0,Vit_C=0,Riboflavin=0,PantothenicAcid=0,Pyridoxine=0,FolicAcid=0,Vit_B12=0 where CP_NPN is null and BMD is null and Sulfamethazine is null and Laidlomycin is null and Poloxalene is null and Ractopamine is null and Menadione is null and Vit_C is null and Riboflavin is null and PantothenicAcid is null and Pyridoxine is null and FolicAcid is null and Vit_B12 is null"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString(306) & Space(1) & mGlobal.GetLangString(308)
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' Written only after both tables were updated without a database
                                ' error.
                                nDataRow.Item("DBKey") = "NewNutValues"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateNewNutrientValues = bReturnVal
        End Try
    End Function


    ''' <summary>
    ''' Copies DHA and EPA from Feeds_Chemical_II into Feeds_Chemical over a four-column join, then
    ''' drops both columns from Feeds_Chemical_II, guarded by the AlterDHAEPAF key. The copies are
    ''' skipped when Feeds has no rows, and each drop runs only after everything before it
    ''' succeeded.
    ''' </summary>
    Private Function AlterFeeds_Chemical_II(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AlterDHAEPAF")
                    ' A missing AlterDHAEPAF row reads as an empty string, so the copy and drops
                    ' run on a first pass.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then
                        ' Check if there are any records in Feeds table before dropping the column
                        Dim nvCount As Integer
                        sSelect = "SELECT COUNT(*) FROM Feeds"
                        ' Counts Feeds rather than either chemical table; with zero feeds the two
                        ' copies are skipped, yet the drops below still run.
                        nvCount = moGlobalGen.CInt1(.ExecuteQuery(CommandType.ExecuteScalar, sSelect))
                        If nvCount > 0 Then
                            'update the DHA column values from feeds_chemical_II to feeds_chemical because the column data type was mistaken in feeds_chemcial table
                            sSelect = "UPDATE Feeds_Chemical INNER JOIN Feeds_Chemical_II " & _
                                              " ON (Feeds_Chemical.Mill_ID = Feeds_Chemical_II.Mill_ID) AND (Feeds_Chemical.SourceID = Feeds_Chemical_II.SourceID) AND (Feeds_Chemical.FeedName = Feeds_Chemical_II.FeedName) AND (Feeds_Chemical.Source = Feeds_Chemical_II.Source) " & _
                                              " SET Feeds_Chemical.DHA = Feeds_Chemical_II.DHA"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping DHA Column in Feeds_Chemical_II table")
                            End If

                            If bReturnVal Then
                                'update the EPA column values from feeds_chemical_II to feeds_chemical because the column data type was mistaken in feeds_chemcial table
                                sSelect = "UPDATE Feeds_Chemical INNER JOIN Feeds_Chemical_II " & _
                                                  " ON (Feeds_Chemical.Mill_ID = Feeds_Chemical_II.Mill_ID) AND (Feeds_Chemical.SourceID = Feeds_Chemical_II.SourceID) AND (Feeds_Chemical.FeedName = Feeds_Chemical_II.FeedName) AND (Feeds_Chemical.Source = Feeds_Chemical_II.Source) " & _
                                                  " SET Feeds_Chemical.EPA = Feeds_Chemical_II.EPA"
                                ' EPA is copied over the same join, only after the DHA copy
                                ' succeeded.
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                                If .ErrorMsg = "" Then
                                    bReturnVal = True
                                Else
                                    bReturnVal = False
                                    sErrorMsg = .ErrorMsg
                                    sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping DHA Column in Feeds_Chemical_II table")
                                End If
                            End If
                        Else
                            ' No feeds means nothing to copy, which counts as success so the drops
                            ' can proceed.
                            bReturnVal = True
                        End If


                        If bReturnVal Then
                            ' The drops come only after both copies succeed, because dropping
                            ' first would lose the _II values the copies read.
                            sSelect = "ALTER TABLE Feeds_Chemical_II DROP COLUMN DHA"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping DHA Column in Feeds_Chemical_II table")
                            End If
                        End If

                        If bReturnVal Then
                            ' The EPA drop follows a successful DHA drop; if it fails, the flag is
                            ' not written and the next run starts again with the copies.
                            sSelect = "ALTER TABLE Feeds_Chemical_II DROP COLUMN EPA"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping EPA Column in Feeds_Chemical_II table")
                            End If
                        End If


                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' This key marks the copy and both drops as done, so a later run
                                ' does not reference the dropped columns.
                                nDataRow.Item("DBKey") = "AlterDHAEPAF"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            AlterFeeds_Chemical_II = bReturnVal
        End Try
    End Function


    ''' <summary>
    ''' Composite counterpart of AlterFeeds_Chemical_II: copies DHA and EPA from
    ''' CompositeFeeds_Chemical_II into CompositeFeeds_Chemical over a seven-column join, drops both
    ''' columns from the _II table, and records the AlterDHAEPAC key.
    ''' </summary>
    Private Function AlterCompositeFeeds_Chemical_II(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AlterDHAEPAC")
                    ' A missing AlterDHAEPAC row reads as an empty string and lets the copies and
                    ' drops run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then
                        'Check if there are any records in the CompositeFeeds_Chemical_II table and then update the values
                        Dim nvCount As Integer
                        sSelect = "SELECT COUNT(*) FROM CompositeFeeds_Chemical_II"
                        ' With no composite rows, the copies are skipped and the columns are
                        ' dropped straight away.
                        nvCount = moGlobalGen.CInt1(.ExecuteQuery(CommandType.ExecuteScalar, sSelect))
                        If nvCount > 0 Then

                            ' Seven key columns must all match, adding CompositeName, FeedMill_ID
                            ' and FeedSourceID to the feed keys; unmatched rows keep their own
                            ' DHA.
                            sSelect = "UPDATE CompositeFeeds_Chemical INNER JOIN CompositeFeeds_Chemical_II " & _
                                      " ON (CompositeFeeds_Chemical.Mill_ID = CompositeFeeds_Chemical_II.Mill_ID) AND (CompositeFeeds_Chemical.SourceID = CompositeFeeds_Chemical_II.SourceID) AND (CompositeFeeds_Chemical.CompositeName = CompositeFeeds_Chemical_II.CompositeName) AND (CompositeFeeds_Chemical.FeedMill_ID = CompositeFeeds_Chemical_II.FeedMill_ID) And (CompositeFeeds_Chemical.FeedSourceID = CompositeFeeds_Chemical_II.FeedSourceID) AND (CompositeFeeds_Chemical.FeedName = CompositeFeeds_Chemical_II.FeedName) AND (CompositeFeeds_Chemical.Source = CompositeFeeds_Chemical_II.Source) " & _
                                      " SET CompositeFeeds_Chemical.DHA = CompositeFeeds_Chemical_II.DHA"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping DHA Column in CompositeFeeds_Chemical_II table")
                            End If

                            If bReturnVal Then
                                ' EPA is copied over the same seven-column join once the DHA copy
                                ' has succeeded.
                                sSelect = "UPDATE CompositeFeeds_Chemical INNER JOIN CompositeFeeds_Chemical_II " & _
                                          " ON (CompositeFeeds_Chemical.Mill_ID = CompositeFeeds_Chemical_II.Mill_ID) AND (CompositeFeeds_Chemical.SourceID = CompositeFeeds_Chemical_II.SourceID) AND (CompositeFeeds_Chemical.CompositeName = CompositeFeeds_Chemical_II.CompositeName) AND (CompositeFeeds_Chemical.FeedMill_ID = CompositeFeeds_Chemical_II.FeedMill_ID) And (CompositeFeeds_Chemical.FeedSourceID = CompositeFeeds_Chemical_II.FeedSourceID) AND (CompositeFeeds_Chemical.FeedName = CompositeFeeds_Chemical_II.FeedName) AND (CompositeFeeds_Chemical.Source = CompositeFeeds_Chemical_II.Source) " & _
                                          " SET CompositeFeeds_Chemical.EPA = CompositeFeeds_Chemical_II.EPA"
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                                If .ErrorMsg = "" Then
                                    bReturnVal = True
                                Else
                                    bReturnVal = False
                                    sErrorMsg = .ErrorMsg
                                    sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping DHA Column in CompositeFeeds_Chemical_II table")
                                End If
                            End If
                        Else
                            ' An empty _II table has nothing to copy, which counts as success so
                            ' the drops still run.
                            bReturnVal = True
                        End If
                        If bReturnVal Then
                            ' Drops DHA only after both copies succeeded, so no _II value is lost
                            ' before it has been read.
                            sSelect = "ALTER TABLE CompositeFeeds_Chemical_II DROP COLUMN DHA"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping DHA Column in Feeds_Chemical_II table")
                            End If
                        End If

                        If bReturnVal Then
                            ' The EPA drop follows a successful DHA drop.
                            sSelect = "ALTER TABLE CompositeFeeds_Chemical_II DROP COLUMN EPA"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while dropping EPA Column in CompositeFeeds_Chemical_II table")
                            End If
                        End If


                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' This key marks the composite copy and drops as done.
                                nDataRow.Item("DBKey") = "AlterDHAEPAC"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            AlterCompositeFeeds_Chemical_II = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Rescales Feeds_Chemical DHA and EPA from percent of EE to percent of total fatty acids,
    ''' resetting to 0 the rows where a divisor or the value is zero. The four statements and the
    ''' two DBInfo flags run inside one transaction that is committed only when every part reports
    ''' no error.
    ''' </summary>
    Private Function UpdateDHAAndEPAValuesToPerTFA(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""
        Dim sDBEPAValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2DHA Updated")
                    ' Reads the first of two flags; both are written together at the end of a
                    ' successful run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2EPA Updated")
                    sDBEPAValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    ' Both keys must be not TRUE for the conversion to run; if either one reads
                    ' TRUE the whole step is skipped and returns True.
                    If UCase(sDBValue.Trim) <> "TRUE" And UCase(sDBEPAValue.Trim) <> "TRUE" Then
                        ' The conversions and their flags are kept or dropped together: a conversion
                        ' left done without the flags would be divided again on the next run.
                        .BeginTrans()

                        'Query to combine the DHA nutrients from Percent EE to Percent TFA 
                        sSelect = "UPDATE Feeds_Chemical SET DHA = ((DHA / ((TFA_EE/100)* EE)) * 100) WHERE TFA_EE <> 0 and DHA <> 0 and EE <> 0"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating DHA values  ")
                        End If

                        If bReturnVal Then
                            ' Runs after the division and resets to 0 the rows it skipped. A null
                            ' in those columns makes a comparison unknown, so such a row is reset
                            ' here only when another of the three is zero.
                            sSelect = "UPDATE Feeds_Chemical SET DHA = 0 WHERE (TFA_EE = 0 or DHA = 0 or EE = 0)"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating DHA values 0 ")
                            End If

                            If bReturnVal Then
                                'Updating percent TFa for EPA
                                sSelect = "UPDATE Feeds_Chemical  SET EPA = ((EPA / ((TFA_EE/100)* EE)) * 100) WHERE TFA_EE <> 0 and EPA <> 0 and EE <> 0"
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                                If .ErrorMsg = "" Then
                                    bReturnVal = True
                                Else
                                    bReturnVal = False
                                    sErrorMsg = .ErrorMsg
                                    sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating EPA values  ")
                                End If
                            End If

                            If bReturnVal Then
                                ' Resets EPA to 0 where TFA_EE, EPA or EE is zero, matching the
                                ' DHA reset above.
                                sSelect = "UPDATE Feeds_Chemical SET EPA = 0 WHERE (TFA_EE = 0 or EPA = 0 or EE = 0)"
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                                If .ErrorMsg = "" Then
                                    bReturnVal = True
                                Else
                                    bReturnVal = False
                                    sErrorMsg = .ErrorMsg
                                    sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating DHA values 0 ")
                                End If
                            End If

                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                ' Adds both flag rows to the same change set, so they are saved in
                                ' one call.
                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "2DHA Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "2EPA Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        If bReturnVal Then
                            ' CommitTrans's Boolean becomes the step result; if the commit fails,
                            ' its ErrorMsg is returned as the step error.
                            bReturnVal = .CommitTrans()
                            If Not bReturnVal Then sErrorMsg = .ErrorMsg
                        Else
                            ' Undoes the statements run since BeginTrans when any of them or the
                            ' flag save reported an error.
                            .RollbackTrans()
                        End If
                        ' Closes whether the transaction was committed or rolled back.
                        .CloseConnection()
                    Else
                        ' The flags already read TRUE, so the step reports success without opening
                        ' a transaction.
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDHAAndEPAValuesToPerTFA = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Composite counterpart of UpdateDHAAndEPAValuesToPerTFA: rescales CompositeFeeds_Chemical DHA
    ''' and EPA to percent of TFA, zeroes rows with a zero divisor or value, and writes the
    ''' CompositeFeedDHA Updated and CompositeFeedEPA Updated keys within one transaction.
    ''' </summary>
    Private Function UpdateDHAAndEPACompositeFeedsValues(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""
        Dim sDBEPAValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("CompositeFeedDHA Updated")
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("CompositeFeedEPA Updated")
                    sDBEPAValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    ' Both composite keys must be not TRUE; either one set skips the step as done.
                    If UCase(sDBValue.Trim) <> "TRUE" And UCase(sDBEPAValue.Trim) <> "TRUE" Then
                        ' The conversions and their flags are kept or dropped together: a conversion
                        ' left done without the flags would be divided again on the next run.
                        .BeginTrans()

                        'Query to combine the DHA nutrients from Percent EE to Percent TFA 
                        sSelect = "UPDATE CompositeFeeds_Chemical SET DHA = ((DHA / ((TFA_EE/100)* EE)) * 100) WHERE TFA_EE <> 0 and DHA <> 0 and EE <> 0"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating DHA values  ")
                        End If

                        If bReturnVal Then
                            ' Resets DHA to 0 for the rows the division skipped because a divisor
                            ' or DHA was zero.
                            sSelect = "UPDATE CompositeFeeds_Chemical SET DHA = 0 WHERE (TFA_EE = 0 or DHA = 0 or EE = 0)"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating DHA values 0 ")
                            End If

                            If bReturnVal Then
                                'Updating percent TFa for EPA
                                sSelect = "UPDATE CompositeFeeds_Chemical  SET EPA = ((EPA / ((TFA_EE/100)* EE)) * 100) WHERE TFA_EE <> 0 and EPA <> 0 and EE <> 0"
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                                If .ErrorMsg = "" Then
                                    bReturnVal = True
                                Else
                                    bReturnVal = False
                                    sErrorMsg = .ErrorMsg
                                    sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating EPA values  ")
                                End If
                            End If

                            If bReturnVal Then
                                ' Resets EPA to 0 where TFA_EE, EPA or EE is zero.
                                sSelect = "UPDATE CompositeFeeds_Chemical SET EPA = 0 WHERE (TFA_EE = 0 or EPA = 0 or EE = 0)"
                                .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                                If .ErrorMsg = "" Then
                                    bReturnVal = True
                                Else
                                    bReturnVal = False
                                    sErrorMsg = .ErrorMsg
                                    sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating DHA values 0 ")
                                End If
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' Both composite flag rows go into one change set inside the same
                                ' transaction as the conversion.
                                nDataRow.Item("DBKey") = "CompositeFeedDHA Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "CompositeFeedEPA Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        If bReturnVal Then
                            ' The commit result decides the step result; a failed commit passes
                            ' its ErrorMsg back.
                            bReturnVal = .CommitTrans()
                            If Not bReturnVal Then sErrorMsg = .ErrorMsg
                        Else
                            ' Rolls back the composite conversion and flag save when any part
                            ' failed.
                            .RollbackTrans()
                        End If
                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDHAAndEPACompositeFeedsValues = bReturnVal
        End Try
    End Function


    ''' <summary>
    ''' Copies OtherLipid_ID into C18_4_ID, DHA_ID, EPA_ID and DPA_ID for every row of
    ''' Feeds_Chemical and then CompositeFeeds_Chemical, and writes four DBInfo keys together once
    ''' both updates succeed.
    ''' </summary>
    Private Function UpdateMasterFeedbank_IDFAs_Values(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBC18_4_IDFAsDiffer As String = ""
        Dim sDBDHA_IDFAsDiffer As String = ""
        Dim sDBEPA_IDFAsDiffer As String = ""
        Dim sDBDPA_IDFAsDiffer As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("C18_4_ID Updated")
                    ' Reads the first of four keys; all four are written at the same time at the
                    ' end of a successful run.
                    sDBC18_4_IDFAsDiffer = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DHA_ID Updated")
                    sDBDHA_IDFAsDiffer = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("EPA_ID Updated")
                    sDBEPA_IDFAsDiffer = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DPA_ID Updated")
                    sDBDPA_IDFAsDiffer = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    ' All four keys must be not TRUE; a single TRUE among them skips the whole
                    ' step and returns True.
                    If UCase(sDBC18_4_IDFAsDiffer.Trim) <> "TRUE" And UCase(sDBDHA_IDFAsDiffer.Trim) <> "TRUE" And UCase(sDBEPA_IDFAsDiffer.Trim) <> "TRUE" And UCase(sDBDPA_IDFAsDiffer.Trim) <> "TRUE" Then

                        ' No WHERE clause, so any values already in the four ID columns are
                        ' replaced by OtherLipid_ID in every Feeds_Chemical row.
                        sSelect = "UPDATE Feeds_Chemical SET C18_4_ID = OtherLipid_ID,DHA_ID = OtherLipid_ID,EPA_ID = OtherLipid_ID,DPA_ID = OtherLipid_ID"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating IDFA values")
                        End If

                        If bReturnVal Then
                            ' Same copy for CompositeFeeds_Chemical, run only after the feed table
                            ' succeeded.
                            sSelect = "UPDATE CompositeFeeds_Chemical SET C18_4_ID = OtherLipid_ID,DHA_ID = OtherLipid_ID,EPA_ID = OtherLipid_ID,DPA_ID = OtherLipid_ID"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating IDFA values")
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' The four keys are added one after another to the same change set
                                ' and saved in one call.
                                nDataRow.Item("DBKey") = "C18_4_ID Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing

                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "DHA_ID Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing

                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "EPA_ID Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing

                                nDataRow = nDataTable.NewRow
                                nDataRow.Item("DBKey") = "DPA_ID Updated"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateMasterFeedbank_IDFAs_Values = bReturnVal
        End Try
    End Function


    ''' <summary>
    ''' Zero-fills new nutrient columns in four chemical tables and CompositeFeeds.Density where
    ''' null, across five statements guarded by the DefaultNutValuesDensity key. A failing statement
    ''' stops the ones after it, and no flag is written.
    ''' </summary>
    Private Function UpdateDefaultValuesToNewNutrient(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DefaultNutValuesDensity")
                    ' A missing DefaultNutValuesDensity row reads as an empty string and lets the
                    ' five updates run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then

                        ' Both C18_4 and DPA must be null for a row to change; a row with only DPA
                        ' null keeps that null.
                        sSelect = "UPDATE Feeds_Chemical SET C18_4 = 0,DPA=0 where C18_4 is null and DPA is null"
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating New nutrient values in Feeds_Chemical table")
                        End If

                        If bReturnVal Then
                            ' All four columns must be null for a row to change; a row with only
                            ' GPN null keeps that null.
                            sSelect = "UPDATE Feeds_Chemical_II SET Calibrate_Starch = 0,Calibrate_Fiber=0,GPN=0,FPN=0 where Calibrate_Starch is null and Calibrate_Fiber is null and GPN is null and FPN is null"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating New nutrient values in Feeds_Chemical_II table")
                            End If
                        End If

                        If bReturnVal Then
                            'set default density value as 0 for all the records in compositeFeeds table.
                            sSelect = "UPDATE CompositeFeeds SET Density=0 where Density is null"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating New nutrient values in CompositeFeeds_Chemical table")
                            End If
                        End If

                        If bReturnVal Then
                            ' Composite counterpart of the C18_4/DPA fill, with the same both-null
                            ' rule.
                            sSelect = "UPDATE CompositeFeeds_Chemical SET C18_4 = 0,DPA=0 where C18_4 is null and DPA is null"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating New nutrient values in CompositeFeeds_Chemical table")
                            End If
                        End If

                        If bReturnVal Then
                            ' Composite counterpart of the _II fill, with the same all-four-null
                            ' rule.
                            sSelect = "UPDATE CompositeFeeds_Chemical_II SET Calibrate_Starch = 0,Calibrate_Fiber=0,GPN=0,FPN=0 where Calibrate_Starch is null and Calibrate_Fiber is null and GPN is null and FPN is null"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating New nutrient values in CompositeFeeds_Chemical_II table")
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' One key covers all five statements, so a partial run repeats
                                ' them all next time; each one only touches rows that are still
                                ' null.
                                nDataRow.Item("DBKey") = "DefaultNutValuesDensity"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDefaultValuesToNewNutrient = bReturnVal
        End Try
    End Function


    ''' <summary>
    ''' Recomputes OtherLipid as 100 minus the sum of thirteen fatty acids for every row of
    ''' Feeds_Chemical and CompositeFeeds_Chemical, clamps results at or below zero to 0, and
    ''' records the 2OtherLipidValues key.
    ''' </summary>
    Private Function UpdateOtherLipidValues(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then

                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("2OtherLipidValues")
                    ' A missing 2OtherLipidValues row reads as an empty string and lets the
                    ' recomputation run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then
                        'update the otherlipid value in Feeds table 
                        sSelect = "UPDATE Feeds_Chemical SET OtherLipid = (100 - (C12_0 + C14_0 + C16_0+ C16_1 + C18_0 + C18_1_Trans + C18_1_Cis + C18_2+ C18_3 + C18_4 + DHA + EPA + DPA))"
                        ' No WHERE clause: every row is recomputed. Example: acids summing to 92.5
                        ' give OtherLipid 7.5, while a null in any of the thirteen columns makes
                        ' the whole expression null.
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)

                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating OtherLipid nutrient values in Feeds_Data_1 table")
                        End If

                        If bReturnVal Then
                            ' Clamps negatives: a sum of 103 gives -3, which is reset here to 0. A
                            ' null result is not <= 0 and stays null.
                            sSelect = "UPDATE Feeds_Chemical SET OtherLipid = 0 WHERE OtherLipid <= 0"

                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating OtherLipid nutrient values in Feeds_Data_1 table")
                            End If
                        End If


                        'update the otherlipid value in compositeFeeds table 
                        If bReturnVal Then
                            ' Same 100-minus-sum rule for the composite table, run after the feed
                            ' table's clamp succeeded.
                            sSelect = "UPDATE CompositeFeeds_Chemical SET OtherLipid = (100 - (C12_0 + C14_0 + C16_0+ C16_1 + C18_0 + C18_1_Trans + C18_1_Cis + C18_2+ C18_3 + C18_4 + DHA + EPA + DPA))"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating OtherLipid nutrient values in CompositeFeeds_Chemical table")
                            End If
                        End If

                        If bReturnVal Then

                            ' Clamps composite results at or below zero to 0, as for feeds.
                            sSelect = "UPDATE CompositeFeeds_Chemical SET OtherLipid = 0 WHERE OtherLipid <= 0"
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                                sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating OtherLipid nutrient values in CompositeFeeds_Chemical table")
                            End If
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' Written only after all four statements succeeded.
                                nDataRow.Item("DBKey") = "2OtherLipidValues"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If

                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If

                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateOtherLipidValues = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Sets the Jet "Allow Zero Length" property on every column of every table reachable through
    ''' an ADOX catalog, guarded by the AllowZeroLength key, then stamps DBDate and writes the key.
    ''' It works on a second ADODB connection built from moDatabse's Access connection string.
    ''' </summary>
    Private Function UpdateStringColumnsAllowZeroLength(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""

        ' ADODB and ADOX objects are used here instead of moDatabse's SQL calls, because column
        ' properties are reached through the catalog rather than through SQL statements.
        Dim objConnection As New Connection
        Dim objCat As New Catalog
        Dim objTables As Table
        Dim colCol As Column
        Dim colStrings As New System.Collections.Generic.List(Of String)
        Dim colDropCols As New System.Collections.Generic.List(Of String)
        Dim strSQL As String
        Try
            With moDatabse
                If .OpenConnection Then
                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("AllowZeroLength")
                    ' A missing AllowZeroLength row reads as an empty string and lets the catalog
                    ' pass run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then
                        ' Reuses the Access connection string, so the catalog opens the same
                        ' database file that moDatabse has open.
                        strSQL = .AccessConnection.ConnectionString

                        'connect to database
                        Try
                            ' Opened alongside moDatabse's own open connection; a failure here is
                            ' reported through moException and does not leave this block.
                            objConnection.Open(strSQL)
                        Catch ex As Exception
                            moException.HandleException(ex)
                        End Try

                        ' Binding the catalog to the connection exposes its Tables and Columns
                        ' collections for the loops below.
                        objCat.ActiveConnection = objConnection

                        'loops through each table
                        For Each objTables In objCat.Tables
                            'set all columns to 'allow zero length'
                            For Each colCol In objTables.Columns
                                Try
                                    ' "Jet OLEDB:Allow Zero Length" is a Jet provider column
                                    ' property; True lets a text column store an empty string
                                    ' instead of requiring null or text.
                                    colCol.Properties("Jet OLEDB:Allow Zero Length").Value = True
                                Catch ex As Exception
                                    ' A column that rejects the property is reported and skipped,
                                    ' and the loop goes on with the next column.
                                    moException.HandleException(ex)
                                End Try
                            Next

                        Next

                        ' Closes only the ADODB connection; moDatabse's connection stays open for
                        ' the flag save below.
                        objConnection.Close()
                        'end the database objects
                        objCat = Nothing
                        objConnection = Nothing

                        ' Set once the loops end, whatever happened to individual columns, since
                        ' per-column failures have only been reported.
                        bReturnVal = True

                        With moDatabse
                            If bReturnVal Then
                                sSelect = "SELECT * FROM DBInfo"
                                nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                                If Not nDataTable Is Nothing Then
                                    If nDataTable.Rows.Count > 0 Then
                                        nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                        If nDataRows.Length > 0 Then
                                            sDBEntry = Now.Date
                                            nDataRows(0).Item("DBValue") = sDBEntry
                                            nDataRows = Nothing
                                        End If
                                    End If
                                    nDataRow = nDataTable.NewRow
                                    ' Once this key is True the catalog pass is not repeated,
                                    ' including for columns added to the database later.
                                    nDataRow.Item("DBKey") = "AllowZeroLength"
                                    nDataRow.Item("DBValue") = "True"
                                    nDataTable.Rows.Add(nDataRow)
                                    nDataRow = Nothing
                                End If

                                ' Saves the DBDate stamp and the AllowZeroLength flag row as one
                                ' change set.
                                .Save_To_Database(nDataTable.GetChanges, sSelect)
                                If .ErrorMsg = "" Then
                                    bReturnVal = True
                                Else
                                    bReturnVal = False
                                    sErrorMsg = .ErrorMsg
                                End If
                            End If

                            .CloseConnection()
                        End With
                        .CloseConnection()

                    Else
                        bReturnVal = True
                    End If
                Else
                    bReturnVal = False
                    sErrorMsg = cInit.Database.ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateStringColumnsAllowZeroLength = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Copies Display_Formula from Feeds into the CompositeFeeds rows whose CompositeName matches a
    ''' feed's FeedName under the same Source, SourceID and Mill_ID, then records the
    ''' DisplayFormulaCF key.
    ''' </summary>
    Private Function UpdateDisplayFormulaInCompositeFeeds(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False
        Dim sSelect As String = ""
        Dim sDBValue As String = ""

        Dim nDataTable As DataTable = Nothing
        Dim nDataRows() As DataRow
        Dim nDataRow As DataRow
        Dim sDBEntry As String = ""
        Try
            With moDatabse
                If .OpenConnection Then

                    ' Log the Execution
                    sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DisplayFormulaCF")
                    ' A missing DisplayFormulaCF row reads as an empty string and lets the copy
                    ' run.
                    sDBValue = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    If UCase(sDBValue.Trim) <> "TRUE" Then
                        'update the Display_Formula column value in Compositefeeds table for already added composite feed as per feed
                        sSelect = "UPDATE CompositeFeeds INNER JOIN Feeds  ON CompositeFeeds.Source = Feeds.Source AND CompositeFeeds.SourceID = Feeds.SourceID AND CompositeFeeds.CompositeName = Feeds.FeedName AND CompositeFeeds.Mill_ID = Feeds.Mill_ID " & _
                                  " SET CompositeFeeds.Display_Formula = Feeds.Display_Formula"
                        ' Composite rows without a matching feed keep their Display_Formula;
                        ' matched rows take the feed's value even if they already held one.
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSelect)

                        If .ErrorMsg = "" Then
                            bReturnVal = True
                        Else
                            bReturnVal = False
                            sErrorMsg = .ErrorMsg
                            ' A failure appends its own text after the database message, and no
                            ' flag is written, so the copy is tried again next time.
                            sErrorMsg = sErrorMsg & vbCrLf & vbCrLf & mGlobal.GetLangString("Error occured while updating Display_Formula values in CompositeFeeds table")
                        End If

                        If bReturnVal Then
                            sSelect = "SELECT * FROM DBInfo"
                            nDataTable = .GetDataTableUsingDataReader(sSelect, "DBInfo")
                            If Not nDataTable Is Nothing Then
                                If nDataTable.Rows.Count > 0 Then
                                    nDataRows = nDataTable.Select("DBKey=" & moGlobalGen.QuotedString("DBDate"))
                                    If nDataRows.Length > 0 Then
                                        sDBEntry = Now.Date
                                        nDataRows(0).Item("DBValue") = sDBEntry
                                        nDataRows = Nothing
                                    End If
                                End If
                                nDataRow = nDataTable.NewRow
                                ' After this key is written, later validations do not recopy
                                ' Display_Formula from Feeds.
                                nDataRow.Item("DBKey") = "DisplayFormulaCF"
                                nDataRow.Item("DBValue") = "True"
                                nDataTable.Rows.Add(nDataRow)
                                nDataRow = Nothing
                            End If

                            .Save_To_Database(nDataTable.GetChanges, sSelect)
                            If .ErrorMsg = "" Then
                                bReturnVal = True
                            Else
                                bReturnVal = False
                                sErrorMsg = .ErrorMsg
                            End If
                        End If
                        .CloseConnection()
                    Else
                        bReturnVal = True
                    End If
                Else
                    bReturnVal = False
                    sErrorMsg = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bReturnVal = False
            sErrorMsg = ex.Message
            moException.HandleException(ex)
        Finally
            UpdateDisplayFormulaInCompositeFeeds = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Public entry point. True means the database is older than expected, or an upgrade step
    ''' failed, and sErrorMsg explains why. False means the database is current or was handled, or
    ''' that an exception occurred.
    ''' </summary>
    Public Function ValidateDBVersion(ByRef sErrorMsg As String) As Boolean

        Dim bReturnVal As Boolean = False

        Try
            ' Delegates the whole check and any upgrades, passing the caller's sErrorMsg through
            ' by reference.
            bReturnVal = CheckDbVersion(sErrorMsg)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The Finally assignment returns False if an exception reaches this method.
            ValidateDBVersion = bReturnVal
        End Try

    End Function

    ''' <summary>
    ''' Reads the DBVersion text from DBInfo into sVersion and stores its numeric form in
    ''' mnCurrentVersion. It returns True when the connection opened and the database reported no
    ''' error; when the connection does not open, sVersion keeps the value it was passed.
    ''' </summary>
    Private Function GetDBVersion(ByRef sVersion As String) As Boolean
        Dim sSelect As String = ""
        Dim bFlag As Boolean = False

        Dim sTempVersion As String = ""
        Try
            ' The DBVersion row holds the version as text; it is the same key the update
            ' statements in CheckDbVersion write.
            sSelect = "SELECT DBValue FROM DBInfo WHERE DBKey =" & moGlobalGen.QuotedString("DBVersion")

            With moDatabse
                If .OpenConnection Then
                    ' A missing DBVersion row yields an empty sVersion.
                    sVersion = "" & .ExecuteQuery(CommandType.ExecuteScalar, sSelect)

                    ' Form the Version with . in place of , as  CSng1 conversion results in error
                    sTempVersion = sVersion
                    cGlobalGen.ReplaceDecimalSymbol(sTempVersion)
                    ' Converting the copy in sTempVersion leaves sVersion as raw text, so callers
                    ' receive what is stored and normalise it themselves.
                    mnCurrentVersion = moGlobalGen.CSng1(sTempVersion)

                    ' ErrorMsg is checked after the read, so a failed query still returns False
                    ' even though sVersion has already been assigned.
                    If .ErrorMsg = "" Then
                        bFlag = True
                    End If
                    ' Closes here, so each caller of GetDBVersion starts its next database work
                    ' with a fresh OpenConnection.
                    .CloseConnection()
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetDBVersion = bFlag
        End Try
    End Function

    Public Sub New()
        ' Every HandleException call in this class goes through this instance, so it is set once
        ' here before any check can run.
        moException.ShowMessage = True
    End Sub
End Class
