' Loads each row of the feed library header table into the master feed structure, one feed slot
' per row, then fills that feed's chemical components from the matching header row and the first
' matching row of the third data table. The row position is the feed index passed to AddFeed and
' to every per-feed property, so slot numbers follow the header table order. The flag
' mbIsFeedAddedFromClass stays True for the whole pass and is cleared in Finally. For library
' versions below 16, DHA and EPA are rescaled after loading, and the rest of the fat is put into
' other lipid.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel
Imports SSI.ComponentBase
Imports System.Math
Imports SSI.Optimizers.Common
Imports PriroZo

Partial Public Class cFeed_Master
    Inherits cFeed

    ''' <summary>
    ''' Returns the chemical component result for the last feed that reached that step; rows whose
    ''' AddFeed call fails get no properties but still use up an index.
    ''' </summary>
    Private Function AssignFeedLibraryDataToStructure() As Boolean

        Dim bRtn As Boolean = False
        ' Advances once per header row whether or not AddFeed succeeds, so with three rows where
        ' the second fails, the third feed is still written to slot 2.
        Dim nTempCount As Integer = 0
        Dim rowHeader() As DataRow = Nothing
        Dim drHeader_Row As DataRow
        Dim rowData3() As DataRow = Nothing
        Dim drData3_Row As DataRow
        Dim sSelect As String = ""
        Dim oMasterFeeds As MasterFeeds
        Dim dr_data3() As DataRow = Nothing
        Dim drData As DataRow = Nothing
        Try
            ' Stays True across every AddFeed call in the loop; the Finally block resets it, so an
            ' exception on any row cannot leave it set.
            mbIsFeedAddedFromClass = True
            For Each drHeader_Row In moFeed_Header.Rows
                RaiseEvent DisplayMessage(mGlobal.GetLangString(89) & drHeader_Row(msFeedName))

                ' The "" & prefix turns a DBNull field into an empty string, which is the form
                ' every text property below receives.
                If AddFeed(nTempCount, "" & drHeader_Row(msFeedName), "" & drHeader_Row(msSourceID), "" & drHeader_Row(msSource)) Then

                    ' Taken at the same index as the properties; the purchased and weighted-price
                    ' flags are written to this object directly as well as through properties.
                    oMasterFeeds = muaMasterFeeds.Item(nTempCount)
                    Me.FeedName(nTempCount) = "" & drHeader_Row(msFeedName)
                    ' Without a mill ID column the mill ID is blank, and that blank value also
                    ' goes into the row filter built below.
                    If mbMillIDFieldIsPresentInLibrary Then
                        Me.FeedMillID(nTempCount) = "" & drHeader_Row(msMill_ID)
                    Else
                        Me.FeedMillID(nTempCount) = ""
                    End If
                    Me.FeedSourceID(nTempCount) = "" & drHeader_Row(msSourceID)
                    Me.FeedSource(nTempCount) = "" & drHeader_Row(msSource)
                    Me.FeedType(nTempCount) = "" & drHeader_Row(msFeedType)
                    Me.LastEditedBy(nTempCount) = cInit.CurrentLoggedInUser
                    Me.LastEditedOn(nTempCount) = Now.Date
                    Me.FeedIndex(nTempCount) = nTempCount

                    If moFeed_Header.Columns.Contains(msFeedJALNENEX_ID) Then
                        ' An empty JALNENEX ID leaves AMTSID unchanged. "NONE" is used only when
                        ' the column is absent.
                        If ("" & drHeader_Row(msFeedJALNENEX_ID)) <> "" Then
                            Me.AMTSID(nTempCount) = "" & drHeader_Row(msFeedJALNENEX_ID)
                        End If
                        Me.JALNENEX_Name(nTempCount) = "" & drHeader_Row(msJALNENEX_Name)
                    Else
                        Me.AMTSID(nTempCount) = "NONE"
                        Me.JALNENEX_Name(nTempCount) = "NONE"
                    End If

                    ' A False IndependentWorkingPrice takes BasePrice, and a True one takes
                    ' WorkingPrice, both converted through CSng1.
                    If Not moGlobalGen.cBool1("" & drHeader_Row("IndependentWorkingPrice")) Then
                        Me.FeedPrice(nTempCount) = moGlobalGen.CSng1("" & drHeader_Row("BasePrice"))
                    Else
                        Me.FeedPrice(nTempCount) = moGlobalGen.CSng1("" & drHeader_Row("WorkingPrice"))
                    End If

                    Me.IsFeedLockedForEditing(nTempCount) = CBool("" & drHeader_Row(msFeedUnlockable))
                    Me.IsFeedPurchased(nTempCount) = CBool("" & drHeader_Row("Purchased"))
                    oMasterFeeds.bIsFeedPurchased = CBool("" & drHeader_Row("Purchased"))

                    If moFeed_Header.Columns.Contains(msDisplayNutrientSpecs) Then
                        ' The display flag is read only for Composite feeds; other feed types keep
                        ' whatever value the property already holds.
                        If Me.FeedType(nTempCount) = "Composite" Then
                            Me.DisplayNutrientsSpecs(nTempCount) = CBool("" & drHeader_Row(msDisplayNutrientSpecs))
                        End If
                    End If
                    oMasterFeeds.bIsWeightedPriceofFeed = False
                    Me.FeedNote(nTempCount) = "" & drHeader_Row(msFeedNote)
                    If moFeed_Header.Columns.Contains(msFeedLab) Then Me.FeedLab(nTempCount) = "" & drHeader_Row(msFeedLab)
                    If moFeed_Header.Columns.Contains(msFeedLabSampleID) Then Me.FeedLabSampleID(nTempCount) = "" & drHeader_Row(msFeedLabSampleID)
                    If moFeed_Header.Columns.Contains(msSampleSubmissionDate) Then
                        ' A DBNull date is skipped rather than converted, leaving the property
                        ' unchanged.
                        If Not (IsDBNull(drHeader_Row(msSampleSubmissionDate))) Then Me.SampleSubmissionDate(nTempCount) = CDate("" & drHeader_Row(msSampleSubmissionDate))
                    End If
                    If moFeed_Header.Columns.Contains(msTAG_ID) Then
                        Me.TAG_ID(nTempCount) = "" & drHeader_Row(msTAG_ID)
                        Me.ALT_ID_1(nTempCount) = "" & drHeader_Row(msALT_ID_1)
                        Me.ALT_ID_2(nTempCount) = "" & drHeader_Row(msALT_ID_2)
                        Me.ALT_ID_3(nTempCount) = "" & drHeader_Row(msALT_ID_3)
                        Me.ALT_ID_4(nTempCount) = "" & drHeader_Row(msALT_ID_4)
                    End If

                    If moFeed_Header.Columns.Contains(msProduct_Type) Then
                        Me.ProductType(nTempCount) = "" & drHeader_Row(msProduct_Type)
                    Else
                        Me.ProductType(nTempCount) = msDefaultProductType
                    End If
                    If moFeed_Header.Columns.Contains(msJALNENEX_CreateDate) Then
                        If IsDBNull(drHeader_Row(msJALNENEX_CreateDate)) Then
                            ' A null create date and a missing column both fall back to the same
                            ' fixed default date.
                            Me.JALNENEX_CreateDate(nTempCount) = moGlobalGen.cDate1(#1/1/1900#)
                        Else
                            Me.JALNENEX_CreateDate(nTempCount) = moGlobalGen.cDate1("" & drHeader_Row(msJALNENEX_CreateDate))
                        End If
                    Else
                        Me.JALNENEX_CreateDate(nTempCount) = moGlobalGen.cDate1(#1/1/1900#)
                    End If


                    ' Matches name, source, source ID and mill ID, each passed through
                    ' QuotedString, and is used on both tables so the header row and the
                    ' third-table row belong to the same feed.
                    sSelect = " Name=" & moGlobalGen.QuotedString(Me.FeedName(nTempCount), False) _
                                & " AND Source = " & moGlobalGen.QuotedString(Me.FeedSource(nTempCount), False) _
                                & " AND SourceID = " & moGlobalGen.QuotedString(Me.FeedSourceID(nTempCount), False) _
                                & " AND Mill_ID = " & moGlobalGen.QuotedString(Me.FeedMillID(nTempCount), False)
                    ' Only the first match is used below; extra rows with the same four keys are
                    ' ignored.
                    rowHeader = moFeed_Header.Select(sSelect)

                    ' Reset for each feed so that a third-table row matched for an earlier feed is
                    ' never passed on for this one.
                    drData = Nothing
                    ' drData stays Nothing when the third table is absent or has no match, and
                    ' AssignChemicalComponents receives it that way.
                    If moFeed_Data3 IsNot Nothing Then
                        rowData3 = moFeed_Data3.Select(sSelect)
                        If rowData3 IsNot Nothing Then
                            If rowData3.Length > 0 Then
                                drData = rowData3(0)
                            Else
                                'no data from data 3
                            End If
                        Else
                            'no data from data 3    
                        End If
                    End If
                    If rowHeader IsNot Nothing Then
                        If rowHeader.Length > 0 Then
                            bRtn = AssignChemicalComponents(rowHeader(0), drData, nTempCount)
                        End If
                        ' Optimizer components are assigned only when the base assignment returned
                        ' True.
                        If bRtn AndAlso rowHeader.Length > 0 Then
                            bRtn = AssignChemicalComponents_Optimizers(rowHeader(0), nTempCount)
                        End If

                        'note move data from other lipid to DHA if FBVersion < 16 BEFORE the moving is done, the chem component is already assigned from library
                        If mnFBVersion < 16 Then
                            ' This block runs whenever the header lookup returned an array, even
                            ' if bRtn is False. Any zero among the three values sets DHA to 0,
                            ' which also keeps the division below from dividing by zero.
                            If Me.FeedChemicalComponent(nTempCount).FAT_TFA_EE = 0 _
                                Or Me.FeedChemicalComponent(nTempCount).FAT_DHA = 0 _
                                Or Me.FeedChemicalComponent(nTempCount).FAT_EE = 0 Then
                                Me.FeedChemicalComponent(nTempCount).FAT_DHA = 0
                            Else
                                ' Expresses DHA relative to the TFA_EE share of EE: with DHA 2,
                                ' TFA_EE 50 and EE 80 the divisor is 50 / 100 * 80 = 40, giving 2
                                ' / 40 * 100 = 5.
                                Me.FeedChemicalComponent(nTempCount).FAT_DHA = Me.FeedChemicalComponent(nTempCount).FAT_DHA / (Me.FeedChemicalComponent(nTempCount).FAT_TFA_EE / 100 * Me.FeedChemicalComponent(nTempCount).FAT_EE) * 100
                            End If
                            ' Same rule as DHA: a zero in TFA_EE, EPA or EE sets EPA to 0, and
                            ' otherwise EPA is divided by TFA_EE / 100 * EE and multiplied by 100.
                            If Me.FeedChemicalComponent(nTempCount).FAT_TFA_EE = 0 _
                                Or Me.FeedChemicalComponent(nTempCount).FAT_EPA = 0 _
                                Or Me.FeedChemicalComponent(nTempCount).FAT_EE = 0 Then
                                Me.FeedChemicalComponent(nTempCount).FAT_EPA = 0
                            Else
                                Me.FeedChemicalComponent(nTempCount).FAT_EPA = Me.FeedChemicalComponent(nTempCount).FAT_EPA / (Me.FeedChemicalComponent(nTempCount).FAT_TFA_EE / 100 * Me.FeedChemicalComponent(nTempCount).FAT_EE) * 100
                            End If

                            'default IDFA_DHA_ID to IDFA_OtherLipid_ID rather than setting it equal to IDFA_EPA_ID
                            Me.FeedChemicalComponent(nTempCount).IDFA_C18_4_ID = Me.FeedChemicalComponent(nTempCount).IDFA_OtherLipid_ID
                            Me.FeedChemicalComponent(nTempCount).IDFA_DHA_ID = Me.FeedChemicalComponent(nTempCount).IDFA_OtherLipid_ID
                            'default all IDFA into OtherLipid_ID
                            Me.FeedChemicalComponent(nTempCount).IDFA_EPA_ID = Me.FeedChemicalComponent(nTempCount).IDFA_OtherLipid_ID
                            Me.FeedChemicalComponent(nTempCount).IDFA_DPA_ID = Me.FeedChemicalComponent(nTempCount).IDFA_OtherLipid_ID

                            ' Other lipid is what is left of 100 after the thirteen listed fatty
                            ' acids, using the DHA and EPA values rescaled above; a sum of 90
                            ' gives 10.
                            Me.FeedChemicalComponent(nTempCount).FAT_Other_Lipid = 100 - (Me.FeedChemicalComponent(nTempCount).FAT_C12_0 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C14_0 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C16_0 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C16_1 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C18_0 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C18_1_Trans _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C18_1_Cis _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C18_2 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C18_3 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_C18_4 _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_DHA _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_EPA _
                                        + Me.FeedChemicalComponent(nTempCount).FAT_DPA)
                            ' A sum above 100 would give a negative value, so it is clamped: a sum
                            ' of 104 gives 0 rather than -4.
                            If Me.FeedChemicalComponent(nTempCount).FAT_Other_Lipid < 0 Then Me.FeedChemicalComponent(nTempCount).FAT_Other_Lipid = 0
                        End If

                    End If
                End If
                ' Runs for every header row, including rows where AddFeed returned False.
                nTempCount += 1

            Next
            ' Clears the status message after the last feed; an exception that leaves the loop
            ' skips this.
            RaiseEvent DisplayMessage("")
        Catch ex As Exception
            ' The exception is handled here and not rethrown, so the caller gets bRtn as it stood
            ' when the failure happened.
            moException.HandleException(ex)

        Finally
            ' Cleared on every path, whether the loop finished or threw.
            mbIsFeedAddedFromClass = False
            ' bRtn is only set by the chemical-component calls, so it holds the result of the last
            ' feed that reached them. It stays False for an empty header table.
            AssignFeedLibraryDataToStructure = bRtn
        End Try
    End Function

End Class
