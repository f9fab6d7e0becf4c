' Holds one report section: its layout settings, its columns, a title and a grid of cell values.
' Setters that change a setting, and any TextChanged from the title, call UpdateStatus, which
' moves a saved section (OLD_RCD) to MOD_RCD. ValidateSection checks the settings, then each
' column, then duplicate order numbers, then that some column is visible, and leaves a language
' string in ErrorMsg at the first failure. Cell values live in moData, indexed by column id and by
' row number from 1; ValueOnNextRow sections add rows with AddRow, while ValueOnSameRow sections
' use row 1 only. Clone gives the copy its own columns and title.
Imports System.Collections.ObjectModel

Public Class cSection
    Implements ICloneable

#Region "declarations"
    ''' <summary>
    ''' Position in this collection is not the column id: the data grid and ValidateColumnId go by
    ''' each column's ColId, while the first grid dimension is sized by the column count.
    ''' </summary>
    Private moColumns As Collection(Of cColumn) 'Columns of the section
    Private miSectionId As Integer
    Private msName As String
    Private mbVisible As Boolean
    ''' <summary>
    ''' Chooses which data form works: AddRow and the two-index CellValue setter depend on
    ''' ValueOnNextRow, and the one-index CellValue depends on ValueOnSameRow.
    ''' </summary>
    Private muSectionType As mEnumerations.EnumSectionType
    Private muAlign As PriroZo.mCommonGlobals.Alignments
    Private mbNewPageBefore As Boolean
    Private miSequenceNo As Integer
    Private muPosOnReport As mEnumerations.EnumPosOnReport
    Private muAvailablePosOnReport() As mEnumerations.EnumPosOnReport
    Private muBorderStyle As mEnumerations.EnumTableBorderStyle
    Private muSpacing As mEnumerations.EnumLineSpacing
    Private mnCustomSpacing As Single
    Private WithEvents moTitle As cTextElement
    Private mbWrapText As Boolean
    Private msErrorMsg As String
    ''' <summary>
    ''' Starts as NEW_RCD; only the Status setter sets it freely, while UpdateStatus changes it only
    ''' from OLD_RCD to MOD_RCD.
    ''' </summary>
    Private muStatus As PriroZo.mCommonGlobals.ModifyStatus
    ''' <summary>
    ''' Count of rows added by AddRow; valid rows run from 1 to this value, and the setters never
    ''' write row 0 of moData.
    ''' </summary>
    Private miNoOfRows As Integer           'Number of rows associated with a section that conatins values on the next row
    ''' <summary>
    ''' Starts as a single cell (0,0); a second upper bound of 0 means no row has been allocated
    ''' yet.
    ''' </summary>
    Private moData(,) As Object             'Array of table data
    Private mbSkipLineAfter As Boolean        'Flag to indicate that an additional line should be added after
    Private moHeaderObjects As Collection(Of Object) 'Collection that will hold pdf and rtf table objects representing the current pdf table header 
    Private mbRenderComplete As Boolean
    Private mbSectionChanged As Boolean = True
    Private WithEvents moPageSettings As cPageSetting
    Private mbResetPageNo As Boolean = False
    ''' <summary>
    ''' Receives exceptions caught during column validation; its WriteToLog flag decides whether an
    ''' extra line is added to ErrorMsg.
    ''' </summary>
    Private moException As PriroZo.cException = New PriroZo.cException
#End Region
#Region "Properties"
    Public ReadOnly Property Exception() As PriroZo.cException
        Get
            Return moException
        End Get
    End Property
    Public ReadOnly Property IsSectionUpdated() As Boolean
        Get
            Return mbSectionChanged
        End Get
    End Property
    Public Property ResetPageNo() As Boolean
        Get
            Return mbResetPageNo
        End Get
        Set(ByVal value As Boolean)
            mbResetPageNo = value
        End Set
    End Property
    Public ReadOnly Property Columns() As Collection(Of cColumn)
        Get
            Return moColumns
        End Get
    End Property
    Public Property Id() As Integer
        Get
            Id = miSectionId
        End Get
        Set(ByVal Value As Integer)
            miSectionId = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = msName
        End Get
        Set(ByVal Value As String)
            msName = Value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Visible = mbVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Only a real change marks the section modified; setting the same value again leaves
            ' Status as it is.
            If mbVisible <> Value Then
                UpdateStatus()
            End If
            mbVisible = Value
        End Set
    End Property
    Public Property Type() As mEnumerations.EnumSectionType
        Get
            Type = muSectionType
        End Get
        Set(ByVal Value As mEnumerations.EnumSectionType)
            ' Unlike the other setters, UpdateStatus runs even when the value is unchanged, so
            ' assigning the same type still marks a saved section modified.
            If Value <> muSectionType Then
                muSectionType = Value
            End If
            UpdateStatus()
        End Set
    End Property
    Public Property Align() As PriroZo.mCommonGlobals.Alignments
        Get
            Align = muAlign
        End Get
        Set(ByVal Value As PriroZo.mCommonGlobals.Alignments)
            If muAlign <> Value Then
                UpdateStatus()
            End If
            muAlign = Value
        End Set
    End Property
    Public Property NewPageBefore() As Boolean
        Get
            NewPageBefore = mbNewPageBefore
        End Get
        Set(ByVal Value As Boolean)
            If mbNewPageBefore <> Value Then
                UpdateStatus()
            End If
            mbNewPageBefore = Value
        End Set
    End Property
    Public Property SequenceNo() As Integer
        Get
            SequenceNo = miSequenceNo
        End Get
        Set(ByVal Value As Integer)
            If miSequenceNo <> Value Then
                UpdateStatus()
            End If
            miSequenceNo = Value
        End Set
    End Property

    Public Property PositionOnReport() As mEnumerations.EnumPosOnReport
        Get
            PositionOnReport = muPosOnReport
        End Get
        Set(ByVal Value As mEnumerations.EnumPosOnReport)
            If muPosOnReport <> Value Then
                UpdateStatus()
            End If
            muPosOnReport = Value
        End Set
    End Property
    Public Property AvailablePositionOnReport() As mEnumerations.EnumPosOnReport()
        Get
            AvailablePositionOnReport = muAvailablePosOnReport
        End Get
        Set(ByVal Value As mEnumerations.EnumPosOnReport())
            ' Always marks the section modified and keeps the caller's array itself, so later
            ' edits to that array show up here without going through this setter.
            UpdateStatus()
            muAvailablePosOnReport = Value
        End Set
    End Property
    Public Property BorderStyle() As mEnumerations.EnumTableBorderStyle
        Get
            BorderStyle = muBorderStyle
        End Get
        Set(ByVal Value As mEnumerations.EnumTableBorderStyle)
            If Value <> muBorderStyle Then
                UpdateStatus()
            End If
            muBorderStyle = Value
        End Set
    End Property
    Public Property LineSpacing() As mEnumerations.EnumLineSpacing
        Get
            LineSpacing = muSpacing
        End Get
        Set(ByVal Value As mEnumerations.EnumLineSpacing)
            If Value <> muSpacing Then
                UpdateStatus()
            End If
            muSpacing = Value
        End Set
    End Property
    Public Property CustomSpacing() As Single
        Get
            CustomSpacing = mnCustomSpacing
        End Get
        Set(ByVal Value As Single)
            If Value <> mnCustomSpacing Then
                UpdateStatus()
            End If
            mnCustomSpacing = Value
        End Set
    End Property

    Public Property Title() As cTextElement
        Get
            Title = moTitle
        End Get
        Set(ByVal Value As cTextElement)
            ' Because moTitle is declared WithEvents, assigning a new element moves the
            ' TextChanged handler to it; the swap itself does not call UpdateStatus.
            moTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' The title raises this for text, alignment, colour and font changes, so any of those marks a
    ''' saved section modified.
    ''' </summary>
    Private Sub moTitle_TextChanged() Handles moTitle.TextChanged
        UpdateStatus()
    End Sub

    Public Property WrapText() As Boolean
        Get
            WrapText = mbWrapText
        End Get
        Set(ByVal Value As Boolean)

            If mbWrapText <> Value Then
                UpdateStatus()
            End If
            mbWrapText = Value
        End Set
    End Property
    Public Property SkipLineAfter() As Boolean
        Get
            Return mbSkipLineAfter
        End Get
        Set(ByVal value As Boolean)
            ' No UpdateStatus here: changing this flag does not mark the section modified.
            mbSkipLineAfter = value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            ErrorMsg = msErrorMsg
        End Get
    End Property

    Public Property Status() As PriroZo.mCommonGlobals.ModifyStatus
        Get
            Status = muStatus
        End Get
        Set(ByVal Value As PriroZo.mCommonGlobals.ModifyStatus)
            ' Sets the status directly, with no transition rule; UpdateStatus only has an effect
            ' once this has been set to OLD_RCD.
            muStatus = Value
        End Set
    End Property

    Public ReadOnly Property HeaderObjects() As Collection(Of Object)
        Get
            Return moHeaderObjects
        End Get
    End Property

    Public Property RenderComplete() As Boolean
        Get
            RenderComplete = mbRenderComplete
        End Get
        Set(ByVal Value As Boolean)
            mbRenderComplete = Value
        End Set
    End Property

#End Region

    Public Function ValidateSection() As Boolean
        ' The checks run in this order and stop at the first failure, which leaves its language
        ' string in ErrorMsg. For example, a section with a type but an empty name gets string
        ' 300, and its columns are never checked.
        ValidateSection = True

        If muSectionType = mEnumerations.EnumSectionType.NotSet Then
            msErrorMsg = mGlobal.GetLangString(299)
            ValidateSection = False
        ElseIf msName = "" Then
            msErrorMsg = mGlobal.GetLangString(300)
            ValidateSection = False
        ElseIf miSequenceNo = 0 Then
            msErrorMsg = mGlobal.GetLangString(301)
            ValidateSection = False
        ElseIf muPosOnReport = mEnumerations.EnumPosOnReport.Notset Then
            msErrorMsg = mGlobal.GetLangString(302)
            ValidateSection = False
        ElseIf muSpacing = mEnumerations.EnumLineSpacing.Spacing_Custom And _
        mnCustomSpacing <= 0 Then
            ' Custom spacing needs CustomSpacing above zero; with any other spacing the value is
            ' not checked.
            msErrorMsg = mGlobal.GetLangString(303)
            ValidateSection = False
        ElseIf Not ValidateColumns() Then
            ValidateSection = False
        End If
    End Function


    ''' <summary>
    ''' A new section has no name and a SequenceNo of 0, so ValidateSection fails until both are
    ''' set; position on report and custom spacing keep their field defaults.
    ''' </summary>
    Private Sub SetDefaults()
        mbVisible = True
        muSectionType = mEnumerations.EnumSectionType.ValueOnNextRow
        muAlign = PriroZo.mCommonGlobals.Alignments.LeftAlign
        muBorderStyle = mEnumerations.EnumTableBorderStyle.None
        muSpacing = mEnumerations.EnumLineSpacing.Spacing_Default 'EnumLineSpacing
        mbNewPageBefore = False
        muStatus = PriroZo.mCommonGlobals.ModifyStatus.NEW_RCD
        miNoOfRows = 0
        ' A single empty cell, so the one-index CellValue getter sees no row until its setter or
        ' AddRow allocates the real grid.
        ReDim moData(0, 0)

    End Sub
    Public Sub New()
        moColumns = New Collection(Of cColumn)
        moHeaderObjects = New Collection(Of Object)
        ' Creating the title here also hooks its TextChanged to moTitle_TextChanged through
        ' WithEvents.
        moTitle = New cTextElement
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Duplicate OrderNo values among columns not marked DEL_RCD fail this check, which runs only
    ''' when the first column's OrderNo is above zero. For example, order numbers 1, 2, 1 flag the
    ''' columns at positions 0 and 2. Exit For leaves only the inner loop, so a later duplicate pair
    ''' overwrites the message and ErrorMsg names the last pair found.
    ''' </summary>
    Private Function ValidateColumnOrder() As Boolean
        Try
            Dim iColId As Integer
            Dim iColId2 As Integer

            ValidateColumnOrder = True

            ' With no columns, Item(0) throws, and the Catch below returns False with string 307.
            If moColumns.Item(0).OrderNo > 0 Then
                For iColId = 0 To moColumns.Count - 1
                    If moColumns(iColId).Status <> PriroZo.mCommonGlobals.ModifyStatus.DEL_RCD Then

                        For iColId2 = iColId + 1 To moColumns.Count - 1
                            If moColumns(iColId2).Status <> PriroZo.mCommonGlobals.ModifyStatus.DEL_RCD Then
                                If moColumns(iColId).OrderNo = moColumns(iColId2).OrderNo Then
                                    msErrorMsg = mGlobal.GetLangString(304)
                                    msErrorMsg = msErrorMsg & vbCrLf & mGlobal.GetLangString(413) & " " & moColumns(iColId).ColId & " " & mGlobal.GetLangString(306) & " " & moColumns(iColId2).ColId
                                    ValidateColumnOrder = False
                                    Exit For
                                End If
                            End If
                        Next iColId2
                    End If
                Next iColId
            End If
        Catch objExc As Exception
            ValidateColumnOrder = False
            msErrorMsg = mGlobal.GetLangString(307)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbCrLf & mGlobal.GetLangString(308)
            End If
            moException.HandleException(objExc)
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Only OLD_RCD moves to MOD_RCD; NEW_RCD and DEL_RCD stay as they are, so a section not yet
    ''' saved stays new however often it is edited.
    ''' </summary>
    Public Sub UpdateStatus()
        If muStatus = PriroZo.mCommonGlobals.ModifyStatus.OLD_RCD Then
            muStatus = PriroZo.mCommonGlobals.ModifyStatus.MOD_RCD
        End If
    End Sub

    ''' <summary>
    ''' Runs three stages, each only if the earlier ones passed: each column's
    ''' ValidateColumnDetails, then ValidateColumnOrder, then a check that some column is visible.
    ''' </summary>
    Private Function ValidateColumns() As Boolean
        Try
            Dim bColumnFound As Boolean
            Dim iColId As Integer
            ValidateColumns = True
            For iColId = 0 To moColumns.Count - 1
                If Not moColumns(iColId).ValidateColumnDetails() Then
                    msErrorMsg = moColumns(iColId).ErrorMessage
                    ' The failing column's message is followed by string 412 and its ColId, and
                    ' the loop stops at the first failure.
                    msErrorMsg = msErrorMsg & vbCrLf & mGlobal.GetLangString(412) & " " & moColumns(iColId).ColId
                    ValidateColumns = False
                    Exit For
                End If
            Next iColId

            If ValidateColumns Then
                ValidateColumns = ValidateColumnOrder()
            End If

            'At least one column must be visible.
            If ValidateColumns Then
                bColumnFound = False
                For iColId = 0 To moColumns.Count - 1
                    If moColumns(iColId).Visible Then
                        bColumnFound = True
                        Exit For
                    End If
                Next iColId

                If bColumnFound Then
                    ValidateColumns = True
                Else
                    ValidateColumns = False
                    msErrorMsg = mGlobal.GetLangString(409)
                End If
            End If

        Catch objExc As Exception
            ' Any exception here becomes string 310, plus string 308 when the handler writes to
            ' its log, before HandleException receives the error.
            ValidateColumns = False
            msErrorMsg = mGlobal.GetLangString(310)
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & vbCrLf & mGlobal.GetLangString(308)
            End If
            moException.HandleException(objExc)
        Finally
        End Try
    End Function
    ''' <summary>
    ''' MemberwiseClone copies every field, references included, so the copy would share its columns
    ''' and title with this section; both are replaced below. Other reference fields, such as
    ''' moData, moHeaderObjects, moPageSettings, moException and the available positions array, stay
    ''' shared.
    ''' </summary>
    Friend Function Clone() As Object Implements System.ICloneable.Clone

        Dim objSection As New cSection
        'memberwiseClone copies the value of properties containing value type
        'It does not copy object properties
        objSection = CType(MemberwiseClone(), cSection)
        'Therefore, all object properties must be cloned here
        Dim iCount As Integer
        objSection.moColumns = New Collection(Of cColumn)
        For iCount = 0 To moColumns.Count - 1
            ' Each column is cloned into a new collection, so editing the copy's columns leaves
            ' this section's columns untouched.
            objSection.moColumns.Add(CType(moColumns.Item(iCount).Clone(), cColumn))
        Next iCount

        objSection.moTitle = New cTextElement
        ' Assigning through the WithEvents field hooks the copy's own handler to its cloned title,
        ' so title edits mark only the copy modified.
        objSection.moTitle = CType(moTitle.Clone(), cTextElement)

        Return objSection
    End Function

    'Increments the data array ny 1 row. 
    Public Function AddRow() As Integer
        ' Only ValueOnNextRow sections grow; for other types nothing changes and 0 is returned.
        ' With 3 columns, for example, the first call does a plain ReDim to (3,1), dropping the
        ' initial (0,0) cell, and returns 1; the second call does ReDim Preserve to (3,2) and
        ' keeps row 1. Rows are the second dimension because ReDim Preserve can resize only the
        ' last one, so the column count must not change once rows exist.
        If muSectionType = mEnumerations.EnumSectionType.ValueOnNextRow Then
            miNoOfRows = miNoOfRows + 1
            If miNoOfRows = 1 Then
                ReDim moData(moColumns.Count, miNoOfRows)
            Else
                ReDim Preserve moData(moColumns.Count, miNoOfRows)
            End If
            AddRow = miNoOfRows
        End If
    End Function
    Public ReadOnly Property NoOfRows() As Integer
        Get
            NoOfRows = miNoOfRows
        End Get

    End Property
    'sets or returns a value from the moData array.
    Default Public Property CellValue(ByVal iColId As Integer, ByVal iRowNumber As Integer) As Object
        Get
            ' No checks on read: an index outside moData's bounds throws, while a valid but unset
            ' cell returns Nothing.
            Return moData(iColId, iRowNumber)
        End Get
        Set(ByVal value As Object)
            ' Writes outside rows 1 to NoOfRows, or to a ColId that no column has, are silently
            ' dropped.
            If iRowNumber > 0 And iRowNumber <= miNoOfRows Then
                If ValidateColumnId(iColId) Then
                    moData(iColId, iRowNumber) = value
                End If
            End If
        End Set
    End Property
    Default Public Property CellValue(ByVal iColId As Integer) As Object
        Get
            ' Returns Nothing for other section types, before any row exists, or for an unknown
            ' ColId.
            If muSectionType = mEnumerations.EnumSectionType.ValueOnSameRow Then
                If UBound(moData, 2) > 0 AndAlso ValidateColumnId(iColId) Then
                    Return moData(iColId, 1)
                End If
            End If
        End Get
        Set(ByVal value As Object)
            If muSectionType = mEnumerations.EnumSectionType.ValueOnSameRow Then
                ' The grid is sized once, on the first write, from the column count at that
                ' moment.
                If UBound(moData, 2) = 0 Then
                    ReDim moData(moColumns.Count, 1)
                End If
                If ValidateColumnId(iColId) Then
                    moData(iColId, 1) = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Searches by each column's ColId, not its position, and returns at the first match; an empty
    ''' collection gives False.
    ''' </summary>
    Private Function ValidateColumnId(ByVal iColId As Integer) As Boolean
        Try
            Dim iCount As Integer
            ValidateColumnId = False
            For iCount = 0 To moColumns.Count - 1
                If moColumns(iCount).ColId = iColId Then
                    ValidateColumnId = True
                    Exit Function
                End If
            Next iCount
        Catch objExc As Exception
            ValidateColumnId = False
        Finally

        End Try
    End Function
End Class
