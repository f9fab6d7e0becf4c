' Imports composite formulas from an XF1 source into the master composite list, checking each
' formula's mill and matching each ingredient code to a feed row before adding it to the
' composite. Feeds for each mill are fetched once and cached in mColCompositeToFetch, and the same
' mill lookup later feeds UpdateMatchMissingFeeds, which reconciles ingredients that found no
' feed. Each composite's outcome is recorded as an ErrorType in muComposites, with a matching
' import flag in mbImportComposites. GetMlls must fill moMill before IsValidMill runs, and the
' price helpers read an ingredient price file and scale a price into the composite's pricing
' basis.
Imports System
Imports System.IO
Imports System.Xml
Imports System.Collections.ObjectModel
Imports PriroZo
Imports TortaNo
Imports JalnoVan

Partial Public Class cImportExportComposites

    ''' <summary>
    ''' Name of the file being imported or exported.
    ''' </summary>
    Private msFileToImportExport As String = ""
    ''' <summary>
    ''' Set to a localised message when a step fails, so callers can report it after a False result
    ''' or a swallowed exception.
    ''' </summary>
    Private msErrorMessage As String = ""
    Private msLogFileName As String = ""
    Private moMasterFeeds As cFeed_Master = New cFeed_Master
    Private msPriceFileToRead As String = ""
    ''' <summary>
    ''' Filled by GetMlls with the ID of the first mill flagged as default; it stays empty when no
    ''' mill has that flag.
    ''' </summary>
    Private msDefaultMill As String = ""
    Private mbShowMissingMills As Boolean = False
    Private mbExportIngAsPerct As Boolean = True
    ''' <summary>
    ''' When non-empty, this mill ID replaces the plant code of every imported formula.
    ''' </summary>
    Private msSelectedMillID As String = ""
    Private mbImportWorkingPrice As Boolean = True
    Private msComposite_HeaderBM As String = "ProductHeader"

    ''' <summary>
    ''' Validates one XF1 formula and adds it as a composite, whatever the outcome, so every formula
    ''' gets an index and an ErrorType status. Formulas without ingredients, or with a mill that
    ''' fails validation, are recorded without feeds. Errors are handled here and are not rethrown.
    ''' </summary>
    Private Sub ValidateAndAddCompositeFromXF1(ByVal iImpCompIndex As Integer)
        Dim bRetVal As Boolean = False
        Dim sCompositeName As String = ""
        Dim sCompSourceID As String = ""
        Dim sMillIDFromXF1 As String = ""
        Dim sMillIDToGetIngredient As String = ""
        Dim sFeedName As String = ""
        Dim sFeedSourceID As String = ""
        Dim sFeedMillID As String = ""
        Dim sMillIDToValidate As String = ""
        Dim sUserName As String = ""
        Dim bValidMillID As Boolean = True
        Dim bFeedsInComposite As Boolean = True
        Dim nErrorType As ErrorType
        Dim iCompositeIndex As Integer = 0
        Dim oCompositeToFetch As New CompositeDetails
        Dim oMillIDs As DataTable = Nothing

        Try
            ' A formula with no ingredients skips all validation and is recorded as NoFeedsInComp
            ' in the Else branch at the end.
            If moImportXF1.NoOfIngredients(iImpCompIndex) > 0 Then
                Dim iFeedIndex As Integer
                Dim bCompositeAdded As Boolean = False
                Dim bIsFeedValid As Boolean = False
                Dim nRatio As Single = 0
                Dim nPrice As Single = 0
                Dim MasterFeedIndex As Integer
                Dim arrFeedsFromXF1() As DataRow = Nothing
                Dim sqlFeedWithMillID As String = ""

                nErrorType = ErrorType.ValidComposite

                'Get composite name and description from XF1 formulation using FormulationProgram object of clsFormulaImportExport
                '&Get feed name, MillID from XF1 formulation using FormulationProgram object of clsFormulaImportExport
                sCompositeName = moImportXF1.FormulaDescription(iImpCompIndex)
                ' Hyphens in the name become underscores, so "Layer-Mix" is stored as "Layer_Mix".
                sCompositeName = sCompositeName.Replace("-", "_")
                sCompSourceID = moImportXF1.FormulaCode(iImpCompIndex)
                'create new composite object if mill id provided then use that mill id other wise
                'get mill id from xml file
                If msSelectedMillID <> "" Then
                    sMillIDFromXF1 = msSelectedMillID
                Else
                    sMillIDFromXF1 = moImportXF1.PlantCode(iImpCompIndex)
                End If
                ' The stored cost becomes the composite price when the composite is first added in
                ' the ingredient loop.
                nPrice = CSng(moImportXF1.StoredCost(iImpCompIndex))
                RaiseEvent DisplayStatus(GetLangString(176) & sCompositeName)
                bIsFeedValid = False
                'validate mill id
                If Not IsValidMill(sMillIDFromXF1, sMillIDToValidate) Then
                    nErrorType = ErrorType.InvalidMill
                    ' An invalid mill still adds the composite so it can be listed with its
                    ' InvalidMill status, but bValidMillID = False skips all feed matching below.
                    moMasterComposites.AddComposite(iCompositeIndex, sCompositeName, sMillIDFromXF1, sCompSourceID)
                    moMasterComposites.CompositeName(iCompositeIndex) = sCompositeName
                    moMasterComposites.CompositeSourceID(iCompositeIndex) = sCompSourceID
                    moMasterComposites.CompositeMillID(iCompositeIndex) = sMillIDFromXF1
                    bValidMillID = False
                Else
                    bValidMillID = True
                    bCompositeAdded = False
                End If
                If bValidMillID Then
                    ' Looks for feeds already fetched for this mill, so several formulas from the
                    ' same mill query the feed bank only once.
                    For iIndex As Integer = 0 To mColCompositeToFetch.Count - 1
                        If mColCompositeToFetch(iIndex).sMillID = sMillIDFromXF1 Then
                            bFeedsInComposite = False
                            oCompositeToFetch = mColCompositeToFetch(iIndex)
                        End If
                    Next

                    If bFeedsInComposite Then
                        ' The feed lookup covers two mill IDs, the one from the XF1 formula and
                        ' the one resolved by IsValidMill, so ingredients can match feeds held
                        ' under either.
                        oMillIDs = New DataTable()
                        oMillIDs.Columns.Add("Mill_ID", System.Type.GetType("System.String"))

                        Dim xRow As DataRow

                        xRow = oMillIDs.NewRow
                        xRow("Mill_ID") = sMillIDFromXF1
                        oMillIDs.Rows.Add(xRow)
                        xRow = oMillIDs.NewRow
                        xRow("Mill_ID") = sMillIDToValidate
                        oMillIDs.Rows.Add(xRow)
                        oCompositeToFetch = New CompositeDetails()
                        oCompositeToFetch.sMillID = sMillIDFromXF1
                        oCompositeToFetch.oComposite = New cComposite_Master
                        oCompositeToFetch.oFeed = New cFeed_Master()
                        oCompositeToFetch.oComposite.MillIDToGetComposites = sMillIDFromXF1
                        oCompositeToFetch.oFeed.MillIDsToGetFeed = oMillIDs
                        ' Only feed identities are needed to match ingredient codes, so chemical
                        ' components are not loaded.
                        oCompositeToFetch.oFeed.IsChemicalComponentRequired = False
                        oCompositeToFetch.oFeed.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                        bRetVal = oCompositeToFetch.oFeed.GetFeedDetails()
                        If bRetVal Then
                            If bRetVal Then
                                ' Only a successful fetch is cached; a failed one is retried for
                                ' the next formula from the same mill.
                                mColCompositeToFetch.Add(oCompositeToFetch)
                            Else
                            End If
                        Else
                        End If
                    Else
                        bRetVal = True
                    End If
                    'end of code to get feeds for composite from other mill
                    If moMasterComposites.IsCompositeExits(sCompositeName.Trim(), sMillIDFromXF1.Trim(), sCompSourceID.Trim) Then
                        nErrorType = ErrorType.DuplicateCompCode
                        moMasterComposites.AddComposite(iCompositeIndex, sCompositeName, sMillIDFromXF1, sCompSourceID)
                        moMasterComposites.CompositeName(iCompositeIndex) = sCompositeName
                        moMasterComposites.CompositeSourceID(iCompositeIndex) = sCompSourceID
                        moMasterComposites.CompositeMillID(iCompositeIndex) = sMillIDFromXF1
                    Else
                        bValidMillID = True
                        bCompositeAdded = False
                    End If
                End If
                If bValidMillID Then
                    If moImportXF1.NoOfIngredients(iImpCompIndex) > 0 Then
                        For iIngIndex As Integer = 0 To moImportXF1.NoOfIngredients(iImpCompIndex) - 1
                            'get feed information
                            sFeedMillID = sMillIDFromXF1
                            ' The name is cleared for each ingredient, so an ingredient with no
                            ' matching feed is added with an empty name.
                            sFeedName = ""
                            sFeedSourceID = moImportXF1.IngredientCode(iImpCompIndex, iIngIndex).Trim() & ""
                            nRatio = CSng(moImportXF1.IngredientAmountValues(iImpCompIndex, iIngIndex))
                            ' The composite is added on the first ingredient only; bCompositeAdded
                            ' keeps later ingredients going into the same iCompositeIndex.
                            If Not bCompositeAdded Then
                                If nErrorType = ErrorType.DuplicateCompCode Then
                                    moMasterComposites.AddComposite(iCompositeIndex, sCompositeName.Trim(), sMillIDFromXF1.Trim(), sCompSourceID.Trim)
                                Else
                                    moMasterComposites.AddComposite(iCompositeIndex, sCompositeName.Trim(), sMillIDFromXF1.Trim(), sCompSourceID.Trim)
                                End If
                                moMasterComposites.CompositeName(iCompositeIndex) = sCompositeName.Trim()
                                moMasterComposites.CompositeSourceID(iCompositeIndex) = sCompSourceID.Trim()
                                moMasterComposites.CompositeMillID(iCompositeIndex) = sMillIDFromXF1.Trim()
                                moMasterComposites.CompositePrice(iCompositeIndex) = nPrice
                                ' bIsFeedValid is still False here, so a newly added composite
                                ' starts with its working-price flag off.
                                moMasterComposites.IsWorkingPriceSet(iCompositeIndex) = bIsFeedValid
                                bCompositeAdded = True
                            End If
                            If bValidMillID Then
                                'Added code to get matching feed
                                sqlFeedWithMillID = "Mill_Id in (" & moGlobalGen.QuotedString(sMillIDFromXF1.Trim(), False) & "," & moGlobalGen.QuotedString(sMillIDToValidate.Trim(), False) & ") AND SourceID=" & moGlobalGen.QuotedString(sFeedSourceID.Trim, False)
                                arrFeedsFromXF1 = moFeedDetails.Select(sqlFeedWithMillID)
                                If arrFeedsFromXF1.Length > 0 Then
                                    ' A row from the formula's own mill always wins; a row from
                                    ' the other mill is used only when it is the sole match. With
                                    ' rows from M1 (the formula's mill) and M2 the M1 name is
                                    ' taken, and with only an M2 row the M2 name and mill are
                                    ' taken.
                                    For Each IngRow As DataRow In arrFeedsFromXF1
                                        If IngRow("Mill_ID") = sMillIDFromXF1 Then
                                            sFeedName = IngRow("Name")
                                            sFeedMillID = IngRow("Mill_ID")
                                        Else
                                            If arrFeedsFromXF1.Length = 1 Then
                                                sFeedName = IngRow("Name")
                                                sFeedMillID = IngRow("Mill_ID")
                                            End If
                                        End If
                                    Next
                                Else
                                    ' An ingredient with no feed row is recorded once in the
                                    ' mismatch list for UpdateMatchMissingFeeds, keyed by name,
                                    ' mill and source ID.
                                    If moMisMatchFeedsInComposites Is Nothing Then
                                        moMisMatchFeedsInComposites = New cFeed_Master()
                                    End If
                                    If moMisMatchFeedsInComposites.IsFeedExits(sFeedName, sFeedMillID, sFeedSourceID) Then
                                    Else
                                        moMisMatchFeedsInComposites.AddFeed(MasterFeedIndex, sFeedName, sFeedSourceID, sFeedMillID)
                                        moMisMatchFeedsInComposites.FeedName(MasterFeedIndex) = sFeedName
                                        moMisMatchFeedsInComposites.FeedSourceID(MasterFeedIndex) = sFeedSourceID
                                        moMisMatchFeedsInComposites.FeedMillID(MasterFeedIndex) = sFeedMillID
                                        ReDim Preserve miMasterFeedIndex(MasterFeedIndex)
                                        ' -1 marks that no master feed is matched yet, and
                                        ' miCompIndex at the same position links the mismatch back
                                        ' to its composite.
                                        miMasterFeedIndex(MasterFeedIndex) = -1
                                        ReDim Preserve miCompIndex(MasterFeedIndex)
                                        miCompIndex(MasterFeedIndex) = iCompositeIndex
                                    End If
                                End If
                                ' Matched or not, the ingredient is added to the composite; its
                                ' XF1 amount is stored as the as-fed amount.
                                moMasterComposites.AddFeedInComposite(iCompositeIndex, iFeedIndex, sFeedName.Trim(), sFeedMillID.Trim(), sFeedSourceID.Trim())
                                moMasterComposites.FeedDetails(iCompositeIndex).FeedAmount_AsFed(iFeedIndex) = nRatio
                            End If ' If bValidMillID Then
                        Next
                    Else
                        ' Unreachable in practice, since the outer check already required
                        ' ingredients; it repeats the no-feeds handling.
                        moMasterComposites.AddComposite(iCompositeIndex, sCompositeName, sMillIDFromXF1, sCompSourceID)
                        moMasterComposites.CompositeName(iCompositeIndex) = sCompositeName
                        moMasterComposites.CompositeSourceID(iCompositeIndex) = sCompSourceID
                        moMasterComposites.CompositeMillID(iCompositeIndex) = sMillIDFromXF1
                        nErrorType = ErrorType.NoFeedsInComp
                    End If 'If moImportXF1.NoOfIngredients(iImpCompIndex) > 0 Then
                Else  ' If bValidMillID Then
                End If
            Else
                ' The composite is still added so it gets an index and a NoFeedsInComp status in
                ' the arrays below.
                moMasterComposites.AddComposite(iCompositeIndex, sCompositeName, sMillIDFromXF1, sCompSourceID)
                moMasterComposites.CompositeName(iCompositeIndex) = sCompositeName
                moMasterComposites.CompositeSourceID(iCompositeIndex) = sCompSourceID
                moMasterComposites.CompositeMillID(iCompositeIndex) = sMillIDFromXF1
                nErrorType = ErrorType.NoFeedsInComp
            End If
            ' The status arrays grow only when the index reaches the largest seen so far. With
            ' miImpCompIndex = 2 and iCompositeIndex = 3, muComposites grows to 0..3 and
            ' miImpCompIndex becomes 3, so the next check (3 <= 3) grows mbImportComposites too;
            ' with iCompositeIndex = 1 neither grows.
            If miImpCompIndex <= iCompositeIndex Then
                ReDim Preserve muComposites(iCompositeIndex)
                miImpCompIndex = iCompositeIndex
            End If
            muComposites(iCompositeIndex) = nErrorType
            If miImpCompIndex <= iCompositeIndex Then
                ReDim Preserve mbImportComposites(iCompositeIndex)
            End If
            ' Every composite starts out not selected for import, whatever its status.
            mbImportComposites(iCompositeIndex) = False

        Catch ex As Exception
            ' On failure the composite may be partly added and its status left unset; only the
            ' error message and exception handler record the problem.
            bRetVal = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(135)
        Finally
            oCompositeToFetch = Nothing
        End Try
    End Sub
    'this procedure validates the XF1 composite and if feed does not exists in material
    '   bank suggest feed which is missing
    Private Sub UpdateMatchMissingFeeds()
        Dim iIndex As Integer = 0
        Dim jIndex As Integer
        Dim sMillName As String = ""
        Dim NewFeedIndex As Integer
        Dim oFeedDetails As CompositeDetails = Nothing
        Dim oMisMatchFeeds As cFeed_Master = Nothing
        Try


            ' The current list is kept in a local before the field is replaced, so the loop reads
            ' the old entries while new ones go into the new list.
            oMisMatchFeeds = moMisMatchFeedsInComposites

            If moMisMatchFeedsInComposites Is Nothing = False Then

                moMisMatchFeedsInComposites = New cFeed_Master()

                ' The index array is emptied so that the ReDim Preserve calls rebuild it in step
                ' with the new mismatch list.
                Erase miMasterFeedIndex

                'Delete feeds those are not present in master feedbank for each composite
                'Loop for each feed in Master feed
                For iIndex = 0 To oMisMatchFeeds.NoOfFeedsInMasterFeedBank
                    With oMisMatchFeeds
                        ' sMillName is never assigned, so this check passes for every feed whose
                        ' mill ID is not empty.
                        If sMillName <> .FeedMillID(iIndex) Then
                            For jIndex = 0 To mColCompositeToFetch.Count - 1
                                ' Only cache entries for the feed's own mill are searched;
                                ' IsFeedExits returns the feed's position in NewFeedIndex for the
                                ' delete.
                                If .FeedMillID(iIndex) = mColCompositeToFetch.Item(jIndex).sMillID Then
                                    If mColCompositeToFetch.Item(jIndex).oFeed.IsFeedExits(.FeedName(iIndex), .FeedMillID(iIndex), .FeedSourceID(iIndex), NewFeedIndex) Then
                                        mColCompositeToFetch.Item(jIndex).oFeed.DeleteFeed(NewFeedIndex)
                                    Else
                                        moMisMatchFeedsInComposites.AddFeed(NewFeedIndex, .FeedName(iIndex), .FeedSourceID(iIndex), .FeedMillID(iIndex))
                                        ReDim Preserve miMasterFeedIndex(NewFeedIndex)
                                        miMasterFeedIndex(NewFeedIndex) = -1
                                    End If
                                End If
                            Next
                        End If
                    End With
                Next

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Loads the mills into moMill, which IsValidMill reads, and remembers the first default mill;
    ''' it must run before any formula is validated.
    ''' </summary>
    Private Sub GetMlls()
        Dim iMillID As Integer = 0

        Try
            moMill = New cMill
            moMill.GetMills(True)
            For iMillID = 0 To moMill.NoOfMills - 1
                If moMill.IsMillSetAsDefault(iMillID) = True Then
                    msDefaultMill = moMill.MillID(iMillID)
                    Exit For
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' For XML sources the mill ID must match exactly. For other sources the plant code is looked
    ''' up and the matching mill ID returned through sMillIDToReturn; if no plant code matches, the
    ''' default mill's ID is returned and the result is still True, so only an exception makes this
    ''' False.
    ''' </summary>
    Private Function IsValidMill(ByVal sMillIDToValidate As String, Optional ByRef sMillIDToReturn As String = "") As Boolean
        Dim bRetVal As Boolean = False
        Dim iIndex As Integer = 0
        Dim sMill As String = ""

        Try
            If muSourceOfImportExport = ImportExportData.XML Then
                ' XML sources carry the mill ID itself, so it is compared directly and nothing
                ' is returned.
                For iIndex = 0 To moMill.NoOfMills - 1
                    If moMill.MillID(iIndex) = sMillIDToValidate Then
                        bRetVal = True
                        Exit For
                    End If
                Next
            Else
                For iIndex = 0 To moMill.NoOfMills - 1
                    If moMill.IsMillSetAsDefault(iIndex) Then
                        ' The default mill is noted while scanning so it can be returned if no
                        ' plant code matches; a match ends the scan early, but then the default is
                        ' not needed.
                        sMill = moMill.MillID(iIndex)
                    End If
                    ' Plant codes are compared trimmed, and the mill ID, not the code, is
                    ' returned.
                    If moMill.PlantCode(iIndex) = sMillIDToValidate.Trim Then
                        sMillIDToReturn = moMill.MillID(iIndex)
                        bRetVal = True
                        Exit For
                    End If
                Next
                ' Fallback: an unknown plant code such as "P9" resolves to the default mill. If no
                ' mill is flagged default, an empty ID is returned.
                If Not bRetVal Then
                    sMillIDToReturn = sMill
                    bRetVal = True
                End If
            End If
        Catch ex As Exception
            bRetVal = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(136)
        Finally
            IsValidMill = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Must run before any other member, since every Catch block calls moException and the feed
    ''' filter calls moGlobalGen.
    ''' </summary>
    Private Sub InitilizeCommonObject()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

    ''' <summary>
    ''' Reads msPriceFileToRead into a new cIngPrice, replacing any previously loaded prices. It
    ''' returns True only when ImportPriceFile succeeds; a thrown error returns False and sets the
    ''' error message.
    ''' </summary>
    Public Function ReadPriceFile() As Boolean
        Dim bRetVal As Boolean = False

        Try
            moIngPrice = New cIngPrice
            moIngPrice.PriceFileToRead = msPriceFileToRead
            If moIngPrice.ImportPriceFile Then
                bRetVal = True
            End If
        Catch ex As Exception
            bRetVal = False
            msErrorMessage = GetLangString(199)
            moException.HandleException(ex)
        Finally
            ReadPriceFile = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Scales a price by the current pricing unit, with different factors for metric and non-metric
    ''' display. A zero price, an unlisted pricing unit or an exception gives 0.
    ''' </summary>
    Friend Function ConvertPriceForComposite(ByVal nPrice As Single) As Single
        Dim nPricePerKg As Single = 0
        Dim Conversion As Single = 0
        Dim nMTSPrice As Single

        Try
            If nPrice <> 0 Then
                ' In metric mode the pound-based units are divided by 0.9074 and the
                ' kilogram-based units are only scaled. A per-lb price of 0.10 gives 0.10 / 0.9074
                ' * 2000 = 220.41, and a per-kg price of 0.25 gives 250.
                If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                    Select Case muPricingUnit
                        Case mGlobal.PricingUnit.Unit_PerLb
                            nMTSPrice = nPrice / 0.9074F * 2000

                            nPricePerKg = nMTSPrice
                        Case mGlobal.PricingUnit.Unit_Per100Lb
                            nMTSPrice = nPrice / 0.9074F * 20
                            nPricePerKg = nMTSPrice
                        Case mGlobal.PricingUnit.Unit_PerTon
                            nMTSPrice = nPrice / 0.9074F
                            nPricePerKg = nMTSPrice
                        Case mGlobal.PricingUnit.Unit_PerKg
                            Conversion = 1000
                            nPricePerKg = nPrice * Conversion
                        Case mGlobal.PricingUnit.Unit_Per100Kg
                            Conversion = 10
                            nPricePerKg = nPrice * Conversion
                        Case mGlobal.PricingUnit.Unit_PerTonne
                            Conversion = 1
                            nPricePerKg = nPrice * Conversion
                    End Select
                Else
                    ' In non-metric mode the pound-based units are only scaled and the
                    ' kilogram-based units are multiplied by 0.9074. A per-kg price of 0.25 gives
                    ' 0.25 * 1000 * 0.9074 = 226.85, and a per-100-lb price of 5 gives 100.
                    Select Case muPricingUnit
                        Case mGlobal.PricingUnit.Unit_PerLb
                            nMTSPrice = nPrice * 2000
                            nPricePerKg = nMTSPrice
                        Case mGlobal.PricingUnit.Unit_Per100Lb
                            nMTSPrice = nPrice * 20
                            nPricePerKg = nMTSPrice
                        Case mGlobal.PricingUnit.Unit_PerTon
                            nMTSPrice = nPrice
                            nPricePerKg = nMTSPrice
                        Case mGlobal.PricingUnit.Unit_PerKg
                            Conversion = 1000
                            nPricePerKg = (nPrice * Conversion) * 0.9074F
                        Case mGlobal.PricingUnit.Unit_Per100Kg
                            Conversion = 10
                            nPricePerKg = (nPrice * Conversion) * 0.9074F
                        Case mGlobal.PricingUnit.Unit_PerTonne
                            Conversion = 1
                            nPricePerKg = (nPrice * Conversion) * 0.9074F
                    End Select
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Set in Finally so a failed conversion still returns the value reached so far, which
            ' is 0 unless a case had already completed.
            ConvertPriceForComposite = nPricePerKg
        End Try
    End Function

    ''' <summary>
    ''' Creates the exception and general helpers first, because every other member relies on them,
    ''' then the empty collection for feeds without a mill.
    ''' </summary>
    Public Sub New()

        InitilizeCommonObject()
        mColFeedWithNoMill = New Collection(Of FeedsWithBlankMill)
    End Sub

    ''' <summary>
    ''' Passes progress messages from the XF1 reader on as this class's DisplayStatus event.
    ''' </summary>
    Private Sub moImportXF1_DisplayProcessing(ByVal sMessage As String) Handles moImportXF1.DisplayProcessing
        RaiseEvent DisplayStatus(sMessage)
    End Sub

    ''' <summary>
    ''' Passes messages from the mismatch feed list on as DisplayStatus. The Handles clause follows
    ''' whichever instance the field holds, including the one created by UpdateMatchMissingFeeds.
    ''' </summary>
    Private Sub moMisMatchFeedsInComposites_DisplayMessage(ByVal sMessage As String) Handles moMisMatchFeedsInComposites.DisplayMessage
        RaiseEvent DisplayStatus(sMessage)
    End Sub

    ''' <summary>
    ''' One cache entry per mill, holding the feeds fetched for that mill; entries are found by
    ''' comparing sMillID.
    ''' </summary>
    Private Structure CompositeDetails
        Public sMillID As String
        Public oComposite As cComposite_Master
        Public oFeed As cFeed_Master
    End Structure

    Public Delegate Sub DisplayStatusEventHandler(ByVal sMessage As String)

    ''' <summary>
    ''' Per-composite import status stored in muComposites; ValidComposite is 0 and None is -1.
    ''' </summary>
    Private Enum ErrorType As Integer
        ValidComposite = 0
        InvalidMill = 1
        BlankCompCode = 2
        DuplicateCompCode = 3
        MaxCompCodeLength = 4
        InvalidFeedMillID = 5
        NoFeedsInComp = 6
        BlankMillID = 7
        None = -1
    End Enum

    ''' <summary>
    ''' Links a feed with no mill to its composite and feed positions, together with
    ''' sAvailableMills.
    ''' </summary>
    Private Structure FeedsWithBlankMill
        Friend iCompIndex As Integer
        Friend iFeedIndex As Integer
        Friend sAvailableMills As String
    End Structure

    Private Enum ValidateFileFor As Integer
        ForImport = 1
        ForExport = 2
    End Enum

End Class
