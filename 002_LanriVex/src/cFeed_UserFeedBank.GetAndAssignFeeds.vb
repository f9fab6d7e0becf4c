' Reads feed records from every connection of a user feedbank into four shared DataTables, then
' copies each accepted feed into the class's per-feed arrays and its chemical-component structure.
' GetFeedsWithFeedTypeCriteria fills moFeed_Header, moFeed_ChemicalComponents,
' moFeed_ChemicalComponents_II and moFeed_DefaultJalnenex by merging each connection's results
' into them. AssignFeedFromUserFeedbankToStructure must run after that, because it reads only
' those shared tables. It matches child rows to each header row by FeedName, Source, Mill_ID and
' SourceID, then calls a chain of AssignChemicalComponents_ helpers that each fill one group of
' fields for the same feed index.
Imports PriroZo
Imports SSIExportImport
Imports TORTANO
Imports System.Collections.ObjectModel

Imports ZenroMex

Partial Public Class cFeed_UserFeedBank
    Inherits cFeed


#Region "Member Variables"
    'Const

    'Objects

    'variables

    '------ All Function defs for getting feed data


#End Region

#Region "Methods"

    ''' <summary>
    ''' Reads the Feeds, Feeds_Chemical, Feeds_Chemical_II and Feeds_DefaultJalnenex tables from
    ''' each feedbank that opens and validates. It merges them into the module-level tables and
    ''' returns False only when an exception occurs.
    ''' </summary>
    Private Function GetFeedsWithFeedTypeCriteria(ByVal oFeedbank As cFeedbank) As Boolean

        ' Stays False unless the loop over all connections finishes without raising; the Finally
        ' block returns it.
        Dim bGetFeedsWasSuccess As Boolean = False
        'objects
        Dim oFeed_Header As DataTable = Nothing
        Dim oFeed_ChemicalComponents As DataTable = Nothing
        Dim oFeed_ChemicalComponents_II As DataTable = Nothing
        Dim oFeed_DefaultJalnenex As DataTable = Nothing

        'variables
        Dim sFieldNames As String = ""
        Dim sTableName_HDR As String = ""
        Dim sTableName_Chem As String = ""
        Dim sTableName_Chem_II As String = ""
        Dim sTableName_Jalnenex As String = ""
        Dim bOpenedDB As Boolean = False
        Dim sWhere As String = ""
        Dim iCounter As Integer = 0
        Dim iCounter_II As Integer = 0

        Dim oUserFeedbankDatabase As cDatabase = Nothing
        ' Set while a connection is open, so the Finally block can close it if an exception is
        ' raised between OpenConnection and the normal CloseConnection.
        Dim bConnStarted As Boolean = False
        Dim iFeedCounter As Integer = 0


        Try

            If oFeedbank Is Nothing = False Then


                ' Visits connection indexes 0 to NoOfFeedbanks - 1. With zero feedbanks the loop
                ' does not run, the shared tables are left as they were, and the method still
                ' returns True.
                For iCounter_II = 0 To oFeedbank.NoOfFeedbanks - 1

                    ' Holds the current connection in the module-level field, so the Finally block
                    ' closes whichever connection was open when an exception was raised.
                    moUserFeedbankDatabase = oFeedbank.UserFeedbankConnectionObject(iCounter_II)
                    ' Starting with "WHERE 1=1" lets the feed-type filter be appended as " And
                    ' ...". Resetting it for each feedbank keeps the FeedType clause from being
                    ' appended a second time on the next connection.
                    sWhere = " WHERE 1=1 "
                    ' The per-feedbank child tables are reset because the per-header path below
                    ' creates a table on its first result and merges into it afterwards. Without
                    ' this reset, rows from the previous feedbank would be merged in again.
                    oFeed_ChemicalComponents = Nothing
                    oFeed_ChemicalComponents_II = Nothing
                    oFeed_DefaultJalnenex = Nothing

                    With moUserFeedbankDatabase
                        If .OpenConnection Then
                            bConnStarted = True
                            ' If validation fails, nothing is read from this feedbank, but its
                            ' connection is still closed below.
                            If ValidateUserFeedbank(moUserFeedbankDatabase) Then
                                'Feed headers Table
                                sTableName_HDR = " Select * FROM Feeds"

                                ' Feed chemical components Table
                                sTableName_Chem = " Select * FROM Feeds_Chemical"

                                'Feed Chemical components II Table
                                sTableName_Chem_II = " Select * FROM  Feeds_Chemical_II"

                                ''Feed Default Jalnenex Table
                                sTableName_Jalnenex = " Select * FROM Feeds_DefaultJalnenex"


                                ' There are two modes. With a non-empty feed-type table, only
                                ' headers whose FeedType is in the list are read, and child rows
                                ' are fetched per header. Otherwise, all four tables are read
                                ' whole.
                                If Not moFeedTypesToGetFeed Is Nothing Then
                                    If moFeedTypesToGetFeed.Rows.Count > 0 Then
                                        ' The text inside the IN list is produced by
                                        ' mGlobal.GetInQueryString from moFeedTypesToGetFeed and
                                        ' the msFeedType column name.
                                        sWhere = sWhere & " And FeedType In (" & mGlobal.GetInQueryString(moFeedTypesToGetFeed, msFeedType) & ")"

                                        sFieldNames = sTableName_HDR & sWhere
                                        oFeed_Header = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds)

                                        If oFeed_Header Is Nothing = False Then
                                            ' Each header row costs three more queries, one per
                                            ' child table. For example, 4 matching headers lead to
                                            ' 1 header query plus 12 child queries on this
                                            ' connection.
                                            For iFeedCounter = 0 To oFeed_Header.Rows.Count - 1
                                                ' Child rows are keyed by Source, SourceID and
                                                ' FeedName. The "" & prefix turns a DBNull header
                                                ' value into an empty string before it is quoted.
                                                sFieldNames = sTableName_Chem & " WHERE Source = " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item("Source")), False) & " And SourceID=  " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item(msSourceID)), False) & " And FeedName=  " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item(msFeedName)), False)
                                                ' The first result becomes this feedbank's chemical
                                                ' table, and later results are merged into it. The
                                                ' table therefore ends up holding rows for all the
                                                ' filtered headers.
                                                If oFeed_ChemicalComponents Is Nothing Then
                                                    oFeed_ChemicalComponents = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical)
                                                Else
                                                    oFeed_ChemicalComponents.Merge(.GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical))
                                                End If

                                                sFieldNames = sTableName_Jalnenex & " WHERE Source = " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item("Source")), False) & " And SourceID=  " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item(msSourceID)), False) & " And FeedName=  " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item(msFeedName)), False)
                                                If oFeed_DefaultJalnenex Is Nothing Then
                                                    ' The Feeds_DefaultJalnenex rows are read under the
                                                    ' msTable_Feeds_DefAmounts table name.
                                                    oFeed_DefaultJalnenex = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_DefAmounts)
                                                Else
                                                    oFeed_DefaultJalnenex.Merge(.GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_DefAmounts))
                                                End If

                                                sFieldNames = sTableName_Chem_II & " WHERE Source = " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item("Source")), False) & " And SourceID=  " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item(msSourceID)), False) & " And FeedName=  " & moGlobalGen.QuotedString(("" & oFeed_Header.Rows(iFeedCounter).Item(msFeedName)), False)
                                                If oFeed_ChemicalComponents_II Is Nothing Then
                                                    oFeed_ChemicalComponents_II = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical_II)
                                                Else
                                                    oFeed_ChemicalComponents_II.Merge(.GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical_II))
                                                End If
                                            Next iFeedCounter
                                        End If
                                    Else
                                        'Geting by seperate tables. Since values for same feed might in both the tables which we have to merge.
                                        sFieldNames = sTableName_HDR & sWhere
                                        ' An empty feed-type table lands here. sWhere is still
                                        ' only " WHERE 1=1 ", so every header and child row in the
                                        ' feedbank is read.
                                        oFeed_Header = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds)

                                        sFieldNames = sTableName_Chem & sWhere
                                        oFeed_ChemicalComponents = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical)

                                        sFieldNames = sTableName_Jalnenex & sWhere
                                        oFeed_DefaultJalnenex = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_DefAmounts)

                                        sFieldNames = sTableName_Chem_II & sWhere
                                        oFeed_ChemicalComponents_II = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical_II)

                                    End If
                                Else
                                    'Geting by seperate tables. Since values for same feed might in both the tables which we have to merge.
                                    sFieldNames = sTableName_HDR & sWhere
                                    ' With no feed-type table at all, every row of all four tables
                                    ' is read, the same as the empty-list case.
                                    oFeed_Header = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds)

                                    sFieldNames = sTableName_Chem & sWhere
                                    oFeed_ChemicalComponents = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical)

                                    sFieldNames = sTableName_Jalnenex & sWhere
                                    oFeed_DefaultJalnenex = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_DefAmounts)

                                    sFieldNames = sTableName_Chem_II & sWhere
                                    oFeed_ChemicalComponents_II = .GetDataTableUsingDataReader(sFieldNames, msTable_Feeds_Chemical_II)

                                End If

                                ' The first feedbank's header result gives the shared table its
                                ' schema through Clone, which copies structure without rows. The
                                ' rows are added by the Merge below. If the header query gave
                                ' Nothing, Clone raises and the Catch returns False.
                                If moFeed_Header Is Nothing Then
                                    moFeed_Header = oFeed_Header.Clone
                                End If
                                ' In the filtered path, a feedbank with no matching headers leaves
                                ' its child tables Nothing. The shared table then stays Nothing
                                ' until a later feedbank supplies rows.
                                If moFeed_ChemicalComponents Is Nothing Then
                                    If oFeed_ChemicalComponents Is Nothing = False Then
                                        moFeed_ChemicalComponents = oFeed_ChemicalComponents.Clone
                                    End If

                                End If
                                If moFeed_ChemicalComponents_II Is Nothing Then
                                    If oFeed_ChemicalComponents_II Is Nothing = False Then
                                        moFeed_ChemicalComponents_II = oFeed_ChemicalComponents_II.Clone
                                    End If

                                End If
                                If moFeed_DefaultJalnenex Is Nothing Then
                                    If oFeed_DefaultJalnenex Is Nothing = False Then
                                        moFeed_DefaultJalnenex = oFeed_DefaultJalnenex.Clone
                                    End If

                                End If

                                ' DataTable.Merge appends the incoming rows, or overwrites
                                ' existing rows with the same primary key when the table has one.
                                ' This is how rows from all feedbanks collect in one table.
                                If oFeed_Header Is Nothing = False Then
                                    moFeed_Header.Merge(oFeed_Header)
                                End If

                                If oFeed_ChemicalComponents Is Nothing = False Then
                                    moFeed_ChemicalComponents.Merge(oFeed_ChemicalComponents)
                                End If

                                If oFeed_ChemicalComponents_II Is Nothing = False Then
                                    moFeed_ChemicalComponents_II.Merge(oFeed_ChemicalComponents_II)
                                End If

                                If oFeed_DefaultJalnenex Is Nothing = False Then
                                    moFeed_DefaultJalnenex.Merge(oFeed_DefaultJalnenex)
                                End If

                            End If
                            'Reset start connection
                            bConnStarted = False
                            ' The flag is cleared before closing so the Finally block does not
                            ' close this connection a second time.
                            .CloseConnection()
                        End If
                    End With
                Next iCounter_II


            End If

            bGetFeedsWasSuccess = True

        Catch ex As Exception

            bGetFeedsWasSuccess = False
            ' The exception is handed to moException, and the Finally block still closes any open
            ' connection.
            moException.HandleException(ex)
        Finally
            If bConnStarted Then
                moUserFeedbankDatabase.CloseConnection()
            End If
            ' Assigned in Finally, so the result is set on both the success path and the exception
            ' path.
            GetFeedsWithFeedTypeCriteria = bGetFeedsWasSuccess
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds the per-feed structures from the shared tables. For each header row that AddFeed
    ''' accepts, it fills the header fields, then the chemical groups from the first matching row of
    ''' each chemical table, then the optimizer values from the default table. It returns True once
    ''' the loop completes, even if some feeds' chemical assignments stopped early.
    ''' </summary>
    Private Function AssignFeedFromUserFeedbankToStructure() As Boolean

        Dim bValue As Boolean = False

        Dim iFeedCtr As Integer = 0

        Dim dataRowsFeedChemical() As DataRow = Nothing
        Dim odrFeedChemical_II() As DataRow = Nothing
        Dim odrFeedJalnenex() As DataRow = Nothing
        Dim dataRowFeedChemical_II As DataRow = Nothing
        Dim sSearchCriteria As String = ""
        Dim sngDMFeedPrice As Single = 0


        Try

            ' Clearing and reinitialising first makes the feed indexes restart at 0 for this pass.
            muaUserFeedbanksFeeds.Clear()
            InitializeArray()


            'Filter the header file to see that this user feedbank has the feed type we are looking for.
            For Each DataRow As DataRow In moFeed_Header.Rows
                ' iFeedCtr advances only for rows that AddFeed accepts, so an array index counts
                ' accepted feeds, not header rows. For example, if row 0 is rejected and row 1 is
                ' accepted, row 1 goes into slot 0.
                If AddFeed(iFeedCtr, "" & DataRow.Item(msFeedName), "" & DataRow.Item(msSourceID), "" & DataRow.Item(msMill_ID), "" & DataRow.Item("Source")) = True Then
                    ' The status text is language string 167 followed by the feed name. It is
                    ' cleared in the Finally block.
                    RaiseEvent DisplayMessage((GetLangString(167) & "") & DataRow.Item(msFeedName)) ' Reading Feed

                    'General
                    'this is a defined index in solver 4.0
                    Me.FeedName(iFeedCtr) = "" & DataRow.Item(msFeedName)
                    FeedMillID(iFeedCtr) = "" & DataRow.Item(msMill_ID)
                    FeedSource(iFeedCtr) = "" & DataRow.Item("Source")
                    FeedSourceID(iFeedCtr) = "" & DataRow.Item(msSourceID)


                    FeedType(iFeedCtr) = "" & DataRow.Item(msFeedType)
                    LastEditedBy(iFeedCtr) = "" & DataRow.Item(msEditedBy)
                    ' Assigned without the "" & prefix, so a DBNull or date value is passed
                    ' through unchanged.
                    LastEditedOn(iFeedCtr) = DataRow.Item(msLastUpdateDate)
                    FeedNote(iFeedCtr) = "" & DataRow.Item("Notes")

                    ' This value is replaced further down by the unit-dependent price, so the
                    ' later assignment is the one that stays.
                    FeedPrice(iFeedCtr) = moGlobalGen.CSng1("" & DataRow.Item(msFeedPrice))

                    ' Optional header columns are checked with Columns.Contains, so a feedbank
                    ' whose Feeds table lacks them does not raise. In that case the array entry is
                    ' left untouched.
                    If moFeed_Header.Columns.Contains(msFeedLab) = True Then
                        FeedLab(iFeedCtr) = "" & DataRow.Item(msFeedLab)
                    End If
                    If moFeed_Header.Columns.Contains(msFeedLabSampleID) = True Then
                        FeedLabSampleID(iFeedCtr) = "" & DataRow.Item(msFeedLabSampleID)
                    End If

                    If moFeed_Header.Columns.Contains(msSampleSubmissionDate) = True Then
                        If IsDBNull(DataRow.Item(msSampleSubmissionDate)) = False Then
                            ' DBNull and values matching these sentinels are stored as 1/1/1900.
                            ' Any other value keeps only its date part. Both forms are formatted
                            ' by ToShortDateString, which follows the current culture, for example
                            ' "3/5/2021" under en-US.
                            If DataRow.Item(msSampleSubmissionDate) <> "#12:00:00 AM#" And DataRow.Item(msSampleSubmissionDate) <> #1/1/1900# And DataRow.Item(msSampleSubmissionDate) <> "#01/01/0001#" Then
                                SampleSubmissionDate(iFeedCtr) = Date.Parse(DataRow.Item(msSampleSubmissionDate).ToString).Date.ToShortDateString & ""
                            Else
                                SampleSubmissionDate(iFeedCtr) = Date.Parse("1/1/1900").Date.ToShortDateString
                            End If
                        Else
                            SampleSubmissionDate(iFeedCtr) = Date.Parse("1/1/1900").Date.ToShortDateString
                        End If
                    End If

                    'solver 4.1
                    If moFeed_Header.Columns.Contains(msTAG_ID) = True Then
                        TAG_ID(iFeedCtr) = "" & DataRow.Item(msTAG_ID)
                    End If
                    If moFeed_Header.Columns.Contains(msALT_ID_1) = True Then
                        ALT_ID_1(iFeedCtr) = "" & DataRow.Item(msALT_ID_1)
                    End If
                    If moFeed_Header.Columns.Contains(msALT_ID_2) = True Then
                        ALT_ID_2(iFeedCtr) = "" & DataRow.Item(msALT_ID_2)
                    End If
                    If moFeed_Header.Columns.Contains(msALT_ID_3) = True Then
                        ALT_ID_3(iFeedCtr) = "" & DataRow.Item(msALT_ID_3)
                    End If
                    If moFeed_Header.Columns.Contains(msALT_ID_4) = True Then
                        ALT_ID_4(iFeedCtr) = "" & DataRow.Item(msALT_ID_4)
                    End If

                    If moFeed_Header.Columns.Contains(msJALNENEX_SourceID) = True Then
                        ' The JALNENEX source id column is stored in AMTSID.
                        AMTSID(iFeedCtr) = "" & DataRow.Item(msJALNENEX_SourceID)
                    End If
                    If moFeed_Header.Columns.Contains(msJALNENEX_Name) = True Then
                        JALNENEX_Name(iFeedCtr) = "" & DataRow.Item(msJALNENEX_Name)
                    End If
                    If moFeed_Header.Columns.Contains(msJALNENEX_CreateDate) = True Then
                        ' A DBNull create date leaves the array entry untouched instead of storing
                        ' an empty string.
                        If IsDBNull(DataRow.Item(msJALNENEX_CreateDate)) = False Then
                            JALNENEX_CreateDate(iFeedCtr) = "" & DataRow.Item(msJALNENEX_CreateDate)
                        End If
                    End If

                    'Localing Price depending on unit selected.
                    If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                        ' The table holds the price in metric form. Under English units it is
                        ' converted with ConvertValueToEnglishUnit using ForPrice.
                        FeedPrice(iFeedCtr) = moGlobalGen.CSng1("" & DataRow.Item(msFeedPrice))
                    Else
                        sngDMFeedPrice = moGlobalGen.CSng1("" & DataRow.Item(msFeedPrice))
                        FeedPrice(iFeedCtr) = ConvertValueToEnglishUnit(sngDMFeedPrice, mGlobal.ConverionFor.ForPrice)
                    End If

                    'Feed Locking
                    IsFeedLockedForEditing(iFeedCtr) = "" & DataRow.Item(msFeedUnlockable)

                    'Chemical composition

                    'Select correct chemical category row
                    sSearchCriteria = "FeedName=" & moGlobalGen.QuotedString(Me.FeedName(iFeedCtr), False) & " AND Source = " & moGlobalGen.QuotedString(FeedSource(iFeedCtr), False) & " AND Mill_ID = " & moGlobalGen.QuotedString(FeedMillID(iFeedCtr), False) & " AND SourceID = " & moGlobalGen.QuotedString(FeedSourceID(iFeedCtr), False)

                    ' Reset for each feed, so a feed with no first-table chemical row ends with
                    ' False and its optimizer values are skipped.
                    bValue = False
                    ' DataTable.Select returns an empty array when nothing matches. This filter
                    ' also includes Mill_ID, which the per-header SQL queries did not use. If
                    ' either shared chemical table was never filled, the call raises and the Catch
                    ' ends the whole loop.
                    dataRowsFeedChemical = moFeed_ChemicalComponents.Select(sSearchCriteria)
                    odrFeedChemical_II = moFeed_ChemicalComponents_II.Select(sSearchCriteria)
                    If dataRowsFeedChemical Is Nothing = False And odrFeedChemical_II Is Nothing = False Then
                        ' Only the first matching row is used. With no second-table row, Nothing
                        ' is passed and each helper skips its second-table fields.
                        If odrFeedChemical_II.Length > 0 Then
                            '' Get The First One
                            dataRowFeedChemical_II = odrFeedChemical_II(0)
                        Else
                            dataRowFeedChemical_II = Nothing
                        End If

                        If dataRowsFeedChemical.Length > 0 Then
                            ' The groups run in a fixed chain, and each runs only if the previous
                            ' one returned True, so one failure leaves the later groups of this
                            ' feed unassigned. Density is set from the header after General,
                            ' because General resets it to 0.
                            bValue = AssignChemicalComponents_General(dataRowsFeedChemical(0), dataRowFeedChemical_II, iFeedCtr)

                            ''Density
                            FeedChemicalComponent(iFeedCtr).General_Density = moGlobalGen.CSng1(("" & DataRow.Item("Density")))

                            If bValue = True Then
                                bValue = AssignChemicalComponents_Protines(dataRowsFeedChemical(0), dataRowFeedChemical_II, iFeedCtr)
                            End If
                            If bValue = True Then
                                ' CHO, FAIDs, IDs, BioAvails and AmioAcids read only the first
                                ' chemical row, while Mycotoxin reads only the second-table row,
                                ' which may be Nothing.
                                bValue = AssignChemicalComponents_CHO(dataRowsFeedChemical(0), iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_FAT(dataRowsFeedChemical(0), dataRowFeedChemical_II, iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_Rates(dataRowsFeedChemical(0), dataRowFeedChemical_II, iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_FAIDs(dataRowsFeedChemical(0), iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_IDs(dataRowsFeedChemical(0), iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_Additives(dataRowsFeedChemical(0), dataRowFeedChemical_II, iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_Vitamins(dataRowsFeedChemical(0), dataRowFeedChemical_II, iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_BioAvails(dataRowsFeedChemical(0), iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_Minerals(dataRowsFeedChemical(0), dataRowFeedChemical_II, iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_AmioAcids(dataRowsFeedChemical(0), iFeedCtr)
                            End If
                            If bValue = True Then
                                bValue = AssignChemicalComponents_Mycotoxin(dataRowFeedChemical_II, iFeedCtr)
                            End If
                        End If
                    End If

                    If bValue = True Then
                        ' The optimizer values are read only when the whole chain succeeded. A
                        ' feed with no default-table row keeps bValue True and simply gets no
                        ' optimizer values.
                        odrFeedJalnenex = moFeed_DefaultJalnenex.Select(sSearchCriteria)
                        If Not odrFeedJalnenex Is Nothing Then
                            If odrFeedJalnenex.Length > 0 Then
                                bValue = AssignChemicalComponents_Optimizers(odrFeedJalnenex(0), iFeedCtr)
                            End If
                        End If
                    End If
                    ' The counter advances even when this feed's chemical assignment failed, so
                    ' the feed keeps its slot with partial data.
                    iFeedCtr = iFeedCtr + 1
                End If
            Next

            ' Set only after the loop completes, so individual feed failures do not make the
            ' method return False.
            bValue = True

        Catch ex As Exception

            moException.HandleException(ex)

        Finally

            ' Clears the status line whether the loop finished or raised.
            RaiseEvent DisplayMessage("")
            AssignFeedFromUserFeedbankToStructure = bValue
        End Try

    End Function

    ''' <summary>
    ''' Fills the general fields from up to two rows. A Nothing row is skipped, and the fields that
    ''' row would supply keep their previous values. It returns False only when reading a column
    ''' raises.
    ''' </summary>
    Private Function AssignChemicalComponents_General(ByVal oDataRow As DataRow, ByVal oFeedData_II As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bValue As Boolean = False
        Dim sngEnglishValue As Single = 0

        Try
            With FeedChemicalComponent(iIndex)
                ' Density is reset to 0 here and set from the header by the caller afterwards.
                If oDataRow Is Nothing = False Then
                    ''Conc
                    .General_Conc = moGlobalGen.CSng1("" & oDataRow.Item(msGeneral_Conc))

                    ' Density
                    .General_Density = 0

                    ''DM
                    .General_DM = moGlobalGen.CSng1("" & oDataRow.Item(msGeneral_DM))

                    ' Forage
                    .General_Forage = moGlobalGen.CSng1("" & oDataRow.Item(msGeneral_Forage))

                    ' NEI_3x
                    If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                        ' The source value is metric. Under English units it is converted with
                        ' ConvertValueToEnglishUnit using ForVit_NEL.
                        .General_NEl_3X = moGlobalGen.CSng1("" & oDataRow.Item(msGeenral_NEl_3X))
                    Else
                        sngEnglishValue = moGlobalGen.CSng1("" & oDataRow.Item(msGeenral_NEl_3X))
                        .General_NEl_3X = ConvertValueToEnglishUnit(sngEnglishValue, mGlobal.ConverionFor.ForVit_NEL)
                    End If
                End If

                If oFeedData_II Is Nothing = False Then
                    ' Veg Fat 
                    .General_Vegetable_Fat = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Vegetable_Fat))

                    ' Urea 
                    .General_Urea = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Urea))

                    ' UNDF 
                    .General_UNDF = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_UNDF))

                    ' TSI 
                    .General_TSI = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_TSI))

                    ' Salt
                    .General_Salt = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Salt))

                    '' dStarch2
                    .General_dStarch2 = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_dStarch2))

                    '' dStarch7
                    .General_dStarch7 = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_dStarch7))

                    'General_Animal_Protein
                    .General_Animal_Protein = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Animal_Protein))

                    'General_Gosypol
                    .General_Gosypol = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Gosypol))

                    ''General_Inputted_NEg
                    .General_Inputted_NEg = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Inputted_NEg))

                    ''General_Inputted_NEm
                    .General_Inputted_NEm = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Inputted_NEm))

                    '''General_Inputted_TDN
                    .General_Inputted_TDN = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Inputted_TDN))


                    ''''General_DNDF_X
                    .General_DNDF_X = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_DNDF_X))

                    '''General_NDF_In_Vitro_Hours
                    .General_dNDF_In_Vitro_Hours = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_NDF_In_Vitro_Hours))

                    ' CP_NPN is optional in the second table, so a missing column leaves the field
                    ' unchanged.
                    If oFeedData_II.Table.Columns.Contains(msGeneral_CP_NPN) = True Then
                        .General_CP_NPN = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_CP_NPN))
                    End If

                    ' One column check guards four reads. If Calibrate_Starch exists but any of
                    ' the other three columns does not, the read raises and the method returns
                    ' False.
                    If oFeedData_II.Table.Columns.Contains(msGeneral_Calibrate_Starch) = True Then
                        .General_Calibrate_Starch = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Calibrate_Starch))
                        .General_Calibrate_Fiber = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_Calibrate_Fiber))
                        .General_GPN = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_GPN))
                        .General_FPN = moGlobalGen.CSng1("" & oFeedData_II.Item(msGeneral_FPN))
                    End If

                End If

            End With

            bValue = True

        Catch ex As Exception
            ' The error text is language string 91 followed by 174, set before the exception is
            ' handed to moException.
            msErrorMessage = GetLangString(91) & GetLangString(174)
            moException.HandleException(ex)

        Finally

            AssignChemicalComponents_General = bValue
        End Try
    End Function

    ''' <summary>
    ''' Fills the protein fields: five from the first chemical row and RUP from the second-table
    ''' row. Note that Protine_NDIPCP is read from the msProtine_NDIP column and Protine_NH3 from
    ''' msProtine_NPN. It returns False only when a column read raises.
    ''' </summary>
    Private Function AssignChemicalComponents_Protines(ByVal oDataRow As DataRow, ByVal oFeedData_II As DataRow, ByVal iIndex As Integer) As Boolean
        Dim bValue As Boolean = False

        Try
            With FeedChemicalComponent(iIndex)

                If oDataRow Is Nothing = False Then
                    ''Protine_ADIP
                    .Protine_ADIP = moGlobalGen.CSng1("" & oDataRow.Item(msProtine_ADIP))
                    '''Protine_CP
                    .Protine_CP = moGlobalGen.CSng1("" & oDataRow.Item(msProtine_CP))

                    '''Protine_NDIPCP
                    .Protine_NDIPCP = moGlobalGen.CSng1("" & oDataRow.Item(msProtine_NDIP))
                    '''Protine_NH3
                    .Protine_NH3 = moGlobalGen.CSng1("" & oDataRow.Item(msProtine_NPN))
                    '''Protine_SP
                    .Protine_SP = moGlobalGen.CSng1("" & oDataRow.Item(msProtine_SP))
                End If
                ' RUP exists only in the second table, so a feed without a second-table row keeps
                ' its previous RUP value.
                If oFeedData_II Is Nothing = False Then
                    '''Protine_RUP
                    .Protine_RUP = moGlobalGen.CSng1("" & oFeedData_II.Item(msProtine_RUP))
                End If
            End With
            bValue = True
        Catch ex As Exception
            ' The error text is language string 92 followed by 174.
            msErrorMessage = GetLangString(92) & GetLangString(174)
            moException.HandleException(ex)

        Finally

            AssignChemicalComponents_Protines = bValue
        End Try
    End Function
#End Region

End Class
