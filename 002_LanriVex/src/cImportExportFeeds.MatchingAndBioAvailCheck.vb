' Builds the shared helpers for feed import and export, loads the master feed list once and caches
' it, finds the default mill, evaluates component formulas, records each imported ingredient as a
' matching or mismatching feed, and checks bio-available component values against their limits.
' The Catch blocks report errors through moException, which InitializeCommonObject creates, so
' that method is expected to run before the others. AddMatchingFeed and AddMatchingFeedForPrices
' read moMasterFeeds by index, so GetMasterFeeds has to have loaded it first. Results go into the
' shared collections mColMatchingFeed and mColMisMatchFeeds and the message fields
' msComponentLogMessage and msLogErrorMessage.
Option Explicit On

Imports System.Collections.ObjectModel

Partial Public Class cImportExportFeeds
	Inherits cFeed

	'************************************************************************************************************************
	'*****Common Objects that are used by all the Functions are declared here 
	'************************************************************************************************************************

	'*********for the speed improvement program*********
	'******************speed improvement variable***********
	'*************************************************************************************************
	'Procedure : InitializeCommonObject
	'Purpose   : Method is called to create the object
	'Inputs    : None
	'Outputs   : None
	'Modification history:
	'   Date        Reason
	'	22-Nov-05	Added error handling to ImportFeed
	'************************************************************************************************************************
	Private Sub InitializeCommonObject()
		Try
			' The three helpers are created in this order, and moException already exists when
			' moImportFeed is constructed, so a failure in that last constructor can still be
			' reported by the Catch below.
			moGlobalGen = New PriroZo.cGlobalGen
			moException = New PriroZo.cException
			' moImportFeed is the ingredient source that AddMatchingFeed reads names, codes and
			' plant codes from, by ingredient index.
			moImportFeed = New JalnoVan.cIngredientImportExport()
		Catch oExp As Exception
			moException.HandleException(oExp)
		Finally
		End Try
	End Sub
	'*************************************************************************************************
	'Procedure : DestroyCommonObjects
	'Purpose   : This method is called to destroy the object
	'Inputs    : None
	'Outputs   : None
	'************************************************************************************************************************
	Private Sub DestroyCommonObject()
		Try
			' Only the references are cleared here. Any later call that reaches a Catch block
			' needs InitializeCommonObject to run again first, because moException is set to
			' Nothing.
			moException = Nothing
			moGlobalGen = Nothing
			moImportFeed = Nothing
			' Clearing moMasterFeeds makes the next GetMasterFeeds construct a new cFeed_Master.
			' Whether it then fetches again depends on mbAlreadyFetched and mbFetchMasterAlways,
			' which this method leaves as they are.
			moMasterFeeds = Nothing
		Catch oExp As Exception
		Finally
		End Try
	End Sub

	'*************************************************************************************************
	'Procedure : mGetMasterFeed
	'Purpose   : This method is called to get master feeds
	'Inputs    : None
	'Outputs   : returns success or failure
	'************************************************************************************************************************
	Private Function GetMasterFeeds() As Boolean
		' The result stays False unless a cached or fresh fetch succeeds. It is also False when an
		' exception is caught, because the Finally block returns whatever bRetValue holds at that
		' point.
		Dim bRetValue As Boolean = False
		Dim oDataTable As DataTable = Nothing
		Dim oRow As DataRow = Nothing
		Try
			If moMasterFeeds Is Nothing Then
				' The master feed object is created lazily, on the first call or after
				' DestroyCommonObject, and then reused by later calls.
				moMasterFeeds = New cFeed_Master(True)
			End If
			If moMasterFeeds IsNot Nothing Then
				'********** code change for speed improvement 
				If mbAlreadyFetched And Not mbFetchMasterAlways Then
					' Cached path: the master feeds loaded earlier are reused as they are, and
					' nothing is read from the master feed bank.
					bRetValue = True
				Else
					'*******************returns datatable 
					If mbSkipUnitConversion Then moMasterFeeds.SkipUnitConversion = True
					' The source is set again before every fetch, so each fetch reads from the
					' master feed bank whatever source was set on the object before.
					moMasterFeeds.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
					bRetValue = moMasterFeeds.GetFeedDetails()
					' This flag is set only when GetFeedDetails succeeded, so later calls
					' return True without fetching again unless mbFetchMasterAlways is set.
					mbAlreadyFetched = bRetValue
				End If
			End If
		Catch oExp As Exception
			bRetValue = False
			moException.HandleException(oExp)
		Finally
			' The return value is assigned in Finally, so the caller gets the same Boolean on
			' success, on failure and after a caught exception.
			GetMasterFeeds = bRetValue
		End Try
	End Function
	'*************************************************************************************************
	'Procedure : GetDefaultMill
	'Purpose   : This method is called to get default mill
	'Inputs    : None
	'Outputs   : returns success or failure
	'Modification history:
	'   Date        Reason
	'	22-Nov-05	Created to get rid of overloaded call to mGetDefaultMill
	'							in GetMills
	'************************************************************************************************************************
	Private Function GetDefaultMill() As String
		' An empty string is returned when the mills cannot be loaded, when no mill is marked as
		' default, or when an exception is caught.
		Dim sMill As String = ""
		Dim oCMill As cMill
		Dim iLoop As Integer

		Try
			oCMill = New cMill()
			' The mill list is loaded into a new cMill each time, so nothing is cached between
			' calls.
			If oCMill.GetMills(True) Then
				' The loop stops at the first mill flagged as default. For example, if mills 1 and
				' 2 are both flagged, the value from index 1 is returned. When NoOfMills is 0 the
				' loop body never runs and the result stays empty.
				For iLoop = 0 To oCMill.NoOfMills - 1
					If oCMill.IsMillSetAsDefault(iLoop) Then
						sMill = oCMill(iLoop)
						Exit For
					End If
				Next
			End If
		Catch oExp As Exception
			sMill = ""
			moException.HandleException(oExp)
		Finally
			GetDefaultMill = sMill
		End Try
	End Function
	'*************************************************************************************************
	'Procedure : SolveEquation
	'Purpose   : This method solves Equation like Mg-(0.006*HOC)
	'Inputs    : None
	'Outputs   : returns expression
	'************************************************************************************************************************

	Private Function SolveEquation(ByVal sExpression As String) As String

		' The result is an empty string when the expression fails validation, when solving fails
		' or when an exception is caught, so callers cannot tell these cases apart from the return
		' value alone.
		Dim sValue As String = ""
		Dim arrVariables() As String
		Try
			' The expression is validated before it is assigned to the solver's Expression
			' property. An invalid expression is never solved and leaves msLogErrorMessage
			' unchanged.
			If moExpressionSolver.IsValidExpression(sExpression) Then
				arrVariables = moExpressionSolver.GetArrayOfVariables()
				moExpressionSolver.Expression = sExpression
				' The result comes back as the solver's string value and is not converted to a
				' number here.
				If moExpressionSolver.SolveExpression Then
					sValue = moExpressionSolver.ExpressionResultValue
				Else
					' When solving fails, the solver's message is kept in msLogErrorMessage for
					' the caller, and the method still returns an empty string.
					msLogErrorMessage = moExpressionSolver.ExpressionErrorMessage
				End If
			End If
		Catch oExp As Exception
			moException.HandleException(oExp)
		Finally
			SolveEquation = sValue
		End Try
	End Function
	'*************************************************************************************************
	'Procedure : AddMisMatchingFeed
	'Purpose   : This method keeps track of Mismatching feed
	'Inputs    : Feed Name,Feed ID,fedd index, import feed index
	'Outputs   : returns true or false
	'Modification history:
	'   Date        Reason
	'	04-Jan-06	Added Bio-Availables to import/export
	'	27-Nov-06	FEED_MOISTURE UNITS ON FEED SCREEN - undo changes
	'************************************************************************************************************************
	Private Function AddMisMatchingFeed(ByRef iFeedIndex As Integer, ByVal sFeedName As String, ByVal sSourceID As String, ByVal sMillID As String, ByVal iImpIndex As Integer) As Boolean
		' The method returns True only when AddFeed succeeds. In that case one entry is appended
		' to mColMisMatchFeeds; otherwise nothing is recorded.
		Dim bRetValue As Boolean
		Dim oMismatchFeedDetails As ImportedFeedsDetails
		bRetValue = False
		Try
			' iFeedIndex is passed through ByRef, so AddFeed receives the caller's variable
			' itself.
			If AddFeed(iFeedIndex, sFeedName, sSourceID, sMillID) = True Then
				bRetValue = True
				oMismatchFeedDetails = New ImportedFeedsDetails
				' Name, source ID and mill ID are stored trimmed, but AddFeed above receives them
				' untrimmed.
				oMismatchFeedDetails.oFeedDetails.sFeedName = sFeedName.Trim
				oMismatchFeedDetails.oFeedDetails.sFeedSourceID = sSourceID.Trim
				oMismatchFeedDetails.oFeedDetails.sFeedMillID = sMillID.Trim
				' Mismatching feeds are always recorded as purchased.
				oMismatchFeedDetails.oFeedDetails.bIsFeedPurchased = True
				oMismatchFeedDetails.bIsMatchingFeed = False
				' -1 marks that no master feed is assigned to this entry, unlike matching entries,
				' which hold a master index.
				oMismatchFeedDetails.iMaterFeedIndexAssigned = -1
				oMismatchFeedDetails.sMillToImport = ""
				oMismatchFeedDetails.iImportedIngIndex = iImpIndex
				' The entry's own index is the collection count before the Add, which is its
				' zero-based position afterwards. For example, with two entries already present
				' the new one gets 2.
				oMismatchFeedDetails.iFeedIndex = mColMisMatchFeeds.Count
				' Each entry gets its own new chemical component object and mill collection, so no
				' two entries share them.
				oMismatchFeedDetails.oFeedDetails.oChemicalComponents = New cFeedChemicalComponent()
				oMismatchFeedDetails.oColMillToTransfer = New Collection(Of String)
				mColMisMatchFeeds.Add(oMismatchFeedDetails)

			Else

			End If
		Catch oExp As Exception
			moException.HandleException(oExp)
		Finally
			AddMisMatchingFeed = bRetValue
		End Try
	End Function

	'************************************************************************************************
	'Procedure : AddMatchingFeed
	'Purpose   : This function keeps track of Matching feed
	'Inputs    : feed index, and import index of feed
	'Outputs   : return success or fail
	Private Function AddMatchingFeed(ByRef iFeedIndex As Integer, ByVal iIngIndex As Integer) As Boolean
		Dim bRetValue As Boolean
		Dim oImportedFeedsDetails As ImportedFeedsDetails
		bRetValue = False
		Try
			' The result is set to True before the entry is built. The entry is appended to
			' mColMatchingFeed as the last step.
			bRetValue = True
			oImportedFeedsDetails = New ImportedFeedsDetails
			' Name, source code and mill ID come from import ingredient iIngIndex, while the feed
			' type comes from master feed iFeedIndex. Both indices must be valid in their own
			' lists.
			oImportedFeedsDetails.oFeedDetails.sFeedName = moImportFeed.IngredientName(iIngIndex)
			oImportedFeedsDetails.oFeedDetails.sFeedSourceID = moImportFeed.IngredientCode(iIngIndex)
			oImportedFeedsDetails.oFeedDetails.sFeedMillID = moImportFeed.PlantCode(iIngIndex)
			oImportedFeedsDetails.oFeedDetails.sFeedType = moMasterFeeds.FeedType(iFeedIndex)
			oImportedFeedsDetails.oFeedDetails.oChemicalComponents = New cFeedChemicalComponent()
			oImportedFeedsDetails.bIsMatchingFeed = True
			' The master feed index is stored so that this entry points back to the master feed it
			' matched.
			oImportedFeedsDetails.iMaterFeedIndexAssigned = iFeedIndex
			oImportedFeedsDetails.sMillToImport = ""
			oImportedFeedsDetails.iImportedIngIndex = iIngIndex
			' As for mismatching feeds, the index is the position this entry takes in
			' mColMatchingFeed, starting at 0.
			oImportedFeedsDetails.iFeedIndex = mColMatchingFeed.Count
			oImportedFeedsDetails.oColMillToTransfer = New Collection(Of String)
			mColMatchingFeed.Add(oImportedFeedsDetails)
		Catch oExp As Exception
			moException.HandleException(oExp)
		Finally
			AddMatchingFeed = bRetValue
		End Try
	End Function

	''' <summary>
	''' Records a matching feed for a price import. Unlike AddMatchingFeed, the name, mill ID and
	''' chemical components come from master feed iFeedIndex, and only the source code and current
	''' price come from moImportFeedPrices. The entry goes into the same mColMatchingFeed
	''' collection.
	''' </summary>
	Private Function AddMatchingFeedForPrices(ByRef iFeedIndex As Integer, ByVal iIngIndex As Integer) As Boolean
		Dim bRetValue As Boolean
		Dim oImportedFeedsDetails As ImportedFeedsDetails
		Dim nPrice As Single = 0.0
		bRetValue = False
		Try
			bRetValue = True
			oImportedFeedsDetails = New ImportedFeedsDetails
			oImportedFeedsDetails.oFeedDetails.sFeedName = moMasterFeeds(iFeedIndex)
			oImportedFeedsDetails.oFeedDetails.sFeedSourceID = moImportFeedPrices.IngredientCode(iIngIndex)
			oImportedFeedsDetails.oFeedDetails.sFeedMillID = moMasterFeeds.FeedMillID(iFeedIndex)
			oImportedFeedsDetails.oFeedDetails.sFeedType = moMasterFeeds.FeedType(iFeedIndex)
			' The current price of the price-import ingredient is read as a Single and stored as
			' the feed price.
			nPrice = moImportFeedPrices.IngredientCurrentPrice(iIngIndex)
			oImportedFeedsDetails.oFeedDetails.nFeedPrice = nPrice
			' The chemical components are taken from the master feed rather than created empty, as
			' they are in AddMatchingFeed.
			oImportedFeedsDetails.oFeedDetails.oChemicalComponents = moMasterFeeds.FeedChemicalComponent(iFeedIndex)
			oImportedFeedsDetails.bIsMatchingFeed = True
			oImportedFeedsDetails.iMaterFeedIndexAssigned = iFeedIndex
			oImportedFeedsDetails.sMillToImport = ""
			oImportedFeedsDetails.iImportedIngIndex = iIngIndex
			' The index is the count before the Add, which is shared with entries added by
			' AddMatchingFeed. For example, after three matches from either method, the next entry
			' gets 3.
			oImportedFeedsDetails.iFeedIndex = mColMatchingFeed.Count
			oImportedFeedsDetails.oColMillToTransfer = New Collection(Of String)
			mColMatchingFeed.Add(oImportedFeedsDetails)
		Catch oExp As Exception
			moException.HandleException(oExp)
		Finally
			AddMatchingFeedForPrices = bRetValue
		End Try
	End Function
	'*************************************************************************************************
	'Procedure : CheckBioAvailComponentValue
	'Purpose   : This function checks values of BioAvails Components
	'Inputs    : component Name and its input value
	'Outputs   : returns true or false
	'************************************************************************************************************************
	Private Function CheckBioAvailComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean
		' Components are checked in a fixed order: Ca, CL, CO, CU, FE, I, DCAD1, DCAD2, K, Mg, Na,
		' P, S, SE, VIT_A, VIT_D, VIT_E, ZN. Each check runs only while every earlier one has
		' passed, so the result is False at the first value above its MaxLimit. The object passed
		' in is only read here.
		Dim bRetValue As Boolean = True
		Try

			' A value equal to the limit passes. For example, with a limit of 100, a value of 100
			' passes and 100.5 fails. msComponentLogMessage is cleared only on this first check,
			' so after the call it holds either an empty string or the message for the first
			' failing component.
			If (oFeedChemicalComponent.BioAvails_Ca) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Ca).MaxLimit Then
				bRetValue = True
				msComponentLogMessage = ""
			Else
				' The message is built from the component name, language strings 254 and 268, the
				' value, language string 269 and the limit. The same pattern is repeated for every
				' component below.
				msComponentLogMessage = "BioAvails_Ca " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_Ca) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Ca).MaxLimit
				bRetValue = False
			End If
			' This gate skips every later check once a component has failed, so only one failure
			' is ever reported per call.
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_CL) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CL).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_CL " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_CL) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CL).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_CO) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CO).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_CO " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_CO) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CO).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_CU) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CU).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_CU " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_CU) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CU).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_FE) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_FE).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_FE " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_FE) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_FE).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_I) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_I).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_I " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_I) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_I).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				' The two DCAD entries are checked separately, each against its own limit in
				' BioAvails_ChemicalComponents.
				If (oFeedChemicalComponent.BioAvails_INOUTTED_DCAD1) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD1).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_INOUTTED_DCAD1 " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_INOUTTED_DCAD1) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD1).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_INOUTTED_DCAD2) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD2).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_INOUTTED_DCAD2 " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_INOUTTED_DCAD2) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD2).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_K) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_K).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_K " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_K) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_K).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_Mg) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Mg).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_Mg " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_Mg) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Mg).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_Na) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Na).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_Na " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_Na) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Na).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_P) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_P).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_P " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_P) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_P).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_S) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_S).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_S " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_S) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_S).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_SE) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_SE).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_SE " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_SE) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_SE).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_VIT_A) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_A).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_VIT_A " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_VIT_A) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_A).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_VIT_D) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_D).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_VIT_D " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_VIT_D) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_D).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				If (oFeedChemicalComponent.BioAvails_VIT_E) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_E).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_VIT_E " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_VIT_E) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_E).MaxLimit
					bRetValue = False
				End If
			End If
			If bRetValue Then
				' ZN is the last check, so a False result means exactly one component exceeded its
				' limit, and msComponentLogMessage names that component.
				If (oFeedChemicalComponent.BioAvails_ZN) <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_ZN).MaxLimit Then
					bRetValue = True
				Else
					msComponentLogMessage = "BioAvails_ZN " & mGlobal.GetLangString(254) & " " & mGlobal.GetLangString(268) & CStr(oFeedChemicalComponent.BioAvails_ZN) & " " & mGlobal.GetLangString(269) & cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_ZN).MaxLimit
					bRetValue = False
				End If
			End If
		Catch oExp As Exception
			' After an exception the method returns whatever bRetValue held when the exception was
			' raised, which can still be True.
			moException.HandleException(oExp)
		Finally
			CheckBioAvailComponentValue = bRetValue
		End Try
	End Function


End Class
