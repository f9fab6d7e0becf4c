' Holds the master feed bank as a list of MasterFeeds entries in muaMasterFeeds and exposes each
' entry's flags through indexed properties that take a list position. Write-only properties store
' the selection inputs, such as source, mill IDs, feed types, search string and file names, in
' fields for later use. The counting functions run COUNT queries against the feed tables. AddFeed
' uses IsFeedsAvailableAllTables to decide whether a feed is new, passes a new feed to the base
' cFeed.AddFeed, and then appends a MasterFeeds entry whose stored index equals its list position.
' GetFeedDetails picks one of three fetch routines from the source chosen through
' SourceToGetFeeds.
Option Strict Off
Option Explicit On

Imports LanriVex.General_Functions
Imports LanriVex.mGlobal
Imports System.Collections.ObjectModel

Partial Public Class cFeed_Master
    Inherits cFeed


#Region "Declare objects and Variables (Master Feed Class)"
#Region "Module level Objects   "
#End Region
#Region "Module level variables"
#End Region

#End Region
#Region "Events"

    Public Event DisplayMessage As DisplayMessageEventHandler
#End Region
#Region "Properties (Master Feed Class)"
    ''' <summary>
    ''' Check If the current feed is New feed or not
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 6/7/2005	Created
    ''' </history>
    Public Property IsNewFeed(ByVal iFeedIndex As Integer) As Boolean
        Get
            ' The index goes straight to muaMasterFeeds.Item with no range check, so a position
            ' outside the list fails inside Item. Every indexed getter below works the same way.
            IsNewFeed = muaMasterFeeds.Item(iFeedIndex).bIsNewFeed
        End Get
        Set(ByVal Value As Boolean)
            ' The entry is copied into a local, changed, and stored back at the same position. If
            ' MasterFeeds is a structure, skipping the store-back would lose the change, because
            ' only the local copy would be edited. Every indexed setter below follows this read,
            ' change and store-back order.
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsNewFeed = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' To Get or Set the flag to indicate if 'Chemical Components (Unit)' is required or not 
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 11/5/04	Created
    ''' </history>
    Public WriteOnly Property IsChemicalComponentRequired() As Boolean
        Set(ByVal Value As Boolean)
            ' Only stores the flag in mbGetChemicalComponentValue; setting it does no work by
            ' itself.
            mbGetChemicalComponentValue = Value
        End Set
    End Property
    ''' <summary>
    ''' To set the Feedbank name to get feeds
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks></remarks>
    ''' <history>
    ''' 11/02/2005	Created
    ''' </history>
    Public WriteOnly Property FeedbankName() As String
        Set(ByVal Value As String)
            msFeedbankName = Value
        End Set
    End Property
    ''' <summary>
    ''' To set the DataTable to get feeds
    ''' </summary>
    ''' <value>DataTable</value>
    ''' <remarks></remarks>
    ''' <history>
    ''' 11/02/2005	Created
    ''' </history>
    Public WriteOnly Property FeedsDataToGetFeeds() As DataTable
        Set(ByVal Value As DataTable)
            ' Keeps the caller's DataTable reference as it is. Later changes the caller makes to
            ' that table are seen through moFeedsToGet.
            moFeedsToGet = Value
        End Set
    End Property
    ''' <summary>
    ''' To set the List to get feeds
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks></remarks>
    ''' <history>
    ''' 11/02/2005	Created
    ''' </history>
    Public WriteOnly Property FeedListToGetFeeds() As String
        Set(ByVal Value As String)
            msFeedListToGetFeeds = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads or writes the iFeedIndex field stored inside the entry at list position iFeedIndex.
    ''' AddFeed makes the two equal, and setting a different value here makes them differ.
    ''' </summary>
    Public Property FeedIndex(ByVal iFeedIndex As Integer) As Integer
        Get
            FeedIndex = muaMasterFeeds.Item(iFeedIndex).iFeedIndex
        End Get
        Set(ByVal Value As Integer)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .iFeedIndex = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' Despite the property name, the value is read from and written to the bIsWeightedPriceofFeed
    ''' field.
    ''' </summary>
    Public Property IsWorkingPriceofFeed(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsWorkingPriceofFeed = muaMasterFeeds.Item(iFeedIndex).bIsWeightedPriceofFeed
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsWeightedPriceofFeed = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' The only guard is an empty-list check. On an empty list the value is silently dropped, but
    ''' on a non-empty list an out-of-range position still reaches Item and fails.
    ''' </summary>
    Public WriteOnly Property IsFeedEdited(ByVal iFeedIndex As Integer) As Boolean

        Set(ByVal Value As Boolean)
            If muaMasterFeeds.Count > 0 Then
                Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
                With udtFeed
                    .bIsFeedEdited = Value
                End With
                muaMasterFeeds.Item(iFeedIndex) = udtFeed
            End If
        End Set
    End Property
    ''' <summary>
    ''' AddFeed starts this and every other group-edited flag as True, so a newly added feed reports
    ''' each group as changed until a caller sets the flag to False.
    ''' </summary>
    Public Property IsGeneralGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsGeneralGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsGeneralValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsGeneralValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' Maps to bIsProtineValueChanged, spelled as in the field.
    ''' </summary>
    Public Property IsProtineGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsProtineGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsProtineValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsProtineValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' Same read, change and store-back pattern, here for bIsCHOValueChanged.
    ''' </summary>
    Public Property IsCHOGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsCHOGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsCHOValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsCHOValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    Public Property IsRatesGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsRatesGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsRatesValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsRatesValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' Maps to bIsAAValueChanged. AddFeed also sets it True for a new feed.
    ''' </summary>
    Public Property IsAAGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsAAGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsAAValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsAAValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    Public Property IsFATGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsFATGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsFATValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsFATValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    Public Property IsMineralGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsMineralGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsMineralValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsMineralValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    Public Property IsVitaminesGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsVitaminesGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsVitamineValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsVitamineValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' Maps to bIsBioAvailValueChanged, following the same pattern as the other group flags.
    ''' </summary>
    Public Property IsBioAvailsGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsBioAvailsGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsBioAvailValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsBioAvailValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    Public Property IsIDsGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsIDsGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsIDsValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsIDsValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    Public Property IsIDFAsGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsIDFAsGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsIDFAsValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsIDFAsValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' Maps to bIsOptimizeValueChanged. Like the other group properties, it has no empty-list
    ''' guard.
    ''' </summary>
    Public Property IsOptimizeGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsOptimizeGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsOptimizeValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsOptimizeValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    Public Property IsAdditivesGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsAdditivesGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsAdditivesValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsAdditivesValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property


    ''' <summary>
    ''' The Mycotoxin flag is also set True by AddFeed, so it belongs to the same set of group flags
    ''' even though it sits apart from them.
    ''' </summary>
    Public Property IsMycotoxinGroupEdited(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsMycotoxinGroupEdited = muaMasterFeeds.Item(iFeedIndex).bIsMycotoxinValueChanged
        End Get
        Set(ByVal Value As Boolean)
            Dim udtFeed As MasterFeeds = muaMasterFeeds.Item(iFeedIndex)
            With udtFeed
                .bIsMycotoxinValueChanged = Value
            End With
            muaMasterFeeds.Item(iFeedIndex) = udtFeed
        End Set
    End Property
    ''' <summary>
    ''' To set MillIDs for which the feeds need to be obtained
    ''' </summary>
    ''' <value>DataTable</value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 05/06/2005	Created
    ''' </history>
    Public WriteOnly Property MillIDsToGetFeed() As DataTable
        Set(ByVal Value As DataTable)
            ' Stores the caller's DataTable reference in moMillIDsToGetFeed without copying or
            ' checking it.
            moMillIDsToGetFeed = Value
        End Set
    End Property
    ''' <summary>
    ''' To set the Feed types for which the feeds need to be obtained
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 05/06/2005	Created
    ''' </history>
    Public WriteOnly Property FeedTypesToGetFeed() As DataTable
        Set(ByVal Value As DataTable)
            moFeedTypesToGetFeed = Value
        End Set
    End Property
    Public WriteOnly Property GroupIdsToGetFeedChemaiclComponent() As DataTable
        Set(ByVal Value As DataTable)
            ' Stores the table reference in moGroupIdsToGetFeedChemaiclComponent, named as in the
            ' field.
            moGroupIdsToGetFeedChemaiclComponent = Value
        End Set
    End Property
    Public WriteOnly Property SelectedFeedsToSaveInList() As DataTable
        Set(ByVal Value As DataTable)
            moSelectedFeedsToSaveInList = Value
        End Set
    End Property
    ''' <summary>
    ''' To set the Full Search String which is used to obtain the selected feeds
    ''' </summary>
    Public WriteOnly Property FeedSearchString() As String
        Set(ByVal Value As String)
            ' Stores the string as given; nothing here checks or escapes it.
            msFeedSearchString = Value
        End Set
    End Property

    ''' <summary>
    ''' to set JALNENEXLibrary Database path
    ''' </summary>
    ''' <value>String</value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 02/23/2005	Created
    ''' </history>

    Public WriteOnly Property JALNENEXLibraryPath() As String
        Set(ByVal Value As String)
            ' The path is written to the field msDataabsePath.
            msDataabsePath = Value
        End Set
    End Property

    ''' <summary>
    ''' To set the SourceForFeed to obtain the feeds 
    ''' </summary>
    ''' <value>SourceForFeed</value>
    ''' <returns>SourceForFeed</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 6/3/2005	Created
    ''' </history>

    Public WriteOnly Property SourceToGetFeeds() As mGlobal.SourceForFeed
        Set(ByVal Value As mGlobal.SourceForFeed)
            ' This value decides which fetch branch GetFeedDetails takes, so it must be set before
            ' that call.
            muSourceToGetFeeds = Value
        End Set
    End Property
    ''' <summary>
    ''' Name of the file to save the List
    ''' </summary>
    ''' <value>String(Filename)</value>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 02/23/2005	Created
    ''' </history>
    Public WriteOnly Property FileToSaveList() As String
        Set(ByVal Value As String)
            msFileToSaveList = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the count of feeds in Master class
    ''' </summary>
    ''' <value></value>
    ''' <returns>Long(collection count)</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 6/1/2005	Created
    ''' </history>
    Public ReadOnly Property NoOfFeedsInMasterFeedBank() As Long
        Get
            ' Returns the highest valid position, not the count. With 3 entries it returns 2, and
            ' with an empty list it returns -1.
            NoOfFeedsInMasterFeedBank = (muaMasterFeeds.Count - 1)

        End Get
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' AddFeed sets this to language string 198 when the feed already exists. Nothing in
            ' this file clears it, so an older message can remain after a later successful add.
            ErrorMessage = msErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' To set the Unit for search string(Name,Duplibch,Feedclass etc..)
    ''' </summary>
    ''' <value>SearchInColumn</value>
    ''' <remarks></remarks>
    ''' <history>
    ''' 6/3/2005	Created
    ''' </history>
    Public WriteOnly Property SearchInColumn() As mGlobal.SearchInColumn
        Set(ByVal Value As mGlobal.SearchInColumn)
            muSearchInColumn = Value
        End Set
    End Property
    ''' <summary>
    ''' To get the DataTable which contains all the fields of the Feed
    ''' </summary>
    ''' <value></value>
    ''' <returns>DataTable</returns>
    ''' <remarks>
    ''' If the GetFeedInfo or GetFeedChemicalComponent values are true,then the calculated 
    ''' values of chemical componenst along with mineral values will be added to the datatable
    ''' </remarks>
    ''' <history>
    ''' 05/20/2005	Created
    ''' </history>
    Public ReadOnly Property FeedsDataTable() As DataTable
        Get
            ' Returns the moFeed_Header object itself, not a copy, so changes a caller makes to
            ' the returned table affect the class's table.
            FeedsDataTable = moFeed_Header

        End Get
    End Property
    Public ReadOnly Property UpdatedDate(ByVal iFeedIndex As Integer) As Date
        Get
            ' Read-only view of the dtFeedDate field of the entry; no range check, as with the
            ' other indexed getters.
            UpdatedDate = muaMasterFeeds.Item(iFeedIndex).dtFeedDate
        End Get
    End Property
    Public WriteOnly Property ChangedValueOfStarch() As Single
        Set(ByVal Value As Single)
            ' Only stores the value in mnVal_Starch; no calculation runs on set.
            mnVal_Starch = Value
        End Set
    End Property
    Public WriteOnly Property ChangedValueOfCHO_B1_kd() As Single
        Set(ByVal Value As Single)
            mnVal_CHO_B1_kd = Value
        End Set
    End Property
    Public ReadOnly Property CalculatedValue_dStarch2() As Single
        Get
            ' Returns mnValCalculated_dStarch2 as stored; nothing in this file computes it.
            CalculatedValue_dStarch2 = mnValCalculated_dStarch2
        End Get
    End Property
    Public ReadOnly Property CalculatedValue_CHO_B1_kd() As Single
        Get
            CalculatedValue_CHO_B1_kd = mnValCalculated_CHO_B1_kd
        End Get
    End Property
    Public ReadOnly Property CalculatedValue_dStarch7() As Single
        Get
            CalculatedValue_dStarch7 = mnValCalculated_dStarch7
        End Get
    End Property
    Public ReadOnly Property CalculatedValue_Starch() As Single
        Get
            CalculatedValue_Starch = mnValCalculated_Starch
        End Get
    End Property


#End Region


#Region "Functions(Master class)"

    ''' <summary>
    ''' Checks the five feed tables in a fixed order and stops at the first table whose count is
    ''' zero. iCount receives the count of the last table queried. That is 0 for the table that
    ''' stopped the chain, or the Default_Jalnenex count when every table matched. If the connection
    ''' does not open, the result is False and iCount keeps the caller's value.
    ''' </summary>
    Function IsFeedsAvailableAllTables(Optional ByVal sWhereClause As String = "", Optional ByRef iCount As Integer = 0) As Boolean
        ' Defaults to False. The Finally block returns this flag, so an exception or a connection
        ' that will not open yields False.
        Dim bDataFound As Boolean = False
        Dim sSqlString As String = ""
        Dim bIsConnectionOnHere As Boolean = False
        Dim iFeedCount As Integer = 0

        Try
            ' odb refers to the shared cInit.Database object. The Finally block closes that same
            ' object again through cInit.Database.
            Dim odb As PriroZo.cDatabase = cInit.Database
            ' If the connection does not open, no query runs and the function returns False
            ' without writing iCount.
            If odb.OpenConnection() Then
                bIsConnectionOnHere = True
                '----------------------Check for Feeds table---------------------
                sSqlString = "SELECT COUNT(Name) FROM Feeds" & sWhereClause

                ' sWhereClause is appended with no separator, so it must begin with a space, e.g.
                ' " WHERE Name='A'". Concatenating with "" turns a Nothing scalar into an empty
                ' string before CInt1 converts it.
                iFeedCount = moGlobalGen.CInt1("" & odb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString))

                ' Each later table is queried only while bDataFound is still True. Example: Feeds
                ' returns 3 and Feeds_Data_1 returns 0, so the chain stops there, iCount becomes 0
                ' and the result is False.
                If iFeedCount > 0 Then
                    bDataFound = True
                Else
                    bDataFound = False
                End If
                '''''''''''''''''''''''''''''''''Feeds_Data_1
                If bDataFound Then
                    ' Uses the same filter against Feeds_Data_1, so the filter's columns must
                    ' exist in every table of the chain.
                    sSqlString = "SELECT COUNT(Name) FROM Feeds_Data_1" & sWhereClause

                    iFeedCount = moGlobalGen.CInt1("" & odb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString))
                    If iFeedCount > 0 Then
                        bDataFound = True
                    Else
                        bDataFound = False
                    End If
                End If

                ''''''''''''''''''''''''''Feeds_Data_2'''''''''''''''''''''''''
                If bDataFound Then
                    sSqlString = "SELECT COUNT(Name) FROM Feeds_Data_2" & sWhereClause

                    ' Overwrites iFeedCount, so the count from the earlier table is lost here.
                    iFeedCount = moGlobalGen.CInt1("" & odb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString))
                    If iFeedCount > 0 Then
                        bDataFound = True
                    Else
                        bDataFound = False
                    End If
                End If
                '''''''''''''''''''''''''''''''Feeds_Data_3'''''''''''''''''''''''''
                If bDataFound Then
                    sSqlString = "SELECT COUNT(Name) FROM Feeds_Data_3" & sWhereClause

                    iFeedCount = moGlobalGen.CInt1("" & odb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString))
                    If iFeedCount > 0 Then
                        bDataFound = True
                    Else
                        bDataFound = False
                    End If
                End If
                '''''''''''''''''''''''Default_Jalnenex'''''''''''''''''
                If bDataFound Then
                    ' Default_Jalnenex is the last link. When all five counts are positive, its
                    ' count is what reaches iCount.
                    sSqlString = "SELECT COUNT(Name) FROM Default_Jalnenex" & sWhereClause

                    iFeedCount = moGlobalGen.CInt1("" & odb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString))
                    If iFeedCount > 0 Then
                        bDataFound = True
                    Else
                        bDataFound = False
                    End If
                End If

                ' Only the count from the last table queried is kept. The counts from earlier
                ' tables are not summed. A failed count query leaves iCount unchanged.
                If odb.ErrorMsg = "" Then iCount = iFeedCount

                ' The flag is cleared right after closing so the Finally block does not close the
                ' connection a second time.
                odb.CloseConnection()
                bIsConnectionOnHere = False
            End If
            ' Only drops the local reference; the shared cInit.Database object stays alive.
            odb = Nothing
        Catch exp As Exception
            ' Any exception, including one thrown midway through the chain, forces a False result
            ' even if earlier tables matched.
            bDataFound = False
            moException.HandleException(exp)
        Finally
            ' Reached with the flag still set only when an exception occurred between opening and
            ' closing, so the connection is not left open.
            If bIsConnectionOnHere Then
                cInit.Database.CloseConnection()
                bIsConnectionOnHere = False
            End If
            ' The return value is assigned in Finally, so every exit path, including a handled
            ' exception, returns bDataFound.
            IsFeedsAvailableAllTables = bDataFound
        End Try
    End Function
    ''' <summary>
    ''' Checks if any feed is available(Given condition is satisfied) in feeds table
    ''' </summary>
    ''' <param name="sWhereClause">String</param>
    ''' <param name="iCount">Integer</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 6/23/2005	Created
    ''' </history>
    Function IsFeedsAvailable(Optional ByVal sWhereClause As String = "", Optional ByRef iCount As Integer = 0) As Boolean
        Dim bDataFound As Boolean = False
        Dim sSqlString As String = ""
        Dim bIsConnectionOnHere As Boolean = False
        Dim iFeedCount As Integer = 0

        Try
            Dim odb As PriroZo.cDatabase = cInit.Database
            If odb.OpenConnection() Then
                bIsConnectionOnHere = True
                ' Same filter rule as the all-tables check: sWhereClause is appended directly and
                ' needs a leading space.
                sSqlString = "SELECT COUNT(Name) FROM Feeds" & sWhereClause
                iFeedCount = moGlobalGen.CInt1("" & odb.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString))

                If iFeedCount > 0 Then
                    bDataFound = True
                Else
                    bDataFound = False
                End If
                ' Unlike IsFeedsAvailableAllTables, iCount is written without checking
                ' odb.ErrorMsg.
                iCount = iFeedCount
                odb.CloseConnection()
                bIsConnectionOnHere = False
            End If
            odb = Nothing
        Catch exp As Exception
            bDataFound = False
            moException.HandleException(exp)
        Finally
            If bIsConnectionOnHere Then
                cInit.Database.CloseConnection()
                bIsConnectionOnHere = False
            End If
            IsFeedsAvailable = bDataFound
        End Try
    End Function
    Function IsFeedsAvailableInTables(Optional ByVal sWhereClause As String = "", Optional ByRef iCount As Integer = 0, Optional ByVal sTableName As String = "Feeds") As Boolean
        Dim bDataFound As Boolean = False
        Dim sSqlString As String = ""
        Dim bIsConnectionOnHere As Boolean = False
        Dim iFeedCount As Integer = 0

        Try
            ' No connection is opened or closed here. The query runs on cInit.Database in whatever
            ' state it is in, so a caller that needs an open connection must open it first.
            Dim odbFeedExist As PriroZo.cDatabase = cInit.Database
            ' The table name and filter are joined with no quoting. sTableName must name a real
            ' table and defaults to Feeds.
            sSqlString = "SELECT COUNT(Name) FROM " & sTableName & sWhereClause

            iFeedCount = moGlobalGen.CInt1("" & odbFeedExist.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlString))
            If iFeedCount > 0 Then
                bDataFound = True
            Else
                bDataFound = False
            End If
            ' iCount always gets the converted count when the query returns; it is not written
            ' only if an exception interrupts before this line.
            iCount = iFeedCount
            odbFeedExist = Nothing
        Catch exp As Exception
            bDataFound = False
            moException.HandleException(exp)
        Finally
            IsFeedsAvailableInTables = bDataFound
        End Try
    End Function

    ''' <summary>
    ''' Adds the specified feed to the collection
    ''' </summary>
    ''' <param name="iFeedIndex">Integer</param>
    ''' <param name="sFeedName">String</param>
    ''' <param name="sSourceID">String(Sourceid)</param>
    ''' <param name="sMillID">String</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 6/2/2005	Created
    ''' </history>
    Public Overloads Function AddFeed(ByRef iFeedIndex As Integer, ByVal sFeedName As String, ByVal sSourceID As String, ByVal sMillID As String) As Boolean

        ' Only a successful base add followed by the append sets this to True; every other path
        ' returns False.
        Dim bDataFound As Boolean = False
        Dim udtTempFeed As MasterFeeds
        Dim bIsFirstFeed As Boolean = False
        Dim ssql As String = ""
        Try
            ' When mbIsFeedAddedFromClass is set, the database check is skipped entirely and the
            ' feed is always treated as new.
            If mbIsFeedAddedFromClass Then
                bIsFirstFeed = True
            Else
                ' Builds a filter matching name, source and mill, with each value passed through
                ' QuotedString. The leading space keeps it valid when appended to the FROM clause.
                ssql = " WHERE Name=" & moGlobalGen.QuotedString(sFeedName, False) & " AND SourceID= " & moGlobalGen.QuotedString(sSourceID, False) & " AND Mill_ID=" & moGlobalGen.QuotedString(sMillID, False)


                ' A feed counts as already present only when every one of Feeds, Feeds_Data_1,
                ' Feeds_Data_2, Feeds_Data_3 and Default_Jalnenex has a matching row. If a match
                ' is missing from any one of them, the feed is treated as new and added again.
                Dim iExistCount As Integer = -1
                ' The feed is new when the all-tables check fails, so a match missing from even
                ' one table leads to an add.
                bIsFirstFeed = Not (IsFeedsAvailableAllTables(ssql, iExistCount))
                ' iExistCount stays at -1 only when the all-tables check never wrote it, because
                ' the connection did not open or the last query reported an error. In that case
                ' the function exits, and Finally still returns False.
                If iExistCount < 0 Then
                    Exit Function
                End If
                If Not (bIsFirstFeed) Then
                    ' For a feed that is already present, IsFeedExits receives the identifying
                    ' values and iFeedIndex. bIsFirstFeed stays False, so control then goes to the
                    ' error-message branch.
                    IsFeedExits(sFeedName, sMillID, sSourceID, iFeedIndex)
                End If
            End If
            If bIsFirstFeed Then
                ' The base class must accept the feed first. If it refuses, no MasterFeeds entry
                ' is appended and the result stays False.
                If MyBase.AddFeed(iFeedIndex, sFeedName, sSourceID, sMillID) Then
                    bDataFound = True
                    udtTempFeed = New MasterFeeds
                    With udtTempFeed
                        .uFeed.sFeedName = sFeedName
                        .uFeed.sFeedSourceID = sSourceID
                        .uFeed.sFeedMillID = sMillID
                        ' Every group flag starts True so that a new feed has all of its groups
                        ' marked as changed.
                        .bIsAAValueChanged = True
                        .bIsAdditivesValueChanged = True
                        .bIsBioAvailValueChanged = True
                        .bIsCHOValueChanged = True
                        .bIsFATValueChanged = True
                        .bIsGeneralValueChanged = True
                        .bIsIDFAsValueChanged = True
                        .bIsIDsValueChanged = True
                        .bIsMineralValueChanged = True
                        .bIsOptimizeValueChanged = True
                        .bIsProtineValueChanged = True
                        .bIsRatesValueChanged = True
                        .bIsVitamineValueChanged = True
                        .bIsMycotoxinValueChanged = True
                        ' Taken before the Add, the count equals the position the entry will
                        ' occupy. With 2 entries already present, the new entry gets 2, so
                        ' FeedIndex(2) returns 2.
                        .iFeedIndex = muaMasterFeeds.Count
                        ' The copied index starts equal to the feed's own index.
                        .iCopiedFeedIndex = .iFeedIndex
                    End With
                    muaMasterFeeds.Add(udtTempFeed)
                Else
                End If
            Else
                ' Reached only when the feed already exists in all five tables; the language
                ' string 198 is kept for ErrorMessage.
                msErrorMessage = mGlobal.GetLangString(198)
            End If
        Catch exp As Exception
            moException.HandleException(exp)
        Finally
            AddFeed = bDataFound
        End Try
    End Function

#End Region

#Region "Functions(Master class)"


    Public Function GetFeedDetails() As Boolean
        Dim bFeedsFound As Boolean = False
        Try
            ' The default product type is loaded on first use and reused while
            ' msDefaultProductType is not empty.
            If msDefaultProductType = "" Then
                GetDefaultProductType()
            End If
            ' SourceToGetFeeds chooses the fetch routine, and the chosen routine's return value
            ' becomes the result.
            If muSourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank Then
                bFeedsFound = GetFeedsFromMasterFeedbank()
            ElseIf muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedLibrary Then
                bFeedsFound = GetFeedDataFromFeedLibrary()
            ElseIf muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedList Then
                bFeedsFound = GetFeedsFromFeedList()
            Else
            End If
        Catch exp As Exception
            ' An exception from any fetch routine gives False. A source value matching none of the
            ' three branches also returns False, with no message set.
            bFeedsFound = False
            moException.HandleException(exp)
        Finally
            GetFeedDetails = bFeedsFound
        End Try
    End Function

#End Region


End Class
