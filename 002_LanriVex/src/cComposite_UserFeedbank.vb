' Keeps the composites of user feedbanks in memory and writes them to feedbank databases, building
' on cComposite. A composite is reached by one index in two places: the CompositeName,
' CompositeMillID, CompositeSourceID and CompositeSource properties, and the
' mColUserFeedbankComposites collection, whose elements carry the feed list (oFeeds), a feed
' DataTable and a percentage array. Callers add composites and feeds by index, set
' FeedbanksToGetComposites, then call SaveCompositeDetails. That call walks each listed feedbank
' and, for every composite and feed, deletes rows already stored and inserts freshly generated
' SQL, using one transaction per composite. DeleteComposite removes a composite from the main
' database, from the cached moCompositeData table and from the collection.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Imports TORTANO
Imports PriroZo.mCommonGlobals

Partial Public Class cComposite_UserFeedbank
    Inherits cComposite

#Region "Declarations"

    Dim moMillIdsToGetComposites As DataTable

    Dim moException As PriroZo.cException
    ''' <summary>
    ''' Supplies QuotedString, which this class uses to build both DataTable filters and SQL WHERE
    ''' clauses, and the CInt1 and CSng1 conversions applied to scalar query results.
    ''' </summary>
    Dim moGlobalGen As PriroZo.cGlobalGen

    ''' <summary>
    ''' Cached composite rows with Name, Mill_ID and SourceID columns. DeleteComposite filters this
    ''' table and removes rows from it, so the cache follows the database delete.
    ''' </summary>
    Dim moCompositeData As DataTable
    ''' <summary>
    ''' Used only for its schema. Each composite's oFeedDatatable is made as a Clone of it, so it
    ''' must be set before the first feed is added to any composite.
    ''' </summary>
    Dim moFeedTable As DataTable

    Dim moCompositeDataToGet As DataTable
    ''' <summary>
    ''' One shared instance handed out by GetCloneTableForComposite. Every call clears this same
    ''' table and returns it.
    ''' </summary>
    Dim moDummyDataTable As DataTable
    Dim moFeedDataToGetComposite As DataTable
    ''' <summary>
    ''' Filtered for each composite and feed in SaveCompositeToEachFeedbank, to decide whether
    ''' existing rows must be deleted before the insert.
    ''' </summary>
    Dim moComposite_Header As DataTable
    Dim moComposite_ChemicalComponents As DataTable
    Dim moComposite_DefaultJalnenex As DataTable
    ''' <summary>
    ''' Rows with a Feedbank column. SaveCompositeDetails saves every composite to each feedbank
    ''' listed here.
    ''' </summary>
    Dim moFeedBanksToGetComposites As DataTable

    Dim moComposite_ChemicalComponents_II As DataTable

#End Region

#Region "Declarations for JALNENEX Composite Data saving"


    ''' <summary>
    ''' Column names used when composite data is saved. The msField_ group further down names the
    ''' key columns that link a composite to each of its feeds.
    ''' </summary>
    Private Const msCompositeName As String = "CompositeName"
    Private Const msSourceID As String = "SourceID"
    Private Const msSource As String = "Source"
    Private Const msFeedType As String = "FeedType"
    Private Const msLastUpdateDate As String = "LastUpdateDate"
    Private Const msEditedBy As String = "EditedBy"


    Private Const msCompositePrice As String = "BasePrice"
    Private Const msFCompositeWorkingPrice As String = "WorkingPrice"
    Private Const msCompositeIWP As String = "IndependentWorkingPrice"
    Private Const msCompositeAvailableInMill As String = "AvailableInMill"
    Private Const msCompositeUnlockable As String = "Unlockable"
    Private Const msCompositeDataSource As String = "FeedDataSource"
    Private Const msPurchased As String = "Purchased"
    Private Const msCompositePWD As String = "PWD"

    Private Const msTable_Composite As String = "CompositeFeeds"
    Private Const msTable_Composite_Chemical As String = "CompositeFeeds_Chemical"
    Private Const msTable_Composite_DefAmounts As String = "CompositeFeeds_DefaultJalnenex"
    Private Const msTable_Composite_Chemical_II As String = "CompositeFeeds_Chemical_II"


    Private Const msIsComposite As String = "IsComposite"

    Private Const msField_CompName As String = "CompositeName"
    Private Const msField_SourceID As String = "SourceID"
    Private Const msField_Source As String = "Source"
    ''' <summary>
    ''' Used as a column name both in each composite's feed table and in the table from
    ''' GetCloneTableForComposite.
    ''' </summary>
    Private Const msField_MillID As String = "Mill_ID"
    Private Const msField_FeedName As String = "FeedName"
    Private Const msField_FeedSourceID As String = "FeedSourceID"
    Private Const msField_FeedMillID As String = "FeedSource"
    Private Const msField_DMPercentage As String = "DMper"
    Private Const msField_DMFeedAmount As String = "AsDMFeedAmount"
    Private Const msField_FedPercentage As String = "AsFedPercentage"
    Private Const msField_FedFeedAmount As String = "AsFedFeedAmount"
    Private Const msField_FdIndex As String = "FdIndex"

    Private Const msFieldFeed_JALNENEX_Source_ID As String = "JALNENEX_SourceID"
    Private Const msFieldFeed_JALNENEX_Name As String = "JALNENEX_Name"
    Private Const msFieldFeed_JALNENEX_CreateDate As String = "JALNENEX_CreateDate"

#End Region

#Region "Properties"


    ''' <summary>
    ''' Must be set before SaveCompositeDetails, which reads its Rows without a null check. A
    ''' Nothing table ends in that method's catch and gives a False result.
    ''' </summary>
    Public WriteOnly Property FeedbanksToGetComposites() As DataTable
        Set(ByVal value As DataTable)
            moFeedBanksToGetComposites = value
        End Set
    End Property

    Public WriteOnly Property CompositeChemicalComponent(ByVal iCompIndex As Integer) As Object
        Set(ByVal oCompositeChemicalComponent As Object)
            ' An invalid index is ignored, and the setter gives no sign that nothing was stored.
            If ValidateCompositeIndex(iCompIndex) Then
                Dim uUserFeedbankComposite As UserFeedbankComposites
                ' The element is copied out, changed and put back at the same index, so the change
                ' reaches the collection even if the element type is a value type.
                uUserFeedbankComposite = mColUserFeedbankComposites.Item(iCompIndex)
                uUserFeedbankComposite.oFeedChemicalComp = oCompositeChemicalComponent
                mColUserFeedbankComposites.Item(iCompIndex) = uUserFeedbankComposite
            End If
        End Set
    End Property

    Public WriteOnly Property IsCompositeEdited(ByVal iCompIndex As Integer) As Boolean
        Set(ByVal bIsCompositeEdited As Boolean)
            ' Uses the same read, change and write-back pattern. AddComposite sets this flag True
            ' for every new composite.
            If ValidateCompositeIndex(iCompIndex) Then
                Dim uUserFeedbankComposite As UserFeedbankComposites
                uUserFeedbankComposite = mColUserFeedbankComposites.Item(iCompIndex)
                uUserFeedbankComposite.bIsCompositeEdited = bIsCompositeEdited
                mColUserFeedbankComposites.Item(iCompIndex) = uUserFeedbankComposite
            End If
        End Set
    End Property

    Public WriteOnly Property CompositeDataToGetFeeds() As DataTable
        Set(ByVal value As DataTable)
            moCompositeDataToGet = value
        End Set
    End Property

    Public Property FeedDetails(ByVal iCompIndex As Integer) As cCompositeFeed
        Get
            Dim oCompositeFeeds As cCompositeFeed = Nothing
            ' Returns Nothing rather than throwing when the index is out of range, so callers must
            ' check before using the feed list.
            If ValidateCompositeIndex(iCompIndex) Then
                oCompositeFeeds = mColUserFeedbankComposites.Item(iCompIndex).oFeeds
            End If
            Return oCompositeFeeds
        End Get
        Set(ByVal oCompositeFeed As cCompositeFeed)

            ' Written back at the same index, as in the other indexed setters.
            If ValidateCompositeIndex(iCompIndex) Then
                Dim uUserFeedbankComposite As UserFeedbankComposites
                uUserFeedbankComposite = mColUserFeedbankComposites.Item(iCompIndex)
                uUserFeedbankComposite.oFeeds = oCompositeFeed
                mColUserFeedbankComposites.Item(iCompIndex) = uUserFeedbankComposite
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    Public ReadOnly Property NoOfCompositesInUserFeedbank() As Integer
        Get
            Dim iCount As Integer
            ' Reports 0 when the collection has not been created yet, instead of throwing.
            If mColUserFeedbankComposites IsNot Nothing Then
                iCount = mColUserFeedbankComposites.Count
            End If
            Return iCount
        End Get
    End Property

    Public ReadOnly Property NoOfFeedsInComposites(ByVal iCompIndex As Integer) As Integer
        Get
            Dim iCount As Integer
            ' An invalid index yields 0, the same as a composite with no feeds.
            If ValidateCompositeIndex(iCompIndex) Then
                iCount = mColUserFeedbankComposites.Item(iCompIndex).oFeeds.NoOfFeedsInComposites
            End If
            Return iCount
        End Get
    End Property

#End Region

#Region "Events"

    Public Event ShowMessage As ShowMessageEventHandler
    ''' <summary>
    ''' Raised with progress text for each composite being saved. It is raised with an empty string
    ''' once SaveCompositeDetails finishes without an exception.
    ''' </summary>
    Public Event DisplayMessage As DisplayMessageEventHandler

#End Region

#Region "Functions\Methods"


    ''' <summary>
    ''' Delete composite
    ''' </summary>
    Public Overloads Function DeleteComposite(ByVal sCompositeName As String, ByVal sCompositeMillID As String, ByVal sCompositeSourceID As String) As Boolean
        Dim bDeletionFlag As Boolean = False
        Dim sSQLDeleteComposite As String = ""
        Dim bCompositeFound As Boolean = False
        Dim iCompIndex As Integer = 0
        ' Starts as a blank element, so the later Remove call has a value even when the composite
        ' is not found.
        Dim uMasterComposite As UserFeedbankComposites = New UserFeedbankComposites
        Dim sSearchComposite As String = ""
        Try

            ' The row is removed from the database reached through cInit.Database, matched on
            ' name, mill and source ID together.
            sSQLDeleteComposite = "DELETE FROM CompositeFeeds WHERE Name = " & moGlobalGen.QuotedString(sCompositeName) & " AND Mill_ID=" & moGlobalGen.QuotedString(sCompositeMillID) & " AND SourceID=" & moGlobalGen.QuotedString(sCompositeSourceID)
            ' Keeps a copy of the collection element at the found index, so it can be removed by
            ' value after the database delete.
            If IsCompositeExits(sCompositeName, sCompositeMillID, sCompositeSourceID, iCompIndex) Then
                uMasterComposite = New UserFeedbankComposites
                uMasterComposite = mColUserFeedbankComposites.Item(iCompIndex)
            End If
            Dim EachCompositeDataToFeed() As DataRow
            Dim oDatbase As PriroZo.cDatabase = cInit.Database
            If oDatbase.OpenConnection Then
                oDatbase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLDeleteComposite)
                If oDatbase.ErrorMsg = "" Then
                    sSearchComposite = "Name= " & moGlobalGen.QuotedString(sCompositeName) & " AND Mill_ID=" & moGlobalGen.QuotedString(sCompositeMillID) & " AND SourceID=" & moGlobalGen.QuotedString(sCompositeSourceID)
                    ' The same three-key filter is applied to the cached moCompositeData, so the
                    ' cache drops the rows just deleted from the database.
                    EachCompositeDataToFeed = moCompositeData.Select(sSearchComposite)
                    If EachCompositeDataToFeed IsNot Nothing Then
                        If EachCompositeDataToFeed.Length > 0 Then
                            ' Rows are only marked Deleted inside this loop. The table keeps them
                            ' until AcceptChanges runs.
                            For Each drCompositeRows As DataRow In EachCompositeDataToFeed
                                drCompositeRows.Delete()
                            Next
                        End If
                    End If

                    ' AcceptChanges turns the rows marked Deleted into removed rows, so later
                    ' Select calls and row counts no longer see them.
                    moCompositeData.AcceptChanges()
                    bDeletionFlag = True
                    ' The index-based DeleteComposite overload runs next. The method's result then
                    ' comes from Remove, which is False when the saved element is not in the
                    ' collection.
                    If DeleteComposite(iCompIndex) Then
                        bDeletionFlag = mColUserFeedbankComposites.Remove(uMasterComposite)
                    End If
                Else
                    ' A database error leaves both the cache and the collection untouched.
                    bDeletionFlag = False
                    msErrorMessage = mGlobal.GetLangString(StringID.Failure_CompositeDeletion)
                End If
                oDatbase.CloseConnection()
            Else
                ' A failure to open keeps the database's own error text instead of the localized
                ' message.
                msErrorMessage = oDatbase.ErrorMsg
            End If
            oDatbase = Nothing
        Catch ex As Exception
            ' Exceptions here are neither logged nor given a message, so the caller only sees
            ' False.
            bDeletionFlag = False
        Finally
            DeleteComposite = bDeletionFlag
        End Try
    End Function

    ''' <summary>
    ''' Adds a composite to user fedbank collection
    ''' </summary>
    ''' <param name="iCompIndex">new composite index</param>
    ''' <param name="sCompositeName">Composite Name</param>
    ''' <param name="sCompositeSourceID">Composite SourceID</param>
    ''' <param name="sCompositeMillID">Composite MillID</param>
    ''' <returns>True if composite added successfully ,False otherwise</returns>
    Public Overloads Function AddComposite(ByRef iCompIndex As Integer, ByVal sCompositeName As String, ByVal sCompositeMillID As String, _
                                            ByVal sCompositeSourceID As String, ByVal sCompositeSource As String) As Boolean
        Dim bCompAdded As Boolean = False
        Try
            ' The base class registers the composite first and sets iCompIndex. Only on success
            ' does this class build its matching element, so a base failure adds nothing here.
            If MyBase.AddComposite(iCompIndex, sCompositeName, sCompositeSourceID, sCompositeMillID, sCompositeSource) Then
                Dim uMasterComposite As UserFeedbankComposites = Nothing
                uMasterComposite = New UserFeedbankComposites
                ' ReDim with bound 0 gives the percentage array one slot. AddFeedInComposite later
                ' grows it to match the feed index.
                ReDim uMasterComposite.daFeedPercentageValue(0)
                ' New composites start marked as edited, with an empty feed list.
                uMasterComposite.bIsCompositeEdited = True
                uMasterComposite.oFeeds = New cCompositeFeed

                'Assigining values to correspinding composite structure elements
                CompositeName(iCompIndex) = sCompositeName
                ' These setters store the keys under the index the base call returned. The delete
                ' and save paths later read them back by that same index.
                CompositeMillID(iCompIndex) = sCompositeMillID
                CompositeSourceID(iCompIndex) = sCompositeSourceID
                CompositeSource(iCompIndex) = sCompositeSource

                'Adding composite to user feedbank 
                bCompAdded = True
                ' Appended at the end, so the element's position has to match the index the base
                ' gave. The rest of the class reads both sides by the same iCompIndex.
                mColUserFeedbankComposites.Add(uMasterComposite)
            Else
                bCompAdded = False
            End If

        Catch ex As Exception
            bCompAdded = False

            ' Any exception, including one from the base call or the property setters, sets a
            ' localized failure message and is passed to HandleException.
            msErrorMessage = mGlobal.GetLangString(StringID.Failure_AddComposite)
            moException.HandleException(ex)
        Finally
            AddComposite = bCompAdded
        End Try
    End Function

    ''' <summary>
    ''' Adds feed to composite
    ''' </summary>
    ''' <param name="iCompIndex">Composite index</param>
    ''' <param name="iFeedIndex">Feed index</param>
    ''' <param name="sFeedName">Feed Name</param>
    ''' <param name="sFeedMillId">Feed Mill ID</param>
    ''' <returns>True if added false otherwise</returns>
    Public Function AddFeedInComposite(ByVal iCompIndex As Integer, ByRef iFeedIndex As Integer, ByVal sFeedName As String, Optional ByVal sFeedMillId As String = "", Optional ByVal sFeedSourceID As String = "") As Boolean
        Dim bFeedAdded As Boolean = False
        Try
            If ValidateCompositeIndex(iCompIndex) Then
                ' oFeeds.AddFeed returns the new feed's position through iFeedIndex. Everything
                ' below runs only when it reports success.
                bFeedAdded = mColUserFeedbankComposites.Item(iCompIndex).oFeeds.AddFeed(iFeedIndex, sFeedName, sFeedSourceID, sFeedMillId)
                If bFeedAdded Then

                    Dim uUserFeedbankComposite As UserFeedbankComposites
                    Dim sSearchFeed As String

                    ' Worked example: a third feed comes back with iFeedIndex 2. ReDim Preserve
                    ' then sizes daFeedPercentageValue to three slots and keeps the first two
                    ' values.
                    uUserFeedbankComposite = mColUserFeedbankComposites.Item(iCompIndex)
                    'sets the length of the array used to hold percentage values
                    ReDim Preserve uUserFeedbankComposite.daFeedPercentageValue(iFeedIndex)
                    ' The feed table is created on the first feed from moFeedTable's schema, with
                    ' no rows. Later feeds reuse it.
                    If mColUserFeedbankComposites.Item(iCompIndex).oFeedDatatable Is Nothing Then
                        uUserFeedbankComposite.oFeedDatatable = New DataTable
                        uUserFeedbankComposite.oFeedDatatable = moFeedTable.Clone
                    Else

                    End If

                    sSearchFeed = "Name=" & moGlobalGen.QuotedString(sFeedName) & " AND Mill_ID=" & moGlobalGen.QuotedString(sFeedMillId) & " AND SourceID=" & moGlobalGen.QuotedString(sFeedSourceID)
                    ' The table keeps one row per name, mill and source ID. When a matching row
                    ' already exists, it is left as it is.
                    Dim drFeed() As DataRow = uUserFeedbankComposite.oFeedDatatable.Select(sSearchFeed)
                    If drFeed.Length > 0 Then

                    Else
                        Dim drNewRow As DataRow = uUserFeedbankComposite.oFeedDatatable.NewRow()
                        With drNewRow

                            .Item("Name") = sFeedName
                            .Item(msField_MillID) = sFeedMillId
                            .Item("SourceID") = sFeedSourceID
                        End With
                        'Added the feed/ingredient into the ingredient collection
                        uUserFeedbankComposite.oFeedDatatable.Rows.Add(drNewRow)
                    End If

                    ' Writing the element back stores the resized array and the feed table in the
                    ' collection.
                    mColUserFeedbankComposites.Item(iCompIndex) = uUserFeedbankComposite
                End If
            End If

        Catch ex As Exception
            bFeedAdded = False
            msErrorMessage = mGlobal.GetLangString(StringID.Failure_AddComposite)
            moException.HandleException(ex)
        Finally
            AddFeedInComposite = bFeedAdded
        End Try
    End Function
    ''' <summary>
    ''' Works on an element passed ByRef, for callers that hold it outside the collection, and the
    ''' caller must store it back. Unlike the public overload, it discards the feed index and leaves
    ''' the length of daFeedPercentageValue unchanged.
    ''' </summary>
    Private Function AddFeedInComposite(ByRef uMasterComposite As UserFeedbankComposites, ByVal sFeedName As String, Optional ByVal sFeedMillId As String = "", Optional ByVal sFeedSourceID As String = "") As Boolean
        Dim bFeedAdded As Boolean = False
        Dim iFeedIndex As Integer
        Try
            bFeedAdded = uMasterComposite.oFeeds.AddFeed(iFeedIndex, sFeedName, sFeedSourceID, sFeedMillId)
            If bFeedAdded Then
                Dim sSearchFeed As String
                If uMasterComposite.oFeedDatatable Is Nothing Then
                    uMasterComposite.oFeedDatatable = New DataTable
                    uMasterComposite.oFeedDatatable = moFeedTable.Clone
                Else
                End If

                sSearchFeed = "Name=" & moGlobalGen.QuotedString(sFeedName) & " AND Mill_ID=" & moGlobalGen.QuotedString(sFeedMillId) & " AND SourceID=" & moGlobalGen.QuotedString(sFeedSourceID)
                Dim drFeed() As DataRow = uMasterComposite.oFeedDatatable.Select(sSearchFeed)
                If drFeed.Length > 0 Then

                Else
                    Dim drNewRow As DataRow = uMasterComposite.oFeedDatatable.NewRow()
                    With drNewRow

                        .Item("Name") = sFeedName
                        .Item(msField_MillID) = sFeedMillId
                        .Item("SourceID") = sFeedSourceID
                    End With
                    'Added the feed/ingredient into the ingredient collection
                    uMasterComposite.oFeedDatatable.Rows.Add(drNewRow)
                End If

            End If


        Catch ex As Exception
            bFeedAdded = False
            msErrorMessage = mGlobal.GetLangString(StringID.Failure_AddfeedInComposite)
            moException.HandleException(ex)
        Finally
            AddFeedInComposite = bFeedAdded
        End Try
    End Function
    ''' <summary>
    ''' On the first call, builds a three-column table keyed like a composite (CompositeName,
    ''' Mill_ID, SourceID). Later calls clear and return that same instance, so a caller still
    ''' holding the table from an earlier call loses its rows.
    ''' </summary>
    Public Function GetCloneTableForComposite() As DataTable
        Try
            If moDummyDataTable Is Nothing Then
                moDummyDataTable = New DataTable
                moDummyDataTable.Columns.Add(New DataColumn("CompositeName"))
                moDummyDataTable.Columns.Add(New DataColumn(msField_MillID))
                moDummyDataTable.Columns.Add(New DataColumn("SourceID"))
            Else
                moDummyDataTable.Clear()
            End If
            ' AcceptChanges leaves the returned table with no pending row states.
            moDummyDataTable.AcceptChanges()
        Catch ex As Exception
            moDummyDataTable.Clear()
            moException.HandleException(ex)
        Finally
            GetCloneTableForComposite = moDummyDataTable
        End Try
    End Function
    ''' <summary>
    ''' Gets composites information from user feedbanks
    ''' </summary>
    ''' <returns>True if gets composites information from user feedbanks successfully,False otherwise</returns>
    Public Function GetComposites() As Boolean
        Dim bCompositesFetched As Boolean = False
        Try
            ' Delegates the work to GetCompositesFromUserFeedbank. This wrapper only adds the
            ' localized failure message and exception logging.
            bCompositesFetched = GetCompositesFromUserFeedbank()
        Catch ex As Exception
            bCompositesFetched = False

            msErrorMessage = mGlobal.GetLangString(StringID.Failure_GetComposites)
            moException.HandleException(ex)
        Finally
            GetComposites = bCompositesFetched
        End Try
    End Function

    Public Function SaveCompositeDetails() As Boolean
        Dim bCompositeSaved As Boolean = False
        Dim oFeedbank As cFeedbank
        Dim iNoOfFeedsInComposite As Integer = 0
        Dim iFeedIndex As Integer = 0

        Try
            ' The error message is cleared first, so after the call it holds only failures from
            ' this save run.
            msErrorMessage = ""
            ' An empty feedbank list skips all saving and returns False.
            If moFeedBanksToGetComposites.Rows.Count > 0 Then
                ' Worked example for the flag: feedbank results True, False, True give True after
                ' the first and False after the second. The third gives True AndAlso False, which
                ' is False, so the run ends False.
                For iFeedIndex = 0 To moFeedBanksToGetComposites.Rows.Count - 1
                    ' GetUserFeedbankPath turns the Feedbank column of each row into the cFeedbank
                    ' that receives the save.
                    oFeedbank = GetUserFeedbankPath(moFeedBanksToGetComposites.Rows(iFeedIndex)("Feedbank"))
                    ' Every feedbank is saved, and the result is False if any save fails.
                    bCompositeSaved = SaveCompositeToEachFeedbank(oFeedbank) AndAlso (iFeedIndex = 0 OrElse bCompositeSaved)
                Next
            End If
            RaiseEvent DisplayMessage("")
        Catch ex As Exception
            bCompositeSaved = False

            moException.HandleException(ex)
        Finally
            SaveCompositeDetails = bCompositeSaved
        End Try
    End Function

    ''' <summary>
    ''' Counts matching rows in the database reached through cInit.Database. The answer does not
    ''' consult the in-memory collection.
    ''' </summary>
    Public Overloads Function IsCompositeExits(ByVal sCompositeName As String, ByVal sMillName As String, ByVal sSourceId As String) As Boolean
        Dim bIsCompositeExits As Boolean = False
        Dim sSQLToGetComposites As String = ""
        Dim iNumberOfCompositesExit As Integer = 0
        Try
            sSQLToGetComposites = " SELECT COUNT(Name) FROM CompositeFeeds WHERE Name = " & moGlobalGen.QuotedString(sCompositeName) & " AND  Mill_ID = " & moGlobalGen.QuotedString(sMillName) & " AND  SourceID = " & moGlobalGen.QuotedString(sSourceId)
            Dim oFeedBank As PriroZo.cDatabase = cInit.Database
            ' If the connection cannot be opened, the result is False, the same as not found, and
            ' no message is set.
            If oFeedBank.OpenConnection Then
                ' The scalar is joined to an empty string before CInt1, so a Nothing result
                ' reaches the conversion as an empty string rather than as Nothing.
                iNumberOfCompositesExit = moGlobalGen.CInt1("" & oFeedBank.ExecuteQuery(CommandType.ExecuteScalar, sSQLToGetComposites))
                If iNumberOfCompositesExit > 0 Then
                    bIsCompositeExits = True
                End If
                oFeedBank.CloseConnection()
            End If
            oFeedBank = Nothing
        Catch ex As Exception
            bIsCompositeExits = False
            moException.HandleException(ex)
        Finally
            IsCompositeExits = bIsCompositeExits
        End Try
    End Function


    ''' <summary>
    ''' Saves composite details to an User Feedbank
    ''' </summary>
    ''' <param name="oUserFeedbank">User Feedbank path</param>
    ''' <returns>True if composite saved successfully to an UserFeedbank,False Otherwise</returns>
    Private Function SaveCompositeToEachFeedbank(ByVal oUserFeedbank As cFeedbank) As Boolean
        Dim bCompositeNumberSaved As Boolean = False
        Dim drFetchFeedsTmp As DataRow = Nothing
        Dim sSearchString As String = ""
        Dim drCompDetailtoAdd() As DataRow = Nothing
        Dim bAddCompositeFlag As Boolean = False
        Dim oDatabase As PriroZo.cDatabase
        Dim sSQLHeader As String = ""
        Dim sSQLChemicals As String = ""
        Dim sSQLChemicalsII As String = ""
        Dim sSQLMinerals_III As String = ""
        Dim sSQL As String = ""
        Dim sSQLDefAmount As String = ""
        Dim sSQLChemicalsIII As String = ""
        Dim bTransFlag As Boolean = False
        Dim bCanCommitFlag As Boolean = False
        Dim bAllCompositesSaved As Boolean = True
        Dim iComposite As Integer = 0
        Dim iFeedNo As Integer = 0

        Try

            ' Only the feedbank's first connection object is used for the whole save.
            oDatabase = oUserFeedbank.UserFeedbankConnectionObject(0)
            ' Runs before any lookup, because each feed's existing-row check below filters
            ' moComposite_Header instead of querying the database.
            GetCompositesWithCriteria(oUserFeedbank)
            ' If the connection does not open, nothing is saved and the result stays False, with
            ' no message set.
            If oDatabase.OpenConnection Then
                bTransFlag = True
                ' The first composite's deletes and inserts run under this transaction; each
                ' later composite begins its own at the top of the loop. Each is committed or
                ' rolled back below.
                oDatabase.BeginTrans()
                bCanCommitFlag = True
                sSQL = "SELECT Feedbank_Version FROM Feedbank_Properties"
                ' The feedbank version is stored in mnFeedBankVersion before any GenerateSQLFor
                ' builder runs for this feedbank.
                mnFeedBankVersion = moGlobalGen.CSng1("" & oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQL))
                For iComposite = 0 To mColUserFeedbankComposites.Count - 1
                    If iComposite > 0 Then oDatabase.BeginTrans()
                    ' Both flags are reset for each composite. A composite with no feeds skips the
                    ' inner loop, keeps bCompositeNumberSaved False and is rolled back.
                    bAddCompositeFlag = False
                    bCompositeNumberSaved = False
                    RaiseEvent DisplayMessage("Saving composite : -" & CompositeName(iComposite) & " To User Feedbank -" & oUserFeedbank.FeedbankName(0))
                    ' Feeds are visited in oFeeds order, from index 0 to NoOfFeedsInComposites -
                    ' 1, and all of a composite's feeds share its one transaction.
                    For iFeedNo = 0 To mColUserFeedbankComposites.Item(iComposite).oFeeds.NoOfFeedsInComposites - 1

                        ' One string serves as a DataTable filter on moComposite_Header and,
                        ' unchanged, as the WHERE clause for the deletes. Its column names must
                        ' therefore exist in the cached table and in all five composite tables.
                        ' Source and FeedSource are both set to the current company ID.
                        sSearchString = " CompositeName=" & moGlobalGen.QuotedString(CompositeName(iComposite)) & " AND Source = " & moGlobalGen.QuotedString(cCompany.CompanyId) & " AND SourceID = " & moGlobalGen.QuotedString(CompositeSourceID(iComposite)) & " AND FeedName=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iComposite).oFeeds.FeedName(iFeedNo)) & " AND FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId) & " AND FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iComposite).oFeeds.FeedSourceID(iFeedNo))
                        drCompDetailtoAdd = moComposite_Header.Select(sSearchString)
                        ' A matching cached row means this composite and feed pair is already
                        ' stored. No match, or no result array, means a plain insert.
                        If drCompDetailtoAdd IsNot Nothing Then
                            If drCompDetailtoAdd.Length > 0 Then
                                bAddCompositeFlag = False
                            Else
                                bAddCompositeFlag = True
                            End If
                        Else
                            bAddCompositeFlag = True
                        End If
                        ' Existing rows are removed from all five composite tables before
                        ' reinsertion, so a re-save replaces them rather than adding duplicates.
                        ' Each delete runs only if the previous one left ErrorMsg empty.
                        If bAddCompositeFlag = False Then 'delete all the composite details
                            sSQL = " DELETE FROM CompositeFeeds WHERE " & sSearchString
                            oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                            If oDatabase.ErrorMsg = "" Then
                                sSQL = " DELETE FROM CompositeFeeds_Chemical WHERE " & sSearchString
                                oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                If oDatabase.ErrorMsg = "" Then
                                    sSQL = " DELETE FROM CompositeFeeds_DefaultJalnenex WHERE " & sSearchString
                                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                    If oDatabase.ErrorMsg = "" Then
                                        sSQL = " DELETE FROM CompositeFeeds_Chemical_II WHERE " & sSearchString
                                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                        If oDatabase.ErrorMsg = "" Then
                                            sSQL = " DELETE FROM CompositeFeeds_Chemical_III WHERE " & sSearchString
                                            oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                            bCompositeNumberSaved = True
                                        End If

                                    End If
                                End If
                            End If
                        Else
                            ' New pairs need no deletes and go straight to SQL generation.
                            bCompositeNumberSaved = True
                        End If

                        If bCompositeNumberSaved Then
                            ' Each builder fills its ByRef SQL string. The flag is cleared first,
                            ' so the chain stops at the first builder that returns False, and then
                            ' nothing is executed for this feed.
                            bCompositeNumberSaved = False
                            If GenerateSQLFor_Header(sSQLHeader, iComposite, iFeedNo, True) Then
                                If GenerateSQLFor_FeedChemicalComponents(sSQLChemicals, sSQLChemicalsII, iComposite, iFeedNo, True) Then
                                    If GenerateSQLFor_FeedChemicalComponentsII(sSQLMinerals_III, iComposite, iFeedNo, True) Then
                                        If GenerateSQLFor_FeedChemicalComponentsIII(sSQLChemicalsIII, iComposite, iFeedNo, True) Then
                                            If GenerateSQLFor_DefaultJalnenex(sSQLDefAmount, iComposite, iFeedNo, True) Then _
                                                bCompositeNumberSaved = True
                                        End If
                                    End If
                                End If
                            End If


                            If bCompositeNumberSaved Then
                                bCompositeNumberSaved = False
                                ' The statements run in a fixed order: header, chemicals,
                                ' chemicals II, default amounts, the sSQLMinerals_III text, then
                                ' chemicals III. ErrorMsg is checked after each, and the first
                                ' error stops the chain with the localized save failure message.
                                oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLHeader)
                                If oDatabase.ErrorMsg = "" Then
                                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLChemicals)
                                    If oDatabase.ErrorMsg = "" Then
                                        ' Chemicals II is optional, and a blank string is skipped.
                                        ' The ErrorMsg check that follows then still reflects the
                                        ' chemicals statement.
                                        If sSQLChemicalsII.Trim <> "" Then oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLChemicalsII)
                                        If oDatabase.ErrorMsg = "" Then
                                            oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLDefAmount)
                                            If oDatabase.ErrorMsg = "" Then
                                                oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLMinerals_III)
                                                If oDatabase.ErrorMsg = "" Then
                                                    oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQLChemicalsIII)
                                                    If oDatabase.ErrorMsg = "" Then
                                                        bCompositeNumberSaved = True
                                                    Else
                                                        msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
                                                    End If
                                                Else
                                                    msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
                                                End If

                                            Else
                                                msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
                                            End If
                                        Else
                                            msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
                                        End If
                                    Else
                                        msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
                                    End If
                                Else
                                    msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
                                End If
                            Else
                                msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
                            End If
                        End If
                        ' A feed that fails ends the composite's feeds, so its flag stays False
                        ' and the composite is rolled back below.
                        If Not bCompositeNumberSaved Then Exit For
                    Next
                    ' Commit writes the composite's rows and logs the feedbank as changed through
                    ' cInit.UserLog. Rollback undoes every delete and insert this composite made
                    ' in the feedbank.
                    If bTransFlag Then
                        If bCompositeNumberSaved Then
                            oDatabase.CommitTrans()
                            Call cInit.UserLog.AddChangedFileToLog(oUserFeedbank.FeedbankName(0))
                        Else
                            oDatabase.RollbackTrans()
                            bAllCompositesSaved = False
                        End If
                    Else
                    End If
                Next iComposite
                ' The connection is closed before SaveCompositeAsFeed runs.
                oDatabase.CloseConnection()
                ' The flag here reflects only the last composite processed. SaveCompositeAsFeed
                ' therefore runs when that composite committed, even if an earlier one was rolled
                ' back. With no composites at all the flag stays False and it does not run.
                If bCompositeNumberSaved Then
                    bCompositeNumberSaved = SaveCompositeAsFeed()
                End If
                ' A composite rolled back above leaves the result False, though the composites
                ' after it were committed.
                bCompositeNumberSaved = bCompositeNumberSaved AndAlso bAllCompositesSaved

            End If
            oDatabase = Nothing
        Catch ex As Exception
            ' An exception at any step ends the whole feedbank with False and the localized save
            ' failure message.
            bCompositeNumberSaved = False
            msErrorMessage = mGlobal.GetLangString(StringID.Failure_Composite_Save)
            moException.HandleException(ex)
        Finally
            SaveCompositeToEachFeedbank = bCompositeNumberSaved
        End Try
    End Function


#End Region

End Class
