' Reads composite feed definitions from one or more user feedbank databases into class-level
' DataTables, converts composite rows into the in-memory composite collection, flattens that
' collection back into a table, and saves each composite as a feed. GetCompositesFromUserFeedbank
' resolves feedbanks with GetUserFeedbankPath, merges their tables through
' GetCompositesWithCriteria, then calls AssignDataToStructure. State is shared through fields:
' moCompositeData and mColUserFeedbankComposites carry composite data between methods, and
' msErrorMessage holds the last error text. InitializeCommonObject must run before the other
' methods, because their Catch blocks call moException and several of them build filters with
' moGlobalGen.
Imports System.Data.OleDb
Imports PriroZo
Imports ZenroMex


Partial Public Class cComposite_UserFeedbank
	Inherits cComposite
	'' For User Feedbank



	Private Function SaveCompositeAsFeed() As Boolean
		Dim blnAddFeedDetail As Boolean = False

		Dim oFeed As cFeed_UserFeedBank = Nothing
		Dim rsFeedData As DataTable = Nothing
		Dim intIdx As Integer = 0
		Dim dtCompositeData As DataTable = Nothing
		Dim drCompositeRow As DataRow = Nothing
		Dim strCriteria As String = ""
		Dim drCompositeDataRows() As DataRow = Nothing
		Dim strFilterCriteria As String = ""
		Dim blnIsAddRequired As Boolean = False
		Dim blnAddDetails As Boolean = False
		Dim blnOKToAdd As Boolean = False
		Dim sFeedName As String = ""
		Dim sNote As String = ""
		Dim sOperator As String = ""
		Try

			For iIndex As Integer = 0 To mColUserFeedbankComposites.Count - 1
                ' A new feed object is created for each composite, so intIdx stays 0 and every
                ' composite is written at slot 0 of its own object. For example, with three
                ' composites where only the second save fails, the result runs True, then False,
                ' then False.
                oFeed = New cFeed_UserFeedBank
                ' The feed inherits the same feedbank list that was used to read the composites,
                ' and SaveFeedAsComposite marks it for composite handling.
                oFeed.FeedbanksToGetFeeds = moFeedBanksToGetComposites
                oFeed.SaveFeedAsComposite = True
				rsFeedData = New System.Data.DataTable
				strCriteria = CompositeSourceID(iIndex)


				blnOKToAdd = True

				' The source ID is passed trimmed to AddFeed, but it is stored untrimmed in
				' FeedSourceID a few lines below.
				oFeed.AddFeed(intIdx, CompositeName(iIndex), strCriteria.Trim, CompositeMillID(iIndex).Trim, cCompany.CompanyId)

				If blnOKToAdd Then
					'set data values 
					oFeed.FeedName(intIdx) = CompositeName(iIndex)
					oFeed.FeedSourceID(intIdx) = strCriteria
					oFeed.FeedMillID(intIdx) = CompositeMillID(iIndex)
                    oFeed.FeedPrice(intIdx) = Me.CompositePrice(iIndex)
                    oFeed.FeedPassword(intIdx) = CompositePasswordLable(iIndex)
                    oFeed.FeedType(intIdx) = "Composite"
                    ' The editor is always the current logged-in user, while the edit dates are
                    ' copied from the composite.
                    oFeed.LastEditedBy(intIdx) = cInit.CurrentLoggedInUser
                    oFeed.LastEditedOn(intIdx) = CompositeLastEditedOn(iIndex)
                    oFeed.PriceLastEditedOn(intIdx) = CompositePriceLastEditedOn(iIndex)
                    oFeed.IsFeedEdited(intIdx) = True
                    oFeed.FeedNote(intIdx) = CompositeNotes(iIndex)
                    oFeed.FeedChemicalComponent(intIdx) = mColUserFeedbankComposites(iIndex).oFeedChemicalComp
                    ' A composite with its own working price set becomes a feed flagged as having
                    ' an independent working price.
                    If IsWorkingPriceSet(iIndex) Then
                        oFeed.IsFeedHasIndependentWkgPrice(intIdx) = True
                    Else
                        oFeed.IsFeedHasIndependentWkgPrice(intIdx) = False
                    End If

                    ' IsFeedLockedForEditing follows IsCompositeLocked.
                    If IsCompositeLocked(iIndex) Then
                        oFeed.IsFeedLockedForEditing(intIdx) = True
                    Else
                        oFeed.IsFeedLockedForEditing(intIdx) = False
                    End If
                    oFeed.FeedLab(intIdx) = CompositeLab(iIndex)
                    oFeed.FeedLabSampleID(intIdx) = CompositeLabSampleID(iIndex)
                    oFeed.SampleSubmissionDate(intIdx) = CompositeSubmissionDate(iIndex)
                    oFeed.TAG_ID(intIdx) = CompositeTAG_ID(iIndex)
                    oFeed.ALT_ID_1(intIdx) = CompositeALT_ID_1(iIndex)
                    oFeed.ALT_ID_2(intIdx) = CompositeALT_ID_2(iIndex)
                    oFeed.ALT_ID_3(intIdx) = CompositeALT_ID_3(iIndex)
                    oFeed.ALT_ID_4(intIdx) = CompositeALT_ID_4(iIndex)
                    oFeed.ProductType(intIdx) = CompositeProductType(iIndex)
                    oFeed.DisplayNutrientsSpecs(intIdx) = CompositeDisplayNutrientSpecs(iIndex)
                    oFeed.AMTSID(intIdx) = CompositeJALNENEXSourceID(iIndex)
                    oFeed.JALNENEX_Name(intIdx) = CompositeJALNENEXName(iIndex)
                    oFeed.JALNENEX_CreateDate(intIdx) = CompositeJALNENEXCreatedDate(iIndex)

					' Every composite is saved, and the result is False if any save fails.
					' With no composites it returns False.
					blnAddFeedDetail = oFeed.SaveFeedDetails() AndAlso (iIndex = 0 OrElse blnAddFeedDetail)

				Else
					blnAddFeedDetail = True
				End If

			Next

		Catch ex As Exception
			' An exception stops the loop at the current composite, sets the generic error text
			' and returns False.
			blnAddFeedDetail = False
			msErrorMessage = GetLangString(66)
			moException.HandleException(ex)

		Finally
			oFeed = Nothing
			rsFeedData = Nothing
			' The return value is assigned in Finally, so it is set on both the normal and the
			' exception path.
			SaveCompositeAsFeed = blnAddFeedDetail
		End Try

	End Function

	''' <summary>
	''' Reads composites from each feedbank listed in moFeedBanksToGetComposites, or from the
	''' default lookup when the list is empty, then builds the composite structure from the loaded
	''' data.
	''' </summary>
	Private Function GetCompositesFromUserFeedbank() As Boolean
		Dim bReturnVal As Boolean = False
        Dim strCriteria As String = ""
		Dim inNoOfFB As Integer = 0
		Dim strFBName As String = ""

		Dim oFBPath As cFeedbank = Nothing
        Try

            strCriteria = " WHERE 1=1 "
			If moFeedBanksToGetComposites.Rows.Count > 0 Then
				For inNoOfFB = 0 To moFeedBanksToGetComposites.Rows.Count - 1
					' Each row's "Feedbank" value is resolved to a cFeedbank. A Nothing result
					' sets error text 171 and leaves that feedbank unread.
					oFBPath = GetUserFeedbankPath(moFeedBanksToGetComposites.Rows(inNoOfFB)("Feedbank"))

					If oFBPath IsNot Nothing Then
						' bReturnVal is reassigned on every pass, so the outcome of the last
						' feedbank in the list decides whether AssignDataToStructure runs.
						bReturnVal = GetCompositesWithCriteria(oFBPath)
					Else
						bReturnVal = False
						msErrorMessage = GetLangString(171)
					End If
				Next
			Else
				' An empty list makes GetUserFeedbankPath run with the checked flag set to True.
				oFBPath = GetUserFeedbankPath("")
				bReturnVal = GetCompositesWithCriteria(oFBPath)
			End If

			'Assign the user feedbank data to the structure
            If bReturnVal Then
                bReturnVal = AssignDataToStructure()
            End If

		Catch ex As Exception
			bReturnVal = False
			moException.HandleException(ex)

		Finally
			GetCompositesFromUserFeedbank = bReturnVal

		End Try

	End Function
	''' <summary>
	''' Opens every connection held by oFeedbank and reads four composite tables from each one,
	''' accumulating their rows in the class-level tables.
	''' </summary>
	Private Function GetCompositesWithCriteria(ByVal oFeedbank As cFeedbank) As Boolean
		Dim bReturnVal As Boolean = False
		Dim oCompositeFeedTable As DataTable = Nothing
		Dim oCompChemicalTable As DataTable = Nothing
        Dim oCompChemicalTable_II As DataTable = Nothing
        Dim oCompDefAmtTable As DataTable = Nothing
		Dim strCriteria As String = ""
		Dim strFields As String = ""
		Dim strFields_Chemical As String = ""
        Dim strFields_Chemical_II As String = ""
        Dim strFields_DefAmtTable As String = ""
		Dim iIndex As Integer = 0
		' strFilterCriteria is never assigned, so each query reads its whole table.
		Dim strFilterCriteria As String = ""
		Dim objDb As cDatabase = Nothing
		Dim bDbOpened As Boolean = False
		Try
			If oFeedbank IsNot Nothing Then
				' A Nothing feedbank, or one with zero connections, skips the loop and still
				' returns True.
				For iIndex = 0 To oFeedbank.NoOfFeedbanks - 1
					objDb = oFeedbank.UserFeedbankConnectionObject(iIndex)
					With objDb
						' A connection that fails to open ends the method, which then returns
						' False.
						If .OpenConnection() Then
							bDbOpened = True
							strFields = " SELECT * FROM CompositeFeeds"
							strFields_Chemical = " SELECT * FROM CompositeFeeds_Chemical"
                            strFields_Chemical_II = "SELECT * FROM CompositeFeeds_Chemical_II"
                            strFields_DefAmtTable = " SELECT * FROM CompositeFeeds_DefaultJalnenex"
							'Composite data
							strCriteria = strFields & strFilterCriteria
							oCompositeFeedTable = .GetDataTableUsingDataReader(strCriteria, msTable_Composite)

							'Composite chemical data
							strCriteria = strFields_Chemical & strFilterCriteria
							oCompChemicalTable = .GetDataTableUsingDataReader(strCriteria, msTable_Composite_Chemical)

                            'Composite chemical data II
                            strCriteria = strFields_Chemical_II & strFilterCriteria
                            oCompChemicalTable_II = .GetDataTableUsingDataReader(strCriteria, msTable_Composite_Chemical_II)

                            'Composite default amt table
                            strCriteria = strFields_DefAmtTable & strFilterCriteria
							oCompDefAmtTable = .GetDataTableUsingDataReader(strCriteria, msTable_Composite_DefAmounts)

							' On the first read only, Clone copies the schema without rows, giving
							' an empty target for the merges that follow.
							If moComposite_Header Is Nothing Then
								moComposite_Header = oCompositeFeedTable.Clone
							End If
							If moComposite_ChemicalComponents Is Nothing Then
								moComposite_ChemicalComponents = oCompChemicalTable.Clone()
							End If
							If moComposite_DefaultJalnenex Is Nothing Then
								moComposite_DefaultJalnenex = oCompDefAmtTable.Clone
                            End If
                            If moComposite_ChemicalComponents_II Is Nothing Then
                                moComposite_ChemicalComponents_II = oCompChemicalTable_II.Clone
                            End If
							' Merge adds the rows from each feedbank into the shared tables. Where
							' a table has a primary key, rows with the same key are combined
							' instead of duplicated.
							moComposite_Header.Merge(oCompositeFeedTable)
							moComposite_ChemicalComponents.Merge(oCompChemicalTable)
							moComposite_DefaultJalnenex.Merge(oCompDefAmtTable)
                            moComposite_ChemicalComponents_II.Merge(oCompChemicalTable_II)
							' The flag is cleared before closing so that Finally does not close
							' the connection a second time. If a read throws, the flag stays True
							' and Finally closes the connection.
							bDbOpened = False
							.CloseConnection()
						Else
							' Rows already merged from earlier feedbanks stay in the class-level
							' tables after this early exit.
							Exit Try
						End If
					End With
				Next
			End If

			bReturnVal = True
		Catch ex As Exception
			bReturnVal = False
			moException.HandleException(ex)
		Finally
			If bDbOpened Then
				objDb.CloseConnection()
			End If
			objDb = Nothing
			GetCompositesWithCriteria = bReturnVal
		End Try
	End Function


	''' <summary>
	''' Builds a cFeedbank for the given name and loads its details. An empty or whitespace name
	''' calls GetFeedBanksDetails with True; any other name calls it with False.
	''' </summary>
	Private Function GetUserFeedbankPath(ByVal sFeedbankName As String) As cFeedbank
		Dim ofeedbanks As cFeedbank = Nothing
		Dim bchecked As Boolean = False

		Try
			ofeedbanks = New cFeedbank
			With ofeedbanks
				If sFeedbankName.Trim <> "" Then
					bchecked = False
				Else
					bchecked = True
				End If

				.FeedbankNamtToGet = sFeedbankName
				If .GetFeedBanksDetails(bchecked) Then
					GetUserFeedbankPath = ofeedbanks
				Else
					msErrorMessage = .ErrorMessage
					ofeedbanks = Nothing
				End If
			End With
		Catch ex As Exception
			' The error text names the feedbank that failed by appending its name after a space.
			msErrorMessage = GetLangString(172) & Space(1) & sFeedbankName
			ofeedbanks = Nothing
			moException.HandleException(ex)
		Finally
			' Finally always returns ofeedbanks. A False from GetFeedBanksDetails or an exception
			' hands back Nothing, with msErrorMessage set.
			GetUserFeedbankPath = ofeedbanks
		End Try
	End Function

	'Function to assign data read from the feedbanks to a data table
	Private Function AssignDataToDataTable() As Boolean
		' Flattens mColUserFeedbankComposites into moCompositeData as one row per composite feed.
		' Existing rows are updated in place and missing rows are added.
		Dim bReturnVal As Boolean = False

		Dim inAddedToCompSum As Integer = 0
		Dim iIndex As Integer = 0
		Dim dr As DataRow = Nothing
		Dim filterRows() As DataRow = Nothing
		Dim sFilterCriteria As String = ""
		Dim bAddNewRow As Boolean
		Dim inAdded As Integer

		Try
			' The blank table is created only once, so later calls update the rows already
			' present.
			If moCompositeData Is Nothing Then
				moCompositeData = cInit.GetBlankDataTable(msTable_Composite, cInit.Database, "")
			End If
			'Add to composite feeds
			For iCompositeIdx As Integer = 0 To mColUserFeedbankComposites.Count - 1
				'Add to Composite 
				sFilterCriteria = "CompositeName = " & moGlobalGen.QuotedString(Me.CompositeName(iCompositeIdx), False) & " AND Mill_ID = " & _
								 moGlobalGen.QuotedString(Me.CompositeMillID(iCompositeIdx), False) & " AND SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompositeIdx), False)
				' A composite is matched by name, mill ID and source ID together. The first
				' matching row is reused.
				filterRows = moCompositeData.Select(sFilterCriteria)

				If filterRows.Length > 0 Then
					dr = filterRows(0)
					bAddNewRow = False
				Else
					dr = moCompositeData.NewRow()
					bAddNewRow = True
				End If

				'write the values
				dr("CompositeName") = Me.CompositeName(iCompositeIdx)
				dr("SourceID") = Me.CompositeSourceID(iCompositeIdx)
				dr("Mill_ID") = Me.CompositeMillID(iCompositeIdx)
				'The first feed of the composites
				'write the values
				dr(msField_FeedName) = Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds.FeedName(0)
				dr(msField_FeedSourceID) = Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds.FeedSourceID(0)
				dr(msField_FeedMillID) = Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds.FeedMillID(0)
				dr(msField_DMPercentage) = Me.mColUserFeedbankComposites(iCompositeIdx).daFeedPercentageValue(0)

				' When the row is new, it already holds feed 0, so inAdded is 1 and the feed loop
				' starts at index 1. For a new composite with 3 feeds, this row plus feeds 1 and 2
				' give 3 rows. For an existing composite, the loop starts at 0 and matches each
				' feed by the full key.
				If bAddNewRow = True Then
					moCompositeData.Rows.Add(dr)
					inAdded = 1
				Else
					inAdded = 0
				End If

				'Add all the Feeds of the composite
				For iFeedIdx As Integer = inAdded To Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds.NoOfFeedsInComposites - 1
					With Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds
						sFilterCriteria = "CompositeName = " & moGlobalGen.QuotedString(Me.CompositeName(iCompositeIdx), False) & " AND Mill_ID = " & _
						moGlobalGen.QuotedString(Me.CompositeMillID(iCompositeIdx), False) & " AND SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompositeIdx), False) & _
						" AND FeedName = " & moGlobalGen.QuotedString(.FeedName(iFeedIdx), False) & " And FeedMill_ID = " & moGlobalGen.QuotedString(.FeedMillID(iFeedIdx), False) & _
						" AND FeedSourceID = " & moGlobalGen.QuotedString(.FeedSourceID(iFeedIdx), False)
						' A feed row is matched by all six key columns, so the same feed under a
						' different composite gets its own row.
						filterRows = moCompositeData.Select(sFilterCriteria)

						If filterRows.Length > 0 Then
							dr = filterRows(0)
							bAddNewRow = False
						Else
							dr = moCompositeData.NewRow()
							bAddNewRow = True
						End If

					End With

					'write the values
					dr("CompositeName") = Me.CompositeName(iCompositeIdx)
					dr("SourceID") = Me.CompositeSourceID(iCompositeIdx)
					dr("Mill_ID") = Me.CompositeMillID(iCompositeIdx)
					'write the values
					dr(msField_FeedName) = Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds.FeedName(iFeedIdx)
					dr(msField_FeedSourceID) = Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds.FeedSourceID(iFeedIdx)
					dr(msField_FeedMillID) = Me.mColUserFeedbankComposites(iCompositeIdx).oFeeds.FeedMillID(iFeedIdx)
					dr(msField_DMPercentage) = Me.mColUserFeedbankComposites(iCompositeIdx).daFeedPercentageValue(iFeedIdx)
					' The feed position is stored only on rows written in this loop, so a newly
					' added composite row for feed 0 does not get msField_FdIndex here.
					dr(msField_FdIndex) = iFeedIdx
					If bAddNewRow = True Then
						moCompositeData.Rows.Add(dr)
					End If

				Next
			Next

			bReturnVal = True
		Catch ex As Exception
			' The Catch sets no error text. The method returns False because bReturnVal was not
			' yet set.
			moException.HandleException(ex)
		Finally
			AssignDataToDataTable = bReturnVal
		End Try
	End Function

	''' <summary>
	''' Rebuilds mColUserFeedbankComposites from moCompositeData in two passes. The first pass adds
	''' composites, and the second attaches each composite's feeds and percentages.
	''' </summary>
	Private Function AssignDataToStructure() As Boolean
		Dim bReturnVal As Boolean = False
		Dim iCompIdx = 0
		Dim iCmpstIdx As Integer = 0

		Dim strCompName As String = ""
		Dim strCompMillId As String = ""
		Dim strSourceId As String = ""
		Dim strCompSource As String = ""
		Dim strCompNameOld As String = ""
		Dim strCompMillId_old As String = ""
		Dim strSourceId_old As String = ""
		Dim strCompSource_old As String = ""

		Dim dtComposites As DataTable = Nothing
		Dim ColCompUsbFBnk As New UserFeedbankComposites
		Dim lstDataRows() As DataRow = Nothing
		Dim strFilterCriteria As String = ""
		Dim iFeedIdx As Integer = 0
		Try
			'Assign the data to the structure
			'Select the Composites from the table
			'For each Composite select the Feeds of the entire table. 
			' Assign the Feed Index to each feed
			'Find the percentage corres to the feed and write.
			If Me.moCompositeData IsNot Nothing Then
				' A missing or empty table skips both passes, and the method returns True.
				If (Me.moCompositeData.Rows.Count > 0) Then

					For Each drCompFeedRow As DataRow In Me.moCompositeData.Rows
						strCompName = "" & drCompFeedRow("CompositeName")
						strCompMillId = "" & drCompFeedRow(msField_MillID)
						strSourceId = "" & drCompFeedRow("SourceID")
                        strCompSource = "" & drCompFeedRow("Source")

                        ' Grouping compares each row only with the previous one, using trimmed,
                        ' case-insensitive name, mill, source ID and Source. Rows ordered A, A, B,
                        ' A therefore call AddComposite for A, B and A again. A first row whose
                        ' four values are all blank matches the empty starting values and takes
                        ' the Else branch with iCompIdx 0.
                        If strCompNameOld.Trim.ToUpper <> strCompName.Trim.ToUpper Or _
                            strCompMillId_old.Trim.ToUpper <> strCompMillId.Trim.ToUpper Or _
                            strSourceId_old.Trim.ToUpper <> strSourceId.Trim.ToUpper Or _
                            strCompSource_old.Trim.ToUpper <> strCompSource.Trim.ToUpper Then
                            iFeedIdx = 0
                            If AddComposite(iCompIdx, strCompName, strSourceId, strCompMillId, strCompSource) Then
                                Me.CompositeName(iCompIdx) = "" & drCompFeedRow("CompositeName")
                                Me.CompositeSourceID(iCompIdx) = "" & drCompFeedRow("SourceID")
                                Me.CompositeMillID(iCompIdx) = "" & drCompFeedRow(msField_MillID)
                                ColCompUsbFBnk = Me.mColUserFeedbankComposites.Item(iCompIdx)
                                ' The composite index advances only when AddComposite succeeds, so
                                ' a rejected composite leaves no gap.
                                iCompIdx = iCompIdx + 1
                            End If
                        Else
                            ColCompUsbFBnk = Me.mColUserFeedbankComposites.Item(iCompIdx - 1)
                        End If

                        strCompNameOld = strCompName
                        strCompMillId_old = strCompMillId
                        strSourceId_old = strSourceId
                        strCompSource_old = strCompSource
                    Next

                    ' This pass covers every composite now in the collection, including any that
                    ' were already present before this call.
                    For iCompIdx = 0 To Me.mColUserFeedbankComposites.Count - 1
                        RaiseEvent ShowMessage(GetLangString(67) & Me.CompositeName(iCompIdx))
                        ColCompUsbFBnk = Me.mColUserFeedbankComposites.Item(iCompIdx)
                        iFeedIdx = 0
                        ' Feed rows are selected by name, mill ID and source ID only. The Source
                        ' column is not part of this filter, unlike the grouping above.
                        strFilterCriteria = "CompositeName=" & moGlobalGen.QuotedString(Me.CompositeName(iCompIdx), False) _
                                           & " AND Mill_ID=" & moGlobalGen.QuotedString(Me.CompositeMillID(iCompIdx), False) _
                                           & " AND SourceID=" & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIdx), False)

                        lstDataRows = moCompositeData.Select(strFilterCriteria)

                        If lstDataRows IsNot Nothing Then
                            If lstDataRows.Length > 0 Then
                                For Each dr As DataRow In lstDataRows
                                    If Me.AddFeedInComposite(ColCompUsbFBnk, "" & dr(msField_FeedName), _
                                    "" & dr(msField_FeedMillID), "" & dr(msField_FeedSourceID)) Then

                                        With ColCompUsbFBnk
                                            ' iFeedIdx advances only when AddFeedInComposite
                                            ' accepts a feed, so the percentage array holds one
                                            ' entry per accepted feed. For example, if 3 rows are
                                            ' found and 1 is rejected, the array ends with indexes
                                            ' 0 and 1.
                                            ReDim Preserve .daFeedPercentageValue(iFeedIdx)
                                            .daFeedPercentageValue(iFeedIdx) = moGlobalGen.CSng1("" & dr(msField_DMPercentage))
                                            If moGlobalGen.cBool1("" & dr(msIsComposite)) Then
                                                .oFeeds.IsFeedAsComposite(iFeedIdx) = True
                                            Else
                                                .oFeeds.IsFeedAsComposite(iFeedIdx) = False
                                            End If
                                            iFeedIdx = iFeedIdx + 1
                                        End With

                                    End If
                                Next
                            End If
                        End If
                        ' The working copy is written back into the collection, which keeps the
                        ' changes if the item type is a value type.
                        Me.mColUserFeedbankComposites.Item(iCompIdx) = ColCompUsbFBnk
                    Next

                End If
            End If

			' An empty message clears the progress text that ShowMessage displayed for each
			' composite.
			RaiseEvent ShowMessage("")
			bReturnVal = True
		Catch ex As Exception
			msErrorMessage = GetLangString(173)
			bReturnVal = False
			moException.HandleException(ex)
		Finally
			ColCompUsbFBnk = Nothing
			AssignDataToStructure = bReturnVal
		End Try
	End Function
	''' <summary>
	''' Accepts composite indexes from 0 through Count inclusive. With Count 3, indexes 0 to 3 pass
	''' and 4 fails.
	''' </summary>
	Private Function ValidateCompositeIndex(ByVal iCompIndex As Integer) As Boolean
		Dim bIsValid As Boolean = False

		Try
			bIsValid = True
			If iCompIndex < 0 Or iCompIndex > mColUserFeedbankComposites.Count Then
				bIsValid = False
			End If

		Catch ex As Exception
			bIsValid = False
			msErrorMessage = GetLangString(69)
			moException.HandleException(ex)

		Finally
			ValidateCompositeIndex = bIsValid
		End Try

	End Function

	''' <summary>
	''' The composite index is checked first. The feed index must then lie from 0 to
	''' NoOfFeedsInComposites minus 1, so a composite with 2 feeds accepts only 0 and 1.
	''' </summary>
	Private Function ValidateCompFeedIndex(ByVal iCompIdx As Integer, ByVal iFeedIdx As Integer) As Boolean
		Dim bReturnVal As Boolean = False

		Try
			bReturnVal = True
			If ValidateCompositeIndex(iCompIdx) Then
				If iFeedIdx < 0 Or iFeedIdx >= mColUserFeedbankComposites.Item(iCompIdx).oFeeds.NoOfFeedsInComposites Then
					bReturnVal = False
				End If
			Else
				bReturnVal = False
			End If

		Catch ex As Exception
			bReturnVal = False
			msErrorMessage = GetLangString(70)
			moException.HandleException(ex)

		Finally
			ValidateCompFeedIndex = bReturnVal
		End Try
	End Function

	''' <summary>
	''' Creates the helper objects that the other methods depend on, and prepares a clone table from
	''' cFeed_Master for deleted feeds.
	''' </summary>
	Private Sub InitializeCommonObject()
		Dim oFeeds As New cFeed_Master
		moFeedTable = oFeeds.GetCloneTableForFeedsDeleted()
		moGlobalGen = New cGlobalGen
		moException = New cException
	End Sub

	''' <summary>
	''' Releases the helper objects and the working data. moComposite_Header and the other merged
	''' composite tables are not cleared here, so they keep their rows.
	''' </summary>
	Private Sub DestroyCommonObject()
		moFeedTable = Nothing
		moGlobalGen = Nothing
		moException = Nothing
		moMillIdsToGetComposites = Nothing
		moCompositeData = Nothing
		moCompositeDataToGet = Nothing
		moDummyDataTable = Nothing
		mColUserFeedbankComposites = Nothing
		moFeedTable = Nothing
	End Sub

End Class
