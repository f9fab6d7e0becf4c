' Saves the ingredient rows of edited master composites, then recalculates every composite and can
' store composites as feeds. SaveComposites writes each edited composite's feed rows into the
' shared moCompositeData table and saves that composite's changes in its own transaction. When all
' edited composites commit, it runs DoConversion for as-fed and dry matter, then
' CalculateChemicalComponents and CalculateCompositePrice, and finally writes the
' composite-as-feed table in one batch. CalculateChemicalComponents adds up each feed's group
' values into the composite, then copies optimize values from a feed record that
' GetFeedForAsigningOptimizeValues loads by the composite's name, source ID and mill ID. The steps
' share muDoCalculationFor, muSourceOfComposite and the mColMasterComposites entries, so the order
' of calls decides which component set is rebuilt.
Option Strict Off
Option Explicit On


Imports ZenroMex
Imports PriroZo
Imports System.Collections.ObjectModel

Partial Public Class cComposite_Master
    Inherits cComposite

#Region "Variables "

    'For saving the composite as a feed as well

#End Region

#Region "Events"
#End Region

#Region "Constants"

#End Region

#Region "Methods"

    ''' <summary>
    ''' This method is used to save the edited composites together with their feeds, 
    ''' recalculate them and save them as feeds as well.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveComposites() As Boolean
        ' Saves every edited composite with its ingredient rows, using one transaction per
        ' composite. It then recalculates as-fed and dry-matter values, components and prices for
        ' all composites, and stores composites as feeds when enabled. If no composite is edited,
        ' the connection cannot be opened, or a composite's save is rolled back, the result stays
        ' False and no recalculation is done.
        Dim bReturnValue As Boolean = False
        ' Full-table select passed to Save_To_Database with each composite's changed rows.
        Dim sSelectQuery As String = ""
        ' Holds moCompositeData.GetChanges() for the current composite; it is Nothing when no row
        ' changed.
        Dim dtChangedComposites As DataTable = Nothing
        ' These two flags tell the Finally block whether a connection or a transaction is still
        ' open after an exception.
        Dim bDBOpened As Boolean = False
        Dim bTransBegin As Boolean = False
        Dim iFeedIndex As Integer = 0
        Dim iCompIndex As Integer = 0

        Dim dRow As DataRow = Nothing
        Dim dRows() As DataRow = Nothing
        Dim sSearchString As String = ""
        Dim bAddNewRow As Boolean
        Dim bDoNewRow As Boolean

        ' Set to 1 when feed 0 was already written by the new-composite block, so the feed loop
        ' does not write it twice; otherwise 0.
        Dim iStartIndexOfFeed As Integer = 0
        Dim iFeedNoOfYield As Integer = 0
        Try

            ' Created once and then kept. The extra integer column holds the composite's 1-based
            ' position and ties each row to its entry in mColMasterComposites. Columns.Add would
            ' throw if the blank table already had that column.
            If moCompositeData Is Nothing Then
                moCompositeData = cInit.GetBlankDataTable(msTable_composite, cInit.Database, "")
                moCompositeData.Columns.Add(msField_CompositeIndex, GetType(Integer))
            End If
            ' One connection serves all composites. If it cannot be opened, nothing is saved and
            ' the result stays False.
            With cInit.Database
                If .OpenConnection Then
                    bDBOpened = True

                    ' Quotes are stripped from every composite, edited or not, and the cleaned
                    ' values are written back through the properties.
                    For iCompIndex = 0 To mColMasterComposites.Count - 1
                        ' removes quotes from name and sourceid
                        CompositeName(iCompIndex) = CompositeName(iCompIndex).Replace("'", "")
                        CompositeName(iCompIndex) = CompositeName(iCompIndex).Replace("""", "")
                        CompositeSourceID(iCompIndex) = CompositeSourceID(iCompIndex).Replace("'", "")
                        CompositeSourceID(iCompIndex) = CompositeSourceID(iCompIndex).Replace("""", "")

                        RaiseEvent ShowMessage(GetLangString(207) & CompositeName(iCompIndex))
                        If mColMasterComposites(iCompIndex).bIsCompositeEdited Then

                            ' Each edited composite gets its own transaction. bTransBegin records
                            ' it so the Finally block can react to an exception thrown inside it.
                            bTransBegin = .BeginTrans()

                            sSearchString = msField_CompName & " = " & moGlobalGen.QuotedString(CompositeName(iCompIndex), False) & " AND " & msField_MillID & " = " & moGlobalGen.QuotedString(CompositeMillID(iCompIndex), False) & " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString(CompositeSourceID(iCompIndex), False)

                            ' Rows are matched by position, not by name. For iCompIndex 0 the
                            ' filter is "<index field>=1", so a renamed composite still finds its
                            ' rows.
                            sSearchString = msField_CompositeIndex & "=" & (iCompIndex + 1)

                            dRows = moCompositeData.Select(sSearchString)

                            ' No rows for this position means the composite has never been loaded
                            ' into the table, so every feed becomes a new row.
                            If dRows.Length > 0 Then
                                bDoNewRow = False
                            Else
                                bDoNewRow = True
                            End If
                            If bDoNewRow Then dRow = moCompositeData.NewRow
                            ' A composite with no feeds writes no rows but still goes through the
                            ' cleanup pass and the save below.
                            If mColMasterComposites(iCompIndex).oCompFeedDetails.NoOfFeedsInComposites > 0 Then
                                If bDoNewRow Then
                                    iFeedIndex = 0
                                    ' Writes feed 0 as the first row of a new composite, with the
                                    ' composite's identity repeated on the row.
                                    With dRow
                                        .Item(msField_CompName) = CompositeName(iCompIndex)
                                        .Item(msField_SourceID) = CompositeSourceID(iCompIndex)
                                        .Item(msField_MillID) = CompositeMillID(iCompIndex)

                                        .Item(msField_FeedName) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedName(0)
                                        .Item(msField_FeedSourceID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedSourceID(0)
                                        .Item(msField_FeedMillID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedMillID(0)


                                        .Item(msField_DMPercentage) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedPercentageValue_DM(0)
                                        .Item(msField_FdIndex) = iFeedIndex
                                        ' A feed that is itself a composite is always stored as
                                        ' not purchased, whatever IsFeedPurchased holds.
                                        If mColMasterComposites(iCompIndex).oCompFeedDetails.IsFeedAsComposite(iFeedIndex) Then
                                            .Item(msField_IsComposite) = True
                                            .Item(msField_IsPurchased) = "False"
                                        Else
                                            .Item(msField_IsComposite) = False
                                            .Item(msField_IsPurchased) = mColMasterComposites(iCompIndex).oCompFeedDetails.IsFeedPurchased(iFeedIndex)
                                        End If
                                        ' Each group of lab, JALNENEX and display-formula fields
                                        ' is written only when the table has the first column of
                                        ' that group. The other columns of the group are assumed
                                        ' to be present with it.
                                        If moCompositeData.Columns.Contains(msFeedLab) Then
                                            .Item(msFeedLab) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedLab(iFeedIndex)
                                            .Item(msFeedLabSampleID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedLabSampleID(iFeedIndex)
                                            ' The date is parsed from its text form. An unset date
                                            ' (the default 1/1/0001) or 1/1/1900 is stored as
                                            ' 1/1/1900, and the in-memory value is changed to
                                            ' match.
                                            If CDate(moGlobalGen.cDate1(mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex) & "").ToShortDateString) = Date.Parse("01/01/0001") Or CDate(moGlobalGen.cDate1(mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex) & "").ToShortDateString) = Date.Parse("01/01/1900") Then
                                                .Item(msSampleSubmissionDate) = Date.Parse("1/1/1900")
                                                mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex) = Date.Parse("1/1/1900")
                                            Else
                                                .Item(msSampleSubmissionDate) = mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex)
                                            End If
                                        End If
                                        ' In this first-row block the create date is copied
                                        ' unchanged. The feed loop below maps 1/1/0001 to
                                        ' 1/1/1900.
                                        If moCompositeData.Columns.Contains(msJALNENEX_ID) Then
                                            .Item(msJALNENEX_ID) = mColMasterComposites(iCompIndex).oCompFeedDetails.AMTSID(iFeedIndex)
                                            .Item(msJALNENEX_Name) = mColMasterComposites(iCompIndex).oCompFeedDetails.JALNENEX_Name(iFeedIndex)
                                            .Item(msJALNENEX_CreateDate) = mColMasterComposites(iCompIndex).oCompFeedDetails.JALNENEX_CreateDate(iFeedIndex)
                                        End If
                                        ' The display formula belongs to the composite and is
                                        ' repeated on every feed row. Density and IWP are per
                                        ' feed.
                                        If moCompositeData.Columns.Contains(msDisplay_Formula) Then
                                            .Item(msDisplay_Formula) = CompositeDisplayNutrientSpecs(iCompIndex)
                                            .Item(msDensity) = mColMasterComposites(iCompIndex).oCompFeedDetails.Density(iFeedIndex)
                                            .Item(msIWP) = mColMasterComposites(iCompIndex).oCompFeedDetails.IWPCompositeFeed(iFeedIndex)
                                        End If
                                        ' Notes is written without a column check, so the
                                        ' composite table must have a Notes column.
                                        .Item("Notes") = CompositeNotes(iCompIndex)
                                        .Item(msField_CompositeIndex) = iCompIndex + 1

                                    End With
                                    moCompositeData.Rows.Add(dRow)
                                    iStartIndexOfFeed = 1
                                Else
                                    iStartIndexOfFeed = 0
                                End If
                                For iFeedIndex = iStartIndexOfFeed To mColMasterComposites(iCompIndex).oCompFeedDetails.NoOfFeedsInComposites - 1
                                    ' For a composite already in the table, the feed is first
                                    ' looked up in the composite's own feed table by name, source
                                    ' ID and mill ID, which that table keeps in its CompName,
                                    ' SourceID and MillID columns.
                                    If Not bDoNewRow Then
                                        sSearchString = msField_CompName & "= " & moGlobalGen.QuotedString(mColMasterComposites(iCompIndex).oCompFeedDetails.FeedName(iFeedIndex), False) & " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString(mColMasterComposites(iCompIndex).oCompFeedDetails.FeedSourceID(iFeedIndex), False) & " AND " & msField_MillID & " = " & moGlobalGen.QuotedString(mColMasterComposites(iCompIndex).oCompFeedDetails.FeedMillID(iFeedIndex), False)
                                        dRows = mColMasterComposites(iCompIndex).oFeedDatatable.Select(sSearchString)

                                        If dRows IsNot Nothing Then
                                            If dRows.Length > 0 Then
                                                ' The row to update is matched by composite position
                                                ' plus the feed's identity. A match is updated in
                                                ' place; otherwise a new row is created and added
                                                ' after it is filled.
                                                sSearchString = msField_CompositeIndex & " = " & (iCompIndex + 1) & " AND " & msField_FeedName & "= " & moGlobalGen.QuotedString(mColMasterComposites(iCompIndex).oCompFeedDetails.FeedName(iFeedIndex), False) & " AND " & msField_FeedSourceID & " = " & moGlobalGen.QuotedString(mColMasterComposites(iCompIndex).oCompFeedDetails.FeedSourceID(iFeedIndex), False) & " AND " & msField_FeedMillID & " = " & moGlobalGen.QuotedString(mColMasterComposites(iCompIndex).oCompFeedDetails.FeedMillID(iFeedIndex), False)
                                                dRows = moCompositeData.Select(sSearchString)
                                                If dRows IsNot Nothing Then
                                                    If dRows.Length > 0 Then
                                                        dRow = dRows(0)
                                                        bAddNewRow = False
                                                    Else
                                                        dRow = moCompositeData.NewRow
                                                        bAddNewRow = True
                                                    End If
                                                End If
                                            Else
                                                dRow = moCompositeData.NewRow
                                            End If
                                        Else
                                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, "DELETE FROM Composite_Feeds_Data WHERE " & sSearchString)
                                        End If
                                    Else
                                        ' For a new composite, every feed from index 1 on becomes
                                        ' a new row.
                                        dRow = moCompositeData.NewRow
                                        bAddNewRow = True
                                    End If

                                    ' Writing the composite identity onto an existing row carries
                                    ' a rename or a source/mill change onto all of the composite's
                                    ' feed rows.
                                    With dRow
                                        .Item(msField_CompName) = CompositeName(iCompIndex)
                                        .Item(msField_SourceID) = CompositeSourceID(iCompIndex)
                                        .Item(msField_MillID) = CompositeMillID(iCompIndex)

                                        ' Concatenating with "" turns a Nothing feed name into an
                                        ' empty string.
                                        .Item(msField_FeedName) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedName(iFeedIndex) & ""
                                        .Item(msField_FeedSourceID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedSourceID(iFeedIndex)
                                        .Item(msField_FeedMillID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedMillID(iFeedIndex)


                                        .Item(msField_DMPercentage) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedPercentageValue_DM(iFeedIndex)
                                        .Item(msField_FdIndex) = iFeedIndex
                                        If mColMasterComposites(iCompIndex).oCompFeedDetails.IsFeedAsComposite(iFeedIndex) Then
                                            .Item(msField_IsComposite) = True
                                            .Item(msField_IsPurchased) = "False"
                                        Else
                                            .Item(msField_IsComposite) = False
                                            .Item(msField_IsPurchased) = mColMasterComposites(iCompIndex).oCompFeedDetails.IsFeedPurchased(iFeedIndex)
                                        End If
                                        If moCompositeData.Columns.Contains(msFeedLab) Then
                                            .Item(msFeedLab) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedLab(iFeedIndex)
                                            .Item(msFeedLabSampleID) = mColMasterComposites(iCompIndex).oCompFeedDetails.FeedLabSampleID(iFeedIndex)
                                            If CDate(moGlobalGen.cDate1(mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex) & "").ToShortDateString) = Date.Parse("01/01/0001") Or CDate(moGlobalGen.cDate1(mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex) & "").ToShortDateString) = Date.Parse("01/01/1900") Then
                                                .Item(msSampleSubmissionDate) = Date.Parse("1/1/1900")
                                                mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex) = Date.Parse("1/1/1900")
                                            Else
                                                .Item(msSampleSubmissionDate) = mColMasterComposites(iCompIndex).oCompFeedDetails.SampleSubmissionDate(iFeedIndex)
                                            End If
                                        End If
                                        If moCompositeData.Columns.Contains(msJALNENEX_ID) Then
                                            .Item(msJALNENEX_ID) = mColMasterComposites(iCompIndex).oCompFeedDetails.AMTSID(iFeedIndex)
                                            .Item(msJALNENEX_Name) = mColMasterComposites(iCompIndex).oCompFeedDetails.JALNENEX_Name(iFeedIndex)
                                            ' Here only the row is given 1/1/1900 for an unset
                                            ' create date; the in-memory value keeps its default.
                                            If CDate(moGlobalGen.cDate1(mColMasterComposites(iCompIndex).oCompFeedDetails.JALNENEX_CreateDate(iFeedIndex) & "").ToShortDateString) = Date.Parse("01/01/0001") Then
                                                .Item(msJALNENEX_CreateDate) = Date.Parse("1/1/1900")
                                            Else
                                                .Item(msJALNENEX_CreateDate) = mColMasterComposites(iCompIndex).oCompFeedDetails.JALNENEX_CreateDate(iFeedIndex)
                                            End If
                                        End If
                                        If moCompositeData.Columns.Contains(msDisplay_Formula) Then
                                            .Item(msDisplay_Formula) = CompositeDisplayNutrientSpecs(iCompIndex)
                                            .Item(msDensity) = mColMasterComposites(iCompIndex).oCompFeedDetails.Density(iFeedIndex)
                                            .Item(msIWP) = mColMasterComposites(iCompIndex).oCompFeedDetails.IWPCompositeFeed(iFeedIndex)
                                        End If
                                        .Item("Notes") = CompositeNotes(iCompIndex)
                                        .Item(msField_CompositeIndex) = iCompIndex + 1
                                    End With
                                    ' Rows found by the lookup are already in the table, so only
                                    ' new rows are added.
                                    If bAddNewRow Then moCompositeData.Rows.Add(dRow)
                                Next
                            End If
                            ' Cleanup pass over the whole table, acting only on rows tagged with
                            ' this composite's position. Rows with a positive DM percentage get
                            ' the composite identity refreshed, or are deleted if their feed has
                            ' left the composite's feed table. Rows at zero or below are removed
                            ' along with their feed.
                            If moCompositeData.Rows.Count > 0 Then
                                For iRowIndex As Integer = 0 To moCompositeData.Rows.Count - 1
                                    dRow = moCompositeData.Rows(iRowIndex)
                                    'Do not consider deleted rows
                                    If dRow.RowState <> DataRowState.Deleted Then
                                        If dRow.Item(msField_DMPercentage) > 0 Then
                                            If dRow.Item(msField_CompositeIndex) = iCompIndex + 1 Then


                                                sSearchString = msField_CompName & "= " & moGlobalGen.QuotedString(("" & dRow.Item(msField_FeedName)), False) & " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString(("" & dRow.Item(msField_FeedSourceID)), False) & " AND " & msField_MillID & " = " & moGlobalGen.QuotedString(("" & dRow.Item(msField_FeedMillID)), False)

                                                dRows = mColMasterComposites(iCompIndex).oFeedDatatable.Select(sSearchString)
                                                If dRows IsNot Nothing Then
                                                    If dRows.Length > 0 Then
                                                        dRow.Item(msField_CompName) = CompositeName(iCompIndex)
                                                        dRow.Item(msField_SourceID) = CompositeSourceID(iCompIndex)
                                                        dRow.Item(msField_MillID) = CompositeMillID(iCompIndex)
                                                    Else
                                                        dRow.Delete()
                                                    End If

                                                End If
                                            End If
                                        ElseIf dRow.Item(msField_CompositeIndex) = iCompIndex + 1 Then
                                            sSearchString = msField_CompName & "= " & moGlobalGen.QuotedString(("" & dRow.Item(msField_FeedName)), False) & " AND " & msField_SourceID & " = " & moGlobalGen.QuotedString(("" & dRow.Item(msField_FeedSourceID)), False) & " AND " & msField_MillID & " = " & moGlobalGen.QuotedString(("" & dRow.Item(msField_FeedMillID)), False)
                                            dRows = mColMasterComposites(iCompIndex).oFeedDatatable.Select(sSearchString)
                                            If dRows IsNot Nothing Then
                                                If dRows.Length > 0 Then

                                                    ' The zero-percentage feed is removed from the
                                                    ' composite's feed details and its feed table.
                                                    ' AcceptChanges makes the removal final there, so it
                                                    ' is not left as a pending deleted row.
                                                    mColMasterComposites(iCompIndex).oCompFeedDetails.DeleteFeed(dRow.Item(msField_FeedName), dRow.Item(msField_FeedSourceID), dRow.Item(msField_FeedMillID))
                                                    mColMasterComposites(iCompIndex).oFeedDatatable.Rows.Remove(dRows(0))
                                                    mColMasterComposites(iCompIndex).oFeedDatatable.AcceptChanges()
                                                End If
                                            End If

                                            ' Delete takes a row added in this session out of
                                            ' Rows, so later rows shift down one. Stepping the
                                            ' index back makes the loop visit the row that moved
                                            ' into this slot. A row loaded from the database stays
                                            ' in place as Deleted, and on the revisit it is
                                            ' skipped by the RowState check.
                                            dRow.Delete()
                                            iRowIndex = iRowIndex - 1
                                        End If
                                        ' The For bound is fixed when the loop starts, but rows
                                        ' can be removed during it. Leaving once the index reaches
                                        ' the current last row stops it from reading past the end.
                                        If iRowIndex >= moCompositeData.Rows.Count - 1 Then Exit For
                                    End If
                                Next
                            End If
                            ' GetChanges includes deleted rows, so the save removes dropped feeds
                            ' from the database as well as writing new and changed rows.
                            dtChangedComposites = moCompositeData.GetChanges()

                            If Not dtChangedComposites Is Nothing Then
                                sSelectQuery = "SELECT * FROM " & msTable_composite
                                If dtChangedComposites.Rows.Count > 0 Then
                                    RaiseEvent ShowMessage(GetLangString(237) & CompositeName(iCompIndex))
                                    bReturnValue = .Save_To_Database(dtChangedComposites, sSelectQuery)
                                    ' The change is logged under gsMasterFeedbank whenever changed
                                    ' rows were sent, before the save result is checked.
                                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                                Else
                                    ' Having nothing to write counts as success, so the empty
                                    ' transaction is committed.
                                    bReturnValue = True
                                End If
                            Else
                                bReturnValue = True
                            End If

                            If bReturnValue Then
                                .CommitTrans()
                                ' The flags are set on a local copy that is then stored back into
                                ' the collection. If MasterCompositesDetails is a structure,
                                ' setting them through the indexer would not change the stored
                                ' item.
                                Dim tSavedComposite As MasterCompositesDetails = mColMasterComposites(iCompIndex)
                                tSavedComposite.bIsCompositeEdited = False
                                tSavedComposite.bCompSaved = True
                                mColMasterComposites(iCompIndex) = tSavedComposite
                            Else
                                .RollbackTrans()
                                ' After a rollback the result stays False. The failed composite
                                ' keeps bIsCompositeEdited set and is not marked bCompSaved here.
                            End If

                            ' The transaction has ended, so the Finally block will not commit it
                            ' or close the connection for it again.
                            bTransBegin = False
                            ' A rolled-back composite ends the save: the composites after it are
                            ' not saved, the recalculation below does not run, and its rows keep
                            ' their changes, so the next save writes them again.
                            If Not bReturnValue Then Exit For
                            ' Accepting changes after each committed composite keeps the next
                            ' composite's GetChanges to its own rows.
                            moCompositeData.AcceptChanges()
                        Else
                        End If

                    Next

                    ' Reached after the last composite or after a rollback ends the loop. Clearing
                    ' bDBOpened keeps the Finally block from closing the connection a second time.
                    .CloseConnection()
                    bDBOpened = False

                End If

            End With

            ' Here bReturnValue is True only if every edited composite committed, because a
            ' rollback leaves the loop with False.
            If bReturnValue Then
                RaiseEvent ShowMessage(GetLangString(238))

                ' Both conversions run, and muDoCalculationFor is left at AsDM.
                ' CalculateChemicalComponents therefore rebuilds CompositeChemicalComponent_DM and
                ' leaves the FED set as DoConversion left it.
                muDoCalculationFor = CalculationAsPer.AsFed
                DoConversion(CalculationAsPer.AsFed)
                muDoCalculationFor = CalculationAsPer.AsDM
                DoConversion(CalculationAsPer.AsDM)

                ' The result of the recalculation replaces the save result.
                ' CalculateCompositePrice's outcome does not affect it.
                bReturnValue = CalculateChemicalComponents()
                CalculateCompositePrice()

                'Save the composite as feed as well
                If mbDoNotSaveCompoaiteAsFeed Then
                    'now open the feeds-as-composite datatable from database
                    If moCompositeAsFeed Is Nothing Then GetCompositeAsFeedDetails()
                    ' During a mix-in-mix import the composite-as-feed table is reloaded even if
                    ' already loaded. The flag is cleared in the Finally block, so this happens
                    ' once per call.
                    If mbImportMixInMix Then
                        GetCompositeAsFeedDetails()
                    End If
                    ' Goes over all composites, not only those edited in this call.
                    For iCompIndex = 0 To mColMasterComposites.Count - 1
                        Dim tCurrentMasterComposites As MasterCompositesDetails
                        tCurrentMasterComposites = mColMasterComposites(iCompIndex)
                        mColMasterComposites(iCompIndex) = tCurrentMasterComposites

                        If Not mColMasterComposites(iCompIndex).oFeedDatatable Is Nothing Then
                            If mColMasterComposites(iCompIndex).oFeedDatatable.Rows.Count > 0 Then
                                ' Only composites committed in this call (bCompSaved) that are not
                                ' yet saved as feeds are written.
                                If Not tCurrentMasterComposites.bCompositeAsFeedsaved And tCurrentMasterComposites.bCompSaved Then
                                    RaiseEvent ShowMessage(GetLangString(210) & CompositeName(iCompIndex))
                                    ' SaveCompositeAsFeed is called before the AndAlso test, so it
                                    ' runs even after an earlier failure. Any single failure
                                    ' leaves the result False.
                                    bReturnValue = SaveCompositeAsFeed(iCompIndex) AndAlso bReturnValue

                                    mColMasterComposites(iCompIndex) = tCurrentMasterComposites
                                End If

                            Else
                                ' A composite with an empty feed table has its as-feed entry
                                ' removed. AcceptChanges then drops the removal from
                                ' moCompositeAsFeed's pending changes, so the batch sent below
                                ' does not include it.
                                DeleteCompositeAsFeed(iCompIndex)
                                moCompositeAsFeed.AcceptChanges()
                            End If

                        End If

                    Next
                    ' All composite-as-feed changes go to Composite_Feeds in one call, outside any
                    ' transaction. Success is judged by ErrorMsg being empty, not by
                    ' Save_To_Database's return value.
                    If bReturnValue Then
                        If cInit.Database.OpenConnection Then
                            If Not moCompositeAsFeed Is Nothing AndAlso Not moCompositeAsFeed.GetChanges() Is Nothing Then
                                cInit.Database.Save_To_Database(moCompositeAsFeed.GetChanges, "SELECT * FROM Composite_Feeds")

                                If cInit.Database.ErrorMsg = "" Then
                                    bReturnValue = True
                                Else
                                    bReturnValue = False
                                End If
                                moCompositeAsFeed.AcceptChanges()
                            End If
                            cInit.Database.CloseConnection()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception makes the whole call fail and sets msErrorMessage from language string
            ' 76.
            bReturnValue = False
            msErrorMessage = GetLangString(76)
            moException.HandleException(ex)
        Finally
            ' bDBOpened is still True here only when an exception left the composite loop before
            ' the connection was closed.
            If bDBOpened Then
                If bTransBegin Then
                    If bReturnValue Then
                        cInit.Database.CommitTrans()
                    Else
                        ' if system closes before commit and rollback, close database connection directly. 
                        cInit.Database.CloseConnection()
                    End If
                End If
                cInit.Database.CloseConnection()
            End If

            ' Cleared on every exit so the forced reload at the top of the as-feed step applies to
            ' one call only.
            mbImportMixInMix = False
            RaiseEvent ShowMessage("")
            ' The result is assigned in Finally, so it reflects any change made by the Catch
            ' block.
            SaveComposites = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' This function is to calculate chemical components for composites. 
    ''' The value is calculated as feed.
    ''' </summary>
    ''' <returns>It returns the true if the method completes succesfully. </returns>
    ''' <remarks></remarks>
    Public Function CalculateChemicalComponents() As Boolean
        ' Becomes True only when the loop over all composites finishes without an exception. A
        ' composite whose feed data fails to load is skipped and does not change the result.
        Dim bReturnValue As Boolean = False
        Dim iCompIndex As Integer = 0
        Dim iFeedIndex As Integer = 0

        Dim tMasterComposites As MasterCompositesDetails

        Try
            For iCompIndex = 0 To mColMasterComposites.Count - 1
                ' Only the component set chosen by muDoCalculationFor is reset and rebuilt. The
                ' other set keeps whatever values it had.
                If muDoCalculationFor = CalculationAsPer.AsDM Then
                    CompositeChemicalComponent_DM(iCompIndex) = New cFeedChemicalComponent
                Else
                    CompositeChemicalComponent_FED(iCompIndex) = New cFeedChemicalComponent
                End If
                RaiseEvent ShowMessage(GetLangString(77) & CompositeName(iCompIndex))

                'Update master composite details - allotted to the corresponding variable
                tMasterComposites = mColMasterComposites(iCompIndex)
                ' When the composite's feed data cannot be loaded, the composite is skipped and
                ' its freshly reset component set stays empty.
                If GetFeedsDataForComposite(iCompIndex, Nothing) Then
                    ' The composite's dry-matter value is worked out before any feed's group
                    ' values are added.
                    CalculateDMValueForComposite(iCompIndex)
                    ' Each feed adds its share to all thirteen groups in turn. The composite
                    ' totals are formed only after the last feed.
                    For iFeedIndex = 0 To mColMasterComposites(iCompIndex).oCompFeedDetails.NoOfFeedsInComposites - 1

                        'General Group
                        CalculateGeneralGroupComponetValue(iCompIndex, iFeedIndex)

                        'Protiens Group
                        CalculatePRTGroupComponentValue(iCompIndex, iFeedIndex)


                        'AminoAcid Group
                        CalculateAAGroupComponetValue(iCompIndex, iFeedIndex)

                        'Additives Group
                        CalculateAdditivesGroupComponetValue(iCompIndex, iFeedIndex)

                        'BioAvails Group
                        CalculateBioAvailsGroupComponetValue(iCompIndex, iFeedIndex)

                        'Carbs Group
                        CalculateCHOGroupComponetValue(iCompIndex, iFeedIndex)

                        'Fats Group
                        CalculateFATGroupComponetValue(iCompIndex, iFeedIndex)

                        'IDFASGroup
                        CalculateIDFASGroupComponetValue(iCompIndex, iFeedIndex)

                        'IDSGroup
                        CalculateIDSGroupComponetValue(iCompIndex, iFeedIndex)

                        'Minerals 
                        CalculateMineralGroupComponetValue(iCompIndex, iFeedIndex)

                        'Calculating Fields which have constant value
                        CalculateRatesGroupComponetValue(iCompIndex, iFeedIndex)

                        'Calculating the vitamines value
                        CalculateVitamineGroupComponetValue(iCompIndex, iFeedIndex)

                        'Calculating the mycotoxins value
                        CalculateMycotoxinGroupComponetValue(iCompIndex, iFeedIndex)

                    Next

                    ' Builds the composite's totals from the accumulated group values, then
                    ' derives the as-fed version from them.
                    CalculateCompositeChemicalComponetValue(iCompIndex)
                    CalculateCompositeChemicalComponetValueAsFed(iCompIndex)

                    Dim oFeed As cFeed_Master
                    ' Any source other than the feed library is changed to the master feedbank.
                    ' The change stays on the instance and decides which store the lookup below
                    ' searches.
                    If Not (muSourceOfComposite = SourceForFeed.FromFeedLibrary) Then
                        muSourceOfComposite = SourceForFeed.FromMasterFeedbank
                    End If
                    oFeed = GetFeedForAsigningOptimizeValues(iCompIndex)
                    ' When a matching feed record is found, the optimize values from its first
                    ' chemical component are copied into both the DM and FED sets. Otherwise both
                    ' sets keep their calculated values.
                    If Not oFeed Is Nothing Then
                        AssignOptimizeValuestoComposite(CompositeChemicalComponent_DM(iCompIndex), oFeed.FeedChemicalComponent(0))
                        AssignOptimizeValuestoComposite(CompositeChemicalComponent_FED(iCompIndex), oFeed.FeedChemicalComponent(0))

                    End If

                End If

            Next
            bReturnValue = True
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            CalculateChemicalComponents = bReturnValue
            RaiseEvent ShowMessage("")
        End Try


    End Function

    ''' <summary>
    ''' To get the feeds to take values from one feed into composite 
    ''' </summary>
    ''' <param name="iCompIndex">index of composite for which value is required</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFeedForAsigningOptimizeValues(ByVal iCompIndex As Integer) As cFeed_Master
        ' Returns Nothing if the failure happens before the feed object is created. A later
        ' failure returns the object as far as GetFeedDetails filled it.
        Dim oFeed As cFeed_Master = Nothing
        Dim dtFeedData As DataTable = Nothing
        Try
            ' A single row in the blank Feeds schema carries the composite's name, source ID and
            ' mill ID as the lookup key. The Source column is added only for feed-library lookups.
            dtFeedData = cInit.GetBlankDataTable("Feeds", cInit.Database, "")
            If muSourceOfComposite = SourceForFeed.FromFeedLibrary Then
                dtFeedData.Columns.Add("Source")
            End If
            Dim drFeedRow As DataRow = dtFeedData.NewRow
            drFeedRow(msField_CompName) = CompositeName(iCompIndex)
            drFeedRow(msField_SourceID) = CompositeSourceID(iCompIndex)
            drFeedRow(msField_MillID) = CompositeMillID(iCompIndex)
            If muSourceOfComposite = SourceForFeed.FromFeedLibrary Then
                drFeedRow("Source") = CompositeSource(iCompIndex)
            End If
            dtFeedData.Rows.Add(drFeedRow)

            ' The feed object uses this one-row table and the current source to find the feed in
            ' GetFeedDetails. The JALNENEX library path is passed on for that lookup.
            oFeed = New cFeed_Master
            oFeed.FeedsDataToGetFeeds = dtFeedData
            oFeed.SourceToGetFeeds = muSourceOfComposite
            oFeed.JALNENEXLibraryPath = msJALNENEXLibraryPath
            oFeed.GetFeedDetails()


        Catch ex As Exception
            ' The exception is only logged. The caller receives whatever oFeed holds and must
            ' check it for Nothing.
            moException.HandleException(ex)

        Finally
            GetFeedForAsigningOptimizeValues = oFeed
        End Try
    End Function

#End Region


End Class
