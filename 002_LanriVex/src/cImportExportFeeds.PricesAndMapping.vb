' Brings imported feed ingredient data and separately imported prices into the feed data held by
' cImportExportFeeds. ImportData and ImportPricesData load a feed file or price file into new
' importer objects and leave a user message in msErrorMessage when nothing usable is read.
' ImportFeedPrices then matches each priced ingredient to one master feed by source ID, narrowing
' by mill ID and name when several rows share a source ID. ReadMappingFile loads a component
' mapping table, and MapFile uses it, once for the matching feeds and once for the mismatched
' ones, to fill each feed's chemical components and price by solving equations. The methods share
' class state such as moImportFeed, moMasterFeeds, moMappingComponents, mColMatchingFeed and
' mColMisMatchFeeds, so the feed import has to run before mapping and the mapping file has to be
' read before MapFile.
Option Explicit On 
Imports Microsoft.VisualBasic
Imports System.io
Imports System.Collections.ObjectModel
Imports PriroZo
Imports TORTANO
Imports ZenroMex
Imports System.Data.OleDb
Partial Public Class cImportExportFeeds
    Inherits cFeed


#Region "Declaring Variables and Objects."


#Region "Variables"

#End Region

#Region "Objects."

#End Region

#End Region

#Region "Methods Added"

    ''' <summary>
    ''' Fills feed chemical components straight from imported nutrient values, with no mapping file.
    ''' The default component list is loaded first when it is missing or empty. Matching feeds are
    ''' then assigned, and the mismatched ones follow only if that pass succeeds. Any exception is
    ''' passed to moException and the result is False.
    ''' </summary>
    Friend Function GetChemicalComponetWithoutMapping() As Boolean
        Dim bReturnValue As Boolean = False

        Try

            If (muColComponentCollection Is Nothing) Then
                GetDefaultChemComponets(muColComponentCollection)
            Else
                If (muColComponentCollection.Count = 0) Then
                    GetDefaultChemComponets(muColComponentCollection)
                End If
            End If

            ' Assign Imported Nutrient value into feedChemical Component.
            bReturnValue = AssignImortedNutValuesToFeed(True)

            If bReturnValue = True Then
                bReturnValue = AssignImortedNutValuesToFeed(False)
            End If

        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            GetChemicalComponetWithoutMapping = bReturnValue
        End Try

    End Function

    ''' <summary>
    ''' Reads the price file, loads the master feeds and tries to link each priced ingredient to
    ''' exactly one master feed. The result is bFound, which holds the outcome for the last
    ''' ingredient in the price file only. bAssignNewComponent records whether any ingredient
    ''' matched at all, and it drives the error message after the loop.
    ''' </summary>
    Public Function ImportFeedPrices() As Boolean
        Dim oFeedsDataTable As DataTable = Nothing
        Dim iLoopCount As Integer = 0
        Dim sFeedSourceID As String = ""
        Dim sFeedMillID As String = ""
        Dim sFeedName As String = ""
        Dim sSearchExpression As String = ""
        Dim oFeedsMatchedRows As DataRow() = Nothing
        Dim bFound As Boolean = False
        Dim bAssignNewComponent As Boolean = True
        Dim iIndexFound As Integer
        Dim oFeedsMatchedRowsForFeedssource As DataRow() = Nothing
        Dim oFeedsMatchedRowsForFeedssourceAndMillID As DataRow() = Nothing
        Dim sBufferMatch As String = ""
        Dim oFeedsMatchedRowsForFeedssourceAndMillIDAndName As DataRow()

        Dim impFeedPrice As Single = 0

        Try
            If ImportPricesData() = True Then
                If GetMasterFeeds() = True Then
                    oFeedsDataTable = moMasterFeeds.FeedsDataTable

                    For iLoopCount = 0 To moImportFeedPrices.NoOfIngredients - 1
                        iIndexFound = -1
                        bFound = False
                        ' Codes are normalised before searching: trimmed, hyphens turned into
                        ' underscores and single and double quotes removed. For example, " AB-12'"
                        ' becomes "AB_12".
                        sFeedSourceID = Trim(moImportFeedPrices.IngredientCode(iLoopCount))
                        sFeedSourceID = sFeedSourceID.Replace("-", "_")
                        sFeedSourceID = sFeedSourceID.Replace("'", "")
                        sFeedSourceID = sFeedSourceID.Replace("""", "")
                        sFeedMillID = Trim(moImportFeedPrices.Plantcode(iLoopCount))

                        If (Not oFeedsDataTable Is Nothing) Then
                            'Get the data from FeedBank which matches with FeedSourceID and FeedMillID
                            'FeedMillID buffer in SSIAsia is made blank. 

                            sSearchExpression = "SourceID  = " & moGlobalGen.QuotedString(sFeedSourceID, False)
                            ' When exactly one feed has this source ID, it is taken whatever its
                            ' mill. When none has it, the ingredient is unmatched. When several
                            ' have it, the search narrows below.
                            oFeedsMatchedRows = oFeedsDataTable.Select(sSearchExpression)
                            If (Not oFeedsMatchedRows Is Nothing) Then
                                If (oFeedsMatchedRows.Length = 0) Then
                                    bFound = False

                                ElseIf (oFeedsMatchedRows.Length = 1) Then
                                    bFound = True
                                    iIndexFound = moGlobalGen.CInt1("" & oFeedsMatchedRows(0)("FeedIndex"))
                                Else

                                    ' Several feeds share the source ID, so the plant code is
                                    ' added to the filter to pick the feed for this mill.
                                    sSearchExpression = "SourceID= " & moGlobalGen.QuotedString(sFeedSourceID, False) & " AND Mill_ID = " & moGlobalGen.QuotedString(sFeedMillID, False)
                                    oFeedsMatchedRowsForFeedssourceAndMillID = oFeedsDataTable.Select(sSearchExpression)

                                    If (Not oFeedsMatchedRowsForFeedssourceAndMillID Is Nothing) Then
                                        'Get the feed only if theirs and only one feed with the same source ID and Mill ID
                                        If (oFeedsMatchedRowsForFeedssourceAndMillID.Length = 0) Then
                                            bFound = False
                                            ' When no row has both the source ID and the mill ID,
                                            ' the search falls back to the source ID alone. If
                                            ' several rows remain, the first is used and a
                                            ' duplicate notice is recorded. If none remain, a
                                            ' notice naming the mill is recorded instead.
                                            sSearchExpression = "SourceID= " & moGlobalGen.QuotedString(sFeedSourceID, False)
                                            oFeedsMatchedRowsForFeedssource = oFeedsDataTable.Select(sSearchExpression)

                                            If (Not oFeedsMatchedRowsForFeedssource Is Nothing) Then
                                                If (oFeedsMatchedRowsForFeedssource.Length = 1) Then
                                                    bFound = True
                                                    iIndexFound = moGlobalGen.CInt1("" & oFeedsMatchedRowsForFeedssource(0)("FeedIndex"))

                                                ElseIf (oFeedsMatchedRowsForFeedssource.Length > 1) Then
                                                    bFound = True
                                                    iIndexFound = moGlobalGen.CInt1("" & oFeedsMatchedRowsForFeedssource(0)("FeedIndex"))
                                                    mbDuplicateMisMathcfound = True
                                                    ' Notices are joined with CRLF and no break comes
                                                    ' before the first one. For example, two notices
                                                    ' give "A" & vbCrLf & "B".
                                                    If sBufferMatch <> "" Then
                                                        sBufferMatch = sBufferMatch & vbCrLf
                                                    End If
                                                    sBufferMatch = sBufferMatch & GetLangString(221) & sFeedSourceID & Space(1) & GetLangString(222) & sFeedName

                                                ElseIf (oFeedsMatchedRowsForFeedssource.Length = 0) Then
                                                    mbDuplicateMisMathcfound = True
                                                    If sBufferMatch <> "" Then
                                                        sBufferMatch = sBufferMatch & vbCrLf
                                                    End If
                                                    sBufferMatch = sBufferMatch & GetLangString(220) & sFeedSourceID & Space(1) & GetLangString(223) & sFeedMillID
                                                End If

                                            End If


                                        ElseIf (oFeedsMatchedRowsForFeedssourceAndMillID.Length = 1) Then
                                            bFound = True
                                            iIndexFound = moGlobalGen.CInt1("" & oFeedsMatchedRowsForFeedssourceAndMillID(0)("FeedIndex"))


                                        Else
                                            ' When several feeds share both the source ID and the
                                            ' mill ID, the name is added to the filter. Only a
                                            ' single exact hit counts as found; any other count
                                            ' leaves the ingredient unmatched.
                                            sSearchExpression = "SourceID= " & moGlobalGen.QuotedString(sFeedSourceID, False) & " AND Mill_ID = " & moGlobalGen.QuotedString(sFeedMillID, False) & " AND Name = " & moGlobalGen.QuotedString(sFeedName, False)
                                            oFeedsMatchedRowsForFeedssourceAndMillIDAndName = oFeedsDataTable.Select(sSearchExpression)

                                            If (Not oFeedsMatchedRowsForFeedssourceAndMillIDAndName Is Nothing) Then

                                                If (oFeedsMatchedRowsForFeedssourceAndMillIDAndName.Length = 1) Then
                                                    iIndexFound = moGlobalGen.CInt1("" & oFeedsMatchedRowsForFeedssourceAndMillIDAndName(0)("FeedIndex"))
                                                    bFound = True

                                                Else

                                                End If

                                            End If
                                        End If
                                    End If

                                End If
                            End If

                            ' The master feed index and the ingredient's position in the price
                            ' file are handed on together, so the price can be read back for that
                            ' ingredient.
                            If bFound = True Then
                                AddMatchingFeedForPrices(iIndexFound, iLoopCount)
                                bAssignNewComponent = False
                            End If
                        End If

                    Next

                    ' The error message names the price file only when no ingredient at all found
                    ' a master feed.
                    If bAssignNewComponent = True Then
                        msErrorMessage = GetLangString(280) & msPriceFileToRead & vbCrLf & GetLangString(281)
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ImportFeedPrices = bFound
        End Try

    End Function

    ''' <summary>
    ''' Reads the mapping file and, if that succeeds, maps the matching feeds and then the
    ''' mismatched ones. Both passes run once the file is read. The returned value comes from the
    ''' mismatched pass because it overwrites the result of the first pass.
    ''' </summary>
    Private Function GetChemicalCompValuesFromMapping() As Boolean
        Dim bReturnValue As Boolean = False

        Try
            bReturnValue = ReadMappingFile()
            If (bReturnValue = True) Then
                bReturnValue = MapFile(True)
                bReturnValue = MapFile(False)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            GetChemicalCompValuesFromMapping = bReturnValue
        End Try

    End Function
    ''' <summary>
    ''' Creates a new ingredient importer, configures it from the class's file name, path, format
    ''' and price settings, and runs the import. True means the file imported and held at least one
    ''' ingredient. Every failure leaves a user message in msErrorMessage.
    ''' </summary>
    Private Function ImportData() As Boolean
        Dim bReturnVal As Boolean = False
        Dim iLoopCount As Integer = Nothing
        Dim Counter As Integer = Nothing
        Dim pValue As Single = Nothing
     
        Try
            'Initializing object 
            moImportFeed = New JalnoVan.cIngredientImportExport()
            With moImportFeed
                ' Earlier matching and mismatching results are cleared and the arrays
                ' reinitialised, so a new import starts from empty state.
                mColMatchingFeed.Clear()
                mColMisMatchFeeds.Clear()
                InitializeArray()
                'Set properties against the import instance


                .LogFileName = cInit.ApplicationPath + "\ImportFeeds.Log"

                .FileName = msFileNameToImport
                .FilePath = msFilePathToImport

                .FileFormat = muImportDataFrom


                ' An XF1 import always reads prices from the separate price file. Other formats
                ' import prices only when mbImportPriceFromXML is set.
                If muImportDataFrom = ImportExportData.XF1 Then
                    .PriceFileToRead = msPriceFileToRead
                    .ImportPrice = True
                Else
                    If mbImportPriceFromXML Then
                        .ImportPrice = True
                    Else
                        .ImportPrice = False
                    End If


                End If
                'Carry import operation
                If .ImportFile() Then
                    ' A file that imports but holds no ingredients counts as a failure and gets
                    ' the generic message with the full path.
                    If .NoOfIngredients > 0 Then
                        bReturnVal = True

                        'Convert price into Kgs price if pricing unit is MT
                        If muImportDataFrom = ImportExportData.XF1 Then
                            ' Only XF1 imports with a non-blank price file name have their prices
                            ' converted. Each price is overwritten in place with the value that
                            ' ConvertPrice returns for muPricingUnit.
                            If (msPriceFileToRead.Trim <> "") Then
                                For Counter = 0 To moImportFeed.NoOfIngredients - 1
                                    pValue = moImportFeed.IngredientPrice(Counter)
                                    moImportFeed.IngredientPrice(Counter) = mGlobal.ConvertPrice(pValue, muPricingUnit)
                                Next

                            End If
                        End If
                    Else
                        'Give user defined message.
                        msErrorMessage = GetLangString(178) & msFilePathToImport & "\" & msFileNameToImport

                    End If
                Else
                    ' The importer's own error text is preferred, and a generic message built from
                    ' the path and file name is used when that text is empty. When the text says
                    ' the file lacks ingredient data, two explanatory lines are appended; this
                    ' check matches the exact English wording.
                    msErrorMessage = .ErrorMessage
                    If msErrorMessage = "" Then
                        msErrorMessage = GetLangString(178) & msFilePathToImport & "\" & msFileNameToImport
                    Else
                       If msErrorMessage.Contains("does not contain Ingredient Data") Then
                            msErrorMessage = msErrorMessage & vbCrLf & GetLangString(243) & vbCrLf & GetLangString(244)
                        End If

                    End If

                End If
            End With

        Catch ex As Exception
            moException.HandleException(ex)
            bReturnVal = False
        Finally
            ImportData = bReturnVal
        End Try
    End Function

    ''' <summary>
    ''' Loads the price file named in msPriceFileToRead into a new price importer. It returns True
    ''' only when the file imports and holds at least one ingredient, and otherwise leaves a message
    ''' in msErrorMessage.
    ''' </summary>
    Private Function ImportPricesData() As Boolean
        Dim bReturnVal As Boolean = False
        Dim iLoopCount As Integer = Nothing
        Dim Counter As Integer = Nothing
        Dim pValue As Single = Nothing

        Try
            'Initializing object 
            moImportFeedPrices = New JalnoVan.cIngPrice
            With moImportFeedPrices

                .PriceFileToRead = msPriceFileToRead
                'Carry import operation
                If .ImportPriceFile() Then
                    If .NoOfIngredients > 0 Then
                        bReturnVal = True

                    Else
                        'Give user defined message.
                        msErrorMessage = GetLangString(178) & msFilePathToImport & "\" & msPriceFileToRead
                    End If
                Else
                    ' The importer's error text is preferred over the generic message, and the
                    ' same extra lines are appended for the missing-ingredient-data case as in
                    ' ImportData.
                    msErrorMessage = .ErrorMessage
                    If msErrorMessage = "" Then
                        msErrorMessage = GetLangString(178) & msFilePathToImport & "\" & msFileNameToImport
                    Else
                        If msErrorMessage.Contains("does not contain Ingredient Data") Then
                            msErrorMessage = msErrorMessage & vbCrLf & GetLangString(243) & vbCrLf & GetLangString(244)
                        End If

                    End If

                End If
            End With

        Catch ex As Exception
            moException.HandleException(ex)
            bReturnVal = False
        Finally
            ImportPricesData = bReturnVal
        End Try

    End Function
#End Region

#Region "Methods"

#Region "ReadMappingFile"
    ''' <summary>
    ''' Imports the component mapping file, when a name is set, into moMappingComponents. It then
    ''' fills blank target entries. The result is True only when the file was named and imported
    ''' successfully.
    ''' </summary>
    Private Function ReadMappingFile() As Boolean
        Dim bReturnValue As Boolean = False
        Dim iLoopCount As Integer = 0
        Dim SaveMapFile As cComponentMapping = Nothing

        Try
            If msMappingFileName <> "" Then
                SaveMapFile = New cComponentMapping
                SaveMapFile.FileNameToImport = msMappingFileName
                If SaveMapFile.ImportMappingFile Then
                    moMappingComponents = SaveMapFile.GetComponentsToImportFromList
                    bReturnValue = True
                End If
            End If


            ' Any row whose second column is empty takes the value of its first column. For
            ' example, ("CP", "") becomes ("CP", "CP"). The loop also runs when no file name is
            ' set and then works on whatever moMappingComponents already holds.
            For iLoopCount = 0 To moMappingComponents.Rows.Count - 1
                If moMappingComponents.Rows(iLoopCount).Item(1) = "" Then
                    moMappingComponents.Rows(iLoopCount).Item(1) = moMappingComponents.Rows(iLoopCount).Item(0)
                End If
            Next iLoopCount
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SaveMapFile = Nothing
            ReadMappingFile = bReturnValue
        End Try

    End Function

#End Region

#Region "Map file"
    ''' <summary>
    ''' For each imported feed in the chosen collection, sets its chemical components and price from
    ''' a master feed. It then recomputes mapped components by solving the mapping equations for
    ''' each imported nutrient, and finally for price. Composites that already exist are refused and
    ''' logged instead.
    ''' </summary>
    Private Function MapFile(ByVal bForMatch As Boolean) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoopCountForComponent As Integer
        Dim oFeed As DataRow = Nothing
        Dim iImportedIngIndex As Integer = 0
        Dim sSearchExpression As String = ""
        Dim oMappedVariable As DataRow()
        Dim xImportedFeeds As ImportedFeedsDetails
        Dim iMaterFeedIndex As Integer = 0
        Dim iMaterFeedIndexAssigned As Integer = 0
        Dim oFeedFB As New cComposite_Master
        Dim mColImportedFeeds As Collection(Of ImportedFeedsDetails)

        Try
            ' True works on the matched feeds and False on the mismatched ones. The local name
            ' refers to the same collection, so entries written back change that class collection.
            If bForMatch = True Then
                mColImportedFeeds = mColMatchingFeed
            Else
                mColImportedFeeds = mColMisMatchFeeds
            End If
            ' The expression solver is created once, with blank spaces allowed, and reused by
            ' later calls.
            If moExpressionSolver Is Nothing Then
                moExpressionSolver = New TORTANO.C_ExpressionSolving("")
                moExpressionSolver.AllowBlankSpaces = True
            End If


            If (Not moMappingComponents Is Nothing) Then
                For iLoopCount As Integer = 0 To mColImportedFeeds.Count - 1
                    ' Feeds with no mill to transfer are skipped entirely and leave bReturnValue
                    ' as it was.
                    If (mColImportedFeeds.Item(iLoopCount).oColMillToTransfer.Count > 0) Then
                        If mColImportedFeeds(iLoopCount).oFeedDetails.sFeedType = "Composite" Then
                            ' A composite is refused when one with the same name, first mill and
                            ' source ID already exists. bReturnValue set to False here selects the
                            ' logging branch below.
                            If oFeedFB.IsCompositeExits(mColImportedFeeds(iLoopCount).oFeedDetails.sFeedName.Trim, mColImportedFeeds(iLoopCount).oColMillToTransfer.Item(0), mColImportedFeeds(iLoopCount).oFeedDetails.sFeedSourceID.Trim) = True Then
                                bReturnValue = False
                            Else
                                bReturnValue = True
                            End If
                        Else
                            bReturnValue = True
                        End If

                        If bReturnValue = True Then
                            ' Progress is reported through the ImportFeedData event before the
                            ' feed is processed.
                            RaiseEvent ImportFeedData(GetLangString(179) & mColImportedFeeds(iLoopCount).oFeedDetails.sFeedName)
                            iImportedIngIndex = mColImportedFeeds.Item(iLoopCount).iImportedIngIndex

                            If bForMatch = True Then
                                ' In the matching pass, the master feed is looked up by source ID
                                ' and the first mill to transfer.
                                sSearchExpression = "SourceID=" & moGlobalGen.QuotedString(mColImportedFeeds.Item(iLoopCount).oFeedDetails.sFeedSourceID.Trim, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(mColImportedFeeds.Item(iLoopCount).oColMillToTransfer.Item(0), False)
                                oMappedVariable = moMasterFeeds.FeedsDataTable.Select(sSearchExpression)
                                If oMappedVariable.Length > 0 Then
                                    iMaterFeedIndex = oMappedVariable(0).Item("FeedIndex")
                                    xImportedFeeds = mColImportedFeeds.Item(iLoopCount)
                                    xImportedFeeds.oFeedDetails.oChemicalComponents = moMasterFeeds.FeedChemicalComponent(iMaterFeedIndex) 'Set the chemical comp values assigned with the FeedName
                                    ' Price rule: XML with price import takes the master price.
                                    ' XF1 takes the imported price unless it is zero, so 12.5
                                    ' stays 12.5 and 0 falls back to the master price. Any other
                                    ' case leaves the price unchanged.
                                    If (mbImportPriceFromXML And muImportDataFrom = ImportExportData.XML) Then
                                        xImportedFeeds.oFeedDetails.nFeedPrice = moMasterFeeds.FeedPrice(iMaterFeedIndex) 'Set the price in case of XML file
                                    ElseIf muImportDataFrom = ImportExportData.XF1 Then
                                        If moImportFeed.IngredientPrice(iImportedIngIndex) <> 0.0 Then
                                            xImportedFeeds.oFeedDetails.nFeedPrice = moImportFeed.IngredientPrice(iImportedIngIndex)
                                        Else
                                            xImportedFeeds.oFeedDetails.nFeedPrice = moMasterFeeds.FeedPrice(iMaterFeedIndex)
                                        End If
                                    End If
                                    ' The updated entry is written back so the collection holds
                                    ' the new components and price.
                                    mColImportedFeeds.Item(iLoopCount) = xImportedFeeds
                                Else
                                    ' When no master row matches the source ID and mill, the index
                                    ' already assigned to the feed supplies the components and the
                                    ' master price.
                                    iMaterFeedIndex = mColImportedFeeds.Item(iLoopCount).iMaterFeedIndexAssigned
                                    xImportedFeeds = mColImportedFeeds.Item(iLoopCount)
                                    xImportedFeeds.oFeedDetails.oChemicalComponents = moMasterFeeds.FeedChemicalComponent(iMaterFeedIndex) 'Set the chemical comp values assigned with the FeedName
                                    xImportedFeeds.oFeedDetails.nFeedPrice = moMasterFeeds.FeedPrice(iMaterFeedIndex)
                                    mColImportedFeeds.Item(iLoopCount) = xImportedFeeds
                                End If
                            Else
                                ' In the mismatched pass, components come from
                                ' GetChemicalComponent, which reads
                                ' moFeedsForAssignigMisMatchData, and the price is always the
                                ' imported one. If no components are returned, the entry is left
                                ' unchanged.
                                iMaterFeedIndex = mColImportedFeeds.Item(iLoopCount).iMaterFeedIndexAssigned
                                xImportedFeeds = mColImportedFeeds.Item(iLoopCount)

                                Dim objfeedcompDM As cFeedChemicalComponent = Me.GetChemicalComponent(iMaterFeedIndex, False)

                                If objfeedcompDM IsNot Nothing Then
                                    xImportedFeeds.oFeedDetails.oChemicalComponents = objfeedcompDM 'Set the chemical comp values assigned with the FeedName
                                    xImportedFeeds.oFeedDetails.nFeedPrice = moImportFeed.IngredientPrice(iImportedIngIndex)
                                    mColImportedFeeds.Item(iLoopCount) = xImportedFeeds
                                End If
                                objfeedcompDM = Nothing
                            End If
                            ' Each imported nutrient is looked up in the mapping table, by
                            ' nutrient code for XML and by nutrient number for other formats.
                            ' Nutrients that have no mapping row are skipped.
                            For iLoopCountForComponent = 0 To moImportFeed.NoOfNutriennts(iImportedIngIndex) - 1

                                If bReturnValue = True Then

                                    If muImportDataFrom = ImportExportData.XML Then
                                        sSearchExpression = "ImportedComponent = " & moGlobalGen.QuotedString(moImportFeed.NutrientCode(iImportedIngIndex, iLoopCountForComponent), False)
                                    Else
                                        sSearchExpression = "ImportedComponent = " & moGlobalGen.QuotedString(moImportFeed.NutrientNo(iImportedIngIndex, iLoopCountForComponent), False)
                                    End If

                                    oMappedVariable = moMappingComponents.Select(sSearchExpression)
                                    If oMappedVariable.Length > 0 Then
                                        If SolveEquationForEachComponent(mColImportedFeeds(iLoopCount), iImportedIngIndex, iLoopCountForComponent, oMappedVariable, False) Then
                                            bReturnValue = True
                                        Else
                                            ' When an equation fails, General_DM is set to 0 on
                                            ' the feed and its remaining nutrients are not
                                            ' processed.
                                            mColImportedFeeds(iLoopCount).oFeedDetails.oChemicalComponents.General_DM = 0.0
                                            bReturnValue = False
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next

                            If bReturnValue = True Then
                                ' The price mapping row is solved only after every nutrient
                                ' succeeded. The component index passed is the value the loop
                                ' leaves, which equals the nutrient count.
                                sSearchExpression = "ImportedComponent = " & moGlobalGen.QuotedString("Price", False)
                                oMappedVariable = moMappingComponents.Select(sSearchExpression)
                                If oMappedVariable.Length > 0 Then
                                    SolveEquationForEachComponent(mColImportedFeeds(iLoopCount), iImportedIngIndex, iLoopCountForComponent, oMappedVariable, True)
                                ElseIf oMappedVariable.Length = 0 Then
                                End If
                            Else
                                ' Resetting to True keeps a failed equation for one feed from
                                ' becoming MapFile's result. bReturnValue is set afresh for each
                                ' feed at the composite check anyway.
                                bReturnValue = True
                            End If
                        Else
                            bReturnValue = False
                            ' Setting mbShowLogFile flags that the log should be shown. The
                            ' refusal message, with the feed's name, source ID and first mill, is
                            ' appended to ImportFeeds.Log in the application folder.
                            mbShowLogFile = True
                            msLogErrorMessage = GetLangString(267) & " " & GetLangString(262) & " " & GetLangString(274) & " " & GetLangString(246) & ":" & mColImportedFeeds(iLoopCount).oFeedDetails.sFeedName.Trim & " " & GetLangString(247) & ":" & mColImportedFeeds(iLoopCount).oFeedDetails.sFeedSourceID.Trim & " " & GetLangString(223) & mColImportedFeeds(iLoopCount).oColMillToTransfer.Item(0)
                            moLogDtls = New cLogDetails
                            moLogDtls.AppendToFile = True
                            moLogDtls.ApplicationName = "JALNENEX"
                            moLogDtls.ImportExportFileName = msFilePathToImport
                            moLogDtls.AppProcessType = cLogDetails.ProcessType.Import
                            moLogDtls.LogFileName = cInit.ApplicationPath + "\ImportFeeds.Log"

                            moLogDtls.OpenLogFile()
                            moLogDtls.WriteLineIntoLogfile(msLogErrorMessage, True)
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            mColImportedFeeds = Nothing
            oFeedFB = Nothing
            ' The result reflects the last feed that had a mill. For example, it is False when
            ' that feed was an existing composite, and True in every other case.
            MapFile = bReturnValue
        End Try
    End Function

#End Region

#Region "GetChemicalComponent"
    ''' <summary>
    ''' Fetches a feed's chemical components through a fresh cFeed_Master that reads from the master
    ''' feed bank. It sends a single name, source ID and mill ID row, taken from moMasterFeeds when
    ''' bForMatch is set and from moFeedsForAssignigMisMatchData otherwise. Nothing is returned when
    ''' GetFeedDetails fails or an exception occurs.
    ''' </summary>
    Private Function GetChemicalComponent(ByVal iIndex As Integer, ByVal bForMatch As Boolean) As cFeedChemicalComponent
        Dim oFeedMaster As cFeed_Master = Nothing
        Dim iFeedIndex As Integer = 0
        Dim oFeedsDeleted As DataTable = Nothing
        Try
            oFeedMaster = New cFeed_Master
            oFeedMaster.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
            oFeedsDeleted = oFeedMaster.GetCloneTableForFeedsDeleted

            Dim row As DataRow
            ' The new row uses the deleted-feeds table layout, with name, source ID and mill ID in
            ' columns 0, 1 and 2.
            row = oFeedsDeleted.NewRow
            With row
                If bForMatch = True Then
                    .Item(0) = moMasterFeeds.FeedName(iIndex)
                    .Item(1) = moMasterFeeds.FeedSourceID(iIndex)
                    .Item(2) = moMasterFeeds.FeedMillID(iIndex)
                Else
                    .Item(0) = moFeedsForAssignigMisMatchData.FeedName(iIndex)
                    .Item(1) = moFeedsForAssignigMisMatchData.FeedSourceID(iIndex)
                    .Item(2) = moFeedsForAssignigMisMatchData.FeedMillID(iIndex)
                End If

            End With

            oFeedsDeleted.Rows.Add(row)
            'Assign the table to the collection
            oFeedMaster.FeedsDataToGetFeeds = oFeedsDeleted
            If (oFeedMaster.GetFeedDetails()) Then
                ' Index 0 is read because the request table holds exactly one row.
                Return oFeedMaster.FeedChemicalComponent(iFeedIndex)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oFeedMaster = Nothing
        End Try
    End Function
#End Region

#End Region

End Class
