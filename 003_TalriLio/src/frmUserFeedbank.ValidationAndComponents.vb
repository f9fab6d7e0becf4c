' Copies one feed picked in the selected-feeds grid from the master feed bank into the user feed
' bank, including its chemical components. ValidateData reads the grid row and builds a one-row
' lookup table for a cFeed_Master. If the details load and the name, mill ID and source ID are all
' non-blank, it adds the feed to moUserFeedbankFeeds and copies header fields across.
' AssignChemicalComponents then runs a chain of per-category copy functions in a fixed order. Each
' function reads component row 0 of the master feed, and the chain stops at the first one that
' fails. The form-level moUserFeedbankFeeds, msErrorMessage and moException are shared across all
' of these calls.
Option Explicit On

Imports LanriVex
Imports PriroZo.cException
Imports ElsaNix

Partial Public Class frmUserFeedbank
    Inherits System.Windows.Forms.Form

#Region " Constants "

#End Region

#Region " Private Variables "

#End Region

#Region "Private Functions for Feed Validation"
    ''' <summary>
    ''' Returns True unless an exception is caught, because blnPagePostSuccess is set True before
    ''' any work is done. A row whose status is not "C", a failed detail lookup or a blank key field
    ''' therefore still returns True without adding anything.
    ''' </summary>
    Private Function ValidateData(ByVal iMasterFeedIndex As Integer, ByVal iGrdRowIndex As Integer) As Boolean
        Dim blnAddingSucceeded As Boolean = False
        Dim iFeedCount As Integer
        Dim blnPagePostSuccess As Boolean = False
        Dim blnFeedExists As Boolean = False
        Dim sFeedName As String = ""
        Dim getFeedName As String = ""
        Dim sFeedSourceID As String = ""
        Dim sFeedMill_ID As String = ""
        ' Never changes from 0, so AddFeed and every property write below target user feed bank
        ' index 0.
        Dim iselectedindex As Integer = 0
        Dim FeedCount As Integer = 0
        Dim sFeedIndependentNote As String = ""
        Dim sFeedType As String = ""
        Dim ThisMasterFeedDRow As DataRow
        Dim oMasterFeedDT As DataTable
        Dim oMasterFeed As cFeed_Master
        Try
            blnPagePostSuccess = True
            'show the feed name in the status bar
            lblStatus.Text = mGlobal.GetLangString(629) & grdSelectedFeeds.Rows(iGrdRowIndex).Cells(msFeedName).Value
            ' Repaints the status strip at once so the feed name is visible while the master
            ' lookup below runs.
            oStatusStrip.Refresh()
            ' Only rows with status "C" are copied. If the status cell's Value is Nothing, calling
            ' ToString on it throws, and the Catch makes the function return False.
            If System.Convert.ToString(grdSelectedFeeds.Rows(iGrdRowIndex).Cells(msFeedStatus).Value.ToString.Trim) = "C" Then
                oMasterFeed = New cFeed_Master
                With oMasterFeed
                    .IsChemicalComponentRequired = True
                    .SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
                    'Get the Feed details from the Master database
                    oMasterFeedDT = .GetCloneTableForFeedsDeleted
                    ' Fills a single row with the feed name, source ID and mill ID from the grid.
                    ' This row is the key set that GetFeedDetails uses to find the master feed.
                    ThisMasterFeedDRow = oMasterFeedDT.NewRow
                    ThisMasterFeedDRow.Item(msFeedName) = grdSelectedFeeds.Rows(iGrdRowIndex).Cells(msFeedName).Value
                    ThisMasterFeedDRow.Item(msSourceID) = grdSelectedFeeds.Rows(iGrdRowIndex).Cells(msSourceID).Value
                    ThisMasterFeedDRow.Item("Mill_Id") = grdSelectedFeeds.Rows(iGrdRowIndex).Cells(msMill_ID).Value
                    oMasterFeedDT.Rows.Add(ThisMasterFeedDRow)
                    ' Hands the one-row table to the master feed object as the set of feeds to
                    ' load, and it must be assigned before GetFeedDetails is called.
                    .FeedsDataToGetFeeds = oMasterFeedDT
                    ' When this returns False, nothing is added and the function still returns
                    ' True.
                    If .GetFeedDetails() Then
                        sFeedName = System.Convert.ToString(grdSelectedFeeds.Rows(iGrdRowIndex).Cells(msFeedName).Value)
                        sFeedMill_ID = System.Convert.ToString(grdSelectedFeeds.Rows(iGrdRowIndex).Cells(msMill_ID).Value)
                        ' The request table holds a single row, so source ID, type and every other
                        ' master value are read from position 0.
                        sFeedSourceID = .FeedSourceID(0)
                        sFeedType = .FeedType(0)
                        ' The plain And evaluates all three conditions, so each string is trimmed
                        ' even if an earlier test already failed. A feed with any blank key field
                        ' is skipped.
                        If sFeedName.Trim <> "" And sFeedMill_ID.Trim <> "" And sFeedSourceID.Trim <> "" Then
                            ' Add the Feed to the Feed Bank. 
                            moUserFeedbankFeeds.AddFeed(iselectedindex, sFeedName, sFeedSourceID, sFeedMill_ID, cCompany.CompanyId)
                            blnAddingSucceeded = True
                            blnPagePostSuccess = True
                            If blnAddingSucceeded Then
                                With moUserFeedbankFeeds
                                    .FeedName(iselectedindex) = sFeedName
                                    .FeedMillID(iselectedindex) = sFeedMill_ID
                                    .FeedSource(iselectedindex) = cCompany.CompanyId
                                    .FeedSourceID(iselectedindex) = sFeedSourceID
                                    ' Header fields are copied one by one from position 0 of the
                                    ' master feed into slot iselectedindex. A new property added
                                    ' to the feed classes has to be added to this list to be
                                    ' carried over.
                                    .FeedType(iselectedindex) = oMasterFeed.FeedType(0)
                                    .IsFeedEdited(iselectedindex) = True
                                    .LastEditedBy(iselectedindex) = cInit.CurrentLoggedInUser
                                    .FeedPrice(iselectedindex) = oMasterFeed.FeedPrice(0)
                                    .IsFeedLockedForEditing(iselectedindex) = Not oMasterFeed.IsFeedLockedForEditing(0)
                                    .FeedPassword(iselectedindex) = oMasterFeed.FeedPassword(0)
                                    .IsFeedHasIndependentWkgPrice(iselectedindex) = oMasterFeed.IsWorkingPriceofFeed(0)
                                    .FeedNote(iselectedindex) = oMasterFeed.FeedNote(0)
                                    .IsFeedPurchased(iselectedindex) = oMasterFeed.IsFeedPurchased(0)
                                    .LastEditedOn(iselectedindex) = oMasterFeed.LastEditedOn(0)
                                    .PriceLastEditedOn(iselectedindex) = oMasterFeed.PriceLastEditedOn(0)
                                    .FeedLab(iselectedindex) = oMasterFeed.FeedLab(0)
                                    .FeedLabSampleID(iselectedindex) = oMasterFeed.FeedLabSampleID(0)
                                    .SampleSubmissionDate(iselectedindex) = oMasterFeed.SampleSubmissionDate(0)
                                    .TAG_ID(iselectedindex) = oMasterFeed.TAG_ID(0)
                                    .ALT_ID_1(iselectedindex) = oMasterFeed.ALT_ID_1(0)
                                    .ALT_ID_2(iselectedindex) = oMasterFeed.ALT_ID_2(0)
                                    .ALT_ID_3(iselectedindex) = oMasterFeed.ALT_ID_3(0)
                                    .ALT_ID_4(iselectedindex) = oMasterFeed.ALT_ID_4(0)
                                    .AMTSID(iselectedindex) = oMasterFeed.AMTSID(0)
                                    .JALNENEX_Name(iselectedindex) = oMasterFeed.JALNENEX_Name(0)
                                    .JALNENEX_CreateDate(iselectedindex) = oMasterFeed.JALNENEX_CreateDate(0)
                                    .ProductType(iselectedindex) = oMasterFeed.ProductType(0)
                                    .DisplayNutrientsSpecs(iselectedindex) = oMasterFeed.DisplayNutrientsSpecs(0)
                                    ' Runs after the header fields are set. Its Boolean result is
                                    ' not checked, so a failed component copy still leaves the
                                    ' feed added, and ValidateData still returns True.
                                    AssignChemicalComponents(oMasterFeed, iselectedindex)
                                End With
                            End If

                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            ' Any exception from the grid access, the lookup or the copy makes the function return
            ' False after it is reported.
            blnPagePostSuccess = False
            moException.HandleException(ex)
        Finally
            ' Releases the local references on every exit path, whether the row was copied,
            ' skipped or failed.
            oMasterFeedDT = Nothing
            oMasterFeed = Nothing
            ThisMasterFeedDRow = Nothing
            ' Assigning the return value in Finally means each path, including the exception path,
            ' returns the current blnPagePostSuccess.
            ValidateData = blnPagePostSuccess
        End Try

    End Function
    ''' <summary>
    ''' Copies chemical component groups from the master feed into user feed slot iIndex in a fixed
    ''' order. Each step runs only while the result so far is True, so the first group that fails
    ''' stops the rest, and the function returns False. Groups copied before the failure stay in
    ''' place.
    ''' </summary>
    Private Function AssignChemicalComponents(oMasterFeed As cFeed_Master, iIndex As Integer) As Boolean
        AssignChemicalComponents = False
        Try
            ' VB evaluates the comparison before Not, so this reads as Not (General = False). The
            ' chain starts as True only when the general group copied without error.
            If Not AssignChemicalComponents_General(oMasterFeed, iIndex) = False Then AssignChemicalComponents = True
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_Protines(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_Vitamins(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_Minerals(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_Additives(oMasterFeed, iIndex)

            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_CHO(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_Rates(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_FAT(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_IDs(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_BioAvails(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_AmioAcids(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_FAIDs(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_Optimizers(oMasterFeed, iIndex)
            If AssignChemicalComponents Then AssignChemicalComponents = AssignChemicalComponents_Mycotoxin(oMasterFeed, iIndex)
        Catch ex As Exception
            ' Reached only when an exception escapes the chain itself, since each group function
            ' catches its own errors. The function then returns whatever value it held before the
            ' exception.
            msErrorMessage = mGlobal.GetLangString(74)
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Copies the general component values, such as concentration, density, DM, NEl_3X, starch
    ''' digestibility and the calibration fields, from the master feed into slot iIndex. Returns
    ''' True only if every assignment completes.
    ''' </summary>
    Private Function AssignChemicalComponents_General(oMasterFeed As cFeed_Master, iIndex As Integer) As Boolean
        AssignChemicalComponents_General = False
        ' The master feed was loaded from a one-row request, so its components are always read
        ' from row 0.
        Dim iRow As Integer = 0
        Try
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                .General_Conc = oMasterFeed.FeedChemicalComponent(iRow).General_Conc
                .General_Density = oMasterFeed.FeedChemicalComponent(iRow).General_Density
                .General_DM = oMasterFeed.FeedChemicalComponent(iRow).General_DM
                .General_Forage = oMasterFeed.FeedChemicalComponent(iRow).General_Forage
                .General_NEl_3X = oMasterFeed.FeedChemicalComponent(iRow).General_NEl_3X
                .General_Animal_Protein = oMasterFeed.FeedChemicalComponent(iRow).General_Animal_Protein
                .General_dStarch2 = oMasterFeed.FeedChemicalComponent(iRow).General_dStarch2
                .General_dStarch7 = oMasterFeed.FeedChemicalComponent(iRow).General_dStarch7
                .General_Gosypol = oMasterFeed.FeedChemicalComponent(iRow).General_Gosypol
                .General_Inputted_NEg = oMasterFeed.FeedChemicalComponent(iRow).General_Inputted_NEg
                .General_Inputted_NEm = oMasterFeed.FeedChemicalComponent(iRow).General_Inputted_NEm
                .General_Inputted_TDN = oMasterFeed.FeedChemicalComponent(iRow).General_Inputted_TDN
                .General_Salt = oMasterFeed.FeedChemicalComponent(iRow).General_Salt
                .General_TSI = oMasterFeed.FeedChemicalComponent(iRow).General_TSI
                .General_UNDF = oMasterFeed.FeedChemicalComponent(iRow).General_UNDF
                .General_Urea = oMasterFeed.FeedChemicalComponent(iRow).General_Urea
                .General_Vegetable_Fat = oMasterFeed.FeedChemicalComponent(iRow).General_Vegetable_Fat
                .General_DNDF_X = oMasterFeed.FeedChemicalComponent(iRow).General_DNDF_X
                .General_dNDF_In_Vitro_Hours = oMasterFeed.FeedChemicalComponent(iRow).General_dNDF_In_Vitro_Hours
                .General_CP_NPN = oMasterFeed.FeedChemicalComponent(iRow).General_CP_NPN
                .General_Calibrate_Starch = oMasterFeed.FeedChemicalComponent(iRow).General_Calibrate_Starch
                .General_Calibrate_Fiber = oMasterFeed.FeedChemicalComponent(iRow).General_Calibrate_Fiber
                .General_GPN = oMasterFeed.FeedChemicalComponent(iRow).General_GPN
                .General_FPN = oMasterFeed.FeedChemicalComponent(iRow).General_FPN

            End With
            ' Reached only after all assignments succeed. If an exception stops the copy partway
            ' through, the fields already copied stay set and the function returns False.
            AssignChemicalComponents_General = True
        Catch ex As Exception
            ' Loads a group-specific language message into msErrorMessage so the failing group can
            ' be told apart. Returning False then stops the remaining groups in
            ' AssignChemicalComponents.
            msErrorMessage = mGlobal.GetLangString(75)
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Copies the six Protine values, from ADIP through RUP, from master row 0 into slot iIndex.
    ''' This group runs second, only after the general group succeeds.
    ''' </summary>
    Private Function AssignChemicalComponents_Protines(oMasterFeed As cFeed_Master, iIndex As Integer) As Boolean
        AssignChemicalComponents_Protines = False
        Dim iRow As Integer = 0
        Try
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                .Protine_ADIP = oMasterFeed.FeedChemicalComponent(iRow).Protine_ADIP
                .Protine_CP = oMasterFeed.FeedChemicalComponent(iRow).Protine_CP
                .Protine_NDIPCP = oMasterFeed.FeedChemicalComponent(iRow).Protine_NDIPCP
                .Protine_NH3 = oMasterFeed.FeedChemicalComponent(iRow).Protine_NH3
                .Protine_SP = oMasterFeed.FeedChemicalComponent(iRow).Protine_SP
                .Protine_RUP = oMasterFeed.FeedChemicalComponent(iRow).Protine_RUP

            End With
            ' Set only after all six values are copied. An exception partway through leaves the
            ' earlier values in place and returns False.
            AssignChemicalComponents_Protines = True
        Catch ex As Exception
            ' Uses a message distinct from the other groups, then returns False, so vitamins and
            ' every later group are skipped.
            msErrorMessage = mGlobal.GetLangString(76)
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Copies the vitamin group, including organic trace elements, carotenes and the B vitamins,
    ''' from master row 0 into slot iIndex. It runs only after the general and protein groups
    ''' succeed.
    ''' </summary>
    Private Function AssignChemicalComponents_Vitamins(oMasterFeed As cFeed_Master, iIndex As Integer) As Boolean
        AssignChemicalComponents_Vitamins = False
        Dim iRow As Integer = 0
        Try
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                .Vit_Biotin = oMasterFeed.FeedChemicalComponent(iRow).Vit_Biotin
                .Vit_Choline = oMasterFeed.FeedChemicalComponent(iRow).Vit_Choline
                .Vit_Chromium = oMasterFeed.FeedChemicalComponent(iRow).Vit_Chromium
                .Vit_Niacin = oMasterFeed.FeedChemicalComponent(iRow).Vit_Niacin
                .Vit_Organic_Chromium = oMasterFeed.FeedChemicalComponent(iRow).Vit_Organic_Chromium
                .Vit_Organic_Cobalt = oMasterFeed.FeedChemicalComponent(iRow).Vit_Organic_Cobalt
                .Vit_Organic_Copper = oMasterFeed.FeedChemicalComponent(iRow).Vit_Organic_Copper
                .Vit_Organic_Manganese = oMasterFeed.FeedChemicalComponent(iRow).Vit_Organic_Manganese
                .Vit_Organic_Selenium = oMasterFeed.FeedChemicalComponent(iRow).Vit_Organic_Selenium
                .Vit_Organic_Zinc = oMasterFeed.FeedChemicalComponent(iRow).Vit_Organic_Zinc
                .Vit_Vitamin_A = oMasterFeed.FeedChemicalComponent(iRow).Vit_Vitamin_A
                .Vit_Vitamin_D = oMasterFeed.FeedChemicalComponent(iRow).Vit_Vitamin_D
                .Vit_Vitamin_E = oMasterFeed.FeedChemicalComponent(iRow).Vit_Vitamin_E
                .Vit_Beta_Carotene = oMasterFeed.FeedChemicalComponent(iRow).Vit_Beta_Carotene
                .Vit_Carotene = oMasterFeed.FeedChemicalComponent(iRow).Vit_Carotene
                .Vit_Natural_Vit_E = oMasterFeed.FeedChemicalComponent(iRow).Vit_Natural_Vit_E
                .Vit_Thiamine = oMasterFeed.FeedChemicalComponent(iRow).Vit_Thiamine
                .Vit_Vit_C = oMasterFeed.FeedChemicalComponent(iRow).Vit_Vit_C
                .Vit_Vit_B12 = oMasterFeed.FeedChemicalComponent(iRow).Vit_Vit_B12
                .Vit_Menadione = oMasterFeed.FeedChemicalComponent(iRow).Vit_Menadione
                .Vit_PantothenicAcid = oMasterFeed.FeedChemicalComponent(iRow).Vit_PantothenicAcid
                .Vit_Pyridoxine = oMasterFeed.FeedChemicalComponent(iRow).Vit_Pyridoxine
                .Vit_Riboflavin = oMasterFeed.FeedChemicalComponent(iRow).Vit_Riboflavin
                .Vit_FolicAcid = oMasterFeed.FeedChemicalComponent(iRow).Vit_FolicAcid
            End With
            ' Reached only when every vitamin field was copied. Otherwise the Catch returns False
            ' and stops the chain before minerals.
            AssignChemicalComponents_Vitamins = True
        Catch ex As Exception
            ' Stores the vitamin-specific message and reports the exception. The values assigned
            ' before the failure are not rolled back.
            msErrorMessage = mGlobal.GetLangString(77)
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Copies the mineral values, such as calcium, phosphorus, trace minerals, organic iron and
    ''' available phosphorus, from master row 0 into slot iIndex. It runs fourth in the chain.
    ''' </summary>
    Private Function AssignChemicalComponents_Minerals(oMasterFeed As cFeed_Master, iIndex As Integer) As Boolean
        AssignChemicalComponents_Minerals = False
        Dim iRow As Integer = 0
        Try
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                .Mineral_Calcium = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Calcium
                .Mineral_Chlorine = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Chlorine
                .Mineral_Cobolt = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Cobolt
                .Mineral_Copper = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Copper
                .Mineral_Iodine = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Iodine
                .Mineral_Iron = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Iron
                .Mineral_Magnesium = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Magnesium
                .Mineral_Manganese = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Manganese
                .Mineral_Phosphorus = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Phosphorus
                .Mineral_Potassium = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Potassium
                .Mineral_Selenium = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Selenium
                .Mineral_Sodium = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Sodium
                .Mineral_Sulfur = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Sulfur
                .Mineral_Zinc = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Zinc
                .Mineral_Molybdenum = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Molybdenum
                .Mineral_Organic_Fe = oMasterFeed.FeedChemicalComponent(iRow).Mineral_Organic_Fe
                .Mineral_P_avail = oMasterFeed.FeedChemicalComponent(iRow).Mineral_P_avail
            End With
            ' True lets AssignChemicalComponents go on to the additive group. A caught exception
            ' leaves this False, and every later group is skipped.
            AssignChemicalComponents_Minerals = True
        Catch ex As Exception
            ' Records the mineral-specific message for the failure before the exception is passed
            ' to the shared handler.
            msErrorMessage = mGlobal.GetLangString(78)
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Copies the carbohydrate and fermentation values, such as fiber fractions, ash, lignin,
    ''' starch, sugar, NFC and the organic acids, from master row 0 into slot iIndex. It runs after
    ''' additives and before rates in the chain.
    ''' </summary>
    Private Function AssignChemicalComponents_CHO(oMasterFeed As cFeed_Master, iIndex As Integer) As Boolean
        AssignChemicalComponents_CHO = False
        Dim iRow As Integer = 0
        Try
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                .CHO_Acetic = oMasterFeed.FeedChemicalComponent(iRow).CHO_Acetic
                .CHO_ADF = oMasterFeed.FeedChemicalComponent(iRow).CHO_ADF
                .CHO_ASH = oMasterFeed.FeedChemicalComponent(iRow).CHO_ASH
                .CHO_Butyric = oMasterFeed.FeedChemicalComponent(iRow).CHO_Butyric
                .CHO_Lactic = oMasterFeed.FeedChemicalComponent(iRow).CHO_Lactic
                .CHO_Lignin_DM = oMasterFeed.FeedChemicalComponent(iRow).CHO_Lignin_DM
                .CHO_NDF = oMasterFeed.FeedChemicalComponent(iRow).CHO_NDF
                .CHO_Other_OAs = oMasterFeed.FeedChemicalComponent(iRow).CHO_Other_OAs
                .CHO_peNDF = oMasterFeed.FeedChemicalComponent(iRow).CHO_peNDF
                .CHO_Propionic = oMasterFeed.FeedChemicalComponent(iRow).CHO_Propionic
                .CHO_Soluble_Fiber = oMasterFeed.FeedChemicalComponent(iRow).CHO_Soluble_Fiber
                .CHO_Starch = oMasterFeed.FeedChemicalComponent(iRow).CHO_Starch
                .CHO_Sugar = oMasterFeed.FeedChemicalComponent(iRow).CHO_Sugar
                .CHO_NFC = oMasterFeed.FeedChemicalComponent(iRow).CHO_NFC
            End With
            ' Set only once all fourteen values are copied. An exception leaves the earlier ones
            ' assigned and returns False, which stops rates and every later group.
            AssignChemicalComponents_CHO = True
        Catch ex As Exception
            ' Stores the carbohydrate-specific message and reports the exception through the
            ' form's shared handler.
            msErrorMessage = mGlobal.GetLangString(79)
            moException.HandleException(ex)
        End Try
    End Function


#End Region

End Class
