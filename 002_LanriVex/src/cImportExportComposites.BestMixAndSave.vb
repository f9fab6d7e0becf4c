' Imports composites in two stages and loads or checks the source file.
' ValidateAndAddBestMixComposite reads one composite node and stages it in moMasterComposites.
' While doing so it records feeds that cannot be resolved in moMisMatchFeedsInComposites or
' mColFeedWithNoMill, and grows the status arrays muComposites, mbImportComposites and
' mbIsCompositeSaved to that composite's index. SaveComposites takes a staged index, merges it
' with any stored composite of the same name, mill and article code, and writes it. Nested
' composites are saved first and recursively, and mbIsCompositeSaved keeps any index from being
' written twice. ValidateFile checks the import or export path, and ReadXF1File loads an XF1 file
' into moImportXF1.
Imports JalnoVan
Imports TORTANO
Imports PriroZo
Imports System.Windows.Forms
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Collections.ObjectModel

Partial Public Class cImportExportComposites

#Region "Constant Declaration"

#End Region

    ''' <summary>
    ''' Composite validation, updation to feedbank master and saving to database performed here.
    ''' </summary>
    ''' <param name="xCompNode">Composite xml node</param>
    ''' <returns>True on success</returns>
    ''' <remarks></remarks>
    Private Function ValidateAndAddBestMixComposite(ByVal xCompNode As XmlNode) As Boolean
        ' Starts False and becomes True only when the mill's feed list is loaded or was already
        ' cached. The Finally block returns whatever value it holds when control leaves the Try,
        ' including the early Returns and the GoTo exits.
        Dim bIsOperationSuccess As Boolean = False
        Dim sCompositeName As String = ""
        Dim sCentralArticleCode As String = ""
        Dim sMillID As String = ""
        Dim sFeedName As String = ""
        Dim sFeedSouceID As String = ""
        Dim sSelectedFeedMillId As String = ""
        Dim sFeedAmount_As_Read As String = ""
        ' Stays True while no cached entry in mColCompositeToFetch matches the mill. A True value
        ' means the mill's feed master still has to be fetched.
        Dim bIsCompositionPresent As Boolean = True
        Dim eType As ErrorType
        Dim iIndex As Integer = 0
        Dim iCompIndex As Integer
        Dim iCompFeedIndex As Integer
        Dim ImportEnd As Integer
        Dim iCount As Integer
        Dim tCompDetails As CompositeDetails = New CompositeDetails
        Dim xBOMNode, xBOMFeedNode As XmlNode
        Dim dtResultantMills As DataTable = Nothing
        Dim drNewRow As DataRow
        Dim bIsCompositeAdded As Boolean = False
        ' Always left False here, so an imported composite is never staged with IsWorkingPriceSet
        ' on.
        Dim bIsWorkingPricePresent As Boolean = False 'Set to True If Price Is present otherwise false
        Dim nPrice_Read As Single = 0.0
        Dim nTotalBatchWt_Read As Single = 0.0
        Dim nCompositeFeedAmount_Read As Single = 0.0
        Dim nCompositeFeedPercentValue_Read As Single = 0.0
        Dim nCompositeFeedWeight_Read As Single = 0.0
        Dim bIsCompositeSolvable As Boolean = False 'Set below to check If composite can solve
        Dim bIsNodeValuePresent As Boolean = False
        Dim bIsCompositePresentInNewXML As Boolean = True
        Dim aRows() As DataRow = Nothing
        Dim sExpression As String = ""
        Dim bIsFeedComposite As Boolean = False

        Try
            If Not xCompNode Is Nothing Then
                If xCompNode.HasChildNodes Then
                    eType = ErrorType.ValidComposite
                    ' Only a node whose first child is the header element is processed. A node
                    ' without it, a node with no children or a Nothing node returns False and
                    ' grows no status arrays.
                    If xCompNode.FirstChild.Name = msComposite_HeaderBM Then
                        'get Composite Name
                        sCompositeName = GetSpecificNodeValue(xCompNode.FirstChild, msComposite_CompNameBM, bIsNodeValuePresent)
                        ' Hyphens become underscores in both the name and the article code, so
                        ' "A-1" and "A_1" are stored as the same key.
                        sCompositeName = sCompositeName.Replace("-", "_")
                        ' bIsNodeValuePresent is threaded through the reads: each
                        ' GetSpecificNodeValue call sets it, and the next field is read only if
                        ' the previous one was found. A missing name or code ends the call with a
                        ' language-string message in msErrorMessage.
                        If bIsNodeValuePresent = True And sCompositeName <> "" Then
                            'Get Code
                            sCentralArticleCode = GetSpecificNodeValue(xCompNode.FirstChild, "CentralArticleCode", bIsNodeValuePresent)
                            sCentralArticleCode = sCentralArticleCode.Replace("-", "_")
                        Else
                            msErrorMessage = GetLangString(258)
                            Return bIsOperationSuccess
                        End If
                        If bIsNodeValuePresent = True And sCentralArticleCode <> "" Then
                            'Get Mill Id
                            sMillID = GetSpecificNodeValue(xCompNode.FirstChild, msComposite_CompMillIDBM, bIsNodeValuePresent)
                        Else
                            msErrorMessage = GetLangString(259)
                            Return bIsOperationSuccess
                        End If
                        'Get Price
                        If bIsNodeValuePresent = True Then
                            nPrice_Read = moGlobalGen.CSng1(GetSpecificNodeValue(xCompNode.FirstChild, msComposite_CompPriceBM, bIsNodeValuePresent) & "")
                        Else
                            Return bIsOperationSuccess
                        End If
                        If bIsNodeValuePresent = True Then
                            'Get Total Batch Weight
                            nTotalBatchWt_Read = moGlobalGen.CSng1(GetSpecificNodeValue(xCompNode.FirstChild, msComposite_CompTotalWeightBM, bIsNodeValuePresent) & "")
                        Else
                            Return bIsOperationSuccess
                        End If

                        RaiseEvent DisplayStatus(mGlobal.GetLangString(176) & sCompositeName)
                        If bIsNodeValuePresent = True Then
                            bIsWorkingPricePresent = False 'Now working price is never set from this import
                        Else
                            Return bIsOperationSuccess
                        End If

                        ' A blank mill falls back to msDefaultMill before validation, so later
                        ' steps normally see a non-empty mill.
                        If sMillID = "" Then
                            'set to default mill Id
                            sMillID = msDefaultMill
                        End If

                        ' An invalid mill forces the default mill, and the composite is staged at
                        ' once with the file's total batch weight. When the mill is valid, a mill
                        ' chosen by the user in msSelectedMillID overrides the one in the file.
                        If Not IsValidMill(sMillID, sMillID) Then
                            sMillID = msDefaultMill
                            moMasterComposites.TotalCompositeAmount_FED = nTotalBatchWt_Read 'Fix 25Aug
                            moMasterComposites.AddComposite(iCompIndex, sCompositeName, sMillID, sCentralArticleCode)
                            moMasterComposites.CompositeName(iCompIndex) = sCompositeName
                            moMasterComposites.CompositeSourceID(iCompIndex) = sCentralArticleCode
                            moMasterComposites.CompositeMillID(iCompIndex) = sMillID
                            bIsCompositeSolvable = True
                        Else
                            If msSelectedMillID <> "" Then
                                sMillID = msSelectedMillID
                            End If

                            bIsCompositeSolvable = True
                            bIsCompositeAdded = False
                        End If

                        If bIsCompositeSolvable = True Then

                            'Add MillID AS a Composite Manually.
                            For iIndex = 0 To mColCompositeToFetch.Count - 1
                                ' Scans all cached entries, so if several share the mill the last
                                ' match wins. Feed masters are loaded once per mill across the
                                ' whole import.
                                If mColCompositeToFetch(iIndex).sMillID = sMillID Then
                                    bIsCompositionPresent = False
                                    tCompDetails = mColCompositeToFetch(iIndex)
                                End If
                            Next iIndex

                            ' Builds a one-row Mill_ID table so that cFeed_Master fetches only
                            ' that mill's feeds from the master feedbank. The entry is cached only
                            ' if GetFeedDetails succeeds.
                            If bIsCompositionPresent = True Then
                                dtResultantMills = New DataTable
                                dtResultantMills.Columns.Add("Mill_ID", Type.GetType("System.String"))

                                drNewRow = dtResultantMills.NewRow
                                drNewRow.Item("Mill_ID") = sMillID
                                dtResultantMills.Rows.Add(drNewRow)

                                tCompDetails = New CompositeDetails
                                tCompDetails.sMillID = sMillID
                                tCompDetails.oComposite = New cComposite_Master
                                tCompDetails.oFeed = New cFeed_Master

                                tCompDetails.oComposite.MillIDToGetComposites = sMillID
                                tCompDetails.oFeed.MillIDsToGetFeed = dtResultantMills
                                tCompDetails.oFeed.IsChemicalComponentRequired = False  'No need of chemical components while importing the composites
                                tCompDetails.oFeed.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                                bIsOperationSuccess = tCompDetails.oFeed.GetFeedDetails
                                If bIsOperationSuccess Then
                                    If bIsOperationSuccess Then
                                        mColCompositeToFetch.Add(tCompDetails)
                                    Else
                                    End If
                                Else
                                End If
                            Else
                                ' The mill is already cached, so the fetch counts as successful.
                                bIsOperationSuccess = True
                            End If

                            'Check if composite is already present in masterfile
                            If moMasterComposites.IsCompositeExits(sCompositeName, sMillID, sCentralArticleCode) Then
                                ' A composite that already exists in the master file is flagged
                                ' DuplicateCompCode and staged right away. A new one is staged
                                ' later, when its first feed is processed.
                                eType = ErrorType.DuplicateCompCode
                                moMasterComposites.TotalCompositeAmount_FED = nTotalBatchWt_Read 'Fix 25Aug
                                moMasterComposites.AddComposite(iCompIndex, sCompositeName, sMillID, sCentralArticleCode)
                                moMasterComposites.CompositeName(iCompIndex) = sCompositeName
                                moMasterComposites.CompositeSourceID(iCompIndex) = sCentralArticleCode
                                moMasterComposites.CompositeMillID(iCompIndex) = sMillID
                                bIsCompositeSolvable = True
                            Else
                                bIsCompositeSolvable = True
                                bIsCompositeAdded = False
                            End If
                        End If

                        ' XmlNodeList returns Nothing for an index past its end, so a composite
                        ' with only two children takes the no-feeds path below. A third child with
                        ' another name leaves the composite unstaged.
                        If bIsCompositeSolvable = True Then

                            'Process composite feeds
                            If xCompNode.ChildNodes(2) Is Nothing OrElse xCompNode.ChildNodes(2).Name = msComposite_CompositeFeedsBM Then
                                xBOMNode = xCompNode.ChildNodes(2) 'Point to BOM node
                                If Not xBOMNode Is Nothing Then
                                    If xBOMNode.HasChildNodes Then
                                        ' Each child of the feed-list node is one feed line. Every
                                        ' read below depends on the previous read succeeding, and
                                        ' a miss jumps to ExitSub with False.
                                        For iIndex = 0 To xBOMNode.ChildNodes.Count - 1
                                            xBOMFeedNode = xBOMNode.ChildNodes(iIndex)
                                            If Not xBOMFeedNode Is Nothing Then
                                                ' Each feed starts with the composite's mill. The
                                                ' mill lookup below runs only when that mill is
                                                ' blank after trimming.
                                                sSelectedFeedMillId = sMillID
                                                If bIsNodeValuePresent Then
                                                    sFeedName = GetSpecificNodeValue(xBOMFeedNode, msComposite_CompFeedNameBM, bIsNodeValuePresent)
                                                Else
                                                    bIsOperationSuccess = False
                                                    GoTo ExitSub
                                                End If
                                                If bIsNodeValuePresent Then
                                                    sFeedSouceID = GetSpecificNodeValue(xBOMFeedNode, "CentralArticleCode", bIsNodeValuePresent)
                                                Else
                                                    bIsOperationSuccess = False
                                                    GoTo ExitSub
                                                End If
                                                'Adding Support for Multiple Feeds with Same ID.

                                                If bIsNodeValuePresent Then
                                                    nCompositeFeedPercentValue_Read = moGlobalGen.CSng1(GetSpecificNodeValue(xBOMFeedNode, msComposite_CompFeedAsFedPercentBM, bIsNodeValuePresent) & "")
                                                Else
                                                    bIsOperationSuccess = False
                                                    GoTo ExitSub
                                                End If
                                                If bIsNodeValuePresent Then
                                                    nCompositeFeedWeight_Read = moGlobalGen.CSng1(GetSpecificNodeValue(xBOMFeedNode, msComposite_CompFeedWeightBM, bIsNodeValuePresent) & "")
                                                Else
                                                    bIsOperationSuccess = False
                                                    GoTo ExitSub
                                                End If
                                                RaiseEvent DisplayStatus(mGlobal.GetLangString(90) & sFeedName)
                                                If sSelectedFeedMillId.Trim = "" Then

                                                    ' GetFeedMill returns the candidate mills and their
                                                    ' count through iCount. One match is used as is.
                                                    sSelectedFeedMillId = moMasterFeeds.GetFeedMill(sFeedName, sFeedSouceID, iCount)

                                                    If iCount = 1 Then
                                                        'Consider
                                                    ElseIf iCount > 1 Then
                                                        ' Several mills match, so the choice is left to the
                                                        ' user. The composite and feed positions are
                                                        ' recorded with the candidate mills, and the feed's
                                                        ' mill is cleared.
                                                        mbShowMissingMills = True
                                                        mbBlnakMillPresnet = True
                                                        Dim tFeedWithNoMillDetail As FeedsWithBlankMill = New FeedsWithBlankMill

                                                        tFeedWithNoMillDetail.iCompIndex = iCompIndex
                                                        tFeedWithNoMillDetail.iFeedIndex = iIndex
                                                        tFeedWithNoMillDetail.sAvailableMills = sSelectedFeedMillId
                                                        sSelectedFeedMillId = ""

                                                        mColFeedWithNoMill.Add(tFeedWithNoMillDetail)
                                                        tFeedWithNoMillDetail = Nothing

                                                    Else
                                                        'Check if feed name with source code id is present in file already
                                                        If moMisMatchFeedsInComposites.IsFeedExits(sFeedName, sSelectedFeedMillId, sFeedSouceID, -1) Then
                                                        Else
                                                            'Mill id Is Not Available In The Master File
                                                            moMisMatchFeedsInComposites.AddFeed(ImportEnd, sFeedName, sFeedSouceID, sSelectedFeedMillId)
                                                            ' No mill matches, so the feed is recorded once in
                                                            ' the mismatch feedbank.
                                                            moMisMatchFeedsInComposites.FeedName(ImportEnd) = sFeedName
                                                            moMisMatchFeedsInComposites.FeedSourceID(ImportEnd) = sFeedSouceID
                                                            moMisMatchFeedsInComposites.FeedMillID(ImportEnd) = sSelectedFeedMillId
                                                            ' miMasterFeedIndex grows in step with the mismatch
                                                            ' feedbank, and -1 marks an entry that has no
                                                            ' master-feed position.
                                                            ReDim Preserve miMasterFeedIndex(ImportEnd)
                                                            miMasterFeedIndex(ImportEnd) = -1
                                                        End If
                                                    End If
                                                End If

                                                ' Stages the composite with its price on the first
                                                ' feed processed. bIsCompositeAdded then keeps it
                                                ' from being staged again for later feeds in this
                                                ' call.
                                                If Not bIsCompositeAdded Then
                                                    moMasterComposites.TotalCompositeAmount_FED = nTotalBatchWt_Read 'Changes as per Fix 25Aug
                                                    moMasterComposites.AddComposite(iCompIndex, sCompositeName, sMillID, sCentralArticleCode)
                                                    moMasterComposites.CompositeName(iCompIndex) = sCompositeName
                                                    moMasterComposites.CompositeSourceID(iCompIndex) = sCentralArticleCode
                                                    moMasterComposites.CompositeMillID(iCompIndex) = sMillID
                                                    moMasterComposites.CompositePrice(iCompIndex) = nPrice_Read
                                                    moMasterComposites.IsWorkingPriceSet(iCompIndex) = bIsWorkingPricePresent
                                                    bIsCompositeAdded = True
                                                End If
                                                If bIsCompositeSolvable Then

                                                    ' Reset for each feed, so the composite-as-feed mark
                                                    ' applies only to the feed being processed.
                                                    bIsFeedComposite = False
                                                    ' Selects feedbank rows whose mill is either the
                                                    ' composite's mill or the default mill and whose
                                                    ' SourceID equals the feed's article code.
                                                    sExpression = "Mill_Id" & " in (" & moGlobalGen.QuotedString(sMillID.Trim, False) & "," & moGlobalGen.QuotedString(msDefaultMill.Trim, False) & ") AND " & "SourceID" & "=" & moGlobalGen.QuotedString(sFeedSouceID.Trim, False)
                                                    aRows = moFeedDetails.Select(sExpression)

                                                    If aRows.Length > 0 Then
                                                        For Each dr As DataRow In aRows
                                                            ' A row from the composite's own mill always
                                                            ' supplies the feed name and mill. A default-mill
                                                            ' row is used only when it is the single match. For
                                                            ' example, with rows for mill M1 and the default
                                                            ' mill M0 and a composite mill of M1, the M1 row
                                                            ' wins; with only the M0 row, the M0 row is used.
                                                            If dr("Mill_ID") = sMillID Then
                                                                sFeedName = dr("Name")
                                                                sSelectedFeedMillId = dr("Mill_ID")
                                                            Else
                                                                If aRows.Length = 1 Then
                                                                    sFeedName = dr("Name")
                                                                    sSelectedFeedMillId = dr("Mill_ID")
                                                                End If
                                                            End If
                                                        Next
                                                    Else
                                                        ' When no feedbank row matches, the feed is checked
                                                        ' against the mismatch list, the master feeds and
                                                        ' the import file.
                                                        If moMisMatchFeedsInComposites Is Nothing Then moMisMatchFeedsInComposites = New cFeed_Master 'To newly initialize mismatch feedbank agaisnt the composites.

                                                        ' Already recorded as a mismatch, so nothing is
                                                        ' added a second time.
                                                        If moMisMatchFeedsInComposites.IsFeedExits(sFeedName, sSelectedFeedMillId, sFeedSouceID, -1) = True Then
                                                        Else
                                                            If moMasterFeeds.IsFeedExits(sFeedName, sSelectedFeedMillId, sFeedSouceID, -1) = False Then

                                                                ' A feed missing from the master feeds may itself be
                                                                ' a composite defined elsewhere in the import file.
                                                                ' In that case it is marked as a composite instead
                                                                ' of a mismatch, which lets SaveComposites save it
                                                                ' first.
                                                                bIsCompositePresentInNewXML = CheckCompositepresentInImportFile(sFeedName, sSelectedFeedMillId, sFeedSouceID, 0)

                                                                If bIsCompositePresentInNewXML = False Then
                                                                    moMisMatchFeedsInComposites.AddFeed(ImportEnd, sFeedName, sFeedSouceID, sSelectedFeedMillId)
                                                                    moMisMatchFeedsInComposites.FeedName(ImportEnd) = sFeedName
                                                                    moMisMatchFeedsInComposites.FeedSourceID(ImportEnd) = sFeedSouceID
                                                                    moMisMatchFeedsInComposites.FeedMillID(ImportEnd) = sSelectedFeedMillId
                                                                    ReDim Preserve miMasterFeedIndex(ImportEnd)
                                                                    miMasterFeedIndex(ImportEnd) = -1
                                                                Else
                                                                    'Added to Set the Composite as a feed as Exp export fails to import this composite
                                                                    bIsFeedComposite = True
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                    ' The weight is added to the amount already in the
                                                    ' slot rather than assigned. If AddFeedInComposite
                                                    ' returns an existing slot for a repeated feed, the
                                                    ' weights add up, so lines of 20 and 30 give 50.
                                                    moMasterComposites.AddFeedInComposite(iCompIndex, iCompFeedIndex, sFeedName, sSelectedFeedMillId, sFeedSouceID)
                                                    ' FeedType "Composite" is the marker that
                                                    ' SaveComposites checks before saving a nested
                                                    ' composite.
                                                    If bIsFeedComposite Then
                                                        moMasterComposites.FeedDetails(iCompIndex).IsFeedAsComposite(iCompFeedIndex) = True
                                                        moMasterComposites.FeedDetails(iCompIndex).FeedType(iCompFeedIndex) = "Composite"
                                                    End If
                                                    'Adding the % and Weight values in the FeedArray
                                                    moMasterComposites.FeedDetails(iCompIndex).FeedAmount_AsFed(iCompFeedIndex) = moMasterComposites.FeedDetails(iCompIndex).FeedAmount_AsFed(iCompFeedIndex) + nCompositeFeedWeight_Read
                                                End If

                                            End If
                                            ' bIsCompositeSolvable is True on every path that
                                            ' reaches this loop, so the loop walks all feed lines.
                                            If Not bIsCompositeSolvable Then
                                                Exit For
                                            End If
                                        Next iIndex
                                    Else

                                        ' A feed-list node with no children still stages the
                                        ' composite, with its batch weight, and flags it
                                        ' NoFeedsInComp.
                                        moMasterComposites.TotalCompositeAmount_FED = nTotalBatchWt_Read 'Fix 25Aug
                                        moMasterComposites.AddComposite(iCompIndex, sCompositeName, sMillID, sCentralArticleCode)
                                        moMasterComposites.CompositeName(iCompIndex) = sCompositeName
                                        moMasterComposites.CompositeSourceID(iCompIndex) = sCentralArticleCode
                                        moMasterComposites.CompositeMillID(iCompIndex) = sMillID
                                        eType = ErrorType.NoFeedsInComp
                                    End If
                                Else
                                    ' With no third child, the composite is staged under its name,
                                    ' mill and code and flagged NoFeedsInComp.
                                    moMasterComposites.AddComposite(iCompIndex, sCompositeName, sMillID, sCentralArticleCode)
                                    moMasterComposites.CompositeName(iCompIndex) = sCompositeName
                                    moMasterComposites.CompositeSourceID(iCompIndex) = sCentralArticleCode
                                    moMasterComposites.CompositeMillID(iCompIndex) = sMillID
                                    moMasterComposites.TotalCompositeAmount_FED = nTotalBatchWt_Read 'Fix 25Aug
                                    eType = ErrorType.NoFeedsInComp
                                End If
                            End If

                        Else
                        End If

                        ' The status arrays grow to the composite's index with ReDim Preserve,
                        ' keeping earlier entries. Each staged composite starts as not selected
                        ' for import and not saved, and SaveComposites later reads
                        ' mbIsCompositeSaved at this index.
                        ReDim Preserve muComposites(iCompIndex)
                        muComposites(iCompIndex) = eType
                        ReDim Preserve mbImportComposites(iCompIndex)
                        mbImportComposites(iCompIndex) = False
                        ReDim Preserve mbIsCompositeSaved(iCompIndex)
                        mbIsCompositeSaved(iCompIndex) = False
                    Else
                    End If 'Header Node
                End If 'No child Node
            Else
            End If 'Node is nothing
        Catch ex As Exception
            ' Any exception returns False with a generic message after the handler has logged it.
            bIsOperationSuccess = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(135)
        Finally
            ' Clears the local node and detail references, then sets the return value. This runs
            ' for normal exits, early Returns and GoTo exits alike.
            xBOMFeedNode = Nothing
            xCompNode = Nothing
            xBOMNode = Nothing
            tCompDetails = Nothing
            ValidateAndAddBestMixComposite = bIsOperationSuccess
        End Try
' Target of the feed-read failures. The Finally block has already set the return value by the time
' control arrives here.
ExitSub:
    End Function

    ''' <summary>
    ''' This function saves the imported composites to the database, now considers the non unique compositions in the master file
    ''' </summary>
    ''' <param name="iCompIndex">Composite index</param>
    ''' <param name="bIsSideComposite">True if the composite is side composite</param>
    ''' <returns>True on success</returns>
    ''' <remarks></remarks>
    Private Function SaveComposites(ByVal iCompIndex As Integer, ByVal bIsSideComposite As Boolean, Optional ByRef oImportedComposites As cComposite_Master = Nothing) As Boolean

        ' Stays False unless the database save succeeds. An already-saved index, a negative index
        ' and a failed nested save all return False.
        Dim bIsOperationSuccess As Boolean = False
        Dim oCompToSave As cComposite_Master = Nothing
        Dim dtCompDetails As DataTable = Nothing
        Dim iNewCompIndex As Integer = 0
        Dim iNewCompFeedIndex As Integer = 0
        Dim sCompFeedName As String = ""
        Dim sCompFeedMillID As String = ""
        Dim sCompFeedSourceID As String = ""
        Dim drComposite As DataRow = Nothing
        Dim iCompIndexOf_MasterComposites As Integer = 0
        Dim bProceedToCompose As Boolean = False 'Inclusion of working price and The second condition That the composite has not already been writen to DB during side composite saving
        Dim sFinalCompositeName As String = ""
        Dim sFinalCompMillID As String = ""
        Dim sFinalCompSourceID As String = ""
        Dim iFinalCompositeFeedIndex As Integer = 0
        Dim bProceedToReadNext As Boolean = False
        Dim iFeedsToRemove As Integer = 0
        Dim iFeedsToAdd As Integer = 0

        Try

            ' Each staged composite is written once. A nested composite saved earlier as a side
            ' composite is skipped here.
            If mbIsCompositeSaved(iCompIndex) = False Then
                bProceedToCompose = True
            Else
                bProceedToCompose = False
            End If

            If bProceedToCompose = True Then 'Inclusion of working price in above condition

                ' A negative index leaves dtCompDetails Nothing, so nothing below runs.
                If Not iCompIndex < 0 Then
                    oCompToSave = New cComposite_Master
                    'Create a datatable with name and millid as default struture to sets in composite master  
                    dtCompDetails = oCompToSave.GetCloneTableForComposite

                    drComposite = dtCompDetails.NewRow

                    With drComposite
                        ' Fills the clone table by column position: name, mill ID and source ID.
                        .Item(0) = moMasterComposites.CompositeName(iCompIndex)
                        .Item(1) = moMasterComposites.CompositeMillID(iCompIndex)
                        .Item(2) = moMasterComposites.CompositeSourceID(iCompIndex)
                    End With
                    dtCompDetails.Rows.Add(drComposite)
                End If

                If Not dtCompDetails Is Nothing Then
                    ' Loads any stored composite with the same name, mill and source ID, so the
                    ' import updates that composite rather than duplicating it.
                    oCompToSave.CompositeDataToGetComposites = dtCompDetails

                    oCompToSave.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
                    ' The default batch weight is set before the load; the staged batch weight
                    ' replaces it inside the loop.
                    oCompToSave.GetComposites(False)

                    With oCompToSave
                        ' The table holds one row, so the body runs once.
                        For Each dr As DataRow In dtCompDetails.Rows
                            .AddComposite(iNewCompIndex, moMasterComposites.CompositeName(iCompIndex), moMasterComposites.CompositeMillID(iCompIndex), moMasterComposites.CompositeSourceID(iCompIndex))
                            ' Normalizes hyphens again, because the name may come from the stored
                            ' composite rather than the import.
                            .CompositeName(iNewCompIndex) = .CompositeName(iNewCompIndex).Replace("-", "_")
                            .TotalCompositeAmount_FED = moMasterComposites.TotalCompositeAmount_FED
                            ' Marks the composite as edited so that SaveComposites on the master
                            ' includes it.
                            oCompToSave.IsCompositeEdited(iNewCompIndex) = True 'To select the composite
                            .CompositeSourceID(iNewCompIndex) = moMasterComposites.CompositeSourceID(iCompIndex).Replace("-", "_")
                            .CompositeMillID(iNewCompIndex) = moMasterComposites.CompositeMillID(iCompIndex)
                            .ImportWorkingPrice = mbImportWorkingPrice
                            .CompositeTAG_ID(iNewCompIndex) = moMasterComposites.CompositeTAG_ID(iCompIndex)

                            ' Reloads feedbank defaults on each save, so the nutrient-spec display
                            ' follows the current settings.
                            cFeedbankSettings.GetDefaultSettings()
                            .CompositeDisplayNutrientSpecs(iNewCompIndex) = cFeedbankSettings.DisplayNutrientSpec

                            ' The staged price is copied only when working prices are imported.
                            ' Metric units keep the value, and other units convert it through
                            ' ConvertValueToEnglishUnit.
                            If mbImportWorkingPrice = True Then
                                If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                                    .CompositePrice(iNewCompIndex) = moMasterComposites.CompositePrice(iCompIndex)
                                Else
                                    .CompositePrice(iNewCompIndex) = moMasterFeeds.ConvertValueToEnglishUnit(moMasterComposites.CompositePrice(iCompIndex), ConverionFor.ForPrice)
                                End If
                                .IsWorkingPriceSet(iNewCompIndex) = True
                            End If

                            'Remove the composite feeds that are not in the imported composite from the array
                            iFinalCompositeFeedIndex = oCompToSave.FeedDetails(iNewCompIndex).NoOfFeedsInComposites - 1
                            ' Removes stored feeds absent from the imported composite. The For
                            ' bound is fixed when the loop starts, so the shrinking last index is
                            ' tracked separately.
                            For index As Integer = 0 To oCompToSave.FeedDetails(iNewCompIndex).NoOfFeedsInComposites - 1 'Also delete the feed that was added before
                                ' Once the last remaining feed has been checked, or the index
                                ' passes the current last position, the rest of the fixed
                                ' iterations do nothing.
                                If bProceedToReadNext = False AndAlso index <= iFinalCompositeFeedIndex Then
                                    sFinalCompositeName = .FeedDetails(iNewCompIndex)(index)
                                    sFinalCompMillID = .FeedDetails(iNewCompIndex).FeedMillID(index)
                                    sFinalCompSourceID = .FeedDetails(iNewCompIndex).FeedSourceID(index)
                                    If moMasterComposites.FeedDetails(iCompIndex).IsFeedExits(sFinalCompositeName, sFinalCompMillID, sFinalCompSourceID, -1) = False Then
                                        oCompToSave.DeleteFeedInComposite(iNewCompIndex, sFinalCompositeName, sFinalCompMillID, sFinalCompSourceID)
                                        ' Deleting shifts later feeds down, so the index steps
                                        ' back to recheck the same slot. For example, with stored
                                        ' A, B, C and imported A, C: B at 1 is deleted, the index
                                        ' returns to 0 and the last index becomes 1, so C is
                                        ' checked next and the iteration at 2 is skipped.
                                        index = index - 1
                                        iFinalCompositeFeedIndex = oCompToSave.FeedDetails(iNewCompIndex).NoOfFeedsInComposites - 1
                                        ' Stops further checks when, after a deletion, the
                                        ' rechecked slot is already the last one.
                                        If index = iFinalCompositeFeedIndex Then bProceedToReadNext = True
                                    End If
                                End If
                            Next index

                            ' Adds every imported feed in file order, together with its amount.
                            For index As Integer = 0 To moMasterComposites.FeedDetails(iCompIndex).NoOfFeedsInComposites - 1
                                sCompFeedName = moMasterComposites.FeedDetails(iCompIndex)(index)
                                sCompFeedMillID = moMasterComposites.FeedDetails(iCompIndex).FeedMillID(index)
                                sCompFeedSourceID = moMasterComposites.FeedDetails(iCompIndex).FeedSourceID(index)

                                If moMasterComposites.FeedDetails(iCompIndex).IsFeedExits(sCompFeedName, sCompFeedMillID, sCompFeedSourceID, -1) = True Then
                                    .AddFeedInComposite(iNewCompIndex, iNewCompFeedIndex, sCompFeedName, sCompFeedMillID, sCompFeedSourceID)

                                    ' BestMix XML and as-fed XML carry as-fed amounts. Other
                                    ' sources carry dry-matter percentages.
                                    If muSourceOfImportExport = ImportExportData.BMXML Or muSourceOfImportExport = ImportExportData.XMLAsFed Then
                                        .FeedDetails(iNewCompIndex).FeedAmount_AsFed(iNewCompFeedIndex) = moMasterComposites.FeedDetails(iCompIndex).FeedAmount_AsFed(index)
                                    Else
                                        .FeedDetails(iNewCompIndex).FeedPercentageValue_DM(iNewCompFeedIndex) = moMasterComposites.FeedDetails(iCompIndex).FeedPercentageValue_DM(index)
                                    End If


                                    ' A feed that is itself a composite must be stored before the
                                    ' composite that uses it.
                                    If moMasterComposites.FeedDetails(iCompIndex).FeedType(index) = "Composite" Then
                                        .FeedDetails(iNewCompIndex).IsFeedAsComposite(iNewCompFeedIndex) = True

                                        ' Finds the nested composite's staging index, which is
                                        ' returned through iCompIndexOf_MasterComposites. Only
                                        ' composites defined in the import file are saved here.
                                        If CheckCompositepresentInImportFile(sCompFeedName, sCompFeedMillID, sCompFeedSourceID, iCompIndexOf_MasterComposites) Then
                                            If iCompIndexOf_MasterComposites >= 0 Then
                                                ' Saves the nested composite as a side composite and
                                                ' marks it saved, so the outer import skips it
                                                ' later.
                                                SaveComposites(iCompIndexOf_MasterComposites, True)
                                                ' If the nested composite could not be saved, the
                                                ' outer one is abandoned. The Finally block still
                                                ' runs and returns False.
                                                If Not mbIsCompositeSaved(iCompIndexOf_MasterComposites) Then
                                                    Exit Function
                                                End If
                                            End If
                                        Else
                                        End If
                                    End If

                                Else
                                End If
                            Next index
                            ' Amounts are recalculated on the default batch weight in as-fed mode.
                            ' Percentages are derived first, then values are converted as-fed and
                            ' then as dry matter before the write.
                            .TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
                            .CalculationMode = cComposite_Master.CalculationAsPer.AsFed
                            .CalculatePercentValues()
                            .DoConversion(cComposite_Master.CalculationAsPer.AsFed)

                            .DoConversion(cComposite_Master.CalculationAsPer.AsDM)
                            bIsOperationSuccess = .SaveComposites

                            If bIsOperationSuccess = True Then
                                ' Only a successful save hands the object back through the ByRef
                                ' parameter and marks the index saved, so a failed save can be
                                ' retried.
                                oImportedComposites = oCompToSave
                                mbIsCompositeSaved(iCompIndex) = True
                                Dim sLogMsg As String = ""
                                ' Logs and shows the saved name, which may differ from the file's
                                ' name after hyphen replacement.
                                sLogMsg = mGlobal.GetLangString(152) & oCompToSave.CompositeName(iNewCompIndex)
                                moLogDtls.WriteLineIntoLogfile(sLogMsg, False)
                                RaiseEvent DisplayStatus(sLogMsg)
                            End If
                        Next
                    End With
                End If
            End If
        Catch ex As Exception
            bIsOperationSuccess = False
            ' Unlike the other messages in this code, this text is fixed and not taken from a
            ' language string.
            msErrorMessage = "Error occured While saving Composites"
            moException.HandleException(ex)
        Finally
            ' Sets the return value for every exit, including the Exit Function taken after a
            ' failed nested save.
            SaveComposites = bIsOperationSuccess
        End Try
    End Function

    ''' <summary>
    ''' This function validates the file name and path for import and export
    ''' </summary>
    ''' <returns>True on success</returns>
    ''' <remarks></remarks>
    Private Function ValidateFile() As Boolean
        ' Starts True once inside the Try, and each failed check turns it False.
        Dim bIsOperationSuccess As Boolean = False
        Dim sFileExtensionGiven As String = ""
        Try
            bIsOperationSuccess = True
            ' An empty or blank path fails, with a message chosen by whether the path is for
            ' export or import.
            If msFileToImportExport.Trim <> "" Then
                If System.IO.File.Exists(msFileToImportExport) Then
                    ' The extension test is case-sensitive against two spellings. ".xml" and
                    ' ".XML" pass for XML, but ".Xml" fails without a message, and other sources
                    ' skip the test.
                    sFileExtensionGiven = System.IO.Path.GetExtension(msFileToImportExport.Trim)
                    If muSourceOfImportExport = ImportExportData.XML Then
                        If sFileExtensionGiven <> ".xml" And sFileExtensionGiven <> ".XML" Then
                            bIsOperationSuccess = False
                        End If
                    ElseIf muSourceOfImportExport = ImportExportData.XF1 Then
                        If sFileExtensionGiven <> ".XF1" And sFileExtensionGiven <> ".xf1" Then
                            bIsOperationSuccess = False
                        End If
                    End If
                    ' An existing export target must not be read-only, otherwise it could not be
                    ' overwritten.
                    If bIsOperationSuccess And muValidateFileFor = cImportExportComposites.ValidateFileFor.ForExport Then
                        If (File.GetAttributes(msFileToImportExport) And FileAttributes.ReadOnly) <> 0 Then
                            msErrorMessage = mGlobal.GetLangString(129) & Space(1) & msFileToImportExport
                            bIsOperationSuccess = False
                        Else
                        End If
                    End If
                Else
                    ' A missing file is accepted for export, since the export creates it. Any
                    ' other purpose fails.
                    If muValidateFileFor <> cImportExportComposites.ValidateFileFor.ForExport Then
                        bIsOperationSuccess = False
                        msErrorMessage = mGlobal.GetLangString(126) ' file validation failed
                    End If
                End If
            Else
                bIsOperationSuccess = False
                If muValidateFileFor = cImportExportComposites.ValidateFileFor.ForExport Then
                    msErrorMessage = mGlobal.GetLangString(128) 'Please  specify the path, name of the file to be exported
                Else
                    msErrorMessage = mGlobal.GetLangString(127) 'Please  specify the path, name of the file to be imported
                End If
            End If
        Catch ex As Exception
            bIsOperationSuccess = False
            moException.HandleException(ex)
            ' An exception from a file-system call counts as a validation failure.
            msErrorMessage = mGlobal.GetLangString(126) ' file validation failed
        Finally
            ValidateFile = bIsOperationSuccess
        End Try
    End Function

    ''' <summary>
    ''' This function loads the XF1 file in the cFormulaImportExport object
    ''' </summary>
    ''' <returns>True on success</returns>
    ''' <remarks></remarks>
    Private Function ReadXF1File() As Boolean
        ' True only when the file exists, ImportFile succeeds and at least one formula was read.
        Dim bIsOperationSuccess As Boolean = False
        Try
            ' Each call replaces moImportXF1, so formulas from an earlier read are dropped.
            moImportXF1 = New cFormulaImportExport
            Dim pFSO As FileInfo
            With moImportXF1
                ' A missing file returns False without setting msErrorMessage.
                If System.IO.File.Exists(msFileToImportExport) Then
                    pFSO = New FileInfo(msFileToImportExport)
                    ' The import log goes to ImportComposites.Log in the application folder. The
                    ' importer receives the file name and folder separately, taken from FileInfo.
                    .LogFileName = cInit.ApplicationPath & "\" & "ImportComposites.Log"
                    .FileName = pFSO.Name
                    .FilePath = pFSO.DirectoryName
                    .FileFormat = cFormulaImportExport.FileFormatType.XF1
                    ' A failed ImportFile also returns False without setting a message here.
                    If .ImportFile Then
                        If .NoOfFormulas > 0 Then
                            bIsOperationSuccess = True
                        Else
                            msErrorMessage = mGlobal.GetLangString(178) & msFileToImportExport
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            bIsOperationSuccess = False
            moException.HandleException(ex)
            ' An exception stores a read-failure message that names the file.
            msErrorMessage = mGlobal.GetLangString(125) & msFileToImportExport
        Finally
            ReadXF1File = bIsOperationSuccess
        End Try
    End Function

End Class
