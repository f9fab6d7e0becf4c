' Imports composite definitions read from an XML export into the master feedbank. ReadXMLFile
' pulls one composite's fields out of an XML node and seeds moMasterComposites with it when no
' master exists yet. ImportDataFromXML opens the import log, calls SaveMisMatchFeeds to save the
' mismatched feed list, and checks each composite chosen for import with IsFeedExistsInFBM. It
' queues the valid composites in a DataTable and saves them in a second pass before reloading the
' feed details. IsFeedExistsInFBM and SaveMisMatchFeeds write to moLogDtls without checking that
' it opened, so they rely on ImportDataFromXML having set it up first. Progress and the final
' outcome reach the caller only through the DisplayStatus event.
Imports SSI.cDBBulkCopy
Imports SSISolver
Imports System.IO
Imports SSIExportImport
Imports SSIExportImportSolver
Imports SSINGConnect
Imports System.Xml

Partial Public Class cImportExportComposites
    'Value indicating whether data is imported from XF1 or XF2


    Private Function GetSpecificNodeValue(ByVal oXMLNode As XmlNode, ByVal sNodeNameToFind As String, _
                                        ByRef bValidFile As Boolean) As String

        ' Scans only the direct children of oXMLNode for the first one named sNodeNameToFind and
        ' returns its first child's value. bValidFile reports whether that child was found at all,
        ' so a present but empty element gives "" with bValidFile True.
        Dim sNodeValue As String = ""
        Try
            bValidFile = False
            For iNodeIndex As Integer = 0 To oXMLNode.ChildNodes.Count - 1
                Dim oNode As XmlNode = oXMLNode.ChildNodes(iNodeIndex)
                If oNode.Name = sNodeNameToFind Then
                    If oNode.HasChildNodes Then
                        ' Numeric text is adapted to the current culture's decimal separator so
                        ' later conversion reads it correctly: under a "," culture "12.5" becomes
                        ' "12,5", and under a "." culture it is kept as is. For any other
                        ' separator neither case matches and the result stays "". Numeric text is
                        ' not trimmed, unlike the text branch below.
                        If (IsNumeric(oNode.FirstChild.Value)) Then
                            Dim oNumFormat As Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
                            Select Case oNumFormat.NumberDecimalSeparator
                                Case "."
                                    sNodeValue = oNode.FirstChild.Value
                                Case ","
                                    sNodeValue = oNode.FirstChild.Value.Replace(".", ",")
                            End Select
                            oNumFormat = Nothing
                        Else
                            sNodeValue = oNode.FirstChild.Value.Trim()
                        End If
                    End If
                    ' Set as soon as the name matches, whether or not the element had content, and
                    ' the scan stops at that first match.
                    bValidFile = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Any exception resets the result to empty. bValidFile is set only after the value is
            ' read, so it is still False on this path.
            sNodeValue = ""
            moException.HandleException(ex)
        Finally
            ' Assigning the return value in Finally makes both the normal and the exception path
            ' return sNodeValue.
            GetSpecificNodeValue = sNodeValue
        End Try

    End Function

    ''' <summary>
    ''' Reads one composite from the children of xCompNode. Returns True unless an exception occurs
    ''' or an expected Feeds or Feed element is missing. A Nothing or childless node therefore also
    ''' returns True, with all fields left empty.
    ''' </summary>
    Private Function ReadXMLFile(ByVal xCompNode As XmlNode) As Boolean
        Dim bValidFile As Boolean = False
        Dim sCompName As String = ""
        Dim sCompSourceId As String = ""
        Dim sCompTagID As String = ""
        Dim sCompMillId As String = ""
        Dim sCompSource As String = ""
        Dim sFeedName As String = ""
        Dim sFeedSourceId As String = ""
        Dim sFeedMillID As String = ""
        Dim sFeedSource As String = ""
        Dim bIsValidWorkingPrice As Boolean = False
        Dim fCompWorkingPrice As Single = 0
        Dim fCompDMPer As Single = 0
        Dim iNodeCnt As Integer = 0
        Dim iFeedCnt As Integer
        Dim xFeedsNode As XmlNode
        Dim xFeedsSubNode As XmlNode
        Dim iFeedIndex As Integer
        ' Starts True and is cleared only when a Feeds or Feed lookup finds nothing. It decides
        ' whether the composite is recorded and whether the function reports success.
        Dim bRetFalse As Boolean = True

        Try
            If (Not xCompNode Is Nothing) Then
                If (xCompNode.HasChildNodes) Then
                    With xCompNode
                        For iNodeCnt = 0 To xCompNode.ChildNodes.Count - 1
                            ' The switch is on the name of each child's first child, not on the
                            ' child's own name. A child without children makes FirstChild Nothing,
                            ' and the resulting exception ends the read with False.
                            Select Case .ChildNodes(iNodeCnt).FirstChild.Name
                                Case "Name"
                                    ' The value comes from the same first child whose name
                                    ' matched. The XML DOM gives Nothing as the Value of an
                                    ' element node, and the check maps that to "".
                                    sCompName = .ChildNodes(iNodeCnt).FirstChild.Value
                                    If sCompName Is Nothing Then
                                        sCompName = ""
                                    End If
                                Case "Mill_ID"
                                    sCompMillId = .ChildNodes(iNodeCnt).FirstChild.Value
                                    If sCompMillId Is Nothing Then
                                        sCompMillId = ""
                                    End If
                                Case "Source"
                                    sCompSource = .ChildNodes(iNodeCnt).FirstChild.Value
                                    If sCompSource Is Nothing Then
                                        sCompSource = ""
                                    End If
                                Case "Source_ID"
                                    sCompSourceId = .ChildNodes(iNodeCnt).FirstChild.Value
                                    If sCompSourceId Is Nothing Then
                                        sCompSourceId = ""
                                    End If
                                Case "Working_Price"
                                    ' Appending "" turns a Nothing value into an empty string
                                    ' before CSng1 converts it.
                                    fCompWorkingPrice = moGlobalGen.CSng1(.ChildNodes(iNodeCnt).FirstChild.Value & "")
                                Case "Independent_Working_Price"
                                    Dim sIsValidWorkingPrice As String
                                    sIsValidWorkingPrice = .ChildNodes(iNodeCnt).FirstChild.Value
                                    If sIsValidWorkingPrice Is Nothing Then
                                        sIsValidWorkingPrice = ""
                                    End If
                                    ' Only the exact upper-case text "TRUE" sets the flag, so
                                    ' "true" or "True" leave it False.
                                    If sIsValidWorkingPrice = "TRUE" Then
                                        bIsValidWorkingPrice = True
                                    Else
                                        bIsValidWorkingPrice = False
                                    End If
                                Case "Tag_ID"
                                    sCompTagID = .ChildNodes(iNodeCnt).FirstChild.Value
                                    If sCompTagID Is Nothing Then
                                        sCompTagID = ""
                                    End If
                                Case "Feeds"
                                    ' The Feeds element is looked up as a child named "Feeds" of
                                    ' the next sibling, not inside the matched node. If none is
                                    ' found, bRetFalse is cleared and the composite is not
                                    ' recorded.
                                    xFeedsNode = .ChildNodes(iNodeCnt).NextSibling.Item("Feeds")
                                    If Not xFeedsNode Is Nothing Then
                                        For iFeedCnt = 0 To xFeedsNode.ChildNodes.Count - 1
                                            If xFeedsNode.ChildNodes(iFeedCnt).HasChildNodes Then
                                                ' The same sibling lookup is used for each entry:
                                                ' for every Feeds child that has children, a "Feed"
                                                ' element under its next sibling is read. Each field
                                                ' overwrites the value from the previous Feed, so
                                                ' only the last Feed's values remain after the loop.
                                                xFeedsSubNode = xFeedsNode.ChildNodes(iFeedCnt).NextSibling.Item("Feed")
                                                If Not xFeedsSubNode Is Nothing Then
                                                    For iFeedIndex = 0 To xFeedsSubNode.ChildNodes.Count - 1
                                                        Select Case xFeedsSubNode.ChildNodes(iFeedIndex).Name
                                                            Case "Name"
                                                                sFeedName = xFeedsSubNode.ChildNodes(iFeedIndex).InnerText
                                                                If sFeedName Is Nothing Then
                                                                    sFeedName = ""
                                                                End If
                                                            Case "Mill_ID"
                                                                sFeedMillID = xFeedsSubNode.ChildNodes(iFeedIndex).InnerText
                                                                If sFeedMillID Is Nothing Then
                                                                    sFeedMillID = ""
                                                                End If
                                                            Case "Source"
                                                                sFeedSource = xFeedsSubNode.ChildNodes(iFeedIndex).InnerText

                                                            Case "Source_ID"
                                                                sFeedSourceId = xFeedsSubNode.ChildNodes(iFeedIndex).InnerText
                                                                If sFeedSourceId Is Nothing Then
                                                                    sFeedSourceId = ""
                                                                End If
                                                            Case "DM_Per"
                                                                fCompDMPer = moGlobalGen.CSng1(xFeedsSubNode.ChildNodes(iFeedIndex).InnerText & "")
                                                        End Select
                                                    Next
                                                Else
                                                    bRetFalse = False
                                                End If
                                            End If
                                        Next
                                    Else
                                        bRetFalse = False
                                    End If
                            End Select
                        Next
                    End With
                End If
            End If
            ' A new master holding this composite at index 0 is created only when no lookup failed
            ' and moMasterComposites does not exist yet. An existing master is left untouched, so
            ' a later call adds nothing to it.
            If bRetFalse = True Then
                If moMasterComposites Is Nothing Then
                    moMasterComposites = New cComposite_Master
                    moMasterComposites.AddComposite(0, sCompName, sCompMillId, sCompSourceId)

                    ' The tag ID is not an argument of AddComposite, so it is set through the
                    ' property here. Name and mill ID are assigned again alongside it.
                    moMasterComposites.CompositeName(0) = sCompName
                    moMasterComposites.CompositeMillID(0) = sCompMillId
                    moMasterComposites.CompositeTAG_ID(0) = sCompTagID
                End If
                ' Reported as valid even when an existing master meant nothing was added.
                bValidFile = True
            End If
        Catch ex As Exception
            bValidFile = False
            moException.HandleException(ex)
            ' On failure the caller also gets a localized error text in msErrorMessage.
            msErrorMessage = GetLangString(135)
        Finally
            ReadXMLFile = bValidFile
        End Try
    End Function

    ''' <summary>
    ''' Runs the import of all composites. Returns False only when an exception escapes the loop.
    ''' Problems with single composites are logged, and they change only the final status text shown
    ''' to the user.
    ''' </summary>
    Private Function ImportDataFromXML() As Boolean
        Dim bRetStatus As Boolean = True
        Dim iCompCnt As Integer
        Dim oImportedComposite As cComposite_Master = Nothing
        Dim iFinalCompIndex As Integer = 0
        Dim iFeedIndex As Integer = 0
        Dim iFeedMasterfeedIndex As Integer = 0
        Dim bLogfileOpen As Boolean = False
        Dim sMsg As String = ""
        Dim bIsFeedExist As Boolean = True
        Dim sErrDetails As String = ""
        Dim sMillCode_SourceCode As String = ""
        Dim iFeedTypeIndex As Integer = 0
        Dim drFoundRows() As DataRow = Nothing
        Dim sFeedName As String = ""
        Dim bShowMissingMills As Boolean = False
        Dim dtCompInDatabaseTable As DataTable = Nothing
        ' Replaced below by a reference to moMasterFeeds when one exists, so the clash lookup runs
        ' against the current master feed list. The reference is released in Finally.
        Dim moWorkingMasterFeeds As New cFeed_Master
        Dim iFeedMasterIndex As Integer
        Dim bIsComponentExists As Boolean = False
        Dim drNewRowInCompTable As DataRow


        Try
            '------------------------------------------------------------------------------------
            'Open log file
            '------------------------------------------------------------------------------------
            moLogDtls = New cLogDetails
            moLogDtls.AppendToFile = False
            moLogDtls.ImportExportFileName = msFileToImportExport
            moLogDtls.ApplicationName = "JALNENEX"
            moLogDtls.AppProcessType = cLogDetails.ProcessType.Import
            moLogDtls.LogFileName = msLogFileName
            ' bLogfileOpen records whether the log opened. Only the messages built in this
            ' method's loop check it; the helper methods write to moLogDtls regardless.
            bLogfileOpen = moLogDtls.OpenLogFile
            '------------------------------------------------------------------------------------

            If Not moMasterFeeds Is Nothing Then
                moWorkingMasterFeeds = moMasterFeeds
            End If
            'save missmatch feeds
            SaveMisMatchFeeds(iCompCnt)


            'Compare Comp Codes from file and FBM and display invalid comp codes
            For iCompCnt = 0 To moMasterComposites.NoOfCompositesInMasterFeedbank - 1
                ' Only composites flagged in mbImportComposites are checked, and their saved flag
                ' is reset first. SaveMisMatchFeeds ran just before this loop, so composite feed
                ' names may already have been replaced from the mismatch list.
                If mbImportComposites(iCompCnt) = True Then
                    mbIsCompositeSaved(iCompCnt) = False
                    ' IsFeedExistsInFBM can change muComposites: it sets ValidComposite when every
                    ' feed passes and BlankMillID when a blank mill cannot be resolved. The Select
                    ' below therefore sees the updated state. For example, a composite marked
                    ' DuplicateCompCode whose feeds all exist becomes ValidComposite and is queued
                    ' instead of being logged as a duplicate.
                    If muComposites(iCompCnt) = ErrorType.ValidComposite Or muComposites(iCompCnt) = ErrorType.BlankMillID Or muComposites(iCompCnt) = ErrorType.InvalidFeedMillID Or muComposites(iCompCnt) = ErrorType.DuplicateCompCode Then
                        bIsFeedExist = IsFeedExistsInFBM(iCompCnt)
                    End If
                    Select Case muComposites(iCompCnt)
                        ' BlankCompCode, MaxCompCodeLength and None produce no log message here.
                        Case ErrorType.BlankCompCode

                        Case ErrorType.DuplicateCompCode
                            ' Each message is a localized prefix with the composite name, then the
                            ' indented reason on a new line. bShowMissingMills switches the final
                            ' status text.
                            sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompCnt)
                            sMsg += vbNewLine & vbTab & GetLangString(148)
                            bShowMissingMills = True

                        Case ErrorType.InvalidFeedMillID
                            sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompCnt)
                            sMsg += vbNewLine & vbTab & GetLangString(149) & Space(1) & GetLangString(194)
                            bShowMissingMills = True

                        Case ErrorType.InvalidMill
                            sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompCnt)
                            sMsg += vbNewLine & vbTab & GetLangString(150)
                            bShowMissingMills = True
                        Case ErrorType.MaxCompCodeLength

                        Case ErrorType.NoFeedsInComp
                            sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompCnt)
                            sMsg += vbNewLine & vbTab & GetLangString(151)
                            bShowMissingMills = True
                        ' Only the status flag is set here, because IsFeedExistsInFBM has already
                        ' logged the unresolved blank mills.
                        Case ErrorType.BlankMillID
                            bShowMissingMills = True
                        Case ErrorType.ValidComposite
                            ' A composite whose name, mill ID and source ID match an existing
                            ' master feed whose type is not "Composite" is logged and held back
                            ' from the queue. A match whose type is "Composite" is queued and
                            ' saved again.
                            If moWorkingMasterFeeds.IsFeedExits(moMasterComposites.CompositeName(iCompCnt).Trim(), moMasterComposites.CompositeMillID(iCompCnt).Trim(), moMasterComposites.CompositeSourceID(iCompCnt).Trim(), iFeedMasterIndex) Then
                                If iFeedMasterIndex <> -1 Then
                                    If moWorkingMasterFeeds.FeedType(iFeedMasterIndex) <> "Composite" Then
                                        sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompCnt) & " " & moMasterComposites.CompositeSourceID(iCompCnt).Trim & " " & moMasterComposites.CompositeMillID(iCompCnt).Trim
                                        sMsg += vbNewLine & vbTab & GetLangString(189) & " " & GetLangString(275)
                                        bShowMissingMills = True
                                        ' Blocks queuing below. It is cleared again before the
                                        ' next composite.
                                        bIsComponentExists = True
                                    End If
                                End If
                            End If
                            'Add the composite to Comp table and create the temp table
                            'to commit later second time execution
                            If bIsFeedExist = True And bIsComponentExists = False Then
                                ' A composite is queued only when all its feeds were found and
                                ' nothing clashes. The table is created on first use as a clone of
                                ' the composite table plus a CompIndex column. That lets saving
                                ' wait until every composite has been checked.
                                If oImportedComposite Is Nothing Then
                                    oImportedComposite = New cComposite_Master
                                    dtCompInDatabaseTable = oImportedComposite.GetCloneTableForComposite()
                                    dtCompInDatabaseTable.Columns.Add("CompIndex", Type.GetType("System.Int32"))
                                End If
                                drNewRowInCompTable = dtCompInDatabaseTable.NewRow
                                ' Hyphens become underscores in the queued name, so "A-1" is
                                ' stored as "A_1". The saving pass below reads only CompIndex from
                                ' each row.
                                drNewRowInCompTable("Name") = moMasterComposites.CompositeName(iCompCnt).Replace("-", "_")
                                drNewRowInCompTable("Mill_ID") = moMasterComposites.CompositeMillID(iCompCnt)
                                drNewRowInCompTable("SourceID") = moMasterComposites.CompositeSourceID(iCompCnt)
                                drNewRowInCompTable("CompIndex") = iCompCnt
                                dtCompInDatabaseTable.Rows.Add(drNewRowInCompTable)
                            End If

                        Case ErrorType.None


                    End Select
                End If

                ' A message is logged only when the log opened. sMsg and bIsComponentExists are
                ' then reset, so neither carries over to the next composite.
                If sMsg.Trim() <> "" Then
                    If bLogfileOpen = True Then
                        moLogDtls.WriteLineIntoLogfile(sMsg, False)
                        bIsComponentExists = False
                    End If
                End If
                sMsg = ""
                bIsComponentExists = False


            Next
            ' Second pass: queued composites are saved by index in the order they were checked.
            ' The result of SaveComposites is ignored, so one failed save does not stop the rest.
            ' Afterwards the feed details are reloaded from the master feedbank without chemical
            ' components, which refreshes moFeedDetails.
            If Not oImportedComposite Is Nothing Then
                For Each dtCompInDatabaserow As DataRow In dtCompInDatabaseTable.Rows
                    iCompCnt = moGlobalGen.CInt1("" & dtCompInDatabaserow("CompIndex"))
                    If SaveComposites(iCompCnt, False, moImportedComposites) Then
                    End If
                Next
                moMasterFeeds.IsChemicalComponentRequired = False
                moMasterFeeds.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                If moMasterFeeds.GetFeedDetails() Then
                    moFeedDetails = moMasterFeeds.FeedsDataTable
                End If
            End If

            'Close the log file
            If bLogfileOpen Then
                bLogfileOpen = False
                moLogDtls.CloseLogFile()
            End If
        Catch Ex As Exception
            ' An escaped exception returns False with a localized error text, and the log is
            ' closed if it was open.
            bRetStatus = False
            msErrorMessage = GetLangString(132)
            moException.HandleException(Ex)
            If bLogfileOpen Then
                moLogDtls.CloseLogFile()
            End If
        Finally
            ImportDataFromXML = bRetStatus
            ' Exactly one final status is raised whatever happened. The alternative text is chosen
            ' when any composite set bShowMissingMills.
            If bShowMissingMills = True Then
                RaiseEvent DisplayStatus(GetLangString(191))
            Else
                RaiseEvent DisplayStatus(GetLangString(133))
            End If
            moWorkingMasterFeeds = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Forwards a message to listeners of DisplayStatus.
    ''' </summary>
    Private Sub UpdateStatus(ByVal sMessage As String)
        RaiseEvent DisplayStatus(sMessage)
    End Sub

    ''' <summary>
    ''' Checks every feed of composite iCompIndex against moMasterFeeds and logs each missing or
    ''' unresolved feed under one header line for the composite. Returns True only when no problem
    ''' was found, and in that case marks the composite ValidComposite.
    ''' </summary>
    Private Function IsFeedExistsInFBM(ByVal iCompIndex As Integer) As Boolean
        Dim iFeedMasterIndex As Integer = 0
        Dim iFeedCnt As Integer = 0
        Dim iFeedInFBMIndex As Integer = 0
        Dim bReturn As Boolean = True
        Dim sMillID As String = ""
        Dim sFeedSourceID As String = ""
        Dim sFeedCodeInCOMP As String = ""
        Dim sMsg As String
        ' Counts the problems logged for this composite. It starts at -1 so the header (prefix
        ' plus composite name) is written only before the first one. iPrevAsteriks snapshots the
        ' count per feed to tell whether that feed has already produced a problem.
        Dim iNoOfAsteriks As Integer = -1
        Dim bIsFeedAsComposite As Boolean = False
        Dim iFeedCount As Integer
        Try
            ' Cleared on each call and set again only when a feed with a blank mill ID is met.
            mbShowMissingMills = False

            For iFeedCnt = 0 To moMasterComposites.FeedDetails(iCompIndex).NoOfFeedsInComposites - 1
                Dim iPrevAsteriks As Integer = iNoOfAsteriks
                sFeedCodeInCOMP = moMasterComposites.FeedDetails(iCompIndex).FeedName(iFeedCnt)
                sMillID = moMasterComposites.FeedDetails(iCompIndex).FeedMillID(iFeedCnt)
                sFeedSourceID = moMasterComposites.FeedDetails(iCompIndex).FeedSourceID(iFeedCnt)
                bIsFeedAsComposite = moMasterComposites.FeedDetails(iCompIndex).IsFeedAsComposite(iFeedCnt)
                If sMillID <> "" Then
                    ' First check: runs only when a mismatch list exists, and only for plain
                    ' feeds, not nested composites. A feed missing from the master feeds is logged
                    ' and counted here.
                    If Not moMisMatchFeedsInComposites Is Nothing Then
                        If moMisMatchFeedsInComposites.NoOfFeedsInMasterFeedBank >= 0 Then
                            If Not bIsFeedAsComposite Then
                                If moMasterFeeds.IsFeedExits(sFeedCodeInCOMP.Trim, sMillID.Trim, sFeedSourceID.Trim, iFeedInFBMIndex) = True Then

                                Else
                                    If iNoOfAsteriks = -1 Then
                                        sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompIndex)
                                        moLogDtls.WriteLineIntoLogfile(sMsg, False)
                                    End If
                                    sMsg = vbNewLine & vbTab & GetLangString(189) & sFeedSourceID & "/" & sFeedCodeInCOMP & "/" & sMillID & Space(1) & GetLangString(190)
                                    iNoOfAsteriks = iNoOfAsteriks + 1
                                    moLogDtls.WriteLineIntoLogfile(sMsg, False)
                                    bReturn = False

                                End If
                            End If
                        End If
                    End If
                        ' Second check, for every feed with a mill ID. It is skipped when the
                        ' first check already counted this feed or when the feed exists in the
                        ' master feeds. Otherwise a feed that is itself a composite is looked up
                        ' among the imported composites and saved. Any other outcome counts as a
                        ' problem. Example: a nested composite found at import index 3 and saved
                        ' adds nothing, while one not found raises the count and is logged.
                        If iNoOfAsteriks > iPrevAsteriks OrElse moMasterFeeds.IsFeedExits(sFeedCodeInCOMP.Trim, sMillID.Trim, sFeedSourceID.Trim, iFeedInFBMIndex) = True Then

                        Else
                            If moMasterComposites.FeedDetails(iCompIndex).IsFeedAsComposite(iFeedCnt) Then
                                If CheckCompositepresentInImportFile(sFeedCodeInCOMP, sMillID, sFeedSourceID, iFeedInFBMIndex) = True Then
                                    If iFeedInFBMIndex >= 0 Then
                                        If SaveComposites(iFeedInFBMIndex, True, Nothing) Then

                                        Else
                                            iNoOfAsteriks = iNoOfAsteriks + 1
                                        End If
                                    End If
                                Else
                                    iNoOfAsteriks = iNoOfAsteriks + 1
                                End If
                            Else
                                iNoOfAsteriks = iNoOfAsteriks + 1
                            End If
                            ' The header is written only when this is the composite's first
                            ' problem, that is, when the count has just risen from -1 to 0.
                            If iNoOfAsteriks > iPrevAsteriks Then
                                bReturn = False
                                If iNoOfAsteriks = 0 Then
                                    sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompIndex)
                                    moLogDtls.WriteLineIntoLogfile(sMsg, False)
                                End If
                                sMsg = vbNewLine & vbTab & GetLangString(189) & sFeedSourceID & "/" & sFeedCodeInCOMP & "/" & sMillID & Space(1) & GetLangString(190)
                                moLogDtls.WriteLineIntoLogfile(sMsg, False)
                            End If
                        End If
                Else
                    ' Blank mill ID: the master feeds are asked for the feed's mill by name and
                    ' source ID. When the returned count is 1, the mill is written back into the
                    ' composite's feed so later checks and saves use it. Otherwise the composite
                    ' is marked BlankMillID and the feed is logged.
                    mbShowMissingMills = True
                    mbBlnakMillPresnet = True
                    sMillID = moMasterFeeds.GetFeedMill(sFeedCodeInCOMP, sFeedSourceID, iFeedCount)
                    If iFeedCount = 1 Then
                        moMasterComposites.FeedDetails(iCompIndex).FeedMillID(iFeedCnt) = sMillID
                    Else
                        muComposites(iCompIndex) = ErrorType.BlankMillID
                        bReturn = False
                        If iNoOfAsteriks = -1 Then
                            sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompIndex)
                            moLogDtls.WriteLineIntoLogfile(sMsg, False)
                        End If
                        sMsg = vbNewLine & vbTab & GetLangString(192) & Space(1) & sFeedSourceID & "/" & sFeedCodeInCOMP & Space(1) & GetLangString(193)
                        iNoOfAsteriks = iNoOfAsteriks + 1
                        moLogDtls.WriteLineIntoLogfile(sMsg, False)
                    End If
                End If
            Next
            ' Only a clean pass upgrades the state. A failing pass leaves muComposites as it was,
            ' except where BlankMillID was set above.
            If bReturn = True Then
                muComposites(iCompIndex) = ErrorType.ValidComposite
            End If
        Catch ex As Exception
            ' On an exception the result is False and the composite state is not upgraded.
            moException.HandleException(ex)
            bReturn = False
        Finally
            IsFeedExistsInFBM = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Processes the mismatched feed list for every composite chosen for import. The argument's
    ''' value is not read; the parameter is used as the loop variable. Returns the save result when
    ''' a save happens, and otherwise False when any entry was rejected.
    ''' </summary>
    Private Function SaveMisMatchFeeds(ByVal iCompIndex As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim bIsFeedLockInFBM As Boolean = False

        Dim sMsg As String = ""

        Dim iFeedIndex As Integer
        Dim oStDetail As CompositeDetails = New CompositeDetails
        Dim iFeedCnt As Integer = 0
        Dim moWorkingMasterFeeds As cFeed_Master = New cFeed_Master
        Dim sMsgTemp As String = ""
        Dim iNoOfAsteriks As Integer
        Try
            If Not moMisMatchFeedsInComposites Is Nothing Then
                If moMisMatchFeedsInComposites.NoOfFeedsInMasterFeedBank >= 0 Then
                    ' Holds the same reference as moMisMatchFeedsInComposites, so assigning it
                    ' back after the save leaves the list pointing at the same object.
                    moWorkingMasterFeeds = moMisMatchFeedsInComposites
                    For iCompIndex = 0 To moMasterComposites.NoOfCompositesInMasterFeedbank - 1


                        ' A status message is raised for every composite, whether or not it is
                        ' being imported.
                        RaiseEvent DisplayStatus(GetLangString(211) & moMasterComposites.CompositeName(iCompIndex))
                        If mbImportComposites(iCompIndex) = True Then
                            ' The count starts at 0 here, not -1 as in IsFeedExistsInFBM, and the
                            ' header is written when it is still 0.
                            iNoOfAsteriks = 0

                            For iFeedCnt = 0 To moMisMatchFeedsInComposites.NoOfFeedsInMasterFeedBank

                                moMisMatchFeedsInComposites.IsFeedEdited(iFeedCnt) = False
                                moMisMatchFeedsInComposites.IsFeedEdited(iFeedCnt) = False
                                ' The class-level comment describes muSourceOfImportExport as
                                ' telling whether the data came from XF1 or XF2.
                                If muSourceOfImportExport = ImportExportData.XF1 Then


                                    If miMasterFeedIndex(iFeedCnt) <> -1 Then
                                        ' The settings are reloaded for each mapped entry. The
                                        ' lock flag is set opposite to the setting:
                                        ' LockedFor_Editing True gives IsFeedLockedForEditing
                                        ' False, and the reverse. Any mapped entry marks the list
                                        ' as needing a save.
                                        cFeedbankSettings.GetDefaultSettings()
                                        If cFeedbankSettings.LockedFor_Editing = True Then
                                            moMisMatchFeedsInComposites.IsFeedLockedForEditing(iFeedCnt) = False
                                        Else
                                            moMisMatchFeedsInComposites.IsFeedLockedForEditing(iFeedCnt) = True
                                        End If
                                        bIsFeedLockInFBM = True
                                    Else
                                        ' An entry with no master mapping that this composite uses
                                        ' (matched on name, mill ID and source ID) is logged as a
                                        ' problem and makes the result False.
                                        If moMasterComposites.FeedDetails(iCompIndex).IsFeedExits(moMisMatchFeedsInComposites.FeedName(iFeedCnt), moMisMatchFeedsInComposites.FeedMillID(iFeedCnt), moMisMatchFeedsInComposites.FeedSourceID(iFeedCnt), -1) Then
                                            moMisMatchFeedsInComposites.IsFeedEdited(iFeedCnt) = False
                                            If iNoOfAsteriks = 0 Then
                                                sMsg = GetLangString(147) & moMasterComposites.CompositeName(iCompIndex)
                                                moLogDtls.WriteLineIntoLogfile(sMsg, False)
                                            End If
                                            sMsg = vbNewLine & vbTab & GetLangString(189) & moMisMatchFeedsInComposites.FeedSourceID(iFeedCnt) & Space(1) & GetLangString(190)
                                            iNoOfAsteriks = iNoOfAsteriks + 1
                                            moLogDtls.WriteLineIntoLogfile(sMsg, False)
                                            bResult = False
                                        End If

                                    End If

                                Else
                                    ' For the other source, a mapped entry only marks the list for
                                    ' saving. An unmapped entry makes the result False without
                                    ' writing to the log.
                                    If miMasterFeedIndex(iFeedCnt) <> -1 Then
                                        bIsFeedLockInFBM = True
                                    Else
                                        moMisMatchFeedsInComposites.IsFeedEdited(iFeedCnt) = False
                                        moMisMatchFeedsInComposites.IsFeedEdited(iFeedCnt) = False
                                        bResult = False
                                    End If
                                End If

                            Next iFeedCnt

                        End If


                    Next
                    ' The list is saved once, after all composites. bResult is overwritten by the
                    ' save result, so an earlier False from a logged entry becomes True if the
                    ' save succeeds.
                    If bIsFeedLockInFBM Then
                        moMisMatchFeedsInComposites.SaveFeedAsComposite = False
                        bResult = moMisMatchFeedsInComposites.SaveFeedDetails()
                        moMisMatchFeedsInComposites = moWorkingMasterFeeds
                        bIsFeedLockInFBM = Not bResult
                        If bResult Then
                            ' Renaming pass for XF1: for each imported composite with feeds, each
                            ' mismatch entry's name is copied into the first composite feed with
                            ' the same source ID. An entry with source ID S and name N renames
                            ' that feed to N.
                            If muSourceOfImportExport = ImportExportData.XF1 Then
                                For iCompIndex = 0 To moMasterComposites.NoOfCompositesInMasterFeedbank - 1
                                    If mbImportComposites(iCompIndex) = True Then
                                        RaiseEvent DisplayStatus(GetLangString(212) & moMasterComposites.CompositeName(iCompIndex))
                                        If moMasterComposites.NoOfFeedsInComposites(iCompIndex) > 0 Then
                                            For iFeedCnt = 0 To moMisMatchFeedsInComposites.NoOfFeedsInMasterFeedBank


                                                For iFeedIndex = 0 To moMasterComposites.NoOfFeedsInComposites(iCompIndex) - 1
                                                    If moMasterComposites.FeedDetails(iCompIndex).FeedSourceID(iFeedIndex) = moMisMatchFeedsInComposites.FeedSourceID(iFeedCnt) Then
                                                        moMasterComposites.FeedDetails(iCompIndex).FeedName(iFeedIndex) = moMisMatchFeedsInComposites.FeedName(iFeedCnt)
                                                        Exit For
                                                    End If
                                                Next iFeedIndex

                                            Next
                                        End If
                                    End If
                                Next

                            End If

                        Else
                        End If
                    End If
                    ' The master feed details are reloaded whenever a non-empty mismatch list
                    ' exists, even without a save. moFeedDetails is refreshed without checking the
                    ' result of GetFeedDetails.
                    moMasterFeeds.IsChemicalComponentRequired = False
                    moMasterFeeds.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                    moMasterFeeds.GetFeedDetails()
                    moFeedDetails = moMasterFeeds.FeedsDataTable
                End If
            End If

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            moWorkingMasterFeeds = Nothing
            SaveMisMatchFeeds = bResult
        End Try
    End Function

    ''' <summary>
    ''' Finds a composite in moMasterComposites whose name, mill ID and source ID all match, trimmed
    ''' and compared case-insensitively. On a match iIndex is set to its position and the result is
    ''' True; otherwise iIndex is -1 and the result is False. IsFeedExistsInFBM uses it to save a
    ''' nested composite taken from the import.
    ''' </summary>
    Private Function CheckCompositepresentInImportFile(ByVal sCompName As String, ByVal sCompMillID As String, ByVal sCompSourceID As String, ByRef iIndex As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim iCompositeindex As Integer = 0
        Try
            iIndex = -1
            If moMasterComposites Is Nothing Then
            Else
                With moMasterComposites
                    For iCompositeindex = 0 To .NoOfCompositesInMasterFeedbank - 1
                        If .CompositeName(iCompositeindex).Trim().ToUpper() = sCompName.Trim().ToUpper() And .CompositeMillID(iCompositeindex).Trim().ToUpper() = sCompMillID.Trim().ToUpper() And .CompositeSourceID(iCompositeindex).Trim().ToUpper() = sCompSourceID.Trim().ToUpper() Then
                            iIndex = iCompositeindex
                            bReturn = True
                            Exit For
                        End If
                    Next
                End With
            End If

        Catch ex As Exception
            ' An exception returns True while iIndex keeps -1 or the index already found.
            ' IsFeedExistsInFBM saves only when the index is 0 or more.
            bReturn = True
            moException.HandleException(ex)
        Finally
            CheckCompositepresentInImportFile = bReturn
        End Try

    End Function

End Class
