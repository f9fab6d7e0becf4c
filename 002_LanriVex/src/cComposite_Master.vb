Option Strict Off
Option Explicit On

Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports System.Data.SqlClient
Imports System.Collections.ObjectModel
Partial Public Class cComposite_Master
    Inherits cComposite
#Region " Constants "
    'Constants for master composite class
    Private Const msTable_composite As String = "Composite_Feeds_Data"
    Private Const msField_CompName As String = "Name"
    Private Const msField_SourceID As String = "SourceID"
    Private Const msField_MillID As String = "Mill_ID"
    Private Const msField_FeedName As String = "FeedName"
    Private Const msField_FeedSourceID As String = "FeedSourceID"
    Private Const msField_FeedMillID As String = "FeedMill_ID"
    ''' <summary>
    ''' The DM percentage is stored in the plain Percentage column, while the as-fed values use the
    ''' AsFed-prefixed columns.
    ''' </summary>
    Private Const msField_DMPercentage As String = "Percentage"
    Private Const msField_DMFeedAmount As String = "AsDMFeedAmount"
    Private Const msField_FedPercentage As String = "AsFedPercentage"
    Private Const msField_FedFeedAmount As String = "AsFedFeedAmount"
    Private Const msField_IsComposite As String = "IsComposite"
    Private Const msField_IsPurchased As String = "IsPurchased"
    Private Const msField_FdIndex As String = "FdIndex"
    Private Const msField_CompositeIndex As String = "CompIndex"
    Private Const msFeedLab As String = "Lab"
    Private Const msFeedLabSampleID As String = "LabSampleID"
    Private Const msSampleSubmissionDate As String = "LabSubmissionDate"
    Private Const msFeedTAG_ID As String = "TAG_ID"
    Private Const msFeedALT_ID_1 As String = "ALT_ID_1"
    Private Const msFeedALT_ID_2 As String = "ALT_ID_2"
    Private Const msFeedALT_ID_3 As String = "ALT_ID_3"
    Private Const msFeedALT_ID_4 As String = "ALT_ID_4"
    Private Const msFeedProduct_Type As String = "Product_Type"
    ''' <summary>
    ''' This has the same column name as msFeedProduct_Type, and the TAG_ID and ALT_ID constants are
    ''' paired the same way. Changing one of a pair alone makes the two refer to different columns.
    ''' </summary>
    Private Const msField_Product_Type As String = "Product_Type"
    Private Const msField_TAG_ID As String = "TAG_ID"
    Private Const msField_ALT_ID_1 As String = "ALT_ID_1"
    Private Const msField_ALT_ID_2 As String = "ALT_ID_2"
    Private Const msField_ALT_ID_3 As String = "ALT_ID_3"
    Private Const msField_ALT_ID_4 As String = "ALT_ID_4"
    Private Const msJALNENEX_ID As String = "JALNENEX_SourceID"
    Private Const msJALNENEX_Name As String = "JALNENEX_Name"
    Private Const msJALNENEX_CreateDate As String = "JALNENEX_CreateDate"
    Private Const msDisplay_Formula As String = "Display_Formula"
    Private Const msIWP As String = "IndependentWorkingPrice"
    Private Const msDensity As String = "Density"
#End Region
#Region " Variable Declarations "
    'Declaration of private variables
    Private moMillIdsToGetComposites As DataTable
    Private moException As cException
    Private moGlobalGen As cGlobalGen
    Private moCompositeData As DataTable

    Private moFeedTable As DataTable
    Private muDoCalculationFor As CalculationAsPer
    Private moCompositeDataToGet As DataTable
    Private moDummyDataTable As DataTable
    Private moFeedDataToGetComposite As DataTable
    Private moCompositeAsFeed As DataTable
    Private msDefaultMill As String
    Private moFeedsInComposites As cFeed_Master
    Private mbImportWorkingPrice As Boolean
    Private moLogDetls As cLogDetails
    Private mnFBVersion As Single
    Private muSourceOfComposite As SourceForFeed
#End Region
#Region " Events "
    'Event to show the messages
    Public Event ShowMessage As ShowMessageEventHandler
#End Region
#Region " Properties "
    Public WriteOnly Property SourceOFComposite() As SourceForFeed
        Set(ByVal value As SourceForFeed)
            muSourceOfComposite = value
        End Set
    End Property
    Public WriteOnly Property DocalculationForReport As Boolean
        Set(ByVal Value As Boolean)
            mbDoCalculationForReport = Value
        End Set
    End Property
    Friend WriteOnly Property DoNotSaveCompositeAsFeed As Boolean
        Set(ByVal Value As Boolean)
            mbDoNotSaveCompoaiteAsFeed = Value
        End Set
    End Property
    Public WriteOnly Property MillIDToGetComposites As String
        Set(ByVal value As String)
            msMillIDToGetComposite = value
        End Set
    End Property
    Friend WriteOnly Property FeedsToGetComposite As DataTable
        Set(ByVal value As DataTable)
            moFeedDataToGetComposite = value
        End Set
    End Property
    ''' <summary>
    ''' sets the edit status of the composite
    ''' </summary>
    Public WriteOnly Property IsCompositeEdited(ByVal iCompIndex As Integer) As Boolean
        Set(ByVal value As Boolean)
            ' Invalid indexes are ignored without any error or message, as in all the indexed
            ' setters of this class.
            If ValidateCompositeIndex(iCompIndex) Then
                Dim uCompDetails As MasterCompositesDetails
                ' The entry is copied out, changed and stored back into the same slot so the
                ' collection holds the new flag; FeedDetails and AddFeedInComposite use the same
                ' read, change and store-back order.
                uCompDetails = mColMasterComposites.Item(iCompIndex)
                uCompDetails.bIsCompositeEdited = value
                mColMasterComposites.Item(iCompIndex) = uCompDetails
            End If
        End Set
    End Property
    Public ReadOnly Property CompositeIndex(ByVal iCompIndex As Integer) As Integer
        Get
            If ValidateCompositeIndex(iCompIndex) Then
                ' For an invalid index, nothing is assigned and the property returns the type's
                ' default. That is 0 here, the default Date in CompositeStoredDate, and 0 for the
                ' prices and counts.
                CompositeIndex = mColMasterComposites.Item(iCompIndex).iCompositeIndex
            End If
        End Get
    End Property
    Public ReadOnly Property CompositeStoredDate(ByVal iCompIndex As Integer) As Date
        Get
            If ValidateCompositeIndex(iCompIndex) Then
                CompositeStoredDate = mColMasterComposites.Item(iCompIndex).dtCompositeStoredDate
            End If
        End Get
    End Property
    ''' <summary>
    ''' Gets the Composite Batch Price as DM i(n chager per Kg)
    ''' </summary>
    Public ReadOnly Property TotalCompositePrice_AsDM(ByVal iCompIndex As Integer) As Single
        Get
            If ValidateCompositeIndex(iCompIndex) Then
                TotalCompositePrice_AsDM = mColMasterComposites.Item(iCompIndex).nCompositePrice_AsDM
            End If
        End Get
    End Property
    ''' <summary>
    ''' Gets Composite Batch Price as FED (in change per Kg)
    ''' </summary>
    Public ReadOnly Property TotalCompositePrice_AsFED(ByVal iCompIndex As Integer) As Single
        Get
            If ValidateCompositeIndex(iCompIndex) Then
                TotalCompositePrice_AsFED = mColMasterComposites.Item(iCompIndex).nCompositePrice_AsFED
            End If
        End Get
    End Property
    ''' <summary>
    ''' Sets the composite datatble to be exported
    ''' </summary>
    Public WriteOnly Property CompositeDataToGetComposites() As DataTable
        Set(ByVal Value As DataTable)
            moCompositeDataToGet = Value
        End Set
    End Property
    ''' <summary>
    ''' sets the type of calculation i.e. do we calulate on Feed level or work Level
    ''' </summary>
    Public WriteOnly Property CalculationMode() As CalculationAsPer
        Set(ByVal value As CalculationAsPer)
            muDoCalculationFor = value
        End Set
    End Property
    ''' <summary>
    ''' Feed level compostion as per DM handling
    ''' </summary>
    Public Property FeedPercentageValue_DM(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                FeedPercentageValue_DM = mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedPercentageValue_DM(iFeedIndex)
            End If
        End Get
        Set(ByVal value As Single)
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                ' This setter writes straight through oCompFeedDetails; unlike IsCompositeEdited,
                ' the composite entry is not stored back.
                mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedPercentageValue_DM(iFeedIndex) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' DM feed Amount
    ''' </summary>
    Public Property FeedAmount_DM(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                FeedAmount_DM = mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedAmount_DM(iFeedIndex)
            End If
        End Get
        Set(ByVal value As Single)
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedAmount_DM(iFeedIndex) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Feed level compostion as per FED handling
    ''' </summary>
    Public Property FeedPercentageValue_AsFed(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                FeedPercentageValue_AsFed = mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedPercentageValue_AsFed(iFeedIndex)
            End If
        End Get
        Set(ByVal value As Single)
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedPercentageValue_AsFed(iFeedIndex) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' FED feed amount
    ''' </summary>
    Public Property FeedAmount_AsFed(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                FeedAmount_AsFed = mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedAmount_AsFed(iFeedIndex)
            End If
        End Get
        Set(ByVal value As Single)
            If ValidateCompFeedIndex(iCompIndex, iFeedIndex) Then
                mColMasterComposites.Item(iCompIndex).oCompFeedDetails.FeedAmount_AsFed(iFeedIndex) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the feed value of the composite
    ''' </summary>
    Public Property FeedDetails(ByVal iCompIndex As Integer) As cCompositeFeed
        Get
            Dim oFeed As cCompositeFeed = Nothing
            If ValidateCompositeIndex(iCompIndex) Then
                oFeed = mColMasterComposites.Item(iCompIndex).oCompFeedDetails
            End If
            FeedDetails = oFeed
        End Get
        Set(ByVal value As cCompositeFeed)
            Dim uCompDetails As MasterCompositesDetails
            If ValidateCompositeIndex(iCompIndex) Then
                uCompDetails = mColMasterComposites.Item(iCompIndex)
                uCompDetails.oCompFeedDetails = value
                mColMasterComposites.Item(iCompIndex) = uCompDetails
            End If
        End Set
    End Property
    Public WriteOnly Property MillIDsToGetCompositeDetails() As DataTable
        Set(ByVal value As DataTable)
            moMillIdsToGetComposites = value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property
    Public ReadOnly Property NoOfCompositesInMasterFeedbank() As Integer
        Get
            ' Returns 0 when the collection has not been created.
            If mColMasterComposites IsNot Nothing Then
                NoOfCompositesInMasterFeedbank = mColMasterComposites.Count
            End If
        End Get
    End Property
    ''' <summary>
    ''' returns the number of feeds in module of composites
    ''' </summary>
    Public ReadOnly Property NoOfFeedsInComposites(ByVal iCompIndex As Integer) As Integer
        Get
            If ValidateCompositeIndex(iCompIndex) Then
                ' Returns 0 for an invalid composite index, which looks the same as a composite
                ' with no feeds.
                NoOfFeedsInComposites = mColMasterComposites.Item(iCompIndex).oCompFeedDetails.NoOfFeedsInComposites
            End If
        End Get
    End Property

    Public Property TotalCompositeAmount() As Single
        Get
            ' A single batch weight is kept for the whole object, not one per composite index.
            TotalCompositeAmount = mnTotalBatchWeight
        End Get
        Set(ByVal value As Single)
            mnTotalBatchWeight = value
        End Set

    End Property
    ''' <summary>
    ''' Property to get the total batch amount as FED
    ''' </summary>
    Public Property TotalCompositeAmount_FED() As Single
        Get
            TotalCompositeAmount_FED = mnTotalBatchWeight_FED
        End Get
        Set(ByVal value As Single)
            mnTotalBatchWeight_FED = value
        End Set
    End Property
    ''' <summary>
    ''' path of the library
    ''' </summary>
    Public WriteOnly Property JALNENEXLibraryPath As String
        Set(ByVal value As String)
            msJALNENEXLibraryPath = value
        End Set

    End Property
    Public WriteOnly Property SaveFeedsToMasterFeedbank As Boolean
        Set(ByVal value As Boolean)
            mbSaveFeedsToMasterFeedbank = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the feeds datatable in composite
    ''' </summary>
    Public ReadOnly Property FeedsDataTableInComposite(ByVal iCompIndex As Integer)
        Get
            If ValidateCompositeIndex(iCompIndex) Then
                ' The property has no As clause, so it returns Object. It hands back the
                ' composite's own DataTable rather than a copy, and Nothing for an invalid index.
                FeedsDataTableInComposite = mColMasterComposites.Item(iCompIndex).oFeedDatatable
            Else
                'if composite at given index is not present then do noting
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns feeds in composite, this is used when new feed is imported and we have to show what are the feeds in 
    ''' composites to user so that user can select appropriate composite to add the current feed
    ''' </summary>
    Public ReadOnly Property FeedsInCompositeFromLibrary() As cFeed_Master
        Get
            FeedsInCompositeFromLibrary = moFeedsInComposites
        End Get
    End Property
    'This property was added on 26th feb. 2008 to include or exclude the composite while getting composites
    Public WriteOnly Property IncludeCompositeWithinComposites() As Boolean
        Set(ByVal Value As Boolean)
            mbIncludeCompositewithinComposites = Value
        End Set
    End Property
    ''' <summary>
    ''' Property defined to get the current working price field
    ''' </summary>
    Public WriteOnly Property ImportWorkingPrice() As Boolean
        Set(ByVal Value As Boolean)
            mbImportWorkingPrice = Value
        End Set
    End Property
    ''' <summary>
    ''' Property to import the 3 deom 17 levels into 1 level 
    ''' as per mass -Mass calculation as per the Ruminant
    ''' </summary>
    Public WriteOnly Property ImportMixInMix() As Boolean
        Set(ByVal value As Boolean)
            mbImportMixInMix = value
        End Set
    End Property
#End Region
#Region " Methods "
    ''' <summary>
    ''' Deleting the composite from the master feedbank 
    ''' </summary>
    ''' <param name="sCompositeName">string the name of the composite which is to be deleted</param>
    ''' <param name="sCompositeMillID">the composite mill id of the composite to be deleted </param>
    ''' <param name="sCompositeSourceID">source id of the composite to be deleted</param>
    ''' <returns>True if composite is deleted successfully else fasle</returns>
    ''' <remarks></remarks>
    Public Overloads Function DeleteComposite(ByVal sCompositeName As String, ByVal sCompositeMillID As String, ByVal sCompositeSourceID As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim sSQL As String = ""
        Dim bConnIsOpen As Boolean = False
        Dim iPosition As Integer = 0
        Dim uCompDetails As New MasterCompositesDetails
        Dim sSelect As String = ""
        Dim oFoundRows() As DataRow
        Dim bTransStarted As Boolean = False
        Try
            ' Values go through QuotedString; the table and column names come from the constants
            ' above.
            sSQL = "DELETE FROM " & msTable_composite & " WHERE " & msField_CompName & " = " & moGlobalGen.QuotedString(sCompositeName, False) & " AND " & msField_MillID & "=" & moGlobalGen.QuotedString(sCompositeMillID, False) & " AND " & msField_SourceID & "=" & moGlobalGen.QuotedString(sCompositeSourceID, False)

            ' When the composite is not found, iPosition keeps 0 and uCompDetails keeps a new
            ' empty value. The database deletes below still run, because the composite may exist
            ' in the tables without being loaded into the collection.
            If IsCompositeExits(sCompositeName, sCompositeMillID, sCompositeSourceID, iPosition) Then 'If the composite is available, need to find out the index of that composite
                uCompDetails = Nothing
                uCompDetails = mColMasterComposites.Item(iPosition) 'Backing up the details of composite if something goes wrong
            End If

            With cInit.Database
                If .OpenConnection Then
                    ' Both DELETE statements run inside one transaction, so Composite_Feeds_Data
                    ' and Composite_feeds are committed or rolled back together.
                    .BeginTrans()   'Start the transaction
                    bTransStarted = True
                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL) 'If the composite is exists. when the user MERGE Composite first time another library.
                    If .ErrorMsg = "" Then 'If no error carry on with the next table, 
                        bReturnValue = True
                        'delete the feeds from the composite data table.
                        sSelect = "Name= " & moGlobalGen.QuotedString(sCompositeName, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(sCompositeMillID, False) & " AND SourceID=" & moGlobalGen.QuotedString(sCompositeSourceID, False)
                        ' The in-memory rows are deleted and accepted before the second DELETE
                        ' runs, so a rollback of that DELETE does not bring them back into
                        ' moCompositeData.
                        If moCompositeData IsNot Nothing Then
                            oFoundRows = moCompositeData.Select(sSelect)
                            If oFoundRows IsNot Nothing Then
                                If oFoundRows.Length > 0 Then
                                    For Each oFoundRow As DataRow In oFoundRows
                                        oFoundRow.Delete()
                                    Next
                                End If
                            End If
                            ' AcceptChanges physically removes the rows marked Deleted; until then
                            ' they would still count in Rows.Count and sit in the table as Deleted
                            ' rows.
                            moCompositeData.AcceptChanges()
                        End If
                        If bReturnValue Then
                            ' The second table's name is written out here rather than taken from a
                            ' constant. The filter uses the same three columns as the first
                            ' DELETE.
                            sSQL = "DELETE FROM Composite_feeds WHERE " & msField_CompName & " = " & moGlobalGen.QuotedString(sCompositeName, False) & " AND " & msField_MillID & "=" & moGlobalGen.QuotedString(sCompositeMillID, False) & " AND " & msField_SourceID & "=" & moGlobalGen.QuotedString(sCompositeSourceID, False)
                            .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)   'If the composite is exists. when the user MERGE Composite first time another library.
                            If .ErrorMsg = "" Then 'If no error carry on with the next table, 
                                bReturnValue = True
                            Else
                                bReturnValue = False
                            End If
                        End If
                        If bTransStarted Then
                            If bReturnValue Then
                                .CommitTrans()
                                ' The master feedbank is logged as changed only after a successful
                                ' commit.
                                cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                            Else
                                .RollbackTrans()    'If any error occurs then rollback the transaction
                            End If
                            ' Clearing the flag stops the Finally block from committing or rolling
                            ' back a second time.
                            bTransStarted = False
                        End If
                    Else 'If any error occurs then showing the error message
                        bReturnValue = False
                        msErrorMessage = GetLangString(71)
                    End If
                    ' The connection is closed on both the success and failure paths once it has
                    ' been opened.
                    .CloseConnection()
                    bConnIsOpen = False
                Else
                    msErrorMessage = .ErrorMsg
                End If
            End With
            'If the composite is deleted from the master feedbank and feedbank . we need to delete the composite in the "FB_Composite_Feeds" table also.

            If bReturnValue Then
                ' This step runs after the commit and outside the transaction, so its failure
                ' returns False but does not undo the table deletes.
                bReturnValue = DeleteCompositeAsFeed(iPosition)
            End If
            If bReturnValue Then
                'once the composite is deleted from the database the comopisite should also be removed from the Colection
                If mColMasterComposites IsNot Nothing Then
                    If mColMasterComposites.Count > 0 Then 'might be possible that composite are added in collection but not saved in to feedbank
                        ' The collection entry is removed only when the index-based delete
                        ' succeeds. Remove then returns False if no entry equals the saved
                        ' details.
                        If DeleteComposite(iPosition) Then
                            bReturnValue = mColMasterComposites.Remove(uCompDetails)
                        End If
                        If bReturnValue Then
                            If moCompositeAsFeed IsNot Nothing Then

                                If moCompositeAsFeed.Rows.Count > 0 Then
                                    ' Keeps CompIndex values in step with the collection after the
                                    ' removal. For example, removing position 2 turns CompIndex 3
                                    ' and 4 into 2 and 3, while rows at 0 to 2 are left alone.
                                    oFoundRows = moCompositeAsFeed.Select(msField_CompositeIndex & " > " & iPosition)
                                    If oFoundRows.Length > 0 Then
                                        For Each uRow As DataRow In oFoundRows
                                            ' With Option Strict Off, the Object cell is converted
                                            ' for the subtraction at run time; a non-numeric value
                                            ' here throws, and the Catch then makes the method
                                            ' return False.
                                            uRow.Item(msField_CompositeIndex) = uRow.Item(msField_CompositeIndex) - 1
                                        Next
                                    End If
                                    moCompositeAsFeed.AcceptChanges()
                                End If
                            End If
                            ' UPDATE COMPOSITE INDEX IN '' TABLE COMPOSITE_FEEDS_DATA
                            If moCompositeData IsNot Nothing Then 'update composite_feeds_data
                                If moCompositeData.Rows.Count > 0 Then
                                    oFoundRows = moCompositeData.Select(msField_CompositeIndex & " > " & iPosition)
                                    If oFoundRows.Length > 0 Then
                                        For Each uRow As DataRow In oFoundRows
                                            uRow.Item(msField_CompositeIndex) = uRow.Item(msField_CompositeIndex) - 1
                                        Next
                                    End If
                                End If
                            End If
                            ' This accepts the CompIndex updates so the changed rows are no longer
                            ' marked Modified.
                            moCompositeData.AcceptChanges()
                        End If
                    Else
                        ' An empty collection still counts as success, because the database
                        ' deletes have already been committed.
                        bReturnValue = True
                    End If
                Else
                    bReturnValue = True
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
            bReturnValue = False
        Finally
            uCompDetails = Nothing
            ' The flag is still set here only if an exception left the transaction open. The Catch
            ' has already set bReturnValue to False, so that path rolls back and closes the
            ' connection.
            If bTransStarted Then
                If bReturnValue Then
                    cInit.Database.CommitTrans()
                Else
                    cInit.Database.RollbackTrans() 'If any error occurs then rollback the transaction
                End If
                cInit.Database.CloseConnection()
            End If
            DeleteComposite = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Unlike DeleteComposite, this method acts only when the composite is found in the collection,
    ''' and returns False otherwise. It leaves the collection entry and every CompIndex in place, so
    ''' the composite keeps its position.
    ''' </summary>
    Public Function DeleteCompositeWhileOverwriting(ByVal sCompositeName As String, ByVal sCompositeMillID As String, ByVal sCompositeSourceID As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim sSQL As String = ""
        Dim bConnIsOpen As Boolean = False
        Dim iPosition As Integer = 0
        Dim uCompDetails As New MasterCompositesDetails
        Dim sSelect As String = ""
        Dim oFoundRows() As DataRow
        Dim bTransStarted As Boolean = False
        Try
            sSQL = "DELETE FROM " & msTable_composite & " WHERE " & msField_CompName & " = " & moGlobalGen.QuotedString(sCompositeName, False) & " AND " & msField_MillID & "=" & moGlobalGen.QuotedString(sCompositeMillID, False) & " AND " & msField_SourceID & "=" & moGlobalGen.QuotedString(sCompositeSourceID, False)
            If IsCompositeExits(sCompositeName, sCompositeMillID, sCompositeSourceID, iPosition) Then 'If the composite is available, need to find out the index of that composite
                uCompDetails = Nothing
                uCompDetails = mColMasterComposites.Item(iPosition) 'Backing up the details of composite if something goes wrong
                With cInit.Database
                    If .OpenConnection Then
                        .BeginTrans()   'Start the transaction
                        bTransStarted = True
                        .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL) 'If the composite is exists. when the user MERGE Composite first time another library.
                        If .ErrorMsg = "" Then 'If no error carry on with the next table, 
                            bReturnValue = True
                            'delete the feeds from the composite data table.
                            sSelect = "Name= " & moGlobalGen.QuotedString(sCompositeName, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(sCompositeMillID, False) & " AND SourceID=" & moGlobalGen.QuotedString(sCompositeSourceID, False)

                            If moCompositeData IsNot Nothing Then
                                oFoundRows = moCompositeData.Select(sSelect)
                                If oFoundRows IsNot Nothing Then
                                    If oFoundRows.Length > 0 Then
                                        For Each oFoundRow As DataRow In oFoundRows
                                            oFoundRow.Delete()
                                        Next
                                    End If
                                End If
                                moCompositeData.AcceptChanges()
                            End If
                            If bReturnValue Then
                                sSQL = "DELETE FROM Composite_feeds WHERE " & msField_CompName & " = " & moGlobalGen.QuotedString(sCompositeName, False) & " AND " & msField_MillID & "=" & moGlobalGen.QuotedString(sCompositeMillID, False) & " AND " & msField_SourceID & "=" & moGlobalGen.QuotedString(sCompositeSourceID, False)
                                .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)   'If the composite is exists. when the user MERGE Composite first time another library.
                                If .ErrorMsg = "" Then 'If no error carry on with the next table, 
                                    bReturnValue = True
                                Else
                                    bReturnValue = False
                                End If
                            End If
                            If bTransStarted Then
                                If bReturnValue Then
                                    .CommitTrans()
                                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                                Else
                                    .RollbackTrans()    'If any error occurs then rollback the transaction
                                End If
                                bTransStarted = False
                            End If
                        Else 'If any error occurs then showing the error message
                            bReturnValue = False
                            msErrorMessage = GetLangString(71)
                        End If
                        .CloseConnection()
                        bConnIsOpen = False
                    Else
                        msErrorMessage = .ErrorMsg
                    End If
                End With
                'If the composite is deleted from the master feedbank and feedbank . we need to delete the composite in the "FB_Composite_Feeds" table also.
                If bReturnValue Then
                    bReturnValue = DeleteCompositeAsFeed(iPosition)
                End If
                If moCompositeAsFeed IsNot Nothing Then
                    ' No indexes are shifted here; the call only accepts whatever
                    ' DeleteCompositeAsFeed changed in moCompositeAsFeed.
                    moCompositeAsFeed.AcceptChanges()
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
            bReturnValue = False
        Finally
            uCompDetails = Nothing
            If bTransStarted Then
                If bReturnValue Then
                    cInit.Database.CommitTrans()
                Else
                    cInit.Database.RollbackTrans() 'If any error occurs then rollback the transaction
                End If
                cInit.Database.CloseConnection()
            End If
            DeleteCompositeWhileOverwriting = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Function to add a composite in main feedbank
    ''' </summary>
    ''' <param name="iCompIndex">index of the composite thta will te added in the main feedbank</param>
    ''' <param name="sCompositeName">string name of the comopisite</param>
    ''' <param name="sCompositeMillID">mill if of the composite</param>
    ''' <param name="sCompositeSourceID">source id of the composite</param>
    ''' <returns>true if compoite is added to the main feedbank else false</returns>
    ''' <remarks></remarks>
    Public Overloads Function AddComposite(ByRef iCompIndex As Integer, ByVal sCompositeName As String, ByVal sCompositeMillID As String, ByVal sCompositeSourceID As String) As Boolean
        Dim bReturnValue As Boolean = False
        Try
            ' The base method takes the source ID before the mill ID, which is the reverse of this
            ' method's parameter order. iCompIndex is passed ByRef and comes back as the slot the
            ' base assigned.
            If MyBase.AddComposite(iCompIndex, sCompositeName, sCompositeSourceID, sCompositeMillID) Then
                'This step is executed when the user tries to get a composite form the JALNENEX library to a local one
                'but composite with same name element code and millID is already present
                Dim uCompositeDetails As New MasterCompositesDetails
                ' A newly added composite starts out marked as edited.
                uCompositeDetails.bIsCompositeEdited = True
                uCompositeDetails.oCompFeedDetails = New cCompositeFeed
                uCompositeDetails.iCompositeIndex = iCompIndex
                Me.CompositeName(iCompIndex) = sCompositeName
                Me.CompositeMillID(iCompIndex) = sCompositeMillID
                Me.CompositeSourceID(iCompIndex) = sCompositeSourceID
                bReturnValue = True
                ' The entry is appended last, while other members look it up by the same
                ' iCompIndex returned above.
                mColMasterComposites.Add(uCompositeDetails)
            Else
                bReturnValue = False
            End If
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(72)
            moException.HandleException(ex)
        Finally
            AddComposite = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' function to add the feed to the composites
    ''' </summary>
    ''' <param name="iCompIndex">index of the composite</param>
    ''' <param name="iFeedIndex">index of the feed to be added returns after adding the feed successfully</param>
    ''' <param name="sFeedName">name of the feed</param>
    ''' <param name="sFeedMillId">Mill id of the feed</param>
    ''' <param name="sFeedSourceID">Source id of the feed</param>
    ''' <returns>True if the feed is added successfully else False.</returns>
    ''' <remarks></remarks>
    Public Function AddFeedInComposite(ByVal iCompIndex As Integer, ByRef iFeedIndex As Integer, ByVal sFeedName As String, ByVal sFeedMillId As String, ByVal sFeedSourceID As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim uCompositeDetails As MasterCompositesDetails
        Dim sSelect As String
        Dim uFeeds() As DataRow
        Try
            If ValidateCompositeIndex(iCompIndex) Then
                ' AddFeed also takes the source ID before the mill ID. iFeedIndex is ByRef and
                ' returns the new feed's slot.
                bReturnValue = mColMasterComposites.Item(iCompIndex).oCompFeedDetails.AddFeed(iFeedIndex, sFeedName, sFeedSourceID, sFeedMillId)
                If bReturnValue Then
                    uCompositeDetails = mColMasterComposites.Item(iCompIndex)
                    If mColMasterComposites.Item(iCompIndex).oFeedDatatable Is Nothing Then
                        uCompositeDetails.oFeedDatatable = New DataTable
                        ' Clone copies moFeedTable's columns but no rows, so the first feed of a
                        ' composite starts from an empty table with the feedbank schema.
                        uCompositeDetails.oFeedDatatable = moFeedTable.Clone
                    Else
                    End If
                    sSelect = "Name=" & moGlobalGen.QuotedString(sFeedName, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(sFeedMillId, False) & " AND SourceID=" & moGlobalGen.QuotedString(sFeedSourceID, False)
                    uFeeds = uCompositeDetails.oFeedDatatable.Select(sSelect)
                    ' A row is added only when no row with the same name, mill ID and source ID
                    ' exists, so adding a feed twice leaves one row in oFeedDatatable.
                    If uFeeds.Length > 0 Then
                    Else
                        Dim uFeedDr As DataRow
                        uFeedDr = uCompositeDetails.oFeedDatatable.NewRow
                        With uFeedDr
                            ' In the feed table the "Name" column holds the feed name, the same
                            ' column constant used for composite names.
                            .Item(msField_CompName) = sFeedName
                            .Item(msField_MillID) = sFeedMillId
                            .Item(msField_SourceID) = sFeedSourceID
                        End With
                        uCompositeDetails.oFeedDatatable.Rows.Add(uFeedDr)
                    End If
                    mColMasterComposites.Item(iCompIndex) = uCompositeDetails
                End If

            End If
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(73)
            moException.HandleException(ex)
        Finally
            AddFeedInComposite = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' function to add the feed to the composites
    ''' </summary>
    ''' <param name="uMasterComposite">details of the composite</param>
    ''' <param name="sFeedName">name of the feed</param>
    ''' <param name="sFeedMillId">Mill id of the feed</param>
    ''' <param name="sFeedSourceID">Source id of the feed</param>
    ''' <returns>True if the feed is added successfully else False.</returns>
    ''' <remarks></remarks>
    Private Function AddFeedInComposite(ByRef uMasterComposite As MasterCompositesDetails,
                                        ByVal sFeedName As String, ByVal sFeedMillId As String, ByVal sFeedSourceID As String) As Boolean
        ' uMasterComposite is ByRef, so a newly created feed table reaches the caller's variable.
        ' The feed index from AddFeed is kept only in a local and is lost on return.
        Dim bReturnValue As Boolean = False
        Dim sSelect As String
        Dim uFeeds() As DataRow
        Dim iFeedIndex As Integer
        Try

            bReturnValue = uMasterComposite.oCompFeedDetails.AddFeed(iFeedIndex, sFeedName, sFeedSourceID, sFeedMillId)
            If bReturnValue Then
                If uMasterComposite.oFeedDatatable Is Nothing Then
                    uMasterComposite.oFeedDatatable = New DataTable
                    uMasterComposite.oFeedDatatable = moFeedTable.Clone
                Else
                End If
                sSelect = "Name=" & moGlobalGen.QuotedString(sFeedName, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(sFeedMillId, False) & " AND SourceID=" & moGlobalGen.QuotedString(sFeedSourceID, False)
                uFeeds = uMasterComposite.oFeedDatatable.Select(sSelect)
                If uFeeds.Length > 0 Then
                Else
                    Dim uFeedDr As DataRow
                    uFeedDr = uMasterComposite.oFeedDatatable.NewRow
                    With uFeedDr
                        .Item(msField_CompName) = sFeedName
                        .Item(msField_MillID) = sFeedMillId
                        .Item(msField_SourceID) = sFeedSourceID
                    End With
                    uMasterComposite.oFeedDatatable.Rows.Add(uFeedDr)
                End If
            End If
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(73)
            moException.HandleException(ex)
        Finally
            AddFeedInComposite = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' function to delete  gievn feed from the composite
    ''' </summary>
    ''' <param name="iCompIndex">index of the composite</param>
    ''' <param name="sFeedName">Feed name to be deleted</param>
    ''' <param name="sFeedMillId">Mill id of the feed</param>
    ''' <param name="sFeedSourceID">SOurce id of the feed</param>
    ''' <returns>True if feed is deleted from the composite</returns>
    ''' <remarks></remarks>
    Public Function DeleteFeedInComposite(ByVal iCompIndex As Integer, ByVal sFeedName As String, ByVal sFeedMillId As String, ByVal sFeedSourceID As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim sSelect As String
        Dim uFeeds() As DataRow
        Dim uCompDetls As MasterCompositesDetails
        Dim iFeedIndex As Integer
        Try
            If ValidateCompositeIndex(iCompIndex) Then
                uCompDetls = mColMasterComposites.Item(iCompIndex)
                sSelect = "Name=" & moGlobalGen.QuotedString(sFeedName, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(sFeedMillId, False) & " AND SourceID=" & moGlobalGen.QuotedString(sFeedSourceID, False)
                ' If the composite has no feed table yet, Select throws, and the Catch returns
                ' False with message 74.
                uFeeds = uCompDetls.oFeedDatatable.Select(sSelect)
                If uFeeds.Length > 0 Then
                    ' Only the first matching row is deleted. When no row matches,
                    ' oCompFeedDetails is not touched and the method returns False.
                    uFeeds(0).Delete()
                    bReturnValue = True
                    ' The result stays True when the row was found in the table but cCompositeFeed
                    ' does not hold the feed.
                    If uCompDetls.oCompFeedDetails.IsFeedExits(sFeedName, sFeedMillId, sFeedSourceID, iFeedIndex) Then
                        ' DeleteFeed takes the source ID before the mill ID.
                        bReturnValue = uCompDetls.oCompFeedDetails.DeleteFeed(sFeedName, sFeedSourceID, sFeedMillId)
                    End If
                    uCompDetls.oFeedDatatable.AcceptChanges()
                Else

                End If
                mColMasterComposites.Item(iCompIndex) = uCompDetls
            End If
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(74)
            moException.HandleException(ex)
        Finally
            DeleteFeedInComposite = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' function to get a composites datatable by adding only name , millid and sourceid fields
    ''' </summary>
    ''' <returns>Datatable having only name,mill id and source id of feed</returns>
    ''' <remarks></remarks>
    Public Function GetCloneTableForComposite() As DataTable
        Try
            ' The same DataTable instance is returned on every call, so each call clears the rows
            ' of any table an earlier caller still holds. The three columns are created untyped,
            ' which makes them String.
            If moDummyDataTable Is Nothing Then
                moDummyDataTable = New DataTable
                moDummyDataTable.Columns.Add(New DataColumn(msField_CompName))
                moDummyDataTable.Columns.Add(New DataColumn(msField_MillID))
                moDummyDataTable.Columns.Add(New DataColumn(msField_SourceID))
            Else
                ' Clear removes the rows but keeps the three columns, so the schema is built only
                ' once.
                moDummyDataTable.Clear()
            End If
            moDummyDataTable.AcceptChanges()
        Catch ex As Exception
            moDummyDataTable.Clear()
            moException.HandleException(ex)
        Finally
            GetCloneTableForComposite = moDummyDataTable
        End Try
    End Function
#End Region
End Class
