' Reads one composite element from an import XML document, checks it against the mill list, the
' master composites and the master feed bank, and registers it with its feeds in
' moMasterComposites. Both functions take the same path: read the composite's own fields, settle
' its mill, load or reuse a per-mill feed list cached in mColCompositeToFetch, test for a
' duplicate, then walk the feed elements under the composite's last child. Feeds that cannot be
' matched go to moMisMatchFeedsInComposites with a parallel -1 entry in miMasterFeedIndex, and
' feeds held by several mills go to mColFeedWithNoMill. Each composite that gets through leaves an
' error type in muComposites and an import flag in mbImportComposites at its composite index, so
' these arrays line up with moMasterComposites. ValidateAndAddComposite_new does the same with
' fewer steps: no Tag_ID, dry-matter percentages only, no check for feeds that are composites in
' the import file, and no saved flag.
Imports System.Xml
Imports System.Collections.ObjectModel

Partial Public Class cImportExportComposites

#Region "variable declaration and Enumeration details"

#End Region

#Region "Class variable declarations"

#End Region

#Region "Import Composites"

#Region "Validate And Add Composites"


    ''' <summary>
    ''' Returns True when the feed list for the composite's mill was loaded or was already cached. A
    ''' duplicate or bad-mill composite can still return True, because those cases only set an error
    ''' type in muComposites. It returns False when the node is Nothing or empty, when a required
    ''' element is missing, or when an exception is caught. Callers therefore read a composite's
    ''' outcome from muComposites, not from the return value.
    ''' </summary>
    Private Function ValidateAndAddComposite(ByVal xCompNode As XmlNode) As Boolean
        Dim bResult As Boolean = False
        Dim sCompName As String = ""
        Dim sCompSourceID As String = ""
        Dim sCompMillID As String = ""
        Dim sFeedName As String = ""
        Dim sFeedMillID As String = ""
        Dim sFeedSourceID As String = ""
        Dim sFeedSource As String = ""
        ' Starts True and every branch below sets it True again, so a bad mill or a duplicate does
        ' not stop processing; the problem is kept in eErrorType instead.
        Dim bIsValid As Boolean = True
        Dim eErrorType As ErrorType
        Dim iCount As Integer = 0
        ' Ends up holding the cached or newly loaded feed list for the composite's mill, which is
        ' used to test each feed.
        Dim oIndividualCompDetails As CompositeDetails = New CompositeDetails
        Dim xCompFeedsNode As XmlNode
        Dim xFeedNode As XmlNode
        Dim oCompositesFeedDataTable As DataTable = Nothing
        Dim oCompositesFeedDataRow As DataRow
        ' Stays True unless a cache entry for this mill is found, in which case no new feed list
        ' is loaded.
        Dim bAddComp As Boolean = True
        Dim bIsWorkingPriceSet As Boolean = False
        Dim iCompIndex As Integer
        Dim iFeedIndex As Integer
        Dim iMisMatchFeedIndex As Integer
        Dim iFeedMillCount As Integer
        Dim fCompWorkingPrice As Single = 0
        Dim fFeedPercentage As Single = 0
        Dim fFeedAmount_AsFed As Single = 0
        Dim bIsComponentsAvailable As Boolean = False
        Dim bIsFeedComposite As Boolean = True
        ' Guards the full AddComposite call inside the feed loop, so the composite with its price,
        ' working-price flag and tag ID is written once, on the first feed.
        Dim bCompositealreadypresent As Boolean = False
        Dim sFeedTAG_ID As String = ""

        Try
            ' A Nothing node, or one with no children, skips all work: bResult stays False and no
            ' status array entry is made.
            If Not xCompNode Is Nothing Then
                If xCompNode.HasChildNodes Then
                    eErrorType = ErrorType.ValidComposite

                    ' GetSpecificNodeValue reports through bIsComponentsAvailable whether the
                    ' element was found. Each following read is guarded by the flag from the read
                    ' before it, so the first missing element jumps to Function_Exit with bResult
                    ' still False.
                    sCompName = GetSpecificNodeValue(xCompNode, "Name", bIsComponentsAvailable)
                    ' Hyphens become underscores, e.g. Mix-A is stored as Mix_A; the source ID is
                    ' treated the same way, but the mill ID is not.
                    sCompName = sCompName.Replace("-", "_")

                    If bIsComponentsAvailable = True Then
                        sCompSourceID = GetSpecificNodeValue(xCompNode, "Source_ID", bIsComponentsAvailable)
                        sCompSourceID = sCompSourceID.Replace("-", "_")
                    Else
                        GoTo Function_Exit
                    End If

                    If bIsComponentsAvailable = True Then
                        sCompMillID = GetSpecificNodeValue(xCompNode, "Mill_ID", bIsComponentsAvailable)

                    Else
                        GoTo Function_Exit
                    End If

                    If bIsComponentsAvailable = True Then
                        sFeedSource = GetSpecificNodeValue(xCompNode, "Source", bIsComponentsAvailable)
                    Else
                        GoTo Function_Exit
                    End If

                    ' Tag_ID is the one element allowed to be missing: the flag is forced back to
                    ' True after reading it, so an absent Tag_ID does not end processing.
                    If bIsComponentsAvailable Then
                        sFeedTAG_ID = GetSpecificNodeValue(xCompNode, "Tag_ID", bIsComponentsAvailable)
                        bIsComponentsAvailable = True
                    Else
                        bResult = False
                        GoTo Function_Exit
                    End If

                    If bIsComponentsAvailable = True Then
                        ' Appending an empty string turns a missing value into text before CSng1
                        ' converts it.
                        fCompWorkingPrice = moGlobalGen.CSng1(GetSpecificNodeValue(xCompNode, "Working_Price", bIsComponentsAvailable) & "")
                    Else
                        GoTo Function_Exit
                    End If


                    ' The status text is a localized prefix followed by the composite name, raised
                    ' before any feed is read.
                    RaiseEvent DisplayStatus(GetLangString(176) & sCompName)

                    If bIsComponentsAvailable = True Then
                        ' The comparison is exact and case-sensitive, so only the text TRUE marks
                        ' the working price as independent; True or 1 give False.
                        If GetSpecificNodeValue(xCompNode, "Independent_Working_Price", bIsComponentsAvailable) = "TRUE" Then
                            bIsWorkingPriceSet = True
                        Else
                            bIsWorkingPriceSet = False
                        End If
                    Else
                        GoTo Function_Exit
                    End If

                    ' A blank mill falls back to msDefaultMill before it is validated.
                    If sCompMillID = "" Then sCompMillID = msDefaultMill


                    ' When the mill is not accepted, the composite is entered under the default
                    ' mill with status BlankMillID. Processing goes on with bIsValid still True,
                    ' so its feeds are attached as well.
                    If IsValidMill(sCompMillID, sCompMillID) = False Then
                        eErrorType = ErrorType.BlankMillID
                        sCompMillID = msDefaultMill
                        moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                        moMasterComposites.CompositeName(iCompIndex) = sCompName
                        moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                        moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                        bIsValid = True
                    Else
                        bIsValid = True

                        bCompositealreadypresent = False


                    End If

                    If bIsValid = True Then
                        ' Looks for a cached feed list for this mill. The loop does not stop at a
                        ' match, so if several entries share one mill, the last one is used.
                        For iCount = 0 To mColCompositeToFetch.Count - 1
                            If mColCompositeToFetch.Item(iCount).sMillID = sCompMillID Then
                                bAddComp = False
                                oIndividualCompDetails = mColCompositeToFetch.Item(iCount)
                            End If
                        Next

                        ' First composite for this mill: a one-row table holding the mill ID tells
                        ' cFeed_Master which mill to load. That mill's feeds are then loaded from
                        ' the master feed bank without chemical components.
                        If bAddComp = True Then
                            oCompositesFeedDataTable = New DataTable
                            oCompositesFeedDataTable.Columns.Add("Mill_ID", Type.GetType("System.String"))
                            oCompositesFeedDataRow = oCompositesFeedDataTable.NewRow
                            oCompositesFeedDataRow.Item("Mill_ID") = sCompMillID
                            oCompositesFeedDataTable.Rows.Add(oCompositesFeedDataRow)
                            oIndividualCompDetails = New CompositeDetails
                            oIndividualCompDetails.sMillID = sCompMillID
                            oIndividualCompDetails.oComposite = New cComposite_Master

                            oIndividualCompDetails.oFeed = New cFeed_Master
                            oIndividualCompDetails.oComposite.MillIDToGetComposites = sCompMillID
                            oIndividualCompDetails.oFeed.MillIDsToGetFeed = oCompositesFeedDataTable
                            oIndividualCompDetails.oFeed.IsChemicalComponentRequired = False
                            oIndividualCompDetails.oFeed.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                            ' The load result becomes the return value. The list is cached only
                            ' when the load succeeds, so a mill whose load failed is loaded again
                            ' for its next composite.
                            bResult = oIndividualCompDetails.oFeed.GetFeedDetails

                            If bResult = True Then
                                If bResult Then
                                    mColCompositeToFetch.Add(oIndividualCompDetails)

                                Else
                                End If
                            Else
                            End If
                        Else
                            ' A cached list counts as a successful load.
                            bResult = True
                        End If

                        'check whether compname,source id and cmill id is already present in database.
                        If moMasterComposites.IsCompositeExits(sCompName, sCompMillID, sCompSourceID) = True Then
                            ' A composite whose name, mill and source ID already exist in
                            ' moMasterComposites is still entered and its feeds read, with
                            ' DuplicateCompCode recorded as its status.
                            eErrorType = ErrorType.DuplicateCompCode
                            moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                            moMasterComposites.CompositeName(iCompIndex) = sCompName
                            moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                            moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                            bIsValid = True
                        Else
                            bIsValid = True

                            bCompositealreadypresent = False


                        End If
                    End If

                    If bIsValid = True Then
                        ' The composite's last child element is taken as the container of its feed
                        ' elements, so the feed list must follow all other composite fields in the
                        ' XML.
                        xCompFeedsNode = xCompNode.LastChild
                        If Not xCompFeedsNode Is Nothing Then
                            If xCompFeedsNode.HasChildNodes Then
                                ' Each child is one feed; iCount is its position in the XML, and
                                ' that position is what FeedsWithBlankMill records as the feed
                                ' index.
                                For iCount = 0 To xCompFeedsNode.ChildNodes.Count - 1
                                    xFeedNode = xCompFeedsNode.ChildNodes.Item(iCount)
                                    If Not xFeedNode Is Nothing Then
                                        ' A feed mill that IsValidMill rejects is replaced by the
                                        ' composite's mill.
                                        sFeedMillID = GetSpecificNodeValue(xFeedNode, "Mill_ID", bIsComponentsAvailable)
                                        If IsValidMill(sFeedMillID, "") = False Then
                                            sFeedMillID = sCompMillID
                                        End If
                                        ' This tests the flag left by the Mill_ID read, so a feed
                                        ' without Mill_ID ends the whole composite with False. The
                                        ' status arrays for it are then not written, even if
                                        ' earlier feeds were already added to moMasterComposites.
                                        If bIsComponentsAvailable = True Then
                                            sFeedName = GetSpecificNodeValue(xFeedNode, "Name", bIsComponentsAvailable)
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        If bIsComponentsAvailable = True Then
                                            sFeedSourceID = GetSpecificNodeValue(xFeedNode, "Source_ID", bIsComponentsAvailable)
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        If bIsComponentsAvailable = True Then
                                            sFeedSource = GetSpecificNodeValue(xFeedNode, "Source", bIsComponentsAvailable)
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        If bIsComponentsAvailable = True Then
                                            ' The import mode decides which amount is read: DM_Per
                                            ' for dry-matter XML, or the element named by
                                            ' msComposite_CompFeedAsFedAmount for as-fed XML.
                                            If muSourceOfImportExport = ImportExportData.XML Then
                                                fFeedPercentage = moGlobalGen.CSng1(GetSpecificNodeValue(xFeedNode, "DM_Per", bIsComponentsAvailable) & "")
                                            ElseIf muSourceOfImportExport = ImportExportData.XMLAsFed Then
                                                fFeedAmount_AsFed = moGlobalGen.CSng1(GetSpecificNodeValue(xFeedNode, msComposite_CompFeedAsFedAmount, bIsComponentsAvailable) & "")
                                            End If
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        ' Progress is reported per feed, after all of its fields
                                        ' have been read.
                                        RaiseEvent DisplayStatus(GetLangString(90) & sFeedName)

                                        ' An empty feed mill triggers a lookup of the feed by name
                                        ' and source ID in moMasterFeeds, which returns the mill
                                        ' text and how many mills hold the feed.
                                        If sFeedMillID.Trim = "" Then
                                            sFeedMillID = moMasterFeeds.GetFeedMill(sFeedName, sFeedSourceID, iFeedMillCount)
                                            ' Exactly one mill: the returned mill is used as it
                                            ' is.
                                            If iFeedMillCount = 1 Then

                                            ElseIf iFeedMillCount > 1 Then
                                                ' Several mills: the feed is queued in
                                                ' mColFeedWithNoMill with the composite index, its
                                                ' XML position and the returned mill text, and the
                                                ' flags ask for the missing-mill display. The mill
                                                ' is blanked, so the existence checks further down
                                                ' are skipped for this feed.
                                                mbShowMissingMills = True
                                                mbBlnakMillPresnet = True
                                                Dim oFeedsWithNoMill As FeedsWithBlankMill = New FeedsWithBlankMill
                                                oFeedsWithNoMill.iCompIndex = iCompIndex
                                                oFeedsWithNoMill.iFeedIndex = iCount
                                                oFeedsWithNoMill.sAvailableMills = sFeedMillID
                                                sFeedMillID = ""
                                                mColFeedWithNoMill.Add(oFeedsWithNoMill)
                                                oFeedsWithNoMill = New FeedsWithBlankMill
                                            Else

                                                ' No mill holds the feed: it is added to the
                                                ' mismatch list once. miMasterFeedIndex is grown to
                                                ' the new index and set to -1 so it stays parallel
                                                ' to that list. For example, if AddFeed gives index
                                                ' 2, the array gets length 3 with -1 in its last
                                                ' slot.
                                                If moMisMatchFeedsInComposites.IsFeedExits(sFeedName, sFeedMillID, sFeedSourceID, -1) = False Then
                                                    moMisMatchFeedsInComposites.AddFeed(iMisMatchFeedIndex, sFeedName, sFeedSourceID, sFeedMillID)
                                                    moMisMatchFeedsInComposites.FeedName(iMisMatchFeedIndex) = sFeedName
                                                    moMisMatchFeedsInComposites.FeedSourceID(iMisMatchFeedIndex) = sFeedSourceID
                                                    moMisMatchFeedsInComposites.FeedMillID(iMisMatchFeedIndex) = sFeedMillID
                                                    ReDim Preserve miMasterFeedIndex(iMisMatchFeedIndex)
                                                    miMasterFeedIndex(iMisMatchFeedIndex) = -1
                                                End If

                                            End If
                                        End If

                                        ' The composite is fully written only when its first feed
                                        ' is reached, with price, working-price flag and tag ID. A
                                        ' composite with no feeds gets only name, source and mill
                                        ' in the branches below.
                                        If bCompositealreadypresent = False Then
                                            moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                                            moMasterComposites.CompositeName(iCompIndex) = sCompName
                                            moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                                            moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                                            moMasterComposites.CompositePrice(iCompIndex) = fCompWorkingPrice
                                            moMasterComposites.IsWorkingPriceSet(iCompIndex) = bIsWorkingPriceSet
                                            moMasterComposites.CompositeTAG_ID(iCompIndex) = sFeedTAG_ID
                                            bCompositealreadypresent = True
                                        End If

                                        If bIsValid = True Then
                                            ' The feed is appended even when its mill was left
                                            ' blank, so entries queued in mColFeedWithNoMill refer
                                            ' to a feed that is present in the composite.
                                            moMasterComposites.AddFeedInComposite(iCompIndex, iFeedIndex, sFeedName, sFeedMillID, sFeedSourceID)

                                            ' The amount is stored at iFeedIndex in the field that
                                            ' matches the import mode.
                                            If muSourceOfImportExport = ImportExportData.XML Then
                                                moMasterComposites.FeedDetails(iCompIndex).FeedPercentageValue_DM(iFeedIndex) = fFeedPercentage
                                            ElseIf muSourceOfImportExport = ImportExportData.XMLAsFed Then
                                                moMasterComposites.FeedDetails(iCompIndex).FeedAmount_AsFed(iFeedIndex) = fFeedAmount_AsFed
                                            End If
                                            If sFeedMillID.Trim <> "" Then
                                                ' The cached list is searched with the composite's
                                                ' mill, not the feed's, because it was loaded for
                                                ' that mill only.
                                                If oIndividualCompDetails.oFeed.IsFeedExits(sFeedName, sCompMillID, sFeedSourceID, -1) = True Then

                                                Else
                                                    ' Feeds already listed as mismatches, or found in
                                                    ' moMasterFeeds under their own mill, are accepted
                                                    ' without change.
                                                    If moMisMatchFeedsInComposites Is Nothing Then moMisMatchFeedsInComposites = New cFeed_Master
                                                    If moMisMatchFeedsInComposites.IsFeedExits(sFeedName, sFeedMillID, sFeedSourceID, -1) = True Then

                                                    ElseIf moMasterFeeds.IsFeedExits(sFeedName, sFeedMillID, sFeedSourceID, -1) = True Then

                                                    Else
                                                        ' A feed found nowhere may be another composite in
                                                        ' the same import file. If so, it is marked as a
                                                        ' composite feed instead of a missing one; otherwise
                                                        ' it joins the mismatch list with a -1 master index.
                                                        bIsFeedComposite = CheckCompositepresentInImportFile(sFeedName, sFeedMillID, sFeedSourceID, 0)
                                                        If bIsFeedComposite = False Then
                                                            moMisMatchFeedsInComposites.AddFeed(iMisMatchFeedIndex, sFeedName, sFeedSourceID, sFeedMillID)
                                                            moMisMatchFeedsInComposites.FeedName(iMisMatchFeedIndex) = sFeedName
                                                            moMisMatchFeedsInComposites.FeedSourceID(iMisMatchFeedIndex) = sFeedSourceID
                                                            moMisMatchFeedsInComposites.FeedMillID(iMisMatchFeedIndex) = sFeedMillID
                                                            ReDim Preserve miMasterFeedIndex(iMisMatchFeedIndex)
                                                            miMasterFeedIndex(iMisMatchFeedIndex) = -1
                                                        Else
                                                            moMasterComposites.FeedDetails(iCompIndex).IsFeedAsComposite(iFeedIndex) = True
                                                            moMasterComposites.FeedDetails(iCompIndex).FeedType(iFeedIndex) = "Composite"
                                                        End If
                                                    End If
                                                End If

                                            ElseIf sFeedMillID.Trim = "" Then


                                            End If
                                        End If
                                    End If

                                    If bIsValid = False Then

                                        Exit For
                                    End If
                                Next
                            Else
                                'Associate Empty Compsoite to work
                                moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                                ' A feeds container with no children still registers the
                                ' composite, with only name, source ID and mill, and NoFeedsInComp
                                ' as its status.
                                moMasterComposites.CompositeName(iCompIndex) = sCompName
                                moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                                moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                                eErrorType = ErrorType.NoFeedsInComp
                            End If
                        Else
                            'Associate Empty Compsoite to work
                            moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                            ' The same handling applies when the composite has no last child at
                            ' all.
                            moMasterComposites.CompositeName(iCompIndex) = sCompName
                            moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                            moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                            eErrorType = ErrorType.NoFeedsInComp
                        End If
                    Else
                    End If
                    ' The three status arrays are grown to iCompIndex so they line up with
                    ' moMasterComposites. The composite starts as not selected for import and not
                    ' saved. These lines are skipped when processing ended through Function_Exit.
                    ReDim Preserve muComposites(iCompIndex)
                    muComposites(iCompIndex) = eErrorType

                    ReDim Preserve mbImportComposites(iCompIndex)
                    mbImportComposites(iCompIndex) = False

                    ReDim Preserve mbIsCompositeSaved(iCompIndex)
                    mbIsCompositeSaved(iCompIndex) = False

                Else

                End If
            End If
' Every early exit jumps here, inside the Try, so the Finally block still sets the return value.
Function_Exit:
        Catch ex As Exception
            ' Any exception is handed to moException, a localized message is kept in
            ' msErrorMessage, and the function returns False.
            bResult = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(135)

        Finally
            xFeedNode = Nothing
            xCompNode = Nothing
            xCompFeedsNode = Nothing
            oIndividualCompDetails = Nothing
            ' Assigning the return value in Finally sets it alike on normal exit, early exit and
            ' after an exception.
            ValidateAndAddComposite = bResult
        End Try
    End Function

    ''' <summary>
    ''' Does the same work as ValidateAndAddComposite, with three differences. No Tag_ID is read or
    ''' stored. Every feed amount is read from DM_Per as a dry-matter percentage, whatever the
    ''' import mode. A feed found nowhere always goes to the mismatch list, with no check for a
    ''' composite of that name in the import file. It also leaves mbIsCompositeSaved untouched; the
    ''' return value rules are the same.
    ''' </summary>
    Private Function ValidateAndAddComposite_new(ByVal xCompNode As XmlNode) As Boolean
        Dim bResult As Boolean = False
        Dim sCompName As String = ""
        Dim sCompSourceID As String = ""
        Dim sCompMillID As String = ""
        Dim sFeedName As String = ""
        Dim sFeedMillID As String = ""
        Dim sFeedSourceID As String = ""
        Dim sFeedSource As String = ""
        Dim bIsValid As Boolean = True
        Dim eErrorType As ErrorType
        Dim iCount As Integer = 0
        ' Replaced by the cached or newly loaded feed list for the composite's mill.
        Dim oIndividualCompDetails As CompositeDetails = New CompositeDetails
        Dim xCompFeedsNode As XmlNode
        Dim xFeedNode As XmlNode
        Dim oCompositesFeedDataTable As DataTable = Nothing
        Dim oCompositesFeedDataRow As DataRow
        Dim bAddComp As Boolean = True
        Dim bIsWorkingPriceSet As Boolean = False
        Dim iCompIndex As Integer
        Dim iFeedIndex As Integer
        Dim iMisMatchFeedIndex As Integer
        Dim iFeedMillCount As Integer
        Dim fCompWorkingPrice As Single = 0
        Dim fFeedPercentage As Single = 0
        Dim bIsComponentsAvailable As Boolean = False
        Dim bIsFeedComposite As Boolean = True
        Dim bCompositealreadypresent As Boolean = False

        Try
            ' A Nothing node or an empty one returns False and makes no entries.
            If Not xCompNode Is Nothing Then
                If xCompNode.HasChildNodes Then
                    eErrorType = ErrorType.ValidComposite

                    ' Each read needs the one before it to have found its element, and the first
                    ' miss exits with False. Hyphens in the name and source ID become underscores.
                    sCompName = GetSpecificNodeValue(xCompNode, "Name", bIsComponentsAvailable)
                    sCompName = sCompName.Replace("-", "_")

                    If bIsComponentsAvailable = True Then
                        sCompSourceID = GetSpecificNodeValue(xCompNode, "Source_ID", bIsComponentsAvailable)
                        sCompSourceID = sCompSourceID.Replace("-", "_")
                    Else
                        GoTo Function_Exit
                    End If

                    If bIsComponentsAvailable = True Then
                        sCompMillID = GetSpecificNodeValue(xCompNode, "Mill_ID", bIsComponentsAvailable)
                    Else
                        GoTo Function_Exit
                    End If

                    If bIsComponentsAvailable = True Then
                        sFeedSource = GetSpecificNodeValue(xCompNode, "Source", bIsComponentsAvailable)
                    Else
                        GoTo Function_Exit
                    End If

                    ' No Tag_ID step sits between Source and Working_Price here, so the flag
                    ' checked is the one from the Source read.
                    If bIsComponentsAvailable = True Then
                        fCompWorkingPrice = moGlobalGen.CSng1(GetSpecificNodeValue(xCompNode, "Working_Price", bIsComponentsAvailable) & "")
                    Else
                        GoTo Function_Exit
                    End If

                    RaiseEvent DisplayStatus(GetLangString(176) & sCompName)

                    If bIsComponentsAvailable = True Then
                        ' Only the exact text TRUE sets the independent working price flag.
                        If GetSpecificNodeValue(xCompNode, "Independent_Working_Price", bIsComponentsAvailable) = "TRUE" Then
                            bIsWorkingPriceSet = True
                        Else
                            bIsWorkingPriceSet = False
                        End If
                    Else
                        GoTo Function_Exit
                    End If

                    ' A blank mill becomes msDefaultMill. A mill that then fails IsValidMill is
                    ' replaced by the default and recorded as BlankMillID, and processing still
                    ' continues.
                    If sCompMillID = "" Then sCompMillID = msDefaultMill

                    If IsValidMill(sCompMillID, sCompMillID) = False Then
                        eErrorType = ErrorType.BlankMillID
                        sCompMillID = msDefaultMill
                        moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                        moMasterComposites.CompositeName(iCompIndex) = sCompName
                        moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                        moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                        bIsValid = True
                    Else
                        bIsValid = True
                        bCompositealreadypresent = False
                    End If

                    If bIsValid = True Then
                        ' The last matching cache entry for the mill wins; no match leaves
                        ' bAddComp True.
                        For iCount = 0 To mColCompositeToFetch.Count - 1
                            If mColCompositeToFetch.Item(iCount).sMillID = sCompMillID Then
                                bAddComp = False
                                oIndividualCompDetails = mColCompositeToFetch.Item(iCount)
                            End If
                        Next

                        ' Loads the master feeds of the composite's mill through a one-row Mill_ID
                        ' table and caches them only if GetFeedDetails succeeds. That result is
                        ' the return value, and a cache hit counts as True.
                        If bAddComp = True Then
                            oCompositesFeedDataTable = New DataTable
                            oCompositesFeedDataTable.Columns.Add("Mill_ID", Type.GetType("System.String"))
                            oCompositesFeedDataRow = oCompositesFeedDataTable.NewRow
                            oCompositesFeedDataRow.Item("Mill_ID") = sCompMillID
                            oCompositesFeedDataTable.Rows.Add(oCompositesFeedDataRow)
                            oIndividualCompDetails = New CompositeDetails
                            oIndividualCompDetails.sMillID = sCompMillID
                            oIndividualCompDetails.oComposite = New cComposite_Master

                            oIndividualCompDetails.oFeed = New cFeed_Master
                            oIndividualCompDetails.oComposite.MillIDToGetComposites = sCompMillID
                            oIndividualCompDetails.oFeed.MillIDsToGetFeed = oCompositesFeedDataTable
                            oIndividualCompDetails.oFeed.IsChemicalComponentRequired = False
                            oIndividualCompDetails.oFeed.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                            bResult = oIndividualCompDetails.oFeed.GetFeedDetails

                            If bResult = True Then
                                If bResult Then
                                    mColCompositeToFetch.Add(oIndividualCompDetails)
                                Else
                                End If
                            Else
                            End If
                        Else
                            bResult = True
                        End If

                        'check whether compname,source id and cmill id is already present in database.
                        If moMasterComposites.IsCompositeExits(sCompName, sCompMillID, sCompSourceID) = True Then
                            ' A duplicate by name, mill and source ID is entered anyway, with
                            ' DuplicateCompCode as its status.
                            eErrorType = ErrorType.DuplicateCompCode
                            moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                            moMasterComposites.CompositeName(iCompIndex) = sCompName
                            moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                            moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                            bIsValid = True
                        Else
                            bIsValid = True
                            bCompositealreadypresent = False
                        End If
                    End If

                    If bIsValid = True Then
                        ' Feeds are read from the composite's last child, one feed per child
                        ' element.
                        xCompFeedsNode = xCompNode.LastChild
                        If Not xCompFeedsNode Is Nothing Then
                            If xCompFeedsNode.HasChildNodes Then
                                For iCount = 0 To xCompFeedsNode.ChildNodes.Count - 1
                                    xFeedNode = xCompFeedsNode.ChildNodes.Item(iCount)
                                    If Not xFeedNode Is Nothing Then
                                        sFeedMillID = GetSpecificNodeValue(xFeedNode, "Mill_ID", bIsComponentsAvailable)
                                        ' A rejected feed mill takes the composite's mill. The
                                        ' flag tested next comes from the Mill_ID read, so a
                                        ' missing Mill_ID aborts with False.
                                        If IsValidMill(sFeedMillID, "") = False Then
                                            sFeedMillID = sCompMillID
                                        End If
                                        If bIsComponentsAvailable = True Then
                                            sFeedName = GetSpecificNodeValue(xFeedNode, "Name", bIsComponentsAvailable)
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        If bIsComponentsAvailable = True Then
                                            sFeedSourceID = GetSpecificNodeValue(xFeedNode, "Source_ID", bIsComponentsAvailable)
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        If bIsComponentsAvailable = True Then
                                            sFeedSource = GetSpecificNodeValue(xFeedNode, "Source", bIsComponentsAvailable)
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        If bIsComponentsAvailable = True Then
                                            ' DM_Per is read for every feed here, regardless of
                                            ' muSourceOfImportExport.
                                            fFeedPercentage = moGlobalGen.CSng1(GetSpecificNodeValue(xFeedNode, "DM_Per", bIsComponentsAvailable) & "")
                                        Else
                                            bResult = False
                                            GoTo Function_Exit
                                        End If

                                        RaiseEvent DisplayStatus(GetLangString(90) & sFeedName)

                                        ' Blank mill: one match in moMasterFeeds supplies the
                                        ' mill. Several matches queue the feed in
                                        ' mColFeedWithNoMill and blank its mill. No match adds the
                                        ' feed once to the mismatch list, with -1 in
                                        ' miMasterFeedIndex.
                                        If sFeedMillID.Trim = "" Then
                                            sFeedMillID = moMasterFeeds.GetFeedMill(sFeedName, sFeedSourceID, iFeedMillCount)
                                            If iFeedMillCount = 1 Then

                                            ElseIf iFeedMillCount > 1 Then
                                                mbShowMissingMills = True
                                                mbBlnakMillPresnet = True
                                                Dim oFeedsWithNoMill As FeedsWithBlankMill = New FeedsWithBlankMill
                                                oFeedsWithNoMill.iCompIndex = iCompIndex
                                                oFeedsWithNoMill.iFeedIndex = iCount
                                                oFeedsWithNoMill.sAvailableMills = sFeedMillID
                                                sFeedMillID = ""
                                                mColFeedWithNoMill.Add(oFeedsWithNoMill)
                                                oFeedsWithNoMill = New FeedsWithBlankMill
                                            Else

                                                If moMisMatchFeedsInComposites.IsFeedExits(sFeedName, sFeedMillID, sFeedSourceID, -1) = False Then
                                                    moMisMatchFeedsInComposites.AddFeed(iMisMatchFeedIndex, sFeedName, sFeedSourceID, sFeedMillID)
                                                    moMisMatchFeedsInComposites.FeedName(iMisMatchFeedIndex) = sFeedName
                                                    moMisMatchFeedsInComposites.FeedSourceID(iMisMatchFeedIndex) = sFeedSourceID
                                                    moMisMatchFeedsInComposites.FeedMillID(iMisMatchFeedIndex) = sFeedMillID
                                                    ReDim Preserve miMasterFeedIndex(iMisMatchFeedIndex)
                                                    miMasterFeedIndex(iMisMatchFeedIndex) = -1
                                                End If

                                            End If
                                        End If

                                        ' The first feed writes the composite with its price and
                                        ' working-price flag; no tag ID is stored here.
                                        If bCompositealreadypresent = False Then
                                            moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                                            moMasterComposites.CompositeName(iCompIndex) = sCompName
                                            moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                                            moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                                            moMasterComposites.CompositePrice(iCompIndex) = fCompWorkingPrice
                                            moMasterComposites.IsWorkingPriceSet(iCompIndex) = bIsWorkingPriceSet
                                            bCompositealreadypresent = True
                                        End If

                                        If bIsValid = True Then
                                            moMasterComposites.AddFeedInComposite(iCompIndex, iFeedIndex, sFeedName, sFeedMillID, sFeedSourceID)
                                            ' Each feed's value goes into the dry-matter
                                            ' percentage field at iFeedIndex.
                                            moMasterComposites.FeedDetails(iCompIndex).FeedPercentageValue_DM(iFeedIndex) = fFeedPercentage

                                            If sFeedMillID.Trim <> "" Then
                                                ' The feed is checked first against the cached list
                                                ' for the composite's mill, then the mismatch list,
                                                ' then moMasterFeeds under the feed's own mill.
                                                If oIndividualCompDetails.oFeed.IsFeedExits(sFeedName, sCompMillID, sFeedSourceID, -1) = True Then

                                                Else
                                                    If moMisMatchFeedsInComposites Is Nothing Then moMisMatchFeedsInComposites = New cFeed_Master
                                                    If moMisMatchFeedsInComposites.IsFeedExits(sFeedName, sFeedMillID, sFeedSourceID, -1) = True Then

                                                    ElseIf moMasterFeeds.IsFeedExits(sFeedName, sFeedMillID, sFeedSourceID, -1) = True Then

                                                    Else
                                                        Dim iNewFeedIndex As Integer = 0
                                                        ' Found nowhere: the feed is added to the mismatch
                                                        ' list, and miMasterFeedIndex is grown to the same
                                                        ' index with -1 so the two stay parallel.
                                                        moMisMatchFeedsInComposites.AddFeed(iMisMatchFeedIndex, sFeedName, sFeedSourceID, sFeedMillID)
                                                        moMisMatchFeedsInComposites.FeedName(iMisMatchFeedIndex) = sFeedName
                                                        moMisMatchFeedsInComposites.FeedSourceID(iMisMatchFeedIndex) = sFeedSourceID
                                                        moMisMatchFeedsInComposites.FeedMillID(iMisMatchFeedIndex) = sFeedMillID
                                                        ReDim Preserve miMasterFeedIndex(iMisMatchFeedIndex)
                                                        miMasterFeedIndex(iMisMatchFeedIndex) = -1
                                                    End If
                                                End If

                                            ElseIf sFeedMillID.Trim = "" Then

                                            End If
                                        End If
                                    End If

                                    If bIsValid = False Then
                                        Exit For
                                    End If
                                Next
                            Else
                                'Associate Empty Compsoite to work
                                moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                                ' An empty feeds container still registers the composite with
                                ' name, source and mill only, with status NoFeedsInComp.
                                moMasterComposites.CompositeName(iCompIndex) = sCompName
                                moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                                moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                                eErrorType = ErrorType.NoFeedsInComp
                            End If
                        Else
                            'Associate Empty Compsoite to work
                            moMasterComposites.AddComposite(iCompIndex, sCompName, sCompMillID, sCompSourceID)
                            ' The same happens when there is no last child.
                            moMasterComposites.CompositeName(iCompIndex) = sCompName
                            moMasterComposites.CompositeSourceID(iCompIndex) = sCompSourceID
                            moMasterComposites.CompositeMillID(iCompIndex) = sCompMillID
                            eErrorType = ErrorType.NoFeedsInComp
                        End If
                    Else
                    End If
                    ' Only muComposites and mbImportComposites are grown to iCompIndex here; the
                    ' composite starts as not selected for import.
                    ReDim Preserve muComposites(iCompIndex)
                    muComposites(iCompIndex) = eErrorType

                    ReDim Preserve mbImportComposites(iCompIndex)
                    mbImportComposites(iCompIndex) = False

                Else

                End If
            End If
' Early exits land here inside the Try, so Finally still returns bResult.
Function_Exit:
        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(135)

        Finally
            xFeedNode = Nothing
            xCompNode = Nothing
            xCompFeedsNode = Nothing
            oIndividualCompDetails = Nothing
            ' The return value is set in Finally on every path, including after a caught
            ' exception.
            ValidateAndAddComposite_new = bResult
        End Try
    End Function
#End Region

#End Region

End Class
