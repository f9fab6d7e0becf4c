' Moves composites between the program and external files, in three directions: an import that
' saves validated composites, an export to an XF1 formula file, and an export to XML. The import
' reads composites already held in moMasterComposites, along with the per-composite flag
' mbImportComposites and the error code muComposites. It checks each composite against the
' existing feeds, stages the good ones in a DataTable and rebuilds them in a new cComposite_Master
' before saving. Both exports walk moMasterComposites and write to the path in
' msFileToImportExport. They turn each composite's mill ID into a mill code through moMill, which
' GetMlls loads only when needed. Every routine reports progress through the DisplayStatus event
' and puts failure text in msErrorMessage.
Imports System.Xml
Imports System.IO

Imports PriroZo
Imports ZenroMex
Imports JalnoVan

Partial Public Class cImportExportComposites

#Region " Import/Export Code "

    ''' <summary>
    ''' Imports the flagged composites in two passes and returns whether the save succeeded. The
    ''' first pass validates each composite, logs problems and stages the good ones in a DataTable.
    ''' The second pass rebuilds each staged composite in a fresh cComposite_Master: it copies the
    ''' name, IDs, price and feeds, then recalculates and saves the composites. Each composite is
    ''' logged and reset within its own loop iteration, so one bad composite does not stop the
    ''' others.
    ''' </summary>
    Private Function ImportDataFromXF1() As Boolean
        Dim bReturnValue As Boolean = True
        Dim oMasterComposites As cComposite_Master = Nothing
        Dim nComp As Integer = 0
        Dim nFeeds As Integer = 0
        Dim nFIndex As Integer = 0
        Dim bOpenLogFile As Boolean = False
        Dim sLogMessage As String = ""
        Dim bSaveMisMatchFeeds As Boolean = True
        Dim sFeedMillID, sFeedSourceID, sFeedName As String
        sFeedMillID = ""
        sFeedSourceID = ""
        sFeedName = ""
        Dim nFeedCount As Integer = 0
        Dim aRows As DataRow() = Nothing
        Dim sFeedFilter As String = ""
        Dim bErrorFound As Boolean = False
        ' Every field of a rebuilt composite is written at this index after AddComposite, so the
        ' same slot receives the name, IDs, price and feeds.
        Dim nFNAmtRow As Integer = 0
        Dim bFeedExists As Boolean = False
        Dim dt As DataTable
        Dim oCompositeRow As DataRow
        Dim sPlantCode As String = ""
        Dim sMillId As String = ""
        Dim sMillCode As String = ""
        Dim nPtRow As Integer = 0
        Dim bSetProductStatus As Boolean = False
        Dim fValue As Single = 0
        ' Starts as an empty feed master and takes moMasterFeeds when that exists. It is used only
        ' to check whether a feed with the same name, mill and source already exists.
        Dim oTempFeedMaster As New cFeed_Master
        Dim nFeedIndex As Integer
        Dim bIsComposite As Boolean = False
        Try
            ' The log is set up before the loop. bOpenLogFile records whether it opened, and most
            ' writes below are skipped when it is False.
            moLogDtls = New cLogDetails
            moLogDtls.AppendToFile = False
            moLogDtls.ImportExportFileName = msFileToImportExport
            moLogDtls.ApplicationName = "JALNENEX"
            moLogDtls.AppProcessType = cLogDetails.ProcessType.Import
            moLogDtls.LogFileName = msLogFileName
            bOpenLogFile = moLogDtls.OpenLogFile()
            If moMasterFeeds IsNot Nothing Then
                oTempFeedMaster = moMasterFeeds
            End If

            ' Called once before the loop, while nComp is still 0. Its result decides whether any
            ' valid composite is staged at all. When it returns False, only the error messages are
            ' logged and nothing is saved.
            bSaveMisMatchFeeds = SaveMisMatchFeeds(nComp)

            For nComp = 0 To moMasterComposites.NoOfCompositesInMasterFeedbank - 1
                bSetProductStatus = False
                ' Composites not flagged for import are skipped entirely, but the message reset at
                ' the bottom of the loop still runs for them.
                If mbImportComposites(nComp) = True Then
                    Select Case muComposites(nComp)
                        ' A blank code or an over-long code drops the composite silently: nothing
                        ' is logged and bErrorFound stays unchanged.
                        Case ErrorType.BlankCompCode
                        Case ErrorType.InvalidFeedMillID
                            sLogMessage = mGlobal.GetLangString(147) & moMasterComposites.CompositeName(nComp)
                            sLogMessage = sLogMessage & vbCrLf & vbTab & mGlobal.GetLangString(149) & Space(1) & mGlobal.GetLangString(194)
                            bErrorFound = True
                        Case ErrorType.InvalidMill
                            sLogMessage = mGlobal.GetLangString(147) & moMasterComposites.CompositeName(nComp)
                            sLogMessage = sLogMessage & vbCrLf & vbTab & mGlobal.GetLangString(150)
                            bErrorFound = True
                        Case ErrorType.MaxCompCodeLength
                        Case ErrorType.NoFeedsInComp
                            sLogMessage = mGlobal.GetLangString(147) & moMasterComposites.CompositeName(nComp)
                            sLogMessage = sLogMessage & vbCrLf & vbTab & mGlobal.GetLangString(151)
                            bErrorFound = True
                        Case ErrorType.ValidComposite, ErrorType.DuplicateCompCode
                            ' A feed that matches on trimmed name, mill ID and source ID blocks
                            ' the import when its FeedType is anything other than "Composite". An
                            ' existing composite with the same key is allowed, because it is
                            ' deleted and replaced later.
                            If oTempFeedMaster.IsFeedExits(moMasterComposites.CompositeName(nComp).Trim, moMasterComposites.CompositeMillID(nComp).Trim, moMasterComposites.CompositeSourceID(nComp).Trim, nFeedIndex) Then
                                If nFeedIndex <> -1 Then
                                    If oTempFeedMaster.FeedType(nFeedIndex) <> "Composite" Then
                                        sLogMessage = mGlobal.GetLangString(147) & moMasterComposites.CompositeName(nComp) & " " & moMasterComposites.CompositeSourceID(nComp) & " " & moMasterComposites.CompositeMillID(nComp)
                                        sLogMessage = sLogMessage & vbCrLf & vbTab & mGlobal.GetLangString(189) & " " & mGlobal.GetLangString(275)
                                        bErrorFound = True
                                        ' Despite its name, this flag marks the clash with a
                                        ' non-composite feed. It keeps the composite out of the
                                        ' staging table for this iteration only.
                                        bIsComposite = True
                                    End If
                                End If
                            End If

                            If bSaveMisMatchFeeds Then
                                If bIsComposite = False Then

                                    ' The master and its staging table are created only for the
                                    ' first composite that gets this far, so dt stays Nothing when
                                    ' nothing passes. The extra CompIndex column links each staged
                                    ' row back to its index in moMasterComposites.
                                    If oMasterComposites Is Nothing Then
                                        oMasterComposites = New cComposite_Master
                                        dt = oMasterComposites.GetCloneTableForComposite
                                        dt.Columns.Add("CompIndex", Type.GetType("System.Int32"))
                                    End If

                                    ' Only ValidComposite entries get a staging row. When
                                    ' IsFeedExistsInFBM fails for the composite, it is counted as
                                    ' an error instead of being staged.
                                    If IsFeedExistsInFBM(nComp) Then
                                        If muComposites(nComp) = ErrorType.ValidComposite Then
                                            oCompositeRow = dt.NewRow
                                            oCompositeRow(0) = moMasterComposites.CompositeName(nComp)
                                            oCompositeRow(1) = moMasterComposites.CompositeMillID(nComp)
                                            oCompositeRow(2) = moMasterComposites.CompositeSourceID(nComp)
                                            oCompositeRow("CompIndex") = nComp
                                            dt.Rows.Add(oCompositeRow)
                                        End If
                                    Else
                                        bErrorFound = True
                                    End If
                                End If
                            End If
                    End Select
                End If
                ' Each composite produces at most one log entry. The message is cleared afterwards
                ' so it cannot carry over to the next composite.
                If sLogMessage.Trim <> "" Then
                    If bOpenLogFile Then
                        moLogDtls.WriteLineIntoLogfile(sLogMessage, False)
                    End If
                End If
                bIsComposite = False
                sLogMessage = ""
            Next nComp

            ' Holds only if at least one composite was staged. Otherwise the rebuild and the save
            ' are both skipped and the function returns True.
            If dt IsNot Nothing Then
                With oMasterComposites
                    AddHandler oMasterComposites.ShowMessage, AddressOf UpdateStatus
                    ' The staged rows, holding name, mill ID and source ID, are passed in as the
                    ' input for GetComposites before the rebuild starts.
                    oMasterComposites.CompositeDataToGetComposites = dt
                    oMasterComposites.GetComposites(False)

                    For Each row As DataRow In dt.Rows
                        ' Turns the CompIndex stored in the row back into the composite's position
                        ' in the source master.
                        nComp = moGlobalGen.CInt1("" & row("CompIndex"))
                        ' Any composite already stored under the same name, mill and source is
                        ' deleted first, so importing overwrites it rather than creating a second
                        ' copy.
                        oMasterComposites.DeleteCompositeWhileOverwriting(moMasterComposites.CompositeName(nComp), moMasterComposites.CompositeMillID(nComp), moMasterComposites.CompositeSourceID(nComp))
                        If muComposites(nComp) <> ErrorType.DuplicateCompCode Then
                            .AddComposite(nFNAmtRow, moMasterComposites.CompositeName(nComp), moMasterComposites.CompositeMillID(nComp), moMasterComposites.CompositeSourceID(nComp))
                        End If

                        oMasterComposites(nFNAmtRow) = True
                        ' Hyphens in the source ID are replaced with underscores. For example,
                        ' "AB-12" is stored as "AB_12". The price lookup below still compares
                        ' against the original, unreplaced value.
                        .CompositeSourceID(nFNAmtRow) = moMasterComposites.CompositeSourceID(nComp).Replace("-", "_")
                        .CompositeMillID(nFNAmtRow) = moMasterComposites.CompositeMillID(nComp)
                        ' With a price list loaded, the first ingredient whose trimmed code equals
                        ' the composite's source ID supplies the current price. That price is
                        ' converted with ConvertPriceForComposite and marked as a working price.
                        ' Only the first match is used, because the loop exits on a hit.
                        If moIngPrice IsNot Nothing Then
                            bSetProductStatus = False
                            For nPtRow = 0 To moIngPrice.NoOfIngredients - 1
                                If moIngPrice.IngredientCode(nPtRow).Trim = moMasterComposites.CompositeSourceID(nComp).Trim Then
                                    moMasterComposites(nComp) = moIngPrice.IngredientCurrentPrice(nPtRow)
                                    .IsWorkingPriceSet(nFNAmtRow) = True
                                    bSetProductStatus = True
                                    .CompositePrice(nFNAmtRow) = ConvertPriceForComposite(moMasterComposites.CompositePrice(nComp))
                                    Exit For
                                End If
                            Next nPtRow
                            ' When no ingredient matches, message 200 is written with the source
                            ' ID. The composite's own price is then copied as is: it is not
                            ' converted and not marked as a working price.
                            If bSetProductStatus = False Then
                                moLogDtls.WriteLineIntoLogfile(mGlobal.GetLangString(200) & moMasterComposites.CompositeSourceID(nComp), False)
                                .CompositePrice(nFNAmtRow) = moMasterComposites.CompositePrice(nComp)
                            End If
                        Else
                            ' Without a price list, the file's price is converted and marked only
                            ' when working-price import is on. Otherwise the composite keeps no
                            ' price from the file.
                            If mbImportWorkingPrice Then
                                .CompositePrice(nFNAmtRow) = ConvertPriceForComposite(moMasterComposites.CompositePrice(nComp))
                                .IsWorkingPriceSet(nFNAmtRow) = True
                            End If

                        End If
                        .CompositeName(nFNAmtRow) = moMasterComposites.CompositeName(nComp).Replace("-", "_")
                        ' The default settings are reloaded for every composite, and each one
                        ' takes the current DisplayNutrientSpec value.
                        cFeedbankSettings.GetDefaultSettings()
                        .CompositeDisplayNutrientSpecs(nFNAmtRow) = cFeedbankSettings.DisplayNutrientSpec

                        ' The name in the source composite is only a fallback. If moFeedDetails
                        ' has a row with the same trimmed Mill_Id and SourceID, that row's Name is
                        ' used instead. For example, a feed listed as "Corn" whose IDs match a
                        ' stored row named "Maize" is added as "Maize".
                        For nFeeds = 0 To moMasterComposites.NoOfFeedsInComposites(nComp) - 1
                            sFeedName = moMasterComposites.FeedDetails(nComp)(nFeeds)
                            sFeedMillID = moMasterComposites.FeedDetails(nComp).FeedMillID(nFeeds)
                            sFeedSourceID = moMasterComposites.FeedDetails(nComp).FeedSourceID(nFeeds)
                            sFeedFilter = "Mill_Id=" & moGlobalGen.QuotedString(sFeedMillID.Trim, False) & " AND SourceID=" & moGlobalGen.QuotedString(sFeedSourceID.Trim, False)
                            aRows = moFeedDetails.Select(sFeedFilter)
                            If aRows.Length > 0 Then sFeedName = aRows(0)("Name")

                            ' AddFeedInComposite sets nFIndex, and the as-fed amount is then
                            ' copied into that slot of the new composite.
                            .AddFeedInComposite(nFNAmtRow, nFIndex, sFeedName, sFeedMillID, sFeedSourceID)
                            .FeedDetails(nFNAmtRow).FeedAmount_AsFed(nFIndex) = moMasterComposites.FeedDetails(nComp).FeedAmount_AsFed(nFeeds)
                        Next nFeeds
                    Next

                End With
            End If

            If oMasterComposites IsNot Nothing Then
                If oMasterComposites.NoOfCompositesInMasterFeedbank > 0 Then
                    ' Removing the handler before adding it again leaves exactly one subscription,
                    ' even though it was already attached when the table was loaded.
                    RemoveHandler oMasterComposites.ShowMessage, AddressOf UpdateStatus
                    AddHandler oMasterComposites.ShowMessage, AddressOf UpdateStatus
                    ' The order matters. Percentages are worked out from the as-fed amounts
                    ' against the default batch weight as the total. The as-fed conversion runs
                    ' before the dry-matter conversion, and the save comes last.
                    oMasterComposites.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
                    oMasterComposites.CalculationMode = cComposite_Master.CalculationAsPer.AsFed
                    oMasterComposites.CalculatePercentValues()
                    oMasterComposites.DoConversion(cComposite_Master.CalculationAsPer.AsFed)
                    oMasterComposites.DoConversion(cComposite_Master.CalculationAsPer.AsDM)
                    oMasterComposites.ImportWorkingPrice = mbImportWorkingPrice
                    bReturnValue = oMasterComposites.SaveComposites()

                    ' Success lines, and their matching status messages, appear only when the save
                    ' succeeded and the log file opened.
                    If bReturnValue Then
                        For nComp = 0 To oMasterComposites.NoOfCompositesInMasterFeedbank - 1
                            sLogMessage = mGlobal.GetLangString(152) & oMasterComposites.CompositeName(nComp)
                            If bOpenLogFile Then
                                moLogDtls.WriteLineIntoLogfile(sLogMessage, False)
                                RaiseEvent DisplayStatus(sLogMessage)
                            End If
                        Next nComp
                    End If
                    ' The rebuilt master is kept even when the save failed. Missing-feed matching
                    ' is updated only after a successful save.
                    moImportedComposites = oMasterComposites
                    If bReturnValue = True Then
                        UpdateMatchMissingFeeds()
                    End If
                End If
            End If
        Catch e As Exception
            ' Any exception marks the import as failed and records message 125 with the file path
            ' as the user-facing error.
            bReturnValue = False
            moException.HandleException(e)
            msErrorMessage = mGlobal.GetLangString(125) & msFileToImportExport
        Finally
            ' bErrorFound is set only by validation problems found in the loop, so the final
            ' status shows message 191 only in that case and message 133 otherwise.
            If bErrorFound Then
                RaiseEvent DisplayStatus(mGlobal.GetLangString(191))
            Else
                RaiseEvent DisplayStatus(mGlobal.GetLangString(133))
            End If
            oTempFeedMaster = Nothing
            If bOpenLogFile Then moLogDtls.CloseLogFile()

            ImportDataFromXF1 = bReturnValue
        End Try
    End Function

    '***************************************************************
    '   To export composites from the program in XF1 file
    '***************************************************************
    '
    'This Function exports the composites as formulas into a XF1 file
    'Inputs   : None 
    'Returns  : Boolean value indicating success or failure
    '****************************************************************
    Private Function ExportDataToXF1() As Boolean
        ' Starts as False, so the function returns False when there are no composites to export.
        ' Otherwise it returns whatever ExportXF1 reports.
        Dim bReturnValue As Boolean = False

        Dim nCompCount As Integer = 0
        Dim nMCount As Integer = 0
        Dim sData As System.Text.StringBuilder = Nothing
        Dim aFile As System.IO.StreamWriter = Nothing
        Dim aFileStream As System.IO.FileStream = Nothing

        Dim nRecCount As Integer = 0
        Dim nFeedCount As Integer = 0
        Dim sMillCode As String = ""

        Dim dt As DataTable = Nothing
        Dim aRows() As DataRow = Nothing
        Try

            If Not moMasterComposites Is Nothing Then
                With moMasterComposites
                    Dim oFormulaImportExport As JalnoVan.cFormulaImportExport
                    If .NoOfCompositesInMasterFeedbank > 0 Then
                        ' Mills are loaded only when moMill is still empty. Their table is used
                        ' below to turn each composite's mill ID into a plant code.
                        If moMill Is Nothing Then GetMlls()
                        dt = moMill.MillData
                        oFormulaImportExport = New JalnoVan.cFormulaImportExport
                        oFormulaImportExport.FileFormat = JalnoVan.cFormulaImportExport.FileFormatType.XF1

                        For nCompCount = 0 To .NoOfCompositesInMasterFeedbank - 1
                            sMillCode = ""
                            RaiseEvent DisplayStatus(mGlobal.GetLangString(122) & .CompositeName(nCompCount))

                            nFeedCount = 0
                            ' The ingredient index is reset before each new formula so that
                            ' ingredient slots start again at zero.
                            oFormulaImportExport.SetIngIndexToZero = 0
                            oFormulaImportExport.AddFormula()
                            ' AddFormula appends one formula, so the new formula is always the
                            ' last one, at index NoOfFormulas - 1.
                            nRecCount = oFormulaImportExport.NoOfFormulas

                            oFormulaImportExport.FormulaCode(nRecCount - 1) = .CompositeSourceID(nCompCount)
                            oFormulaImportExport.FormulaDescription(nRecCount - 1) = .CompositeName(nCompCount)
                            ' The plant code is filled only when exactly one mill row matches the
                            ' mill ID. No match, or several matches, leaves it blank.
                            aRows = dt.Select("Mill_ID=" & moGlobalGen.QuotedString(.CompositeMillID(nCompCount), False))
                            If aRows IsNot Nothing Then
                                If aRows.Length = 1 Then
                                    sMillCode = aRows(0)(msComposite_CompMillIDBM)
                                End If
                            End If
                            aRows = Nothing

                            oFormulaImportExport.PlantCode(nRecCount - 1) = sMillCode
                            ' Every formula gets the program's default batch weight as its batch
                            ' size, which matches the scaling of ingredient amounts below.
                            oFormulaImportExport.BatchSize(nRecCount - 1) = cProgramSettings.DefaultBatchWeight

                            ' The master's default indexed value is converted with CDbl and
                            ' written as the stored cost.
                            oFormulaImportExport.StoredCost(nRecCount - 1) = CDbl(moMasterComposites(nCompCount))

                            oFormulaImportExport.StoredDate(nRecCount - 1) = .CompositeStoredDate(nCompCount)
                            ' Version and species code are written as fixed values, 1 and 0, for
                            ' every formula.
                            oFormulaImportExport.Version(nRecCount - 1) = 1
                            oFormulaImportExport.SpeciesCode(nRecCount - 1) = 0

                            oFormulaImportExport.NoOfIngredients(nRecCount - 1) = .NoOfFeedsInComposites(nCompCount)
                            For nMCount = 0 To moMasterComposites.NoOfFeedsInComposites(nCompCount) - 1
                                oFormulaImportExport.AddIngredientsInFormula(nRecCount - 1)
                                oFormulaImportExport.IngredientCode(nRecCount - 1, nFeedCount) = .FeedDetails(nCompCount).FeedSourceID(nMCount)
                                ' Amounts are written either as as-fed percentages or as weights
                                ' scaled to the batch. For example, 25 percent with a default
                                ' batch weight of 2000 becomes 25 / 100 * 2000 = 500. When the
                                ' batch weight is zero or negative, the raw percentage is written
                                ' instead.
                                If mbExportIngAsPerct Then
                                    oFormulaImportExport.IngredientAmountValues(nRecCount - 1, nFeedCount) = .FeedDetails(nCompCount).FeedPercentageValue_AsFed(nMCount)
                                Else
                                    If cProgramSettings.DefaultBatchWeight > 0 Then
                                        oFormulaImportExport.IngredientAmountValues(nRecCount - 1, nFeedCount) = .FeedDetails(nCompCount).FeedPercentageValue_AsFed(nMCount) / 100 * cProgramSettings.DefaultBatchWeight
                                    Else
                                        oFormulaImportExport.IngredientAmountValues(nRecCount - 1, nFeedCount) = .FeedDetails(nCompCount).FeedPercentageValue_AsFed(nMCount)
                                    End If
                                End If
                                ' nFeedCount moves in step with nMCount and starts again at zero
                                ' for each composite, so ingredient slots line up with feed order.
                                nFeedCount += 1
                            Next nMCount
                        Next nCompCount
                        ' The file is written in one go only after every formula has been built,
                        ' so an exception part-way through leaves no file from this call.
                        bReturnValue = oFormulaImportExport.ExportXF1(msFileToImportExport)
                    End If
                End With
            End If
        Catch e As Exception
            bReturnValue = False
            moException.HandleException(e)
            msErrorMessage = mGlobal.GetLangString(123) & msFileToImportExport
        Finally
            ' The status text is cleared whether the export succeeded, failed or had nothing to
            ' do.
            RaiseEvent DisplayStatus("")
            ExportDataToXF1 = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Writes one Composite element per composite, including its feeds, under a single root
    ''' element. The result starts as True and stays True when there is nothing to export. When the
    ''' master is missing, message 121 is set but the function still returns True. Only an exception
    ''' produces False.
    ''' </summary>
    Private Function ExportDataToXML() As Boolean
        Dim bReturnValue As Boolean = True
        Dim nCompCount As Integer = 0
        Dim nMCount As Integer = 0
        Dim aFile As XmlWriter = Nothing
        Dim sMillCode As String = ""
        Dim dt As DataTable = Nothing
        Dim aRows() As DataRow = Nothing
        Try

            If Not moMasterComposites Is Nothing Then
                With moMasterComposites
                    If .NoOfCompositesInMasterFeedbank > 0 Then
                        ' The writer is created only when there is at least one composite, so an
                        ' empty master writes no file at all.
                        aFile = XmlWriter.Create(msFileToImportExport)
                        aFile.WriteStartDocument()
                        aFile.WriteStartElement(msComposite_List)
                        If moMill Is Nothing Then GetMlls()
                        dt = moMill.MillData

                        For nCompCount = 0 To .NoOfCompositesInMasterFeedbank - 1
                            sMillCode = ""
                            RaiseEvent DisplayStatus(mGlobal.GetLangString(122) & .CompositeName(nCompCount))
                            aFile.WriteStartElement("Composite")

                            aFile.WriteStartElement("Name")
                            aFile.WriteValue(.CompositeName(nCompCount))
                            aFile.WriteEndElement()

                            aFile.WriteStartElement("Source")
                            ' Source is set to the current company ID for every composite and
                            ' every feed, not to any value stored on the composite.
                            aFile.WriteValue(cCompany.CompanyId)
                            aFile.WriteEndElement()

                            aFile.WriteStartElement("Source_ID")
                            aFile.WriteValue(.CompositeSourceID(nCompCount))
                            aFile.WriteEndElement()

                            aFile.WriteStartElement("Mill_ID")
                            ' As in the XF1 export, the mill code is written only when exactly one
                            ' mill row matches the mill ID. Otherwise the element is left empty.
                            aRows = dt.Select("Mill_ID=" & moGlobalGen.QuotedString(.CompositeMillID(nCompCount), False))
                            If aRows IsNot Nothing Then
                                If aRows.Length = 1 Then
                                    sMillCode = aRows(0)(msComposite_CompMillIDBM)
                                End If
                            End If
                            aRows = Nothing
                            aFile.WriteValue(sMillCode)
                            aFile.WriteEndElement()

                            aFile.WriteStartElement("Independent_Working_Price")
                            ' The boolean is written as its string form, so the element contains
                            ' "True" or "False".
                            aFile.WriteValue(.IsWorkingPriceSet(nCompCount).ToString)
                            aFile.WriteEndElement()

                            aFile.WriteStartElement("Working_Price")
                            ' Working_Price holds the master's default indexed value for this
                            ' composite.
                            aFile.WriteValue(moMasterComposites(nCompCount))
                            aFile.WriteEndElement()

                            aFile.WriteStartElement("Feeds")
                            For nMCount = 0 To moMasterComposites.NoOfFeedsInComposites(nCompCount) - 1
                                aFile.WriteStartElement("Feed")

                                aFile.WriteStartElement("Name")
                                aFile.WriteValue(.FeedDetails(nCompCount)(nMCount))
                                aFile.WriteEndElement()

                                aFile.WriteStartElement("Source")
                                aFile.WriteValue(cCompany.CompanyId)
                                aFile.WriteEndElement()

                                aFile.WriteStartElement("Source_ID")
                                aFile.WriteValue(.FeedDetails(nCompCount).FeedSourceID(nMCount))
                                aFile.WriteEndElement()

                                aFile.WriteStartElement("Mill_ID")
                                ' A feed's Mill_ID is its raw mill ID. Unlike the composite's
                                ' Mill_ID, it is not converted to a mill code.
                                aFile.WriteValue(.FeedDetails(nCompCount).FeedMillID(nMCount))
                                aFile.WriteEndElement()

                                aFile.WriteStartElement("DM_Per")
                                ' Feed shares are written as dry-matter percentages here, whereas
                                ' the XF1 export uses as-fed values.
                                aFile.WriteValue(.FeedDetails(nCompCount).FeedPercentageValue_DM(nMCount))
                                aFile.WriteEndElement()

                                aFile.WriteStartElement("IsComposite")
                                ' The IsFeedAsComposite flag is written as "Y" for true and "N"
                                ' for false.
                                If .FeedDetails(nCompCount).IsFeedAsComposite(nMCount) = False Then
                                    aFile.WriteValue("N")
                                Else
                                    aFile.WriteValue("Y")
                                End If
                                aFile.WriteEndElement()

                                ' The closing tags run from the inside out: this one closes Feed,
                                ' and after the loop the next two close Feeds and then Composite.
                                aFile.WriteEndElement()
                            Next nMCount
                            aFile.WriteEndElement()
                            aFile.WriteEndElement()
                        Next nCompCount
                        ' Closes the root element. The buffered output is then flushed and the
                        ' writer closed on the normal path.
                        aFile.WriteEndElement()
                        aFile.Flush()
                        aFile.Close()
                    End If
                    RaiseEvent DisplayStatus("")
                End With
            Else
                msErrorMessage = mGlobal.GetLangString(121)
            End If
        Catch e As Exception
            bReturnValue = False
            moException.HandleException(e)
            msErrorMessage = mGlobal.GetLangString(120) & msFileToImportExport
        Finally
            RaiseEvent DisplayStatus("")
            ' The writer is closed again here so that the file is released even if an exception
            ' occurred part-way through writing.
            If Not aFile Is Nothing Then
                aFile.Close()
                aFile = Nothing
            End If
            ExportDataToXML = bReturnValue
        End Try
    End Function

    '****************************************************
    'To get default product Type
    'Input   :   None 
    'Returns :   Default product Name
    '****************************************************
    Private Function GetDefaultProductType() As String
        ' Loads the product types and returns the first one marked as the default. It returns an
        ' empty string when loading fails, when no type is marked, or when an exception is thrown.
        Dim oProductTypes As cProductTypes
        Dim nCount As Integer
        Dim sValueToReturn As String = ""
        Try
            oProductTypes = New cProductTypes
            ' The list is scanned only if GetProductTypes(True) succeeds. The loop exits at the
            ' first default, so any later type marked as default is ignored.
            If oProductTypes.GetProductTypes(True) Then
                For nCount = 0 To oProductTypes.NoOfProductTypes - 1
                    If oProductTypes.IsProductTypeSetAsDefault(nCount) Then
                        sValueToReturn = oProductTypes(nCount)
                        Exit For
                    End If
                Next nCount
            End If
        Catch ex As Exception
            ' Any exception is absorbed here, so callers get an empty string instead of an error.
            sValueToReturn = ""
        Finally
            GetDefaultProductType = sValueToReturn
        End Try
    End Function

#End Region

End Class
