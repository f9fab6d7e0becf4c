' Keeps an ordered list of feed records and exposes each record's fields through properties that
' take the record's position as an index. Records are added only through the two AddFeed
' overloads, which call IsFeedExits to reject a name, mill ID and source ID combination already
' present (plus source, for the longer overload) and report the new or existing position through a
' ByRef index. Every property getter and setter calls ValidateIndex first, so a bad index reads as
' an empty or default value and a write to it is dropped. Where a method catches an exception it
' hands it to the cException instance and returns False, 0 or Nothing instead of rethrowing. Two
' conversion helpers scale single values by fixed factors depending on the program's current unit
' setting.
Option Compare Binary
Option Explicit On
Option Strict On
Imports System.Collections.ObjectModel
Imports PriroZo

''' <summary>
''' Declared MustInherit, so only a subclass can be created; AddFeed and InitializeArray are
''' Protected, so only that subclass can add records or clear the list.
''' </summary>
Public MustInherit Class cFeed
    ''' <summary>
    ''' Receives every exception this class catches; set once in New and never replaced.
    ''' </summary>
    Private moException As cException

    Public Sub New()
        moException = New cException
    End Sub

    ''' <summary>
    ''' A record's index is its position in this list, so removing one shifts every later record
    ''' down by one and any index a caller kept for those records becomes stale. The initializer
    ''' gives a usable empty list even if InitializeArray is never called.
    ''' </summary>
    Private muFeedDetails As New Collection(Of FeedDetails)
    ''' <summary>
    ''' Value type: reading an element out of muFeedDetails yields a copy, so assigning to a field
    ''' of that copy would leave the stored element unchanged. New records start with Nothing
    ''' strings, zero price, False flags and the default Date.
    ''' </summary>
    Friend Structure FeedDetails
        Dim sFeedName As String
        Dim sFeedSourceID As String
        Dim sFeedMillID As String
        Dim sFeedSource As String
        Dim sFeedType As String
        ''' <summary>
        ''' Stores date and time as set; the date properties below hand back only the date part.
        ''' </summary>
        Dim dtLastEditedOn As Date
        Dim sLastEditedBy As String
        Dim nFeedPrice As Single
        Dim bIsFeedLockedForEditing As Boolean
        Dim bIsFeedPurchased As Boolean
        Dim sFeedPasswordLable As String
        Dim sFeedPassword As String
        Dim sFeedNote As String
        ''' <summary>
        ''' A reference held inside the value-type record, so every copy of the record points to the
        ''' same component object; changes made through the object returned by FeedChemicalComponent
        ''' reach the stored feed without calling its setter.
        ''' </summary>
        Dim oChemicalComponents As cFeedChemicalComponent
        Dim sAMTSID As String
        Dim dtPriceLastEditedOn As Date

        ''' <summary>
        ''' These lab and identifier fields are read back through their properties trimmed and never
        ''' as Nothing.
        ''' </summary>
        Dim sLab As String
        Dim sLabSampleID As String
        Dim dtSubmissionDate As Date
        Dim sTAG_ID As String
        Dim sALT_ID_1 As String
        Dim sALT_ID_2 As String
        Dim sALT_ID_3 As String
        Dim sALT_ID_4 As String
        Dim sProduct_Type As String
        Dim sJALNENEX_Name As String
        Dim dtJALNENEX_CreateDate As Date
        Dim bDisplayNutrientsSpecs As Boolean
    End Structure
    ''' <summary>
    ''' Discards all records by replacing the list, so every previously returned index becomes
    ''' invalid until records are added again.
    ''' </summary>
    Protected Sub InitializeArray()
        Try
            muFeedDetails = New Collection(Of FeedDetails)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Adds a purchased feed unless one with the same name, mill ID and source ID already exists,
    ''' ignoring case and surrounding spaces and disregarding the feed source. Returns True when
    ''' added; on a duplicate it returns False and iFeedIndex holds the position of the first
    ''' matching record, as written by IsFeedExits.
    ''' </summary>
    Protected Function AddFeed(ByRef iFeedIndex As Integer, ByVal sFeedName As String,
                               ByVal sSourceID As String, ByVal sMillID As String) As Boolean
        Dim bFuncRetn As Boolean = False
        Try
            Dim uTempFeedDetails As FeedDetails = New FeedDetails()
            uTempFeedDetails.sFeedName = sFeedName
            uTempFeedDetails.sFeedMillID = sMillID
            uTempFeedDetails.sFeedSourceID = sSourceID
            ' Only this overload marks the new record as purchased; the five-argument overload
            ' leaves the flag False.
            uTempFeedDetails.bIsFeedPurchased = True

            If Not IsFeedExits(sFeedName, sMillID, sSourceID, iFeedIndex) Then
                uTempFeedDetails.oChemicalComponents = New cFeedChemicalComponent
                ' The count before Add is the new record's position: with three records at 0 to 2,
                ' the new one lands at index 3.
                iFeedIndex = muFeedDetails.Count
                muFeedDetails.Add(uTempFeedDetails)
                bFuncRetn = True
            Else
                bFuncRetn = False
            End If
        Catch ex As Exception
            bFuncRetn = False
            moException.HandleException(ex)
        Finally
            ' Assigned in Finally so the result is set whether the Try body completed or the Catch
            ' ran.
            AddFeed = bFuncRetn
        End Try
    End Function

    ''' <summary>
    ''' Same as the four-argument AddFeed, but it also stores sFeedSource and counts a record as a
    ''' duplicate only when its source matches too, so two feeds that differ only in source can both
    ''' be added. The purchased flag is left False.
    ''' </summary>
    Protected Function AddFeed(ByRef iFeedIndex As Integer, ByVal sFeedName As String,
                              ByVal sSourceID As String, ByVal sMillID As String, ByVal sFeedSource As String) As Boolean
        Dim bFuncRetn As Boolean = False
        Try
            Dim uTempFeedDetails As FeedDetails = New FeedDetails()
            uTempFeedDetails.sFeedName = sFeedName
            uTempFeedDetails.sFeedMillID = sMillID
            uTempFeedDetails.sFeedSourceID = sSourceID
            uTempFeedDetails.sFeedSource = sFeedSource

            ' The source-aware IsFeedExits overload; on a match it writes the existing record's
            ' position into iFeedIndex.
            If Not IsFeedExits(sFeedName, sMillID, sSourceID, sFeedSource, iFeedIndex) Then
                uTempFeedDetails.oChemicalComponents = New cFeedChemicalComponent
                iFeedIndex = muFeedDetails.Count
                muFeedDetails.Add(uTempFeedDetails)
                bFuncRetn = True
            Else
                bFuncRetn = False
            End If
        Catch ex As Exception
            bFuncRetn = False
            moException.HandleException(ex)
        Finally
            AddFeed = bFuncRetn
        End Try
    End Function

    ''' <summary>
    ''' Default property, so obj(i) reads or writes the name at index i. Unlike most getters here it
    ''' neither coalesces Nothing nor trims, so it returns the name exactly as stored.
    ''' </summary>
    Default Public Property FeedName(ByVal iFeedIndex As Integer) As String
        Get
            FeedName = ""

            If ValidateIndex(iFeedIndex) Then
                FeedName = muFeedDetails(iFeedIndex).sFeedName
            End If
        End Get
        Set(ByVal sValue As String)
            ' Copy out, change one field, write the whole record back: the pattern every setter in
            ' this class follows because FeedDetails is a structure. Without the write-back the
            ' update would be lost.
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) = True Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedName = sValue
                muFeedDetails(iFeedIndex) = uTemp

            End If
        End Set
    End Property

    ''' <summary>
    ''' Returned untrimmed and possibly Nothing; IsFeedExits trims and upper-cases this value before
    ''' comparing it.
    ''' </summary>
    Public Property FeedSourceID(ByVal iFeedIndex As Integer) As String
        Get
            FeedSourceID = ""
            If ValidateIndex(iFeedIndex) Then
                FeedSourceID = muFeedDetails(iFeedIndex).sFeedSourceID
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) = True Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedSourceID = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property FeedMillID(ByVal iFeedIndex As Integer) As String
        Get
            FeedMillID = ""
            If ValidateIndex(iFeedIndex) Then
                FeedMillID = muFeedDetails(iFeedIndex).sFeedMillID
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) = True Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedMillID = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Never set by AddFeed, so it reads Nothing until a value is written.
    ''' </summary>
    Public Property FeedType(ByVal iFeedIndex As Integer) As String
        Get
            FeedType = ""
            If ValidateIndex(iFeedIndex) Then
                FeedType = muFeedDetails(iFeedIndex).sFeedType
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) = True Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedType = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter drops the time part, so a value stored at 14:30 reads back as midnight of the
    ''' same day. An invalid index returns the default Date because the getter assigns nothing in
    ''' that case.
    ''' </summary>
    Public Property LastEditedOn(ByVal iFeedIndex As Integer) As Date
        Get
            If ValidateIndex(iFeedIndex) Then
                LastEditedOn = muFeedDetails(iFeedIndex).dtLastEditedOn.Date
            End If
        End Get
        Set(ByVal dtValue As Date)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.dtLastEditedOn = dtValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returned as stored, possibly Nothing, with no trimming.
    ''' </summary>
    Public Property LastEditedBy(ByVal iFeedIndex As Integer) As String
        Get
            LastEditedBy = ""
            If ValidateIndex(iFeedIndex) Then
                LastEditedBy = muFeedDetails(iFeedIndex).sLastEditedBy
            End If

        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sLastEditedBy = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored and returned as given, with no unit conversion; an invalid index reads as 0.
    ''' </summary>
    Public Property FeedPrice(ByVal iFeedIndex As Integer) As Single
        Get
            FeedPrice = 0
            If ValidateIndex(iFeedIndex) Then
                FeedPrice = muFeedDetails(iFeedIndex).nFeedPrice
            End If
        End Get
        Set(ByVal nValue As Single)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.nFeedPrice = nValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only a stored flag: no setter in this class checks it before accepting a change.
    ''' </summary>
    Public Property IsFeedLockedForEditing(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsFeedLockedForEditing = False
            If ValidateIndex(iFeedIndex) Then
                IsFeedLockedForEditing = muFeedDetails(iFeedIndex).bIsFeedLockedForEditing
            End If
        End Get
        Set(ByVal bValue As Boolean)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.bIsFeedLockedForEditing = bValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property IsFeedPurchased(ByVal iFeedIndex As Integer) As Boolean
        Get
            IsFeedPurchased = False
            If ValidateIndex(iFeedIndex) Then
                IsFeedPurchased = muFeedDetails(iFeedIndex).bIsFeedPurchased
            End If
        End Get
        Set(ByVal bValue As Boolean)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.bIsFeedPurchased = bValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backed by sFeedPasswordLable. The getter returns Nothing when the label was never set,
    ''' unlike FeedPassword, which turns Nothing into an empty string.
    ''' </summary>
    Public Property FeedPasswordLabel(ByVal iFeedIndex As Integer) As String
        Get
            FeedPasswordLabel = ""
            If ValidateIndex(iFeedIndex) Then
                FeedPasswordLabel = muFeedDetails(iFeedIndex).sFeedPasswordLable
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedPasswordLable = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property FeedPassword(ByVal iFeedIndex As Integer) As String
        Get
            FeedPassword = ""
            If ValidateIndex(iFeedIndex) Then
                FeedPassword = muFeedDetails(iFeedIndex).sFeedPassword
                ' Nothing becomes an empty string but surrounding spaces are kept, unlike FeedNote
                ' and the identifier properties, which also trim.
                If FeedPassword Is Nothing Then FeedPassword = ""
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedPassword = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the record's component object itself, so callers can change it in place. AddFeed
    ''' gives each new record a fresh object, so a record holds Nothing here only if the setter
    ''' stores it; an invalid index also returns Nothing.
    ''' </summary>
    Public Property FeedChemicalComponent(ByVal iFeedIndex As Integer) As cFeedChemicalComponent
        Get
            FeedChemicalComponent = Nothing
            Try
                If ValidateIndex(iFeedIndex) Then
                    FeedChemicalComponent = muFeedDetails(iFeedIndex).oChemicalComponents
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            Finally

            End Try
        End Get
        Set(ByVal oValue As cFeedChemicalComponent)
            Try
                Dim uTemp As FeedDetails
                If ValidateIndex(iFeedIndex) Then
                    uTemp = muFeedDetails(iFeedIndex)
                    uTemp.oChemicalComponents = oValue
                    muFeedDetails(iFeedIndex) = uTemp
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            Finally

            End Try
        End Set
    End Property

    Public Property FeedSource(ByVal iFeedIndex As Integer) As String
        Get
            FeedSource = ""
            If ValidateIndex(iFeedIndex) Then
                FeedSource = muFeedDetails(iFeedIndex).sFeedSource
                ' Coalesced but not trimmed; the source-aware IsFeedExits compares the trimmed,
                ' upper-cased form.
                If FeedSource Is Nothing Then FeedSource = ""
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedSource = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property FeedNote(ByVal iFeedIndex As Integer) As String
        Get
            FeedNote = ""
            If ValidateIndex(iFeedIndex) Then
                FeedNote = muFeedDetails(iFeedIndex).sFeedNote
                If FeedNote Is Nothing Then FeedNote = ""
                ' Only the returned value is trimmed; the setter stores its input unchanged, so a
                ' read after a write may differ by leading or trailing spaces.
                FeedNote = FeedNote.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sFeedNote = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read rules as FeedNote: Nothing becomes empty and the result is trimmed.
    ''' </summary>
    Public Property AMTSID(ByVal iFeedIndex As Integer) As String
        Get
            AMTSID = ""
            If ValidateIndex(iFeedIndex) Then
                AMTSID = muFeedDetails(iFeedIndex).sAMTSID
                If AMTSID Is Nothing Then AMTSID = ""
                AMTSID = AMTSID.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sAMTSID = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same date-only reading and default-Date result for a bad index as LastEditedOn.
    ''' </summary>
    Public Property PriceLastEditedOn(ByVal iFeedIndex As Integer) As Date
        Get
            If ValidateIndex(iFeedIndex) Then
                PriceLastEditedOn = muFeedDetails(iFeedIndex).dtPriceLastEditedOn.Date
            End If
        End Get
        Set(ByVal dtValue As Date)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.dtPriceLastEditedOn = dtValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property FeedLab(ByVal iFeedIndex As Integer) As String
        Get
            FeedLab = ""
            If ValidateIndex(iFeedIndex) Then
                FeedLab = muFeedDetails(iFeedIndex).sLab
                If FeedLab Is Nothing Then FeedLab = ""
                FeedLab = FeedLab.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sLab = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property FeedLabSampleID(ByVal iFeedIndex As Integer) As String
        Get
            FeedLabSampleID = ""
            If ValidateIndex(iFeedIndex) Then
                FeedLabSampleID = muFeedDetails(iFeedIndex).sLabSampleID
                If FeedLabSampleID Is Nothing Then FeedLabSampleID = ""
                FeedLabSampleID = FeedLabSampleID.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sLabSampleID = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same date-only reading and default-Date result for a bad index as LastEditedOn.
    ''' </summary>
    Public Property SampleSubmissionDate(ByVal iFeedIndex As Integer) As Date
        Get
            If ValidateIndex(iFeedIndex) Then
                SampleSubmissionDate = muFeedDetails(iFeedIndex).dtSubmissionDate.Date
            End If
        End Get
        Set(ByVal dtValue As Date)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.dtSubmissionDate = dtValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' TAG_ID, the four ALT_ID properties, ProductType and JALNENEX_Name all read as a trimmed
    ''' string that is never Nothing, and all store their input unchanged.
    ''' </summary>
    Public Property TAG_ID(ByVal iFeedIndex As Integer) As String
        Get
            TAG_ID = ""
            If ValidateIndex(iFeedIndex) Then
                TAG_ID = muFeedDetails(iFeedIndex).sTAG_ID
                If TAG_ID Is Nothing Then TAG_ID = ""
                TAG_ID = TAG_ID.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sTAG_ID = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property ALT_ID_1(ByVal iFeedIndex As Integer) As String
        Get
            ALT_ID_1 = ""
            If ValidateIndex(iFeedIndex) Then
                ALT_ID_1 = muFeedDetails(iFeedIndex).sALT_ID_1
                If ALT_ID_1 Is Nothing Then ALT_ID_1 = ""
                ALT_ID_1 = ALT_ID_1.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sALT_ID_1 = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property ALT_ID_2(ByVal iFeedIndex As Integer) As String
        Get
            ALT_ID_2 = ""
            If ValidateIndex(iFeedIndex) Then
                ALT_ID_2 = muFeedDetails(iFeedIndex).sALT_ID_2
                If ALT_ID_2 Is Nothing Then ALT_ID_2 = ""
                ALT_ID_2 = ALT_ID_2.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sALT_ID_2 = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property ALT_ID_3(ByVal iFeedIndex As Integer) As String
        Get
            ALT_ID_3 = ""
            If ValidateIndex(iFeedIndex) Then
                ALT_ID_3 = muFeedDetails(iFeedIndex).sALT_ID_3
                If ALT_ID_3 Is Nothing Then ALT_ID_3 = ""
                ALT_ID_3 = ALT_ID_3.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sALT_ID_3 = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property ALT_ID_4(ByVal iFeedIndex As Integer) As String
        Get
            ALT_ID_4 = ""
            If ValidateIndex(iFeedIndex) Then
                ALT_ID_4 = muFeedDetails(iFeedIndex).sALT_ID_4
                If ALT_ID_4 Is Nothing Then ALT_ID_4 = ""
                ALT_ID_4 = ALT_ID_4.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sALT_ID_4 = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property ProductType(ByVal iFeedIndex As Integer) As String
        Get
            ProductType = ""
            If ValidateIndex(iFeedIndex) Then
                ProductType = muFeedDetails(iFeedIndex).sProduct_Type
                If ProductType Is Nothing Then ProductType = ""
                ProductType = ProductType.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sProduct_Type = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    Public Property JALNENEX_Name(ByVal iFeedIndex As Integer) As String
        Get
            JALNENEX_Name = ""
            If ValidateIndex(iFeedIndex) Then
                JALNENEX_Name = muFeedDetails(iFeedIndex).sJALNENEX_Name
                If JALNENEX_Name Is Nothing Then JALNENEX_Name = ""
                JALNENEX_Name = JALNENEX_Name.Trim
            End If
        End Get
        Set(ByVal sValue As String)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.sJALNENEX_Name = sValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same date-only reading and default-Date result for a bad index as LastEditedOn.
    ''' </summary>
    Public Property JALNENEX_CreateDate(ByVal iFeedIndex As Integer) As Date
        Get
            If ValidateIndex(iFeedIndex) Then
                JALNENEX_CreateDate = muFeedDetails(iFeedIndex).dtJALNENEX_CreateDate.Date
            End If
        End Get
        Set(ByVal dtValue As Date)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.dtJALNENEX_CreateDate = dtValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' A stored display flag that reads False by default and for an invalid index.
    ''' </summary>
    Public Property DisplayNutrientsSpecs(ByVal iFeedIndex As Integer) As Boolean
        Get
            DisplayNutrientsSpecs = False
            If ValidateIndex(iFeedIndex) Then
                DisplayNutrientsSpecs = muFeedDetails(iFeedIndex).bDisplayNutrientsSpecs
            End If
        End Get
        Set(ByVal bValue As Boolean)
            Dim uTemp As FeedDetails
            If ValidateIndex(iFeedIndex) Then
                uTemp = muFeedDetails(iFeedIndex)
                uTemp.bDisplayNutrientsSpecs = bValue
                muFeedDetails(iFeedIndex) = uTemp
            End If
        End Set
    End Property

    ''' <summary>
    ''' Valid indexes run from 0 to Count - 1. With an empty list Count - 1 is -1, so every index
    ''' fails, 0 included. Or evaluates both comparisons, which does no harm here because neither
    ''' can throw.
    ''' </summary>
    Private Function ValidateIndex(ByVal iFeedIndex As Integer) As Boolean
        Dim bFuncRetn As Boolean = True
        Try
            If iFeedIndex < 0 Or iFeedIndex > muFeedDetails.Count - 1 Then
                bFuncRetn = False
            End If
        Catch ex As Exception
            bFuncRetn = False
        Finally
            ValidateIndex = bFuncRetn
        End Try
    End Function

    ''' <summary>
    ''' When the program unit is English_Label, divides the value by the factor for uConverionType
    ''' (multiplying for ForVit_NEL), the inverse of ConvertValueToEnglishUnit; for example,
    ''' ForWeight turns 10 into 10 / 0.4536, about 22.05. Under any other unit setting the value
    ''' passes through unchanged. Zero input and unlisted conversion types return 0.
    ''' </summary>
    Public Function ConvertValueToMetricUnit(ByVal nValueInEngUnit As Single, ByVal uConverionType As mGlobal.ConverionFor) As Single
        ConvertValueToMetricUnit = 0
        Try
            If nValueInEngUnit <> 0 Then
                ' Reads a shared program setting on each call, so the same input can give a
                ' different result after the unit setting changes.
                If cProgramSettings.CurrentUnit = Units.English_Label Then
                    Select Case uConverionType
                        Case ConverionFor.ForLength
                            ConvertValueToMetricUnit = nValueInEngUnit / 0.0624!
                        Case ConverionFor.ForPrice
                            ConvertValueToMetricUnit = nValueInEngUnit / 0.907!
                        Case ConverionFor.ForWeight
                            ConvertValueToMetricUnit = nValueInEngUnit / 0.4536!
                        Case ConverionFor.ForOther
                            ConvertValueToMetricUnit = nValueInEngUnit / 2.2046!
                        ' The one case that multiplies rather than divides, mirroring the division
                        ' in ConvertValueToEnglishUnit.
                        Case ConverionFor.ForVit_NEL
                            ConvertValueToMetricUnit = nValueInEngUnit * 2.2046!
                        Case Else
                            ConvertValueToMetricUnit = 0
                    End Select
                Else

                    ConvertValueToMetricUnit = nValueInEngUnit
                End If
            End If
        Catch ex As Exception
            ConvertValueToMetricUnit = 0
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Inverse of ConvertValueToMetricUnit for the same conversion type: 22.05 with ForWeight
    ''' becomes 22.05 × 0.4536, about 10 within Single precision. The same pass-through, zero and
    ''' unlisted-type rules apply.
    ''' </summary>
    Public Function ConvertValueToEnglishUnit(ByVal nMetricUnitValue As Single, ByVal uConverionType As mGlobal.ConverionFor) As Single
        Try
            ConvertValueToEnglishUnit = 0
            If nMetricUnitValue <> 0 Then
                If cProgramSettings.CurrentUnit = Units.English_Label Then
                    Select Case uConverionType
                        Case ConverionFor.ForLength
                            ConvertValueToEnglishUnit = nMetricUnitValue * 0.0624!
                        Case ConverionFor.ForPrice
                            ConvertValueToEnglishUnit = nMetricUnitValue * 0.907!
                        Case ConverionFor.ForWeight
                            ConvertValueToEnglishUnit = nMetricUnitValue * 0.4536!
                        Case ConverionFor.ForOther
                            ConvertValueToEnglishUnit = nMetricUnitValue * 2.2046!
                        Case ConverionFor.ForVit_NEL 'kIU/kg
                            ConvertValueToEnglishUnit = nMetricUnitValue / 2.2046!
                        Case Else
                            ConvertValueToEnglishUnit = 0
                    End Select
                Else
                    ConvertValueToEnglishUnit = nMetricUnitValue
                End If
            End If
        Catch ex As Exception
            ConvertValueToEnglishUnit = 0
            moException.HandleException(ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Scans records in order and stops at the first whose name, source ID and mill ID all equal
    ''' the arguments after trimming and upper-casing, so matching ignores case despite Option
    ''' Compare Binary; ' Corn ' matches 'CORN'. iFeedIndex is written only on a match, so when the
    ''' result is False the caller's variable keeps whatever it held. The -1 default only lets
    ''' callers omit the argument.
    ''' </summary>
    Public Function IsFeedExits(ByVal sFeedName As String, ByVal sMillName As String,
                                ByVal sSourceId As String, Optional ByRef iFeedIndex As Integer = -1) As Boolean
        Dim bFuncRetn As Boolean = False
        Dim iK As Int32 = 0
        Try
            For iK = 0 To muFeedDetails.Count - 1
                ' And evaluates every comparison even after one fails. A Nothing argument, or a
                ' stored name, source ID or mill ID of Nothing, makes Trim throw; the exception
                ' goes to moException and the function returns False.
                If sFeedName.Trim.ToUpper = muFeedDetails(iK).sFeedName.Trim.ToUpper() And
                    sSourceId.Trim.ToUpper = muFeedDetails(iK).sFeedSourceID.Trim.ToUpper() And
                    sMillName.Trim.ToUpper = muFeedDetails(iK).sFeedMillID.Trim.ToUpper() Then
                    bFuncRetn = True
                    iFeedIndex = iK
                    Exit For
                End If
            Next

        Catch ex As Exception
            bFuncRetn = False
            moException.HandleException(ex)
        Finally
            IsFeedExits = bFuncRetn
        End Try
    End Function

    ''' <summary>
    ''' Also requires the feed source to match. Stored feeds whose source was never set hold
    ''' Nothing, which is compared as an empty source.
    ''' </summary>
    Friend Function IsFeedExits(ByVal sFeedName As String, ByVal sMillName As String,
                               ByVal sSourceId As String, ByVal sSource As String, Optional ByRef iFeedIndex As Integer = -1) As Boolean
        Dim bFuncRetn As Boolean = False
        Dim iK As Int32 = 0
        Try
            For iK = 0 To muFeedDetails.Count - 1
                If sFeedName.Trim.ToUpper = muFeedDetails(iK).sFeedName.Trim.ToUpper() And
                    sSourceId.Trim.ToUpper = muFeedDetails(iK).sFeedSourceID.Trim.ToUpper() And
                    sSource.Trim.ToUpper = If(muFeedDetails(iK).sFeedSource, "").Trim.ToUpper() And
                    sMillName.Trim.ToUpper = muFeedDetails(iK).sFeedMillID.Trim.ToUpper() Then
                    bFuncRetn = True
                    iFeedIndex = iK
                    Exit For
                End If
            Next

        Catch ex As Exception
            bFuncRetn = False
            moException.HandleException(ex)
        Finally
            IsFeedExits = bFuncRetn
        End Try
    End Function

    ''' <summary>
    ''' Removes the record at iFeedIndex and returns True when something was removed; later records
    ''' move down one position. An out-of-range index makes the indexer throw, which is handed to
    ''' moException, and the result is False.
    ''' </summary>
    Friend Function DeleteFeed(ByVal iFeedIndex As Integer) As Boolean
        Dim bFuncRetn As Boolean = False
        Try
            Dim uFeedDtl As FeedDetails = muFeedDetails(iFeedIndex)
            ' Remove locates its target by structure equality over all fields, so it removes the
            ' first record equal to the one read at iFeedIndex. When an earlier record holds
            ' identical values, that earlier record is the one removed.
            bFuncRetn = muFeedDetails.Remove(uFeedDtl)

        Catch ex As Exception
            bFuncRetn = False
            moException.HandleException(ex)
        Finally
            DeleteFeed = bFuncRetn
        End Try
    End Function

End Class
