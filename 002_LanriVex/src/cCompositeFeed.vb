' Keeps extra per-feed details (percentages, amounts, density and flags) for a feed list inherited
' from cFeed, in a private list whose positions are used as the feed indexes. AddFeed appends a
' default record only after the base class accepts the new feed. DeleteFeed removes the record at
' the deleted feed's position only after the base deletion succeeds. The indexed properties read
' and write single fields of those records by position. The list keeps pace with the base feeds
' only when feeds are added and removed through these two methods.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel

Partial Public Class cCompositeFeed
    Inherits cFeed

#Region "Variables Dim's"
    Dim moGlobalGen As New PriroZo.cGlobalGen
    ''' <summary>
    ''' Receives any exception caught in AddFeed or DeleteFeed; neither method rethrows, so callers
    ''' learn of failure only through the Boolean result.
    ''' </summary>
    Dim moException As New PriroZo.cException
#End Region

    ''' <summary>
    ''' A Structure is a value type, so each record is copied whenever it is read from the
    ''' collection, and a new record starts with every number at 0 and every flag False.
    ''' </summary>
    Private Structure CompositesFeedDetails
        Public nFeedPercentageValue As Single
        Public nFeedAmount As Single
        Public nAsFedFeedPercentageValue As Single
        Public nAsFedFeedAmount As Single
        Public bMarkedAsDeleted As Boolean
        Public bIsFeedAsComposite As Boolean
        Public bIWPFeed As Boolean
        Public nDensity As Single
        Public bDisplay_Formula As Boolean
    End Structure
#Region "Declaration of Collection"

    ''' <summary>
    ''' Zero-based, one record per feed: a collection of three records accepts indexes 0, 1 and 2.
    ''' </summary>
    Private muCompositeFeedDtails As New Collection(Of CompositesFeedDetails)
#End Region

#Region "Properties"

    ''' <summary>
    ''' When the index is out of range, the getter returns False because the property result is
    ''' never assigned, and the setter silently does nothing.
    ''' </summary>
    Public Property FeedMarkedAsDelete(ByVal iFeedIndex As Integer) As Boolean
        Get
            If ValidateIndex(iFeedIndex) = True Then
                FeedMarkedAsDelete = (muCompositeFeedDtails(iFeedIndex).bMarkedAsDeleted)
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateIndex(iFeedIndex) = True Then
                Dim uFeedCompositeRecord As CompositesFeedDetails
                ' The indexer hands back a copy of the record, so the change only takes effect
                ' when the copy is stored back at the same position two lines below.
                uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
                uFeedCompositeRecord.bMarkedAsDeleted = Value
                muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 for an invalid index; this value is stored independently of the amount
    ''' and of the AsFed values, and nothing here keeps them consistent with each other.
    ''' </summary>
    Public Property FeedPercentageValue_DM(ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateIndex(iFeedIndex) = True Then
                FeedPercentageValue_DM = (muCompositeFeedDtails(iFeedIndex).nFeedPercentageValue)
            End If
        End Get
        Set(ByVal Value As Single)
            If ValidateIndex(iFeedIndex) = True Then
                Dim uFeedCompositeRecord As CompositesFeedDetails
                uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
                uFeedCompositeRecord.nFeedPercentageValue = Value
                muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 for an invalid index; the setter uses the same copy, change and
    ''' store-back pattern as FeedMarkedAsDelete.
    ''' </summary>
    Public Property FeedAmount_DM(ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateIndex(iFeedIndex) = True Then
                FeedAmount_DM = (muCompositeFeedDtails(iFeedIndex).nFeedAmount)
            End If
        End Get
        Set(ByVal Value As Single)
            If ValidateIndex(iFeedIndex) = True Then
                Dim uFeedCompositeRecord As CompositesFeedDetails
                uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
                uFeedCompositeRecord.nFeedAmount = Value
                muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 for an invalid index, and the setter ignores one.
    ''' </summary>
    Public Property FeedPercentageValue_AsFed(ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateIndex(iFeedIndex) = True Then
                FeedPercentageValue_AsFed = (muCompositeFeedDtails(iFeedIndex).nAsFedFeedPercentageValue)
            End If
        End Get
        Set(ByVal Value As Single)
            If ValidateIndex(iFeedIndex) = True Then
                Dim uFeedCompositeRecord As CompositesFeedDetails
                uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
                uFeedCompositeRecord.nAsFedFeedPercentageValue = Value
                muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 for an invalid index, and the setter ignores one.
    ''' </summary>
    Public Property FeedAmount_AsFed(ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateIndex(iFeedIndex) = True Then
                FeedAmount_AsFed = (muCompositeFeedDtails(iFeedIndex).nAsFedFeedAmount)
            End If
        End Get
        Set(ByVal Value As Single)
            If ValidateIndex(iFeedIndex) = True Then
                Dim uFeedCompositeRecord As CompositesFeedDetails
                uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
                uFeedCompositeRecord.nAsFedFeedAmount = Value
                muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 if the list is Nothing; the constructor always creates the list, so in practice
    ''' this is the number of records.
    ''' </summary>
    Public ReadOnly Property NoOfFeedsInComposites() As Integer
        Get
            If muCompositeFeedDtails IsNot Nothing Then
                NoOfFeedsInComposites = muCompositeFeedDtails.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' The getter returns False for an invalid index.
    ''' </summary>
    Public Property IsFeedAsComposite(ByVal iFeedIndex As Integer) As Boolean
        Get
            If ValidateIndex(iFeedIndex) = True Then
                IsFeedAsComposite = (muCompositeFeedDtails(iFeedIndex).bIsFeedAsComposite)
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateIndex(iFeedIndex) = True Then
                Dim uFeedCompositeRecord As CompositesFeedDetails
                uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
                uFeedCompositeRecord.bIsFeedAsComposite = Value
                muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns False for an invalid index.
    ''' </summary>
    Public Property IWPCompositeFeed(ByVal iFeedIndex As Integer) As Boolean
        Get
            If ValidateIndex(iFeedIndex) = True Then
                IWPCompositeFeed = (muCompositeFeedDtails(iFeedIndex).bIWPFeed)
            End If
        End Get
        Set(ByVal Value As Boolean)
            Dim uFeedCompositeRecord As CompositesFeedDetails
            uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
            uFeedCompositeRecord.bIWPFeed = Value
            muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
        End Set
    End Property

    ''' <summary>
    ''' The getter returns 0 for an invalid index.
    ''' </summary>
    Public Property Density(ByVal iFeedIndex As Integer) As Single
        Get
            If ValidateIndex(iFeedIndex) = True Then
                Density = muCompositeFeedDtails(iFeedIndex).nDensity
            End If
        End Get
        Set(ByVal Value As Single)
            Dim uFeedCompositeRecord As CompositesFeedDetails
            uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
            uFeedCompositeRecord.nDensity = Value
            muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
        End Set
    End Property

    ''' <summary>
    ''' The getter returns False for an invalid index.
    ''' </summary>
    Public Property Display_Formula(ByVal iFeedIndex As Integer) As Boolean
        Get
            If ValidateIndex(iFeedIndex) Then
                Display_Formula = muCompositeFeedDtails(iFeedIndex).bDisplay_Formula
            End If
        End Get
        Set(ByVal Value As Boolean)
            Dim uFeedCompositeRecord As CompositesFeedDetails
            uFeedCompositeRecord = muCompositeFeedDtails(iFeedIndex)
            uFeedCompositeRecord.bDisplay_Formula = Value
            muCompositeFeedDtails(iFeedIndex) = uFeedCompositeRecord
        End Set
    End Property


#End Region


#Region "Private Function ValidateIndex"
    'Checks that the index lies within the composite feed collection.
    Private Function ValidateIndex(ByVal iFeedIndex As Integer) As Boolean
        'Param               Name         Type           Description
        'In                  iFeedIndex   Integer        Index of the feed
        ValidateIndex = True
        ' The Catch only matters if the list is Nothing, and then the index is reported as
        ' invalid.
        Try
            ' Or evaluates both sides. With Count 3, the upper bound is 2, so index 3 fails; with
            ' an empty list the bound is -1, so every index fails.
            If iFeedIndex < 0 Or iFeedIndex > muCompositeFeedDtails.Count - 1 Then
                ValidateIndex = False
            End If
        Catch ex As System.Exception
            ValidateIndex = False
        Finally
        End Try
    End Function

#End Region

#Region "Public Function AddFeed"
    'Adds an feed to the Feeds collection.
    Public Function AddFeed(ByRef iFeedIndex As Integer, ByVal sFeedName As String, ByVal sSourceID As String, ByVal sMillID As String) As Boolean
        'Function       Name            Type           Description
        'Param             iFeedIndex      Integer        Index of the feed
        'Returns                           Boolean        True if the feed was added
        Dim bAllOk As Boolean = False
        ' Left uninitialised on purpose, so the appended record holds only zeros and False until
        ' the properties set it.
        Dim uCompositesFeedDetails As CompositesFeedDetails

        Try
            ' The record is appended only when the base add succeeds, so a rejected feed leaves
            ' the list unchanged; the new record lands at position Count - 1.
            If MyBase.AddFeed(iFeedIndex, sFeedName, sSourceID, sMillID) Then
                bAllOk = True
                muCompositeFeedDtails.Add(uCompositesFeedDetails)
            End If

        Catch ex As System.Exception
            moException.HandleException(ex)
        Finally
            AddFeed = bAllOk
        End Try
    End Function

#End Region

#Region "Function - Delete Feed"

    Friend Overloads Function DeleteFeed(ByVal sFeedName As String, ByVal sSourceID As String, ByVal sMillID As String) As Boolean
        Dim bAllOk As Boolean = False
        Dim sSQLQueryStr As String = ""
        Dim lAffectedRec As String = ""
        Dim aryResults() As System.Data.DataRow = Nothing

        Dim uCompositeFeedRecord As CompositesFeedDetails
        uCompositeFeedRecord = Nothing
        Dim iFeedIndex As Integer = 0
        Try
            ' iFeedIndex starts at 0 and is passed by reference to IsFeedExits along with the
            ' name, mill and source identifiers.
            If IsFeedExits(sFeedName, sMillID, sSourceID, iFeedIndex) Then
                uCompositeFeedRecord = Nothing
                uCompositeFeedRecord = muCompositeFeedDtails(iFeedIndex)
            End If

            ' The composite record is removed only if the base deletion reports success. RemoveAt
            ' shifts every later record down one place, so the record that was at index 4 becomes
            ' index 3.
            If DeleteFeed(iFeedIndex) Then
                ' The record at the same index as the deleted feed is removed, so records with
                ' equal values elsewhere in the list are left untouched.
                muCompositeFeedDtails.RemoveAt(iFeedIndex)
                bAllOk = True
            End If

        Catch ex As System.Exception
            ' Any exception reports failure, even if the base feed was already deleted.
            bAllOk = False
            moException.HandleException(ex)
        Finally
            DeleteFeed = bAllOk
        End Try

    End Function

#End Region

#Region "Constructor methods"
    Public Sub New()
        MyBase.New()
        ' This replaces the list created at the field declaration, so every instance starts with
        ' its own empty list.
        muCompositeFeedDtails = New Collection(Of CompositesFeedDetails)
    End Sub
#End Region

End Class
