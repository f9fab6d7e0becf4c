' Keeps an ordered list of composite records, each a value-type structure with names, IDs, lab
' data, dates, prices, flags and two chemical-component objects. A derived class adds records
' through AddComposite. AddComposite searches on name, mill ID and source ID (and optionally
' source), ignoring case and outer spaces, and returns the record's position by reference. That
' position is the key for every indexed property. Getters check it with ValidateIndex and return a
' default when it is bad; setters copy the record out, change one field and write it back. The
' list is Nothing until AddComposite or InitializeArray creates it.
Option Explicit On
Imports System.Collections.ObjectModel
''' <summary>
''' Declared MustInherit, so a derived class is needed to reach the Protected AddComposite and
''' InitializeArray that fill and reset the list; the indexed properties are public on that derived
''' instance.
''' </summary>
Public MustInherit Class cComposite
    ''' <summary>
    ''' Position in this collection is the composite index used by every property, and AddComposite
    ''' always appends, so indices run 0 to Count-1 in insertion order until DeleteComposite removes
    ''' one.
    ''' </summary>
    Private muaCompositeDetails As Collection(Of CompositeDetails)
    ''' <summary>
    ''' Every Catch block in this class passes the exception here and then carries on with a default
    ''' result instead of rethrowing.
    ''' </summary>
    Private moException As New PriroZo.cException
    ''' <summary>
    ''' Being a Structure, reading an element out of the collection gives a copy, which is why every
    ''' setter below writes the changed copy back into the same slot.
    ''' </summary>
    Friend Structure CompositeDetails
        Public sCompositeName As String
        Public sCompositeSourceID As String
        Public sCompositeMillID As String
        Public sCompSource As String
        Public dtLastEditedOn As Date
        Public sLastEditedBy As String
        Public nFeedPercentageValue As Single
        Public nWorkingPrice As Single
        Public bIsCompositeLocked As Boolean
        Public sCompositePassword As String
        Public bIsWorkingPriceSet As Boolean
        ''' <summary>
        ''' AddComposite gives each new record its own freshly constructed ASDM and ASFED component
        ''' objects, so these start non-Nothing for any record created there.
        ''' </summary>
        Public oChemicalComponent_ASDM As LanriVex.cFeedChemicalComponent
        Public oChemicalComponent_ASFED As LanriVex.cFeedChemicalComponent
        Public sCompositeNote As String
        Public dtPriceLastEditedOn As Date
        Public sLab As String
        Public sLabSampleID As String
        Public dtSubmissionDate As Date
        Public sTAG_ID As String
        Public sALT_ID_1 As String
        Public sALT_ID_2 As String
        Public sALT_ID_3 As String
        Public sALT_ID_4 As String
        Public sProduct_Type As String
        Public bDisplayNutrientSpecs As Boolean
        Public sJALNENEXSourceID As String
        Public sJALNENEXName As String
        Public dtJALNENEXCreatedDate As Date

    End Structure

    ''' <summary>
    ''' Default property, so an instance indexed directly, for example obj(2), reads or writes the
    ''' working price of the composite at position 2.
    ''' </summary>
    Default Public Property CompositePrice(ByVal iCompIndex As Integer) As Single
        Get
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).nWorkingPrice
            Else
                ' Nothing converts to 0 for a Single, so an invalid index reads as a price of
                ' zero, the same as a record whose price was never set.
                Return Nothing
            End If
        End Get
        Set(ByVal value As Single)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    ' The collection indexer returns a copy of the structure; changing only this
                    ' local copy without the assignment on the next line back into the slot would
                    ' leave the stored record untouched.
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.nWorkingPrice = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' This flag is kept separately from the price: setting CompositePrice does not change it, so
    ''' callers that rely on it must set it themselves.
    ''' </summary>
    Public Property IsWorkingPriceSet(ByVal iCompIndex As Integer) As Boolean
        Get
            ' When the index is invalid the getter falls off the end and returns the Boolean
            ' default, False.
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).bIsWorkingPriceSet
            End If
        End Get
        Set(ByVal value As Boolean)
            If ValidateIndex(iCompIndex) = True Then
                Dim osetComposite As CompositeDetails = muaCompositeDetails(iCompIndex)
                osetComposite.bIsWorkingPriceSet = value
                muaCompositeDetails(iCompIndex) = osetComposite
            End If
        End Set
    End Property

    Public Property CompositeName(ByVal iCompIndex As Integer) As String
        Get
            ' Assigning the property name first makes an empty string the result for an invalid
            ' index; a valid index still returns the stored field as is, which is Nothing if it
            ' was never set.
            CompositeName = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sCompositeName
            End If

        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sCompositeName = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Only the five-argument AddComposite fills this field, so for records made by the
    ''' four-argument overload it stays Nothing until set here.
    ''' </summary>
    Public Property CompositeSource(ByVal iCompIndex As Integer) As String
        Get
            CompositeSource = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sCompSource
            End If

        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sCompSource = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Source ID is one of the fields IsCompositeExits matches on, so changing it here changes
    ''' which later AddComposite calls find this record as an existing one.
    ''' </summary>
    Public Property CompositeSourceID(ByVal iCompIndex As Integer) As String
        Get
            CompositeSourceID = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sCompositeSourceID
            End If

        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sCompositeSourceID = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Mill ID is also part of the IsCompositeExits match, so editing it affects duplicate
    ''' detection in later AddComposite calls.
    ''' </summary>
    Public Property CompositeMillID(ByVal iCompIndex As Integer) As String
        Get
            CompositeMillID = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sCompositeMillID
            End If

        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sCompositeMillID = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property


    ''' <summary>
    ''' The setter stores the full Date, but this getter returns only its .Date part, so a value
    ''' with a time of day comes back with the time set to midnight.
    ''' </summary>
    Public Property CompositeLastEditedOn(ByVal iCompIndex As Integer) As Date
        Get
            If ValidateIndex(iCompIndex) = True Then
                Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                Return oCompositeDetails.dtLastEditedOn.Date
            End If
            ' An invalid index yields Nothing, which for Date is the type's default value rather
            ' than a null.
            Return Nothing
        End Get
        Set(ByVal value As Date)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.dtLastEditedOn = value

                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set

    End Property
    Public Property CompositeLastEditedBy(ByVal iCompIndex As Integer) As String
        Get
            CompositeLastEditedBy = ""
            If ValidateIndex(iCompIndex) = True Then
                ' Unlike the other string getters, this one turns a stored Nothing into an empty
                ' string, so a valid index never returns Nothing here.
                If muaCompositeDetails(iCompIndex).sLastEditedBy Is Nothing Then
                    Return ""
                Else
                    Return muaCompositeDetails(iCompIndex).sLastEditedBy
                End If
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sLastEditedBy = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property


    ''' <summary>
    ''' As with the other Boolean getters, an invalid index falls through and returns False, so a
    ''' bad index looks the same as an unlocked composite.
    ''' </summary>
    Public Property IsCompositeLocked(ByVal iCompIndex As Integer) As Boolean
        Get
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).bIsCompositeLocked
            End If
        End Get
        Set(ByVal value As Boolean)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.bIsCompositeLocked = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the sCompositePassword field as plain text, returning an empty string only
    ''' when the index is invalid.
    ''' </summary>
    Public Property CompositePasswordLable(ByVal iCompIndex As Integer) As String
        Get
            CompositePasswordLable = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sCompositePassword
            End If

        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sCompositePassword = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Returns whatever the record's ASDM field holds, or Nothing when the index is invalid.
    ''' </summary>
    Public Property CompositeChemicalComponent_DM(ByVal iCompIndex As Integer) As cFeedChemicalComponent
        Get
            Dim oRetComponent As cFeedChemicalComponent = Nothing
            Try
                ' The Try here covers both ValidateIndex and the read, and any exception is
                ' handled and yields Nothing.
                If ValidateIndex(iCompIndex) Then
                    oRetComponent = muaCompositeDetails(iCompIndex).oChemicalComponent_ASDM
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return oRetComponent
        End Get
        Set(ByVal value As cFeedChemicalComponent)
            Try
                If ValidateIndex(iCompIndex) Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.oChemicalComponent_ASDM = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as CompositeChemicalComponent_DM, but reading and writing the ASFED field of
    ''' the record.
    ''' </summary>
    Public Property CompositeChemicalComponent_FED(ByVal iCompIndex As Integer) As cFeedChemicalComponent
        Get
            Dim oRetComponent As cFeedChemicalComponent = Nothing
            Try
                If ValidateIndex(iCompIndex) Then
                    oRetComponent = muaCompositeDetails(iCompIndex).oChemicalComponent_ASFED
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return oRetComponent
        End Get
        Set(ByVal value As cFeedChemicalComponent)
            Try
                If ValidateIndex(iCompIndex) Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.oChemicalComponent_ASFED = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Set

    End Property
    ''' <summary>
    ''' Stored Nothing is passed through for a valid index; an empty string comes back only for an
    ''' invalid one.
    ''' </summary>
    Public Property CompositeNotes(ByVal iCompIndex As Integer) As String
        Get
            CompositeNotes = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sCompositeNote
            End If

        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sCompositeNote = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from dtLastEditedOn and not updated when CompositePrice is set; the getter again
    ''' drops the time part.
    ''' </summary>
    Public Property CompositePriceLastEditedOn(ByVal iCompIndex As Integer) As Date
        Get
            If ValidateIndex(iCompIndex) = True Then

                Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                Return oCompositeDetails.dtPriceLastEditedOn.Date
            End If
            Return Nothing
        End Get
        Set(ByVal value As Date)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.dtPriceLastEditedOn = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Lab fields start as Nothing on new records because AddComposite does not set them.
    ''' </summary>
    Public Property CompositeLab(ByVal iCompIndex As Integer) As String
        Get
            CompositeLab = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sLab
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sLab = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Set

    End Property
    ''' <summary>
    ''' Same copy-modify-write-back setter as the other fields; an invalid index is silently ignored
    ''' by the setter.
    ''' </summary>
    Public Property CompositeLabSampleID(ByVal iCompIndex As Integer) As String
        Get
            CompositeLabSampleID = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sLabSampleID
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sLabSampleID = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Set

    End Property

    ''' <summary>
    ''' The getter returns only the date part of the stored value, and Date's default value for an
    ''' invalid index.
    ''' </summary>
    Public Property CompositeSubmissionDate(ByVal iCompIndex As Integer) As Date
        Get
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).dtSubmissionDate.Date
            End If
            Return Nothing
        End Get
        Set(ByVal value As Date)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.dtSubmissionDate = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' The tag and the four alternate IDs below are plain stored strings and play no part in the
    ''' IsCompositeExits match.
    ''' </summary>
    Public Property CompositeTAG_ID(ByVal iCompIndex As Integer) As String
        Get
            CompositeTAG_ID = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sTAG_ID
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sTAG_ID = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' An invalid index gives an empty string here, while a never-set field on a valid index gives
    ''' Nothing.
    ''' </summary>
    Public Property CompositeALT_ID_1(ByVal iCompIndex As Integer) As String
        Get
            CompositeALT_ID_1 = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sALT_ID_1
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sALT_ID_1 = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Set

    End Property
    Public Property CompositeALT_ID_2(ByVal iCompIndex As Integer) As String
        Get
            CompositeALT_ID_2 = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sALT_ID_2
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sALT_ID_2 = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set

    End Property
    Public Property CompositeALT_ID_3(ByVal iCompIndex As Integer) As String
        Get
            CompositeALT_ID_3 = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sALT_ID_3
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sALT_ID_3 = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Set

    End Property
    Public Property CompositeALT_ID_4(ByVal iCompIndex As Integer) As String
        Get
            CompositeALT_ID_4 = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sALT_ID_4
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sALT_ID_4 = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Set

    End Property
    ''' <summary>
    ''' Product type starts as Nothing on every record created by AddComposite.
    ''' </summary>
    Public Property CompositeProductType(ByVal iCompIndex As Integer) As String
        Get
            CompositeProductType = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sProduct_Type
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sProduct_Type = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' An invalid index returns False through the Boolean default, not through an explicit Return.
    ''' </summary>
    Public Property CompositeDisplayNutrientSpecs(ByVal iCompIndex As Integer) As Boolean
        Get

            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).bDisplayNutrientSpecs
            End If

        End Get
        Set(ByVal value As Boolean)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.bDisplayNutrientSpecs = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Like the other ID strings, this is not part of the composite match used by AddComposite.
    ''' </summary>
    Public Property CompositeJALNENEXSourceID(ByVal iCompIndex As Integer) As String
        Get
            CompositeJALNENEXSourceID = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sJALNENEXSourceID
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sJALNENEXSourceID = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Setter stores the value as given, Nothing included; the getter returns it unchanged for a
    ''' valid index.
    ''' </summary>
    Public Property CompositeJALNENEXName(ByVal iCompIndex As Integer) As String
        Get
            CompositeJALNENEXName = ""
            If ValidateIndex(iCompIndex) = True Then
                Return muaCompositeDetails(iCompIndex).sJALNENEXName
            End If
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.sJALNENEXName = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Full Date is stored, but the getter returns only its date part, and Date's default value for
    ''' an invalid index.
    ''' </summary>
    Public Property CompositeJALNENEXCreatedDate(ByVal iCompIndex As Integer) As Date
        Get
            If ValidateIndex(iCompIndex) = True Then

                Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                Return oCompositeDetails.dtJALNENEXCreatedDate.Date
            End If
            Return Nothing
        End Get
        Set(ByVal value As Date)
            Try
                If ValidateIndex(iCompIndex) = True Then
                    Dim oCompositeDetails As CompositeDetails = muaCompositeDetails(iCompIndex)
                    oCompositeDetails.dtJALNENEXCreatedDate = value
                    muaCompositeDetails(iCompIndex) = oCompositeDetails
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Gatekeeper for every indexed property: True only for 0 to Count-1, so with three records
    ''' indices 0, 1 and 2 pass while -1 and 3 fail.
    ''' </summary>
    Private Function ValidateIndex(ByVal iCompIndex As Integer) As Boolean
        Dim bRetValue As Boolean = True
        Try
            ' Or evaluates both sides; if the collection is still Nothing, reading Count throws
            ' and the Catch turns it into False, so every property acts as if the index is invalid
            ' before the list exists.
            If iCompIndex < 0 Or iCompIndex > muaCompositeDetails.Count - 1 Then bRetValue = False
        Catch ex As Exception
            ' No exception is passed to moException here, so an index check on an uncreated list
            ' fails quietly.
            bRetValue = False
        Finally
            ValidateIndex = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Four-argument form: searches on name, mill ID and source ID only and ignores sCompSource on
    ''' both the new and the stored records.
    ''' </summary>
    Protected Function AddComposite(ByRef iCompIndex As Integer, ByVal sCompName As String, ByVal sCompSourceID As String,
                                    ByVal sCompMillID As String) As Boolean

        'This adds a composite name to an exist Mill composite structure. This returns the byref ID of the 
        'location of that composite in the collection array. This value is used to set and return all other values
        'collected against the composite.
        'This function will only add the composite Name once. If the composite already exists, I believe we should
        'just return the byref location of the composite. And set the bRetValue = false;
        Dim bRetValue As Boolean = False
        Dim oCompDetails As New CompositeDetails
        Try
            ' The collection is created on first use, so a derived class can call AddComposite
            ' without calling InitializeArray first.
            If muaCompositeDetails Is Nothing Then
                muaCompositeDetails = New Collection(Of CompositeDetails)
            Else

            End If
            ' Arguments are passed in the order name, mill ID, source ID to match the
            ' IsCompositeExits signature; on a match iCompIndex is overwritten with the found
            ' position.
            If IsCompositeExits(sCompName, sCompMillID, sCompSourceID, iCompIndex) = False Then
                oCompDetails = New CompositeDetails()
                oCompDetails.sCompositeMillID = sCompMillID
                oCompDetails.sCompositeName = sCompName
                oCompDetails.sCompositeSourceID = sCompSourceID
                oCompDetails.oChemicalComponent_ASDM = New LanriVex.cFeedChemicalComponent()
                oCompDetails.oChemicalComponent_ASFED = New LanriVex.cFeedChemicalComponent()
                ' Count is read before Add, so it is exactly the new element's position; with two
                ' records already stored the new one gets index 2 and Count becomes 3.
                iCompIndex = muaCompositeDetails.Count
                muaCompositeDetails.Add(oCompDetails)
                bRetValue = True
            Else
                ' A match means nothing is added; False is returned, but iCompIndex already points
                ' at the existing record, so callers can still use it.
                bRetValue = False
            End If
        Catch ex As Exception
            ' On an exception the result is False and iCompIndex keeps whatever value it had when
            ' the failure happened.
            bRetValue = False
            moException.HandleException(ex)
        Finally

            AddComposite = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Five-argument form: also stores sCompSource and requires the source to match, so records
    ''' that agree on name, mill ID and source ID but differ in source are kept as separate entries.
    ''' </summary>
    Protected Function AddComposite(ByRef iCompIndex As Integer, ByVal sCompName As String,
                                    ByVal sCompSourceID As String, ByVal sCompMillID As String,
                                    ByVal sCompSource As String) As Boolean

        Dim bRetValue As Boolean = False
        Dim oCompDetails As New CompositeDetails
        Try
            If muaCompositeDetails Is Nothing Then
                muaCompositeDetails = New Collection(Of CompositeDetails)
            Else

            End If
            ' Uses the four-field search, so a record added by the four-argument overload (source
            ' Nothing) matches here only when sCompSource trims to an empty string.
            If IsCompositeExits(sCompName, sCompMillID, sCompSourceID, sCompSource, iCompIndex) = False Then
                oCompDetails = New CompositeDetails()
                oCompDetails.sCompositeMillID = sCompMillID
                oCompDetails.sCompositeName = sCompName
                oCompDetails.sCompositeSourceID = sCompSourceID
                oCompDetails.sCompSource = sCompSource
                oCompDetails.oChemicalComponent_ASDM = New LanriVex.cFeedChemicalComponent()
                oCompDetails.oChemicalComponent_ASFED = New LanriVex.cFeedChemicalComponent()
                iCompIndex = muaCompositeDetails.Count
                muaCompositeDetails.Add(oCompDetails)
                bRetValue = True
            Else
                bRetValue = False
            End If
        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
        Finally

            AddComposite = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Match on name, mill ID and source ID after Trim and ToUpper, so " corn " and "CORN" count as
    ''' equal; the first match in index order wins.
    ''' </summary>
    Friend Function IsCompositeExits(ByVal sCompositeName As String, ByVal sMillName As String,
                                     ByVal sSourceId As String,
                                     Optional ByRef iCompIndex As Integer = -1) As Boolean
        Dim bRetValue As Boolean = False
        Dim iMillComp As Integer = 0
        Try
            ' With no collection yet, the loop is skipped and the result is False, leaving
            ' iCompIndex unchanged.
            If muaCompositeDetails IsNot Nothing Then
                For iMillComp = 0 To muaCompositeDetails.Count - 1
                    ' And evaluates all three comparisons; a Nothing argument or stored field
                    ' makes Trim throw, which the Catch turns into False.
                    If sCompositeName.Trim.ToUpper = muaCompositeDetails(iMillComp).sCompositeName.Trim.ToUpper And
                        sSourceId.Trim.ToUpper = muaCompositeDetails(iMillComp).sCompositeSourceID.Trim.ToUpper And
                        sMillName.Trim.ToUpper = muaCompositeDetails(iMillComp).sCompositeMillID.Trim.ToUpper Then
                        bRetValue = True
                        ' Only a match writes iCompIndex, so a caller's value is left as it was
                        ' when no record matches.
                        iCompIndex = iMillComp
                        ' Stopping at the first match means that if duplicates exist, the lowest
                        ' index is always the one reported.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' A failure during the search reports "not found", so AddComposite would then go on to
            ' append a new record.
            bRetValue = False
            moException.HandleException(ex)
        Finally
            IsCompositeExits = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Four-field form used by the five-argument AddComposite; the stored source is the only field
    ''' here guarded against Nothing.
    ''' </summary>
    Friend Function IsCompositeExits(ByVal sCompositeName As String, ByVal sMillName As String,
                                     ByVal sSourceId As String, ByVal sSource As String,
                                     Optional ByRef iCompIndex As Integer = -1) As Boolean
        Dim bRetValue As Boolean = False
        Dim iMillComp As Integer = 0
        Try
            If muaCompositeDetails IsNot Nothing Then
                For iMillComp = 0 To muaCompositeDetails.Count - 1
                    ' This is the same rule as the three-field search, plus the source. Entries
                    ' added through the overload without a source keep sCompSource as Nothing.
                    ' Such a stored source is compared as an empty string.
                    If sCompositeName.Trim.ToUpper = muaCompositeDetails(iMillComp).sCompositeName.Trim.ToUpper And
                        sSourceId.Trim.ToUpper = muaCompositeDetails(iMillComp).sCompositeSourceID.Trim.ToUpper And
                        sMillName.Trim.ToUpper = muaCompositeDetails(iMillComp).sCompositeMillID.Trim.ToUpper And
                        sSource.Trim.ToUpper = If(muaCompositeDetails(iMillComp).sCompSource, "").Trim.ToUpper Then
                        bRetValue = True
                        iCompIndex = iMillComp
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
        Finally
            IsCompositeExits = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Removes the record at the given position; every record after it moves down one, so an index
    ''' of 3 held before the call refers to the record at 2 afterwards.
    ''' </summary>
    Friend Function DeleteComposite(ByVal iCompIndex As Integer) As Boolean
        Dim bRetValue As Boolean = False
        Try
            If Me.muaCompositeDetails IsNot Nothing Then

                ' The index is not checked with ValidateIndex; an out-of-range value throws, is
                ' handled, and gives False.
                Dim valueCriteria As CompositeDetails = Me.muaCompositeDetails(iCompIndex)
                ' Remove works on a value, not a position: it deletes the first element the
                ' default equality comparer finds equal to this copy and returns whether one was
                ' removed.
                bRetValue = Me.muaCompositeDetails.Remove(valueCriteria)

            Else
                ' With no collection there is nothing to remove, and this is reported as success.
                bRetValue = True
            End If

        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
        Finally
            DeleteComposite = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' INITIALIZES THE COMPOSITE ARRAY
    ''' </summary>
    Protected Sub InitializeArray()
        ' Replaces any existing list with an empty one, dropping every stored record, so every
        ' index handed out earlier becomes invalid.
        Try
            muaCompositeDetails = New Collection(Of CompositeDetails)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub
End Class
