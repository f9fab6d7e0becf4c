' Builds a flat list of chemical components grouped by category, then copies nutrient values from
' an imported feed onto matching or mismatching feed records. GetDefaultChemComponets appends each
' of fourteen category lists from cChemicalComponent to a caller's collection and records each
' category's span in muColComponentDetails, keeping the span's position in a per-category index
' field. AssignImortedNutValuesToFeed walks every imported nutrient of each selected feed. It
' finds the nutrient code's group name through GetGroupName, which searches
' muColComponentCollection, and hands the value to that group's Assign routine, such as
' AssignMycotoxinValues. ReturnGeneralValues reads a single imported value back by key, and every
' method reports exceptions through moException instead of rethrowing them.
Imports System.Xml
Imports System.Collections.ObjectModel
Partial Public Class cImportExportFeeds
    Inherits cFeed


    ''' <summary>
    ''' Appends the components of fourteen categories, in a fixed order from General to Mycotoxin,
    ''' to oChemCompCollection. Each category gets one ComponentDetails whose StartColIndex is the
    ''' collection count before its items and whose EndRowIndex is the count after, so the span is
    ''' half-open. For example, starting from an empty collection with 10 General and 4 protein
    ''' entries, General spans 0 to 10 and the protein block spans 10 to 14. An empty category gets
    ''' equal start and end.
    ''' </summary>
    Private Sub GetDefaultChemComponets(ByRef oChemCompCollection As Collection(Of ChemComponents))

        Dim lCompDetail_Index As Integer = 0
        Dim oChemicalComponent As ChemComponents
        Dim oComp As ComponentDetails

        Try

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            ' The index field receives the position the next Add will occupy, so
            ' muColComponentDetails(miGeneral_Index) is this category's span; if
            ' muColComponentDetails already holds entries, every stored position is shifted by
            ' that count.
            Me.miGeneral_Index = Me.muColComponentDetails.Count
            ' The Count check only skips the loop; an empty category still adds its
            ' ComponentDetails, so each call adds exactly fourteen entries and every index field
            ' points at its own category.
            If cChemicalComponent.General_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.General_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    ' ComponentName becomes the lookup key and GroupID the group text, the two
                    ' fields GetGroupName compares and returns when such entries sit in
                    ' muColComponentCollection.
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.General_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.General_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    ' Entries are appended, never replaced, so calling this twice on the same
                    ' collection duplicates every component and the second call's spans start
                    ' after the first's.
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            ' Read after the loop, this is one past the last item of the category.
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            ' Each following block repeats the same pattern; its start equals the previous block's
            ' end, so the spans tile the collection without gaps.
            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miPRT_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.PROTINE_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.PROTINE_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.PROTINE_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.PROTINE_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miCHO_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.CHO_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.CHO_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.CHO_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.CHO_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miFAT_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.FAT_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.FAT_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.FAT_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.FAT_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miRATES_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.Rates_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.Rates_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.Rates_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.Rates_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miIDS_PRT_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miIDS_FA_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.IDs_FAs_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miAA_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.AA_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.AA_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.AA_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.AA_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miVitamines_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.VITAMINES_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.VITAMINES_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.VITAMINES_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miAdditives_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.Additives_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.Additives_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.Additives_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.Additives_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miBioAvails_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.BioAvails_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.BioAvails_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.BioAvails_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.BioAvails_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miMinerals_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.MINERAL_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.MINERAL_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.MINERAL_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.MINERAL_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            Me.miOprtimzes_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.Optimize_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.Optimize_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.Optimize_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.Optimize_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

            oComp = New ComponentDetails
            oComp.StartColIndex = oChemCompCollection.Count
            ' Last category; after this block the final EndRowIndex equals
            ' oChemCompCollection.Count.
            Me.miMycotoxin_Index = Me.muColComponentDetails.Count
            If cChemicalComponent.Mycotoxin_ChemicalComponents.Count > 0 Then
                For lCompDetail_Index = 0 To cChemicalComponent.Mycotoxin_ChemicalComponents.Count - 1
                    oChemicalComponent = New ChemComponents
                    oChemicalComponent.sChemicalComponent = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(lCompDetail_Index).ComponentName
                    oChemicalComponent.sGroupName = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(lCompDetail_Index).GroupID
                    oChemCompCollection.Add(oChemicalComponent)
                Next
            End If
            oComp.EndRowIndex = oChemCompCollection.Count
            Me.muColComponentDetails.Add(oComp)

        Catch ex As Exception
            ' An exception in any block stops the remaining categories; components and spans added
            ' so far stay in both collections, and the index fields of skipped categories keep
            ' whatever they held before.
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Copies the imported nutrient values onto each feed in mColMatchingFeed when bForMatch is
    ''' True, otherwise onto each feed in mColMisMatchFeeds, and returns False if an exception
    ''' interrupted the walk. Each feed record points to its imported ingredient, and every nutrient
    ''' of that ingredient is routed by its code's group name.
    ''' </summary>
    Private Function AssignImortedNutValuesToFeed(ByVal bForMatch As Boolean) As Boolean
        Dim bDone As Boolean = True
        Dim oCol As Collection(Of ImportedFeedsDetails) = Nothing

        Dim lImIng_Index As Integer = 0
        Dim iIng_Index As Integer = 0
        Dim nNutVal As Double = 0
        Dim sNutCode As String = ""
        Dim sNutGroupName As String = ""
        Dim sResultValue As String = ""
        Dim sAMTComp As String = ""

        Try
            If bForMatch = True Then
                oCol = mColMatchingFeed
            Else
                oCol = mColMisMatchFeeds
            End If

            ' If the chosen collection is Nothing, Count throws, the Catch runs and the function
            ' returns False without touching any feed.
            For iIng_Index = 0 To oCol.Count - 1

                ' iImportedIngIndex is the position of this feed's ingredient in moImportFeed, so
                ' feed records and imported ingredients need not share positions.
                lImIng_Index = oCol.Item(iIng_Index).iImportedIngIndex
                ' Nutrient positions run from 0 to NoOfNutriennts minus 1 for this ingredient; an
                ' ingredient with zero nutrients leaves the feed unchanged.
                For lNut_Index As Integer = 0 To moImportFeed.NoOfNutriennts(lImIng_Index) - 1
                    nNutVal = moImportFeed.NutrientValue(lImIng_Index, lNut_Index)
                    sNutCode = moImportFeed.NutrientCode(lImIng_Index, lNut_Index)

                    ' The nutrient code itself is the key handed to the Assign routines, which
                    ' compare it with their component constants.
                    sAMTComp = sNutCode
                    ' Nutrients without a code cannot be grouped and are skipped.
                    If Convert.ToString(sNutCode) <> "" Then
                        ' GetGroupName returns an empty string for a code not found in
                        ' muColComponentCollection, and the next check then skips the nutrient.
                        sNutGroupName = GetGroupName(sNutCode)
                        ' The value travels as text and each Assign routine converts it back, for
                        ' example through moGlobalGen.CSng1 in AssignMycotoxinValues.
                        sResultValue = nNutVal.ToString

                        If Convert.ToString(sNutGroupName) <> "" Then
                            ' The group name is compared with the localized text GetLangString
                            ' returns for each group number, so a nutrient is routed only when its
                            ' stored group text equals that text exactly in the current language.
                            ' Cases are tried in order and the first equal one wins; a name
                            ' matching no case falls into the empty Case Else and the nutrient is
                            ' ignored.
                            Select Case sNutGroupName
                                Case GetLangString(CStr(cChemicalCompGroupIDs.General))
                                    ' Each routine receives the feed record, the value text and
                                    ' the code, and picks the target property from the code, as
                                    ' AssignMycotoxinValues does.
                                    AssignGeneralValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(33))
                                    AssignMineralValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(29))
                                    AssignProtineValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(30))
                                    AssignCHOValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(31))
                                    AssignFATValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(32))
                                    AssignAAValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(34))
                                    AssignVITValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(35))
                                    AssignRATESValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(36))
                                    AssignIDsChoProalues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(37))
                                    AssignIDs_FAsValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(38))
                                    AssignAdditivesValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(39))
                                    AssignBioAvailsValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(40))
                                    AssignOptimizeValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case GetLangString(CStr(219))
                                    AssignMycotoxinValues(oCol.Item(iIng_Index), sResultValue, sAMTComp)
                                Case Else
                            End Select
                        End If
                    End If
                Next lNut_Index
            Next iIng_Index
        Catch ex As Exception
            ' An exception ends the walk at the current nutrient; values already assigned to
            ' earlier feeds and nutrients are kept.
            bDone = False
            moException.HandleException(ex)
        Finally
            ' The return value is set in Finally so it reflects bDone on both paths; clearing oCol
            ' only drops this local reference.
            oCol = Nothing
            AssignImortedNutValuesToFeed = bDone
        End Try
    End Function

    ''' <summary>
    ''' Returns the first imported value of ingredient oCol whose key equals sJALNENEXComp. It
    ''' returns 0 when nothing matches or an exception occurs, so a missing nutrient and a real zero
    ''' look the same.
    ''' </summary>
    Private Function ReturnGeneralValues(ByRef oCol As ImportedFeedsDetails, ByVal sJALNENEXComp As String) As Single
        Dim nTempVal As Single
        Dim iNutIndex As Integer = 0
        Dim bJalneNexNutGroupExists As Boolean = False
        Dim iImNut_Index As Integer = 0

        Try

            ' This is the same ingredient pointer AssignImortedNutValuesToFeed follows, so both
            ' read the same nutrient list of moImportFeed.
            iImNut_Index = oCol.iImportedIngIndex

            ' XML imports are keyed by NutrientCode and other sources by NutrientNo as text. So
            ' sJALNENEXComp must be a code for XML and a number string otherwise.
            If muImportDataFrom = ImportExportData.XML Then
                With moImportFeed
                    ' Exit For makes the first nutrient with the key win when the imported list
                    ' holds duplicates.
                    For iNutIndex = 0 To moImportFeed.NoOfNutriennts(iImNut_Index) - 1
                        If .NutrientCode(iImNut_Index, iNutIndex) = sJALNENEXComp Then
                            nTempVal = .NutrientValue(iImNut_Index, iNutIndex)
                            Exit For
                        End If
                    Next
                End With
            Else
                With moImportFeed
                    For iNutIndex = 0 To moImportFeed.NoOfNutriennts(iImNut_Index) - 1
                        ' NutrientNo is turned into text before comparison, so the key must match
                        ' that exact form; if the number renders as 5, a key of 05 does not match.
                        If .NutrientNo(iImNut_Index, iNutIndex).ToString = sJALNENEXComp Then
                            nTempVal = .NutrientValue(iImNut_Index, iNutIndex)
                            Exit For
                        End If
                    Next
                End With
            End If

        Catch ex As Exception
            nTempVal = 0.0
            moException.HandleException(ex)
        Finally
            ' Set in Finally so the caller receives either the found value or the 0 written by the
            ' Catch.
            ReturnGeneralValues = nTempVal
        End Try

    End Function

    ''' <summary>
    ''' Stores one imported mycotoxin value on the feed's chemical components when sJALNENEXComp
    ''' equals one of the eighteen mycotoxin constants; a key matching none of them changes nothing.
    ''' </summary>
    Private Sub AssignMycotoxinValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        '/*This procedure gets the values from XML and assigns all the Chemical Components*/
        Try

            ' The key is the nutrient code passed from AssignImortedNutValuesToFeed, so each
            ' constant must equal the code used in the import for its value to land, and the first
            ' equal Case is the only one run.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1
                    ' CSng1 converts the text value; each case writes only its own property and
                    ' leaves all other components as they were.
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Aflatoxin_B1 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Aflatoxin_B2 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Aflatoxin_G1 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Aflatoxin_G2 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Citrinin
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Citrinin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_DON_15_Acetyl = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_DON_3_Acetyl = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Ergot
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Ergot = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Fumonisin_B1 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Fumonisin_B2 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Fumonisin_B3 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Mold
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Mold = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Ochratoxin
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Ochratoxin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Patulin
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Patulin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Slaframine
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Slaframine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_T2
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_T2 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Vomitoxin
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Vomitoxin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mycotoxin_Zearalenone
                    oCol.oFeedDetails.oChemicalComponents.Mycotoxin_Zearalenone = moGlobalGen.CSng1(sResultValue)
            End Select

        Catch ex As Exception
            ' A conversion or property failure is reported here and not passed up, so
            ' AssignImortedNutValuesToFeed carries on with the next nutrient and still returns
            ' True.
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up a nutrient code in muColComponentCollection and returns the sGroupName of its
    ''' entry, or an empty string when the code is absent, the collection is empty, or an exception
    ''' occurs.
    ''' </summary>
    Private Function GetGroupName(ByVal sNutCode As String) As String
        '/*This function returns groupname based on the matching of JALNENEX Code the common code of the ChemComponent*/
        Dim lIniNut_Index As Integer = 0
        Dim sGroupName As String = ""
        Dim bMAtchIsFound As Boolean = False
        Try

            ' The search is linear and stops at the first entry whose sChemicalComponent equals
            ' the code exactly, so if the same code appears under two groups the earlier entry
            ' decides the group; in a list built by GetDefaultChemComponets, a code present in
            ' both General and a later category would be routed as General.
            For lIniNut_Index = 0 To muColComponentCollection.Count - 1
                If sNutCode = muColComponentCollection.Item(lIniNut_Index).sChemicalComponent Then
                    sGroupName = muColComponentCollection.Item(lIniNut_Index).sGroupName
                    Exit For
                End If
            Next lIniNut_Index

        Catch ex As Exception
            lIniNut_Index = 0
            moException.HandleException(ex)
            ' Resetting to empty makes a failed lookup look like a missing code, which the caller
            ' skips.
            sGroupName = ""
        Finally
            GetGroupName = sGroupName
        End Try

    End Function

End Class
