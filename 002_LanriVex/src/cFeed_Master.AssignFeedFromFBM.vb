' Loads feeds from the header table moFeed_Header into this class's per-feed properties and
' MasterFeeds entries, and can also fill each feed's chemical component values from companion data
' tables. AssignFeedFromFBMToStructure first prepares the companion tables and a FeedIndex column
' while a database connection is open. It then walks the header rows, registers each one with
' AddFeed and copies its fields into the slot AddFeed accepted. When mbGetChemicalComponentValue
' is set, the same loop runs the AssignChemicalComponents_* steps in a fixed order and writes the
' results back to the Data1 and Data2 tables. AssignChemicalComponents runs a similar chain for a
' single row at a given index and does not touch the tables.
Imports System.Collections.ObjectModel
Imports PriroZo
Imports PriroZo.mGetSearchrecord
Imports PriroZo.mGlobalInterfaces
Imports TORTANO.mGlobals
Imports PriroZo.mGlobalInterfaces_Ind
Imports PriroZo.mCommonGlobals

Partial Public Class cFeed_Master
    Inherits cFeed

    ''' <summary>
    ''' Returns True once every header row has been visited without an exception, and False if
    ''' anything throws. The per-feed result of the component chain only decides whether that feed's
    ''' Data1/Data2 rows are written; it does not change the return value, because bSuccess is set
    ''' to True after the loop.
    ''' </summary>
    Private Function AssignFeedFromFBMToStructure() As Boolean
        Dim bSuccess As Boolean = False
        Try
            ' Next free feed slot. It only advances when AddFeed succeeds, so accepted feeds get
            ' contiguous indices. Example: with three header rows where the second is rejected,
            ' the rows get FeedIndex 0, unset, 1.
            Dim iFeeds As Integer = 0
            Dim DataRows As DataRow()
            Dim DataRows2 As DataRow()
            Dim DataRows3 As DataRow()
            Dim DataRowsFormula As DataRow()
            Dim sWhereClause As String = ""
            Dim fFeedPrice As Single = 0.0
            ' Working copy of the MasterFeeds entry for the current slot. It is loaded from
            ' muaMasterFeeds, filled in, and stored back after the change flags are reset.
            Dim oMasterFeeds As New MasterFeeds
            Dim oFeedRow3 As DataRow = Nothing
            Dim oFeed_DefaultJalnenex_Row As DataRow = Nothing

            ' Raised for the whole load. The Finally block clears it, so it is reset even when an
            ' exception occurs.
            mbIsFeedAddedFromClass = True

            ' The connection is only needed to build blank schemas for the companion tables, and
            ' it is closed again before the row loop. If opening fails, the tables are left as
            ' they are.
            If cInit.Database.OpenConnection() = True Then

                'ADD FEEDINDEX COLUMN TO ALL TABLES 
                If moFeed_Header.Columns.Contains("FeedIndex") = False Then
                    ' FeedIndex links a table row to its slot in the per-feed properties and in
                    ' muaMasterFeeds. It is filled in for each accepted feed inside the loop.
                    moFeed_Header.Columns.Add("FeedIndex", GetType(System.Int32))
                End If

                If mbGetChemicalComponentValue = True Then

                    'IF moFeed_Data1 NOT EXIST THEN CREATE NEW TABLE
                    If moFeed_Data1 Is Nothing Then
                        ' Each companion table is created only when missing, so tables the caller
                        ' already loaded keep their rows. These rows are later matched by Name,
                        ' Mill_ID and SourceID.
                        moFeed_Data1 = cInit.GetBlankDataTable(msTable_Feeds_Data1, cInit.Database, "")
                    End If

                    'IF moFeed_Data2 NOT EXIST THEN CREATE NEW TABLE
                    If moFeed_Data2 Is Nothing Then
                        moFeed_Data2 = cInit.GetBlankDataTable(msTable_Feeds_Data2, cInit.Database, "")
                    End If

                    'IF moFeed_DefaultJalnenex NOT EXIST THEN CREATE NEW TABLE
                    If moFeed_DefaultJalnenex Is Nothing Then
                        moFeed_DefaultJalnenex = cInit.GetBlankDataTable(msTable_Feeds_DefAmounts, cInit.Database, "")
                    End If

                    'IF moFeed_Data3 NOT EXIST THEN CREATE NEW TABLE
                    If moFeed_Data3 Is Nothing Then
                        moFeed_Data3 = cInit.GetBlankDataTable(msTable_Feeds_Data3, cInit.Database, "")
                    End If

                    'ADD FEEDINDEX COLUMN TO ALL TABLES 
                    If moFeed_Data1.Columns.Contains("FeedIndex") = False Then
                        moFeed_Data1.Columns.Add("FeedIndex", GetType(System.Int32))
                    End If
                    If moFeed_Data2.Columns.Contains("FeedIndex") = False Then
                        moFeed_Data2.Columns.Add("FeedIndex", GetType(System.Int32))
                    End If
                    If moFeed_DefaultJalnenex.Columns.Contains("FeedIndex") = False Then
                        moFeed_DefaultJalnenex.Columns.Add("FeedIndex", GetType(System.Int32))
                    End If
                    If moFeed_Data3.Columns.Contains("FeedIndex") = False Then
                        moFeed_Data3.Columns.Add("FeedIndex", GetType(System.Int32))
                    End If

                    ' For Access databases, Mill_ID1 is made nullable on Data3 and on the
                    ' default-amount table. This lets new rows be added there before that column
                    ' has a value.
                    If cInit.Database.DatabaseType = DataSourceType.Access Then
                        If Not moFeed_Data3 Is Nothing Then
                            If moFeed_Data3.Columns.Contains("Mill_ID1") Then
                                moFeed_Data3.Columns("Mill_ID1").AllowDBNull = True
                            End If
                        End If
                        If Not moFeed_DefaultJalnenex Is Nothing Then
                            If moFeed_DefaultJalnenex.Columns.Contains("Mill_ID1") Then
                                moFeed_DefaultJalnenex.Columns("Mill_ID1").AllowDBNull = True
                            End If
                        End If
                    End If

                    ' Commits the schema changes and any existing rows as unchanged, so the later
                    ' row edits are the only pending changes.
                    moFeed_Header.AcceptChanges()
                    moFeed_Data1.AcceptChanges()
                    moFeed_Data2.AcceptChanges()
                    moFeed_DefaultJalnenex.AcceptChanges()
                    moFeed_Data3.AcceptChanges()


                End If
                cInit.Database.CloseConnection()
            End If
            For Each DataRow As DataRow In moFeed_Header.Rows

                ' Reports progress with the feed's name. Each row's fields are read through the ""
                ' & concatenation, which turns DBNull into an empty string.
                RaiseEvent DisplayMessage(GetLangString(90) & "" & DataRow.Item(msFeedName))

                ' AddFeed decides whether this row gets slot iFeeds. When it returns False, the
                ' row is skipped entirely and the slot is reused for the next row.
                If AddFeed(iFeeds, "" & DataRow.Item(msFeedName), "" & DataRow.Item(msSourceID), "" & DataRow.Item(msMill_ID)) = True Then

                    DataRow.Item("FeedIndex") = iFeeds

                    ' Fetches the entry AddFeed set up for this slot. Its fields are edited on the
                    ' local copy and written back further down.
                    oMasterFeeds = muaMasterFeeds(iFeeds)

                    FeedName(iFeeds) = "" & DataRow.Item(msFeedName)
                    FeedMillID(iFeeds) = "" & DataRow.Item(msMill_ID)
                    FeedSourceID(iFeeds) = "" & DataRow.Item(msSourceID)
                    FeedType(iFeeds) = "" & DataRow.Item(msFeedType)
                    LastEditedBy(iFeeds) = "" & DataRow.Item(msEditedBy)
                    FeedLab(iFeeds) = "" & DataRow.Item(msFeedLab)
                    FeedLabSampleID(iFeeds) = "" & DataRow.Item(msFeedLabSampleID)

                    ' Access dates that equal the midnight literal are treated like missing ones.
                    ' A null or midnight SampleSubmissionDate leaves the property unchanged.
                    If cInit.Database.DatabaseType = DataSourceType.Access Then
                        If IsDBNull(DataRow.Item(msSampleSubmissionDate)) Then
                        Else
                            If DataRow.Item(msSampleSubmissionDate) <> "#12:00:00 AM#" Then
                                SampleSubmissionDate(iFeeds) = CDate(DataRow.Item(msSampleSubmissionDate))
                            Else

                            End If
                        End If

                        'JALNENEX Create Date
                        If IsDBNull(DataRow.Item(msJALNENEX_CreateDate)) Then
                        Else
                            If DataRow.Item(msJALNENEX_CreateDate) <> "#12:00:00 AM#" Then
                                JALNENEX_CreateDate(iFeeds) = CDate(DataRow.Item(msJALNENEX_CreateDate))
                            Else
                                ' Default creation date: "1/1/1900" reads the same in day-first
                                ' and month-first cultures. It is parsed, turned into a short date
                                ' string and converted back, which yields 1 January 1900 at
                                ' midnight.
                                JALNENEX_CreateDate(iFeeds) = CDate(DateTime.Parse("1/1/1900").ToShortDateString)
                            End If
                        End If

                    Else
                        ' Other databases only guard against DBNull; a midnight value is kept as a
                        ' real date.
                        If Not IsDBNull(DataRow.Item(msSampleSubmissionDate)) Then
                            SampleSubmissionDate(iFeeds) = CDate(DataRow.Item(msSampleSubmissionDate))
                        End If

                        'JALNENEX Create Date
                        If Not IsDBNull(DataRow.Item(msJALNENEX_CreateDate)) Then
                            JALNENEX_CreateDate(iFeeds) = CDate(DataRow.Item(msJALNENEX_CreateDate))
                        Else
                            JALNENEX_CreateDate(iFeeds) = CDate(DateTime.Parse("1/1/1900").ToShortDateString)
                        End If

                    End If


                    TAG_ID(iFeeds) = "" & DataRow.Item(msTAG_ID)
                    ALT_ID_1(iFeeds) = "" & DataRow.Item(msALT_ID_1)
                    ALT_ID_2(iFeeds) = "" & DataRow.Item(msALT_ID_2)
                    ALT_ID_3(iFeeds) = "" & DataRow.Item(msALT_ID_3)
                    ALT_ID_4(iFeeds) = "" & DataRow.Item(msALT_ID_4)



                    ProductType(iFeeds) = "" & DataRow.Item(msProduct_Type)
                    ' Both a null and an empty JALNENEX id are stored as "NONE". The same rule applies
                    ' to JALNENEX_Name.
                    If ("" & DataRow.Item(msFeedJALNENEX_ID)).Equals("") Then
                        AMTSID(iFeeds) = "NONE"
                    Else
                        AMTSID(iFeeds) = "" & DataRow.Item(msFeedJALNENEX_ID)
                    End If
                    If ("" & DataRow.Item(msJALNENEX_Name)).Equals("") Then
                        JALNENEX_Name(iFeeds) = "NONE"
                    Else
                        JALNENEX_Name(iFeeds) = "" & DataRow.Item(msJALNENEX_Name)
                    End If

                    ' On Access, a missing or midnight LastUpdateDate falls back to the current
                    ' time. On other databases, a null value leaves LastEditedOn unchanged.
                    If cInit.Database.DatabaseType = DataSourceType.Access Then
                        If IsDBNull(DataRow.Item(msLastUpdateDate)) Then
                            LastEditedOn(iFeeds) = Date.Now
                        Else
                            If DataRow.Item(msLastUpdateDate) <> "#12:00:00 AM#" Then
                                LastEditedOn(iFeeds) = CDate(DataRow.Item(msLastUpdateDate))
                            Else
                                LastEditedOn(iFeeds) = Date.Now
                            End If
                        End If

                    Else
                        If Not IsDBNull(DataRow.Item(msLastUpdateDate)) Then
                            LastEditedOn(iFeeds) = CDate(DataRow.Item(msLastUpdateDate))
                        End If
                    End If


                    ' Only DBNull is checked here. On Access it falls back to Date.Now, and
                    ' elsewhere the property keeps its prior value.
                    If cInit.Database.DatabaseType = DataSourceType.Access Then
                        If Not IsDBNull(DataRow.Item(msPriceLastUpdateDate)) Then
                            PriceLastEditedOn(iFeeds) = CDate(DataRow.Item(msPriceLastUpdateDate))
                        Else
                            PriceLastEditedOn(iFeeds) = Date.Now
                        End If
                    Else
                        If Not IsDBNull(DataRow.Item(msPriceLastUpdateDate)) Then
                            PriceLastEditedOn(iFeeds) = CDate(DataRow.Item(msPriceLastUpdateDate))
                        End If
                    End If


                    FeedPassword(iFeeds) = "" & DataRow.Item(msFeedPWD)

                    ' Stored prices are taken as metric. When the current unit setting is not
                    ' metric, the value is converted with ConvertValueToEnglishUnit before it is
                    ' stored; with the metric setting it is kept as read.
                    If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                        FeedPrice(iFeeds) = moGlobalGen.CSng1("" & DataRow.Item(msFeedPrice))
                    Else
                        fFeedPrice = moGlobalGen.CSng1("" & DataRow.Item(msFeedPrice))
                        FeedPrice(iFeeds) = ConvertValueToEnglishUnit(fFeedPrice, ConverionFor.ForPrice)

                    End If

                    FeedNote(iFeeds) = "" & DataRow.Item(msFeedNote)
                    ' The flag fields below are assigned straight from the row or from its string
                    ' form, relying on implicit Boolean conversion.
                    IsFeedLockedForEditing(iFeeds) = DataRow.Item(msFeedUnlockable)
                    oMasterFeeds.bIsWeightedPriceofFeed = "" & DataRow.Item(msFeedIWP)
                    IsFeedPurchased(iFeeds) = "" & DataRow.Item(msFeedPurchased)
                    oMasterFeeds.bIsFeedPurchased = "" & DataRow.Item(msFeedPurchased)
                    oMasterFeeds.bIsFeedEdited = False


                    ' DisplayNutrientsSpecs is only set for Composite feeds. A null value defaults
                    ' to False.
                    If Me.FeedType(iFeeds) = "Composite" Then
                        If Not IsDBNull(DataRow.Item(msDisplayNutrientSpecs)) Then
                            DisplayNutrientsSpecs(iFeeds) = "" & DataRow.Item(msDisplayNutrientSpecs)
                        Else
                            DisplayNutrientsSpecs(iFeeds) = False
                        End If

                    End If

                    ' Both database branches use the same rule here: a null or midnight
                    ' LastUpdateDate gives dtFeedDate the current time.
                    If cInit.Database.DatabaseType = DataSourceType.Access Then
                        If IsDBNull(DataRow.Item(msLastUpdateDate)) Then
                            oMasterFeeds.dtFeedDate = Date.Now
                        Else
                            If DataRow.Item(msLastUpdateDate) <> "#12:00:00 AM#" Then
                                oMasterFeeds.dtFeedDate = CDate(DataRow.Item(msLastUpdateDate))
                            Else
                                oMasterFeeds.dtFeedDate = Date.Now
                            End If
                        End If
                    Else
                        If IsDBNull(DataRow.Item(msLastUpdateDate)) Then
                            oMasterFeeds.dtFeedDate = Date.Now
                        Else
                            If DataRow.Item(msLastUpdateDate) <> "#12:00:00 AM#" Then
                                oMasterFeeds.dtFeedDate = CDate(DataRow.Item(msLastUpdateDate))
                            Else
                                oMasterFeeds.dtFeedDate = Date.Now
                            End If
                        End If
                    End If

                    oMasterFeeds.iFeedIndex = iFeeds


                    If mbGetChemicalComponentValue Then
                        ' Match key shared by Data1, Data3, the default-amount table and Data2:
                        ' the feed's name, mill id and source id, each passed through
                        ' QuotedString.
                        sWhereClause = "Name=" & moGlobalGen.QuotedString(FeedName(iFeeds), False) & " AND Mill_ID = " & moGlobalGen.QuotedString(Me.FeedMillID(iFeeds), False) & " AND SourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(iFeeds), False)

                        DataRows = moFeed_Data1.Select(sWhereClause)
                        DataRows3 = moFeed_Data3.Select(sWhereClause)

                        DataRows2 = moFeed_DefaultJalnenex.Select(sWhereClause)

                        ' When Data3 has no row for this feed, a new one is built by
                        ' AssignDataTo_Data3 and added, then the select is repeated. This way
                        ' oFeedRow3 refers to a row that lives in the table.
                        If DataRows3 Is Nothing Then
                        Else
                            If DataRows3.Length > 0 Then
                            Else
                                Dim newRow As DataRow
                                newRow = moFeed_Data3.NewRow
                                AssignDataTo_Data3(newRow, iFeeds)
                                moFeed_Data3.Rows.Add(newRow)
                                DataRows3 = moFeed_Data3.Select(sWhereClause)
                            End If
                        End If

                        If DataRows3 Is Nothing Then
                            oFeedRow3 = Nothing
                        Else
                            If DataRows3.Length > 0 Then
                                oFeedRow3 = DataRows3(0)
                            Else
                                oFeedRow3 = Nothing
                            End If
                        End If

                        ' A new Default_Jalnenex row is added to the table, and oFeed_DefaultJalnenex_Row
                        ' is set to that new row in this branch.
                        If Not DataRows2 Is Nothing Then
                            If DataRows2.Length > 0 Then
                                oFeed_DefaultJalnenex_Row = DataRows2(0)
                            Else
                                Dim newRow As DataRow
                                newRow = moFeed_DefaultJalnenex.NewRow
                                AssignDataTo_DefaultJalnenex(newRow, iFeeds)
                                moFeed_DefaultJalnenex.Rows.Add(newRow)
                                oFeed_DefaultJalnenex_Row = newRow
                                DataRows2 = moFeed_DefaultJalnenex.Select(sWhereClause)
                            End If
                        End If
                        ' The component steps run in sequence. Each runs only if all the earlier
                        ' ones returned True, so the first failure skips the remaining steps and
                        ' the Data1/Data2 write-back for this feed. General, Proteins, FAT, Rates,
                        ' Additives, Vitamins and Minerals also receive the Data3 row.
                        bSuccess = AssignChemicalComponents_General(DataRow, oFeedRow3, iFeeds)

                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_Protines(DataRow, oFeedRow3, iFeeds)
                        End If
                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_CHO(DataRow, iFeeds)
                        End If
                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_FAT(DataRow, oFeedRow3, iFeeds)
                        End If
                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_Rates(DataRow, oFeedRow3, iFeeds)
                        End If

                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_FAIDs(DataRow, iFeeds)
                        End If

                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_IDs(DataRow, iFeeds)
                        End If

                        ' From here on, DataRows2 holds the Feeds_Data_2 matches instead of the
                        ' Default_Jalnenex matches. The Feeds_Data_2 write-back below depends on this
                        ' reassignment.
                        DataRows2 = moFeed_Data2.Select(sWhereClause)


                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_Additives(DataRow, oFeedRow3, iFeeds)
                        End If

                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_Vitamins(DataRow, oFeedRow3, iFeeds)
                        End If

                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_BioAvails(DataRow, iFeeds)
                        End If

                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_Minerals(DataRow, oFeedRow3, iFeeds)
                        End If

                        If bSuccess = True Then
                            bSuccess = AssignChemicalComponents_AmioAcids(DataRow, iFeeds)
                        End If

                        If bSuccess = True Then
                            ' Optimizers reads from the default-amount row found or created above,
                            ' not from the header row.
                            bSuccess = AssignChemicalComponents_Optimizers(oFeed_DefaultJalnenex_Row, iFeeds)
                        End If

                        If bSuccess = True Then
                            ' Mycotoxin values come only from the Data3 row.
                            bSuccess = AssignChemicalComponents_Mycotoxin(oFeedRow3, iFeeds)
                        End If

                        If bSuccess = True Then
                            ' Write-back: the first matching Data1 and Data2 rows are updated in
                            ' place, and a new row is appended when none matches. This only
                            ' happens when every component step succeeded.
                            If Not DataRows Is Nothing Then
                                If DataRows.Length > 0 Then
                                    AssignDataTo_Data1(DataRows(0), iFeeds)
                                Else
                                    Dim newRow As DataRow
                                    newRow = moFeed_Data1.NewRow
                                    AssignDataTo_Data1(newRow, iFeeds)
                                    moFeed_Data1.Rows.Add(newRow)
                                End If
                            End If

                            If Not DataRows2 Is Nothing Then
                                If DataRows2.Length > 0 Then
                                    AssignDataTo_Data2(DataRows2(0), iFeeds)
                                Else
                                    Dim newRow As DataRow
                                    newRow = moFeed_Data2.NewRow
                                    AssignDataTo_Data2(newRow, iFeeds)
                                    moFeed_Data2.Rows.Add(newRow)
                                End If

                            End If
                        End If

                    End If 'mbGetChemicalComponentValue

                    ' All change flags are cleared so a freshly loaded feed starts out unedited,
                    ' whether or not the component chain ran.
                    oMasterFeeds.bIsAAValueChanged = False
                    oMasterFeeds.bIsAdditivesValueChanged = False
                    oMasterFeeds.bIsBioAvailValueChanged = False
                    oMasterFeeds.bIsCHOValueChanged = False
                    oMasterFeeds.bIsFATValueChanged = False
                    oMasterFeeds.bIsGeneralValueChanged = False
                    oMasterFeeds.bIsIDFAsValueChanged = False
                    oMasterFeeds.bIsIDsValueChanged = False
                    oMasterFeeds.bIsMineralValueChanged = False
                    oMasterFeeds.bIsOptimizeValueChanged = False
                    oMasterFeeds.bIsRatesValueChanged = False
                    oMasterFeeds.bIsProtineValueChanged = False
                    oMasterFeeds.bIsVitamineValueChanged = False
                    oMasterFeeds.bIsMycotoxinValueChanged = False


                    ' Stores the filled-in entry back into the array slot for this feed.
                    muaMasterFeeds(iFeeds) = oMasterFeeds

                    ' For Composite feeds, the first formula row in moCompositeAsFeed with the
                    ' same FeedName, FeedMill_ID and FeedSourceID is stamped with this slot. This
                    ' requires that table to already have a FeedIndex column, which this method
                    ' does not add.
                    If Me.FeedType(iFeeds) = "Composite" Then
                        If moCompositeAsFeed Is Nothing = False Then

                            sWhereClause = " FeedName =" & moGlobalGen.QuotedString(FeedName(iFeeds), False) & " AND FeedMill_ID  = " & moGlobalGen.QuotedString(Me.FeedMillID(iFeeds), False) & _
                                                   " AND FeedSourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(iFeeds), False)

                            DataRowsFormula = moCompositeAsFeed.Select(sWhereClause)

                            If DataRowsFormula Is Nothing = False Then
                                If DataRowsFormula.Length > 0 Then
                                    DataRowsFormula(0).Item("FeedIndex") = iFeeds
                                End If
                            End If

                        End If
                    End If

                    ' Advances only for accepted feeds, which keeps the slots contiguous.
                    iFeeds = iFeeds + 1
                End If  'AddFeed

            Next

            If mbGetChemicalComponentValue Then
                ' Commits the rows added or updated during the loop.
                moFeed_Data1.AcceptChanges()
                moFeed_Data2.AcceptChanges()
                moFeed_DefaultJalnenex.AcceptChanges()

                'IF ACCESS DO FOLLOWING 

                If cInit.Database.DatabaseType = DataSourceType.Access Then
                    ' Removes header columns from index Count-2 down to 28, keeping columns 0 to
                    ' 27 and the last column. The last column is FeedIndex when it was appended
                    ' above. Both database branches do the same thing, and the loop counts down so
                    ' removals do not shift the indices still to be visited.
                    For x As Integer = moFeed_Header.Columns.Count - 2 To 28 Step -1
                        moFeed_Header.Columns.Remove(moFeed_Header.Columns(x))
                    Next
                Else
                    For x As Integer = moFeed_Header.Columns.Count - 2 To 28 Step -1
                        moFeed_Header.Columns.Remove(moFeed_Header.Columns(x))
                    Next
                End If


                moFeed_Header.AcceptChanges()
            End If


            ' Clears the progress message. The Finally block clears it again so the message is
            ' also reset after an exception.
            RaiseEvent DisplayMessage("")
            bSuccess = True
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            mbIsFeedAddedFromClass = False

            RaiseEvent DisplayMessage("")
        End Try

        Return bSuccess
    End Function

    ''' <summary>
    ''' Runs the component steps for one source row into slot iIndex and returns True only if every
    ''' step succeeded. A Nothing row returns False. Unlike the load loop, it runs IDs before FAIDs,
    ''' places Additives after Minerals, omits Optimizers, and writes nothing back to the tables.
    ''' </summary>
    Friend Overloads Function AssignChemicalComponents(ByVal oDataRows As DataRow, ByVal oFeedRow3 As DataRow, ByVal iIndex As Integer) As Boolean

        Dim bSuccess As Boolean = False
        Try

            If Not oDataRows Is Nothing Then

                ' Each step runs only while every earlier step succeeded; the first False stops
                ' the chain.
                If AssignChemicalComponents_General(oDataRows, oFeedRow3, iIndex) Then
                    bSuccess = True
                End If

                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_Protines(oDataRows, oFeedRow3, iIndex)
                End If
                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_CHO(oDataRows, iIndex)
                End If
                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_FAT(oDataRows, oFeedRow3, iIndex)
                End If


                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_Rates(oDataRows, oFeedRow3, iIndex)
                End If
                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_IDs(oDataRows, iIndex)
                End If

                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_FAIDs(oDataRows, iIndex)
                End If

                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_Vitamins(oDataRows, oFeedRow3, iIndex)
                End If

                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_Minerals(oDataRows, oFeedRow3, iIndex)
                End If

                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_Additives(oDataRows, oFeedRow3, iIndex)
                End If

                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_BioAvails(oDataRows, iIndex)
                End If
                If bSuccess = True Then
                    bSuccess = AssignChemicalComponents_AmioAcids(oDataRows, iIndex)
                End If
                If bSuccess = True Then
                    ' As in the load loop, Mycotoxin uses only the Data3 row, which may be
                    ' Nothing.
                    bSuccess = AssignChemicalComponents_Mycotoxin(oFeedRow3, iIndex)
                End If
            End If


        Catch ex As Exception
            ' On an exception, the message is recorded and the handler is called, and the function
            ' returns False because bSuccess is never set to True along that path.
            msErrorMessage = "Error Occured while getting chemical components of feeds"
            moException.HandleException(ex)
        Finally
            ' The result is assigned through the function name in Finally, so it is returned on
            ' both the normal and the exception path.
            AssignChemicalComponents = bSuccess
        End Try

    End Function

End Class
