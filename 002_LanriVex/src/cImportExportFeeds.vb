' Imports feed records from an import source and sorts each one into a matching or a mismatching
' collection against the master feed bank, then saves them. ImportFeeds must run first. It loads
' the import through ImportData and the master feeds through GetMasterFeeds, then builds the
' per-master-feed match flags, the mismatch DataTable and the moFeedsForAssignigMisMatchData feed
' list, and fills mColMatchingFeed and mColMisMatchFeeds. The indexed properties read and edit
' entries of those two collections, with a bMatching flag choosing which one, and
' AddMillToTransferFeed attaches mill IDs to entries while reusing the same state. Saving goes
' through SaveImportedFeedPricesOnly or MapBrillComponentsToJALNENEXAndImport, which report their
' results through the ImportFeedData event.
Imports System.IO
Imports System.Collections.ObjectModel
Imports PriroZo.COM_Interfaces.cCom_Utils
Imports PriroZo
Imports JalnoVan
Imports TORTANO

Partial Public Class cImportExportFeeds
    Inherits cFeed

    Private miNoOfMatchingFeeds As Integer
    ''' <summary>
    ''' Quotes values for the DataTable.Select filter strings and turns FeedIndex cells into
    ''' integers through CInt1.
    ''' </summary>
    Private moGlobalGen As cGlobalGen
    ''' <summary>
    ''' Each public method in this class passes caught exceptions here instead of rethrowing them,
    ''' so the Boolean methods report failure only by returning False.
    ''' </summary>
    Private moException As cException

    Private muImportDataFrom As ImportExportData

    Private WithEvents moMasterFeeds As cFeed_Master
    ''' <summary>
    ''' Source of the imported ingredients; ImportFeeds reads their code, name and plant code by
    ''' index for the master feed lookup.
    ''' </summary>
    Private WithEvents moImportFeed As cIngredientImportExport
    Private WithEvents moImportFeedPrices As cIngPrice
    ''' <summary>
    ''' Rebuilt by ImportFeeds as a new cFeed_Master that holds the unmatched, non-composite master
    ''' feeds a mismatched import can be assigned to; it stays Nothing until ImportFeeds gets that
    ''' far.
    ''' </summary>
    Private moFeedsForAssignigMisMatchData As cFeed_Master

    ''' <summary>
    ''' Takes the layout of the master feed table and receives the Name, SourceID and Mill_ID of
    ''' unmatched non-composite master feeds in columns 0, 1 and 2, with one row per distinct
    ''' triple.
    ''' </summary>
    Private moMisMatchFeeds As DataTable
    Private moNutrients As DataTable

    ''' <summary>
    ''' Holds one flag per master feed index, set when an imported ingredient matched that master
    ''' feed; ReDim uses NoOfFeedsInMasterFeedBank as the upper bound, which gives that count plus
    ''' one elements and fits the inclusive loops over 0 To NoOfFeedsInMasterFeedBank.
    ''' </summary>
    Private mbIsMathFound() As Boolean

    ''' <summary>
    ''' Shared, so turning the log on for one instance changes the messages and return values of
    ''' every instance; MapBrillComponentsToJALNENEXAndImport returns False whenever this flag is
    ''' set.
    ''' </summary>
    Private Shared mbShowLogFile As Boolean = False

    ''' <summary>
    ''' Set to Nothing in the Finally block of MapBrillComponentsToJALNENEXAndImport, so each
    ''' mapping run starts without a table left from the run before.
    ''' </summary>
    Private moMappingComponents As DataTable

    Private WithEvents moExpressionSolver As C_ExpressionSolving

    ''' <summary>
    ''' These option choices are Shared, so they carry over across instances and import runs until
    ''' they are set again.
    ''' </summary>
    Private Shared miOptionSelected As Integer = 0
    Private Shared miOptionSelectedForNutrientMaxValueMsg As Integer = 0
    Private moLogDtls As cLogDetails

    Private muImportedFeedDetails As ImportedFeedsDetails
    Private muPricingUnit As mGlobal.PricingUnit


    Public WriteOnly Property PriceFileToRead() As String
        Set(ByVal Value As String)
            msPriceFileToRead = Value
        End Set
    End Property

    Public WriteOnly Property PricingUnit() As mGlobal.PricingUnit
        Set(ByVal Value As mGlobal.PricingUnit)
            muPricingUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until ImportFeeds creates it; AddMillToTransferFeed can add more feeds to it when a
    ''' composite feed is missing for a mill.
    ''' </summary>
    Public ReadOnly Property MasterFeedsForAssigningMisMatch() As cFeed_Master
        Get
            Return moFeedsForAssignigMisMatchData
        End Get
    End Property

    ''' <summary>
    ''' Table of unmatched master feeds built by ImportFeeds and extended by AddMillToTransferFeed;
    ''' it is Nothing until GetMasterFeeds has succeeded inside ImportFeeds.
    ''' </summary>
    Public ReadOnly Property GetMisMatchFeeds() As DataTable
        Get
            Return moMisMatchFeeds
        End Get
    End Property

    Public ReadOnly Property GetNutrientList() As DataTable
        Get
            Return moNutrients
        End Get
    End Property

    ''' <summary>
    ''' Default property. bMatching chooses mColMatchingFeed when True and mColMisMatchFeeds when
    ''' False, and the chosen entry's iFeedIndex is returned; the indexed properties below use the
    ''' same selector.
    ''' </summary>
    Default Public Property FeedIndex(ByVal iFeedIndex As Integer, ByVal bMatching As Boolean) As Integer
        Get
            If bMatching Then
                Return mColMatchingFeed(iFeedIndex).iFeedIndex
            Else
                Return mColMisMatchFeeds(iFeedIndex).iFeedIndex
            End If
        End Get
        Set(ByVal iValue As Integer)
        End Set
    End Property

    Public Shadows Property FeedName(ByVal iFeedIndex As Integer, ByVal bMatching As Boolean) As String
        Get
            If bMatching Then
                Return mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedName
            Else
                Return mColMisMatchFeeds(iFeedIndex).oFeedDetails.sFeedName
            End If
        End Get
        Set(ByVal Value As String)
            ' The entry is read into a local, changed and stored back, so the edit reaches the
            ' collection even when ImportedFeedsDetails is held by value; every setter below
            ' follows this pattern.
            Dim uFeedDetails As ImportedFeedsDetails
            If bMatching Then
                uFeedDetails = mColMatchingFeed(iFeedIndex)
                uFeedDetails.oFeedDetails.sFeedName = Value
                mColMatchingFeed(iFeedIndex) = uFeedDetails
            Else
                uFeedDetails = mColMisMatchFeeds(iFeedIndex)
                uFeedDetails.oFeedDetails.sFeedName = Value
                mColMisMatchFeeds(iFeedIndex) = uFeedDetails
            End If
        End Set
    End Property

    Public Shadows Property FeedSourceID(ByVal iFeedIndex As Integer, ByVal bMatching As Boolean) As String
        Get
            If bMatching Then
                Return mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedSourceID
            Else
                Return mColMisMatchFeeds(iFeedIndex).oFeedDetails.sFeedSourceID
            End If
        End Get
        Set(ByVal Value As String)
            Dim uFeedDetails As ImportedFeedsDetails
            If bMatching Then
                uFeedDetails = mColMatchingFeed(iFeedIndex)
                uFeedDetails.oFeedDetails.sFeedSourceID = Value
                mColMatchingFeed(iFeedIndex) = uFeedDetails
            Else
                uFeedDetails = mColMisMatchFeeds(iFeedIndex)
                uFeedDetails.oFeedDetails.sFeedSourceID = Value
                mColMisMatchFeeds(iFeedIndex) = uFeedDetails
            End If
        End Set
    End Property

    Public ReadOnly Property ChemicalComponent(ByVal iFeedIndex As Integer, ByVal bMatching As Boolean) As cFeedChemicalComponent

        Get
            If bMatching Then
                Return mColMatchingFeed(iFeedIndex).oFeedDetails.oChemicalComponents
            Else
                Return mColMisMatchFeeds(iFeedIndex).oFeedDetails.oChemicalComponents
            End If
        End Get

    End Property


    ''' <summary>
    ''' Stores the plant code in sFeedMillID of the selected entry, using the same read, change and
    ''' store-back steps as FeedName.
    ''' </summary>
    Public Property PlantCode(ByVal iFeedIndex As Integer, ByVal bMatching As Boolean) As String
        Get
            If bMatching Then
                Return mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedMillID
            Else
                Return mColMisMatchFeeds(iFeedIndex).oFeedDetails.sFeedMillID
            End If
        End Get
        Set(ByVal Value As String)
            Dim uFeedDetails As ImportedFeedsDetails
            If bMatching Then
                uFeedDetails = mColMatchingFeed(iFeedIndex)
                uFeedDetails.oFeedDetails.sFeedMillID = Value
                mColMatchingFeed(iFeedIndex) = uFeedDetails
            Else
                uFeedDetails = mColMisMatchFeeds(iFeedIndex)
                uFeedDetails.oFeedDetails.sFeedMillID = Value
                mColMisMatchFeeds(iFeedIndex) = uFeedDetails
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only mismatch entries carry this flag. With bMatching True the getter reaches no Return and
    ''' yields False, the Boolean default, and the setter changes nothing. ImportFeeds and
    ''' AddMillToTransferFeed clear the flag on each new mismatch entry.
    ''' </summary>
    Public Property IsFeedNameAssignedToMisMatchCol(ByVal iFeedIndex As Integer, ByVal bMatching As Boolean) As Boolean
        Get
            If Not bMatching Then
                Return mColMisMatchFeeds(iFeedIndex).bIsFeedNameAssignedToMisMatchCol
            Else
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not bMatching Then
                Dim uFeedDetails As ImportedFeedsDetails = mColMisMatchFeeds(iFeedIndex)
                uFeedDetails.bIsFeedNameAssignedToMisMatchCol = Value
                mColMisMatchFeeds(iFeedIndex) = uFeedDetails
            End If
        End Set

    End Property

    ''' <summary>
    ''' Always works on mColMisMatchFeeds, reading or writing iMaterFeedIndexAssigned, the master
    ''' feed index that a mismatched entry has been assigned to.
    ''' </summary>
    Public Property FeedIndexAssignedToMisMatchCol(ByVal iFeedIndex As Integer) As Integer
        Get
            Return mColMisMatchFeeds(iFeedIndex).iMaterFeedIndexAssigned
        End Get
        Set(ByVal Value As Integer)
            Dim uFeedDetails As ImportedFeedsDetails = mColMisMatchFeeds(iFeedIndex)
            uFeedDetails.iMaterFeedIndexAssigned = Value
            mColMisMatchFeeds(iFeedIndex) = uFeedDetails
        End Set
    End Property

    Public Shared Property OptionSelected() As Integer
        Get
            Return miOptionSelected
        End Get
        Set(ByVal Value As Integer)
            miOptionSelected = Value
        End Set
    End Property

    Public Shared Property OptionSelectedForNutrientMaxValueMsg() As Integer
        Get
            Return miOptionSelectedForNutrientMaxValueMsg
        End Get
        Set(ByVal Value As Integer)
            miOptionSelectedForNutrientMaxValueMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Raised with localized text from GetLangString for progress and result messages, for example
    ''' a composite feed missing for a mill or a completed save.
    ''' </summary>
    Public Event ImportFeedData As ImportFeedDataEventHandler

    ''' <summary>
    ''' Set by ImportFeeds when several master feeds share an ingredient's SourceID and neither the
    ''' plant code nor the name narrows them to one.
    ''' </summary>
    Public ReadOnly Property DuplicateMisMatchFound() As Boolean
        Get
            Return mbDuplicateMisMathcfound
        End Get
    End Property

    ''' <summary>
    ''' Holds one line per such ingredient, joined with vbCrLf; it is reset to empty at the start of
    ''' each ImportFeeds run.
    ''' </summary>
    Public ReadOnly Property DuplicateMisMatchFeedMessage() As String
        Get
            Return msDuplicateFeedsErrorMessage
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' AddMillToTransferFeed reads this value: a non-empty file name enables the extra matching
    ''' entry and the handling of a missing composite.
    ''' </summary>
    Public WriteOnly Property FileNameToImport() As String
        Set(ByVal Value As String)
            msFileNameToImport = Value
        End Set
    End Property

    Public WriteOnly Property FilePathToImport() As String
        Set(ByVal Value As String)
            msFilePathToImport = Value
        End Set
    End Property

    Public WriteOnly Property MappingFileName() As String
        Set(ByVal Value As String)
            msMappingFileName = Value
        End Set
    End Property

    Public WriteOnly Property ImportDataSource() As ImportExportData
        Set(ByVal Value As ImportExportData)
            muImportDataFrom = Value
        End Set
    End Property

    Public ReadOnly Property NoOfMatchingFeeds() As Integer
        Get
            Return mColMatchingFeed.Count
        End Get
    End Property

    Public ReadOnly Property NoOfMisMatchingFeeds() As Integer
        Get
            Return mColMisMatchFeeds.Count
        End Get
    End Property

    Public ReadOnly Property MasterFeeds() As cFeed_Master
        Get
            Return moMasterFeeds
        End Get
    End Property

    Public WriteOnly Property ImportPriceFromXMLFile() As Boolean
        Set(ByVal Value As Boolean)
            mbImportPriceFromXML = Value
        End Set
    End Property

    Public WriteOnly Property ChangeIngNameWithImportFile() As Boolean
        Set(ByVal Value As Boolean)
            mbChangeIngNameWithImportFile = Value
        End Set
    End Property

    Public Shared Property ShowLog() As Boolean
        Get
            Return mbShowLogFile
        End Get
        Set(ByVal Value As Boolean)
            mbShowLogFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to moLogDtls and passes any failure to moException instead of throwing it.
    ''' </summary>
    Public Sub ShowLogFile()
        Try
            moLogDtls.ShowLogFile()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Adds sMillID to the mill list of one matching entry (bMisMatch False) or one mismatching
    ''' entry, and returns True when the mill was added. The missing-composite branch uses
    ''' mbIsMathFound, moMisMatchFeeds and moFeedsForAssignigMisMatchData, so ImportFeeds must have
    ''' run first.
    ''' </summary>
    Public Function AddMillToTransferFeed(ByVal iFeedIndex As Integer, ByVal sMillID As String, ByVal bMisMatch As Boolean) As Boolean

        AddMillToTransferFeed = False
        Dim iMisMatchFeedIndex As Integer = 0
        Dim iFeedIndexForFBMFeeds, iDr, iMasterFeedIndex As Integer
        Dim oComp As New cComposite_Master
        Dim oDr As DataRow = Nothing
        Dim oDRColl() As DataRow
        Dim sSelect As String = ""
        Dim iRet As Integer = 0

        Try
            If Not bMisMatch Then           'For Matching feeds

                If Not mColMatchingFeed Is Nothing Then

                    ' The mill count is checked before the new mill is added, so the entry's first
                    ' mill leaves the collections alone. From the second mill on, AddMatchingFeed
                    ' creates another matching entry for the same imported ingredient, but only
                    ' when an import file name is set and the feed is not composite.
                    If mColMatchingFeed.Item(iFeedIndex).oColMillToTransfer.Count = 0 Then
                    Else
                        If msFileNameToImport <> "" Then
                            If mColMatchingFeed.Item(iFeedIndex).oFeedDetails.sFeedType <> "Composite" Then
                                'For Not adding same composite feed in MisMatchFeed collection
                                'Composite feed will be added only in MatchingCollection .
                                'No ned to add into mis match collection once composite is added into matching colelction as we are checking only IsCompositeExits.
                                Me.AddMatchingFeed(iFeedIndexForFBMFeeds, mColMatchingFeed.Item(iFeedIndex).iImportedIngIndex)
                            End If

                        End If

                    End If

                    ' A composite feed gets the mill only if IsCompositeExits finds the composite
                    ' by trimmed name and source ID under that mill; otherwise the mill is not
                    ' added and the result stays False.
                    If mColMatchingFeed.Item(iFeedIndex).oFeedDetails.sFeedType = "Composite" Then
                        If oComp.IsCompositeExits(mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedName.Trim(), sMillID, mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedSourceID.Trim()) Then
                            mColMatchingFeed(iFeedIndex).oColMillToTransfer.Add(sMillID)
                            AddMillToTransferFeed = True
                        Else
                            ' When an import file is set, the missing composite is reported
                            ' through ImportFeedData and copied into the mismatch collection with
                            ' its assigned flag cleared. The candidate list of unmatched master
                            ' feeds is then refreshed in the same way ImportFeeds builds it.
                            If msFileNameToImport <> "" Then
                                Dim uImportedFeedDetails As ImportedFeedsDetails
                                'Add Infromation on div message
                                RaiseEvent ImportFeedData(mGlobal.GetLangString(312) & " " & mColMatchingFeed.Item(iFeedIndex).oFeedDetails.sFeedName & " " & mGlobal.GetLangString(313))
                                Call Me.AddMisMatchingFeed(iFeedIndexForFBMFeeds, mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedName.Trim, mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedSourceID.Trim, mColMatchingFeed(iFeedIndex).oFeedDetails.sFeedMillID, mColMatchingFeed.Item(iFeedIndex).iImportedIngIndex)
                                uImportedFeedDetails = mColMisMatchFeeds.Item(iFeedIndexForFBMFeeds)
                                uImportedFeedDetails.bIsFeedNameAssignedToMisMatchCol = False
                                mColMisMatchFeeds.Item(iFeedIndexForFBMFeeds) = uImportedFeedDetails
                                uImportedFeedDetails = Nothing
                                ' The bound is inclusive to fit the size of mbIsMathFound;
                                ' composite master feeds and master feeds already matched are
                                ' skipped.
                                For iMasterFeedIndex = 0 To moMasterFeeds.NoOfFeedsInMasterFeedBank
                                    If moMasterFeeds.FeedType(iMasterFeedIndex) <> "Composite" Then
                                        '/*  temporary Add To Master Feed*/

                                        If Not mbIsMathFound(iMasterFeedIndex) Then
                                            ' A row is added only when no row with the same Name,
                                            ' SourceID and Mill_ID exists, so repeated calls do
                                            ' not duplicate rows.
                                            sSelect = " Name= " & moGlobalGen.QuotedString(moMasterFeeds(iMasterFeedIndex), False) & " AND SourceID  = " & moGlobalGen.QuotedString(moMasterFeeds.FeedSourceID(iMasterFeedIndex), False) & " AND Mill_ID = " & moGlobalGen.QuotedString(moMasterFeeds.FeedMillID(iMasterFeedIndex), False)
                                            oDRColl = Me.moMisMatchFeeds.Select(sSelect)
                                            If oDRColl.Length > 0 Then

                                            Else
                                                oDr = Me.moMisMatchFeeds.NewRow
                                                oDr(0) = moMasterFeeds(iMasterFeedIndex)
                                                oDr(1) = moMasterFeeds.FeedSourceID(iMasterFeedIndex)
                                                oDr(2) = moMasterFeeds.FeedMillID(iMasterFeedIndex)
                                                Me.moMisMatchFeeds.Rows.Add(oDr)

                                            End If

                                            ' The candidate is added at iFeedIndex, the entry
                                            ' index passed in, and its password, price, type and
                                            ' chemical components are copied only when AddFeed
                                            ' reports success.
                                            With Me.moFeedsForAssignigMisMatchData
                                                If .AddFeed(iFeedIndex, moMasterFeeds(iMasterFeedIndex), moMasterFeeds.FeedSourceID(iMasterFeedIndex), moMasterFeeds.FeedMillID(iMasterFeedIndex)) Then
                                                    .FeedPassword(iFeedIndex) = moMasterFeeds.FeedPassword(iMasterFeedIndex)
                                                    .FeedPrice(iFeedIndex) = moMasterFeeds.FeedPrice(iMasterFeedIndex)
                                                    .FeedType(iFeedIndex) = moMasterFeeds.FeedType(iMasterFeedIndex)
                                                    .FeedChemicalComponent(iFeedIndex) = moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                                                End If
                                            End With

                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' A non-composite matching feed takes any mill without a lookup.
                        mColMatchingFeed(iFeedIndex).oColMillToTransfer.Add(sMillID)

                        AddMillToTransferFeed = True
                    End If


                End If
            Else        'For MisMathing feeds
                If Not mColMisMatchFeeds Is Nothing Then
                    ' A mismatched entry takes any mill; only a Nothing collection leaves the
                    ' result False.
                    mColMisMatchFeeds.Item(iFeedIndex).oColMillToTransfer.Add(sMillID)

                    AddMillToTransferFeed = True
                End If
            End If

        Catch ex As Exception
            AddMillToTransferFeed = False
            moException.HandleException(ex)
        Finally
            oDr = Nothing
            oComp = Nothing
        End Try
        Return AddMillToTransferFeed

    End Function

    ''' <summary>
    ''' Returns True once ImportData and GetMasterFeeds both succeed, even when duplicates were
    ''' reported. It returns False if either one fails or an exception is handled. The mismatch
    ''' properties and AddMillToTransferFeed depend on the state built here.
    ''' </summary>
    Public Function ImportFeeds() As Boolean

        ImportFeeds = False
        Dim iMasterFeedIndex, iImportIngIndex, iMisImportIngIndex As Integer
        Dim iFeedIndexAssignedToMisMatchCol As Integer

        Dim sIngID As String = ""
        Dim sPlantID As String = ""
        Dim sIngName As String = ""
        Dim iMisMatchFeedAddedNow As Integer = 0
        Dim bIsFeedFound As Boolean = False
        Dim IsFoundAtIndex As Boolean = False

        Dim moDr As DataRow = Nothing
        Dim oDRColl() As DataRow
        Dim sSelect As String
        Dim moDrColl() As DataRow = Nothing
        Dim moDrColSrcIDMillID() As DataRow = Nothing
        Dim moDrColSrcIDName() As DataRow = Nothing
        Dim moDrColSrcIDMillNm() As DataRow = Nothing

        Dim moTable As DataTable = Nothing
        Dim iDupIndex As Integer = -1
        Dim sDuplicateMsg As String = ""
        Try
            If ImportData() Then

                mbSkipUnitConversion = True

                '/* get Master FeedsmoMatchingFeedIndex*/
                If GetMasterFeeds() Then

                    moTable = moMasterFeeds.FeedsDataTable()

                    ' Resets the match flags for this run, one per master feed index.
                    ReDim mbIsMathFound(moMasterFeeds.NoOfFeedsInMasterFeedBank)
                    ' Uses the table from GetCloneTableForFeedsDeleted as this run's mismatch
                    ' table, and clears the duplicate message and flag so nothing from an earlier
                    ' run carries over.
                    moMisMatchFeeds = moMasterFeeds.GetCloneTableForFeedsDeleted
                    msDuplicateFeedsErrorMessage = ""
                    mbDuplicateMisMathcfound = False

                    For iImportIngIndex = 0 To moImportFeed.NoOfIngredients - 1

                        iDupIndex = -1
                        IsFoundAtIndex = False

                        ' The code and the name are trimmed, hyphens become underscores, and
                        ' single and double quotes are removed before the values go into the
                        ' Select filters; the plant code is only trimmed. For example, " AB-1'x "
                        ' becomes AB_1x.
                        sIngID = Trim(moImportFeed.IngredientCode(iImportIngIndex))
                        sIngID = sIngID.Replace("-", "_")
                        sIngID = sIngID.Replace("'", "")
                        sIngID = sIngID.Replace(Chr(34), "")
                        sPlantID = Trim(moImportFeed.PlantCode(iImportIngIndex))
                        sIngName = Trim(moImportFeed.IngredientName(iImportIngIndex))
                        sIngName = sIngName.Replace("-", "_")
                        sIngName = sIngName.Replace("'", "")
                        sIngName = sIngName.Replace(Chr(34), "")

                        ' With no master table, IsFoundAtIndex stays False and every ingredient is
                        ' treated as a mismatch.
                        If Not moTable Is Nothing Then

                            ' Lookup ladder: one master row with this SourceID is a match, no row
                            ' is a mismatch, and several rows are narrowed first by Mill_ID and
                            ' then by name.
                            sSelect = "SourceID  = " & moGlobalGen.QuotedString(sIngID, False)
                            moDrColl = moTable.Select(sSelect)
                            If Not moDrColl Is Nothing Then
                                If moDrColl.Length = 0 Then
                                    IsFoundAtIndex = False
                                ElseIf moDrColl.Length = 1 Then
                                    IsFoundAtIndex = True
                                    iDupIndex = moGlobalGen.CInt1("" & moDrColl(0).Item("FeedIndex"))
                                Else
                                    'if Duplicate is found for same souce id then check for feed name then mill id 
                                    'if found then add that MATCHING FEED and skip MisMatch insert
                                    'if not found insert data in mismatch collection without displaying 1st column as blank
                                    'if found more than one feed then just give the warning and skip those feed without inserting in mismatch collection

                                    '/* GET ssource id and mill id matched data*/

                                    sSelect = "SourceID= " & moGlobalGen.QuotedString(sIngID, False) & " AND Mill_ID = " & moGlobalGen.QuotedString(sPlantID, False)
                                    moDrColSrcIDMillNm = moTable.Select(sSelect)

                                    If Not moDrColSrcIDMillNm Is Nothing Then
                                        ' Several rows share the SourceID but none has this plant.
                                        ' A single name match still counts as a match; several
                                        ' name matches, or none, add a line to the duplicate
                                        ' message and set the flag.
                                        If moDrColSrcIDMillNm.Length = 0 Then
                                            IsFoundAtIndex = False

                                            sSelect = "SourceID= " & moGlobalGen.QuotedString(sIngID, False) & " AND Name = " & moGlobalGen.QuotedString(sIngName, False)
                                            moDrColSrcIDName = moTable.Select(sSelect)

                                            If Not moDrColSrcIDName Is Nothing Then

                                                If moDrColSrcIDName.Length = 1 Then

                                                    IsFoundAtIndex = True
                                                    iDupIndex = moGlobalGen.CInt1("" & moDrColSrcIDName(0).Item("FeedIndex"))
                                                ElseIf moDrColSrcIDName.Length > 1 Then

                                                    ' IsFoundAtIndex stays False here, so this
                                                    ' ingredient is also added to the mismatch
                                                    ' collection below.
                                                    mbDuplicateMisMathcfound = True

                                                    If sDuplicateMsg <> "" Then sDuplicateMsg = sDuplicateMsg & vbCrLf

                                                    sDuplicateMsg = sDuplicateMsg & GetLangString(221) & sIngID & Space(1) & GetLangString(222) & sIngName
                                                Else
                                                    ' No,feed is fonnd with already combined sourceid&plantid to avoid duplicates,
                                                    ' Now feed which has name but doesn't have that plantid should be not imported.
                                                    mbDuplicateMisMathcfound = True
                                                    If sDuplicateMsg <> "" Then sDuplicateMsg = sDuplicateMsg & vbCrLf

                                                    ' The line is built from localized fragments around
                                                    ' the cleaned ingredient code and the plant code.
                                                    sDuplicateMsg = sDuplicateMsg & GetLangString(220) & sIngID & Space(1) & GetLangString(223) & sPlantID

                                                End If
                                            End If
                                        ElseIf moDrColSrcIDMillNm.Length = 1 Then
                                            IsFoundAtIndex = True
                                            iDupIndex = moGlobalGen.CInt1("" & moDrColSrcIDMillNm(0).Item("FeedIndex"))
                                        Else

                                            ' Several rows share the SourceID and the plant. Only
                                            ' a unique SourceID, plant and name triple is a match;
                                            ' otherwise the ingredient becomes a mismatch without
                                            ' a duplicate message.
                                            sSelect = "SourceID= " & moGlobalGen.QuotedString(sIngID, False) & " AND Mill_ID = " & moGlobalGen.QuotedString(sPlantID, False) & " AND Name = " & moGlobalGen.QuotedString(sIngName, False)
                                            moDrColSrcIDMillID = moTable.Select(sSelect)

                                            If Not moDrColSrcIDMillID Is Nothing Then
                                                If moDrColSrcIDMillID.Length = 1 Then
                                                    iDupIndex = moGlobalGen.CInt1("" & moDrColSrcIDMillID(0).Item("FeedIndex"))
                                                    IsFoundAtIndex = True
                                                Else

                                                End If

                                            End If
                                        End If


                                    End If

                                End If

                            End If
                        End If


                        ' A successful AddMatchingFeed flags that master feed, which keeps it out
                        ' of the assignment candidates built after the loop.
                        If IsFoundAtIndex Then


                            If AddMatchingFeed(iDupIndex, iImportIngIndex) Then
                                mbIsMathFound(iDupIndex) = True

                            End If
                        Else
                            ' Mismatches are stored with the raw code, name and plant code from
                            ' moImportFeed, not the trimmed and cleaned values used for the
                            ' lookup.
                            If AddMisMatchingFeed(iMisMatchFeedAddedNow, moImportFeed.IngredientName(iImportIngIndex), moImportFeed.IngredientCode(iImportIngIndex), moImportFeed.PlantCode(iImportIngIndex), iImportIngIndex) Then     'Add mismatch
                                Dim uImportedFeedDetails As ImportedFeedsDetails = mColMisMatchFeeds.Item(iMisMatchFeedAddedNow)
                                uImportedFeedDetails.bIsFeedNameAssignedToMisMatchCol = False
                                mColMisMatchFeeds.Item(iMisMatchFeedAddedNow) = uImportedFeedDetails
                                uImportedFeedDetails = Nothing
                            End If
                        End If
                    Next      'Loop for imported feeds finsished

                    ' Replaces any candidate list left from an earlier run, even when this run
                    ' finds no mismatches.
                    moFeedsForAssignigMisMatchData = New cFeed_Master(True)


                    ' Candidates are built only when something failed to match. Each non-composite
                    ' master feed not flagged in mbIsMathFound becomes a row in moMisMatchFeeds,
                    ' once per Name, SourceID and Mill_ID. It also becomes a feed in the candidate
                    ' list, which here copies the purchase flag as well, unlike the
                    ' AddMillToTransferFeed branch.
                    If mColMisMatchFeeds.Count > 0 Then

                        For iMasterFeedIndex = 0 To moMasterFeeds.NoOfFeedsInMasterFeedBank
                            If moMasterFeeds.FeedType(iMasterFeedIndex) <> "Composite" Then
                                '/*  temporary Add To Master Feed*/

                                If Not mbIsMathFound(iMasterFeedIndex) Then
                                    sSelect = " Name= " & moGlobalGen.QuotedString(moMasterFeeds(iMasterFeedIndex), False) & " AND SourceID  = " & moGlobalGen.QuotedString(moMasterFeeds.FeedSourceID(iMasterFeedIndex), False) & " AND Mill_ID = " & moGlobalGen.QuotedString(moMasterFeeds.FeedMillID(iMasterFeedIndex), False)
                                    oDRColl = Me.moMisMatchFeeds.Select(sSelect)
                                    If oDRColl.Length > 0 Then

                                    Else
                                        moDr = Me.moMisMatchFeeds.NewRow
                                        moDr(0) = moMasterFeeds(iMasterFeedIndex)
                                        moDr(1) = moMasterFeeds.FeedSourceID(iMasterFeedIndex)
                                        moDr(2) = moMasterFeeds.FeedMillID(iMasterFeedIndex)
                                        Me.moMisMatchFeeds.Rows.Add(moDr)

                                    End If

                                    With Me.moFeedsForAssignigMisMatchData
                                        ' The properties are written at iMisMatchFeedAddedNow, the
                                        ' same variable that was handed to AddFeed.
                                        If .AddFeed(iMisMatchFeedAddedNow, moMasterFeeds(iMasterFeedIndex), moMasterFeeds.FeedSourceID(iMasterFeedIndex), moMasterFeeds.FeedMillID(iMasterFeedIndex)) Then
                                            .FeedPassword(iMisMatchFeedAddedNow) = moMasterFeeds.FeedPassword(iMasterFeedIndex)
                                            .FeedPrice(iMisMatchFeedAddedNow) = moMasterFeeds.FeedPrice(iMasterFeedIndex)
                                            .FeedType(iMisMatchFeedAddedNow) = moMasterFeeds.FeedType(iMasterFeedIndex)
                                            .FeedChemicalComponent(iMisMatchFeedAddedNow) = moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                                            .IsFeedPurchased(iMisMatchFeedAddedNow) = moMasterFeeds.IsFeedPurchased(iMasterFeedIndex)
                                        End If
                                    End With

                                End If
                            End If
                        Next


                    End If

                    ImportFeeds = True
                    ' The joined message is published only when a duplicate was flagged; the
                    ' method still returns True.
                    If mbDuplicateMisMathcfound Then
                        msDuplicateFeedsErrorMessage = sDuplicateMsg

                    End If

                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
        Return ImportFeeds
    End Function

    ''' <summary>
    ''' Saves the prices of matching feeds only, through SaveMatchingFeedsPrices. On success it
    ''' raises ImportFeedData with the log message when the Shared log flag is on and with the plain
    ''' success message otherwise. It returns False if the save fails or throws.
    ''' </summary>
    Public Function SaveImportedFeedPricesOnly() As Boolean
        SaveImportedFeedPricesOnly = False

        Try
            If Me.SaveMatchingFeedsPrices() Then       'If Matching FeedPrices are Imported
                SaveImportedFeedPricesOnly = True
                If mbShowLogFile Then
                    RaiseEvent ImportFeedData(mGlobal.GetLangString(276))
                Else
                    RaiseEvent ImportFeedData(mGlobal.GetLangString(283))
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
        Return SaveImportedFeedPricesOnly
    End Function

    ''' <summary>
    ''' Maps the component names from the import through GetChemicalCompValuesFromMapping, then
    ''' saves matching feeds and after them mismatching feeds. The mismatch save runs only after the
    ''' matching save succeeds, and mbStop, set during mapping, stops the method before any save.
    ''' </summary>
    Public Function MapBrillComponentsToJALNENEXAndImport() As Boolean
        MapBrillComponentsToJALNENEXAndImport = False
        Try
            If Me.GetChemicalCompValuesFromMapping() Then      'This function maps the Brill components names in the import file with the JALNENEX Naming and also exps is updated for variables in Brill component to store chemicalcomponent values
                'If mbshowlongfile = True then log information is logged and not the error information is shown to user so check for mbstop flag 
                'in MapBrillComponents... function if error occured mbstop is set to true and this module exits from this function and error information is already logged to user via xls log file
                If Not mbStop Then
                    If Me.SaveMatchingFeeds() Then                          'Save matched feeds
                        If Me.SaveMisMatchingFeeds() Then
                            MapBrillComponentsToJALNENEXAndImport = True
                            If mbShowLogFile Then
                                RaiseEvent ImportFeedData(mGlobal.GetLangString(276))
                            Else
                                RaiseEvent ImportFeedData(mGlobal.GetLangString(177))
                            End If                      'msg - FeedImported successfully.
                        End If
                    End If
                End If


            Else
            End If


            ' In log mode the result is forced to False even after a successful save, so log-mode
            ' callers cannot tell success from failure by the return value.
            If mbShowLogFile Then MapBrillComponentsToJALNENEXAndImport = False
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The mapping table is dropped on every exit path, including after a handled
            ' exception.
            moMappingComponents = Nothing
        End Try
        Return MapBrillComponentsToJALNENEXAndImport

    End Function

End Class
