' Holds one report section: its layout settings, its columns, a title element and a
' two-dimensional data table, and it tracks whether the section has been edited. Setters that
' change layout call UpdateStatus, which moves a loaded record from OLD_RCD to MOD_RCD. Title
' changes reach the same path through the title's TextChanged event. ValidateSection checks the
' section's own fields and then calls ValidateColumns, which checks each column, then duplicate
' order numbers, then that some column is visible. Depending on Type, data goes in row by row
' through AddRow and the two-index CellValue, or into a single row through the one-index
' CellValue.
Imports VB = Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Imports PriroZo

' Represents sections like 'Total' Rejected' etc...
Public Class cSection
    Implements System.ICloneable

#Region "Private member variables"
    ''' <summary>
    ''' Columns are kept in the order they were added; the data table is indexed by a column's
    ''' ColId, not by its position in this list.
    ''' </summary>
    Private moColumns As Collection(Of cColumn)
    ' Used to partially populate column collection set from the DB
    Private miSectionId As Integer
    Private msName As String
    Private mbVisible As Boolean

    ''' <summary>
    ''' Selects how data is stored: ValueOnNextRow uses AddRow and the two-index CellValue, while
    ''' ValueOnSameRow uses the one-index CellValue.
    ''' </summary>
    Private muSectionType As mEnumerations.EnumSectionType
    Private muAlign As mCommonGlobals.Alignments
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
    ''' Edit state. SetDefaults starts it at NEW_RCD, and UpdateStatus only ever promotes OLD_RCD to
    ''' MOD_RCD.
    ''' </summary>
    Private muStatus As mCommonGlobals.ModifyStatus

    ''' <summary>
    ''' Count of data rows added by AddRow. Valid row numbers for the two-index CellValue setter are
    ''' 1 through this value, so row 0 is never written by it.
    ''' </summary>
    Private miNoOfRows As Integer
    ' The actual data to populate the table with
    Private moData(,) As Object

    Private mbSkipLineAfter As Boolean

    ''' <summary>
    ''' Clone copies this collection but not the objects it holds.
    ''' </summary>
    Private moHeaderObjects As Collection(Of Object)

    Private mbRenderComplete As Boolean
    Private mbResetPageNo As Boolean = False
#End Region

#Region "Properties"
    ''' <summary>
    ''' Receives exceptions caught during validation. MemberwiseClone copies only the reference, so
    ''' a clone shares this object.
    ''' </summary>
    Private moException As cException
    Public ReadOnly Property Exception() As cException
        Get
            Return moException
        End Get
    End Property

    Public Property ResetPageNo() As Boolean
        Get
            Return mbResetPageNo
        End Get
        Set(ByVal Value As Boolean)
            mbResetPageNo = Value
        End Set
    End Property

    Public ReadOnly Property Columns() As Collection(Of cColumn)
        Get
            Return moColumns
        End Get
    End Property


    Public Property Id() As Integer
        Get
            Return miSectionId
        End Get

        Set(ByVal Value As Integer)
            miSectionId = Value
        End Set
    End Property


    Public Property Name() As String
        Get
            Return msName
        End Get

        Set(ByVal Value As String)
            msName = Value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return mbVisible
        End Get

        Set(ByVal Value As Boolean)
            ' Status is updated only on a real change. The call can come before the assignment
            ' because UpdateStatus never looks at the value.
            If mbVisible <> Value Then
                UpdateStatus()
            End If
            mbVisible = Value
        End Set
    End Property


    Public Property Type() As mEnumerations.EnumSectionType
        Get
            Return muSectionType
        End Get

        Set(ByVal Value As mEnumerations.EnumSectionType)
            If (Value <> muSectionType) Then
                muSectionType = Value
            End If
            ' Unlike the other setters, this calls UpdateStatus even when the type is unchanged,
            ' so reassigning the same type marks a loaded section modified.
            UpdateStatus()
        End Set
    End Property

    Public Property Align() As mCommonGlobals.Alignments
        Get
            Return muAlign
        End Get

        Set(ByVal Value As mCommonGlobals.Alignments)
            If muAlign <> Value Then
                UpdateStatus()
            End If
            muAlign = Value
        End Set
    End Property

    Public Property NewPageBefore() As Boolean
        Get
            Return mbNewPageBefore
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
            Return miSequenceNo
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
            Return muPosOnReport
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
            Return muAvailablePosOnReport
        End Get
        Set(ByVal value As mEnumerations.EnumPosOnReport())
            ' Runs on every assignment, without comparing the old and new arrays.
            UpdateStatus()
            muAvailablePosOnReport = value
        End Set
    End Property


    Public Property BorderStyle() As mEnumerations.EnumTableBorderStyle
        Get
            Return muBorderStyle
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
            Return muSpacing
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
            Return mnCustomSpacing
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
            Return moTitle
        End Get

        Set(ByVal Value As cTextElement)
            ' Reassigning the WithEvents field moves the TextChanged handler to the new element.
            ' The assignment itself does not change Status.
            moTitle = Value
        End Set
    End Property

    Public Property WrapText() As Boolean
        Get
            Return mbWrapText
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

        Set(ByVal Value As Boolean)
            ' Like the Name, Id and Title setters, this leaves Status alone.
            mbSkipLineAfter = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return msErrorMsg
        End Get
    End Property

    Public Property Status() As mCommonGlobals.ModifyStatus
        Get
            Return muStatus
        End Get
        Set(ByVal Value As mCommonGlobals.ModifyStatus)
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
            Return mbRenderComplete
        End Get

        Set(ByVal Value As Boolean)
            mbRenderComplete = Value
        End Set
    End Property
#End Region

#Region "Public methods"

    Public Function ValidateSection() As Boolean
        ' The checks run in this order and stop at the first failure, leaving its message in
        ' ErrorMsg. The result starts as True, so a section that passes every check, including
        ' ValidateColumns, returns True.
        ValidateSection = True
        If muSectionType = mEnumerations.EnumSectionType.NotSet Then
            msErrorMsg = GetLangString(299)
            Return False
        End If
        If msName = "" Then
            msErrorMsg = GetLangString(300)
            Return False
        End If
        If miSequenceNo = 0 Then
            msErrorMsg = GetLangString(301)
            Return False
        End If

        If muPosOnReport = mEnumerations.EnumPosOnReport.Notset Then
            msErrorMsg = GetLangString(302)
            Return False
        End If
        ' If updating within cutom section, need height
        If muSpacing = mEnumerations.EnumLineSpacing.Spacing_Custom And mnCustomSpacing <= 0 Then
            ' Reached only for Spacing_Custom with a CustomSpacing of zero or below; other spacing
            ' values ignore CustomSpacing.
            msErrorMsg = GetLangString(303)
            Return False
        End If

        If ValidateColumns() = False Then
            Return False
        End If

    End Function

    ''' <summary>
    ''' Called only from New. It leaves Name unset and SequenceNo at 0, and ValidateSection rejects
    ''' both until they are set.
    ''' </summary>
    Private Sub SetDefaults()
        mbVisible = True
        muSectionType = mEnumerations.EnumSectionType.ValueOnNextRow
        muAlign = mCommonGlobals.Alignments.LeftAlign
        muBorderStyle = mEnumerations.EnumTableBorderStyle.None

        muSpacing = mEnumerations.EnumLineSpacing.Spacing_Default
        mbNewPageBefore = False
        ' A new section stays NEW_RCD through later edits, because UpdateStatus only changes
        ' OLD_RCD.
        muStatus = mCommonGlobals.ModifyStatus.NEW_RCD
        ' On the question result row (in quesions (for the moment))
        miNoOfRows = 0
        ' Initially set 1-col & 1-row
        ReDim moData(0, 0)
    End Sub


    Public Sub New()
        ' The collections and title exist before SetDefaults runs. moTitle is assigned through its
        ' WithEvents field, so title changes reach moTitle_TextChanged from the start.
        moException = New cException
        moColumns = New Collection(Of cColumn)
        moHeaderObjects = New Collection(Of Object)
        moTitle = New cTextElement
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Compares every pair of columns not marked DEL_RCD for equal OrderNo. Exit For leaves only
    ''' the inner loop, so the scan continues and the message names the last clashing pair. For
    ''' example, with ColIds 1, 2 and 3 all at OrderNo 1, the pairs (1,2) and then (2,3) match, and
    ''' the message ends up naming 2 and 3.
    ''' </summary>
    Private Function ValidateColumnOrder() As Boolean
        Try
            ValidateColumnOrder = True
            ' The check runs only when the first column's OrderNo is above 0. With no columns,
            ' reading item 0 throws, and the Catch returns False with the generic order message.
            If moColumns(0).OrderNo > 0 Then
                Dim ctr As Integer
                Dim ctr2 As Integer


                For ctr = 0 To moColumns.Count - 1
                    If moColumns(ctr).Status <> mCommonGlobals.ModifyStatus.DEL_RCD Then
                        For ctr2 = ctr + 1 To moColumns.Count - 1
                            If moColumns(ctr2).Status <> mCommonGlobals.ModifyStatus.DEL_RCD Then
                                If moColumns(ctr).OrderNo = moColumns(ctr2).OrderNo Then
                                    msErrorMsg = GetLangString(304)
                                    msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(413) & " " & moColumns(ctr).ColId & " " & _
                                    GetLangString(306) & " " & moColumns(ctr2).ColId
                                    ValidateColumnOrder = False
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Next
            End If

        Catch ex As Exception
            ValidateColumnOrder = False
            msErrorMsg = GetLangString(307)
            ' A second message line is appended only when WriteToLog is set, and then the
            ' exception is passed to HandleException.
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            End If
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Called by the property setters and by title events. Any status other than OLD_RCD is left as
    ''' it is.
    ''' </summary>
    Public Sub UpdateStatus()
        If muStatus = mCommonGlobals.ModifyStatus.OLD_RCD Then
            muStatus = mCommonGlobals.ModifyStatus.MOD_RCD
        End If
    End Sub

#End Region


#Region "Private methods"
    ''' <summary>
    ''' Runs three stages and stops at the first failure: each column's own ValidateColumnDetails
    ''' (reporting its ErrorMessage plus a line naming its ColId), then ValidateColumnOrder, then a
    ''' check that at least one column is Visible.
    ''' </summary>
    Private Function ValidateColumns() As Boolean
        Dim bTmp As Boolean
        Try
            ValidateColumns = True
            Dim ctr As Integer
            ' Every column goes through ValidateColumnDetails, including those marked DEL_RCD;
            ' only the order check skips deleted columns.
            For ctr = 0 To moColumns.Count - 1
                If moColumns(ctr).ValidateColumnDetails() = False Then
                    msErrorMsg = moColumns(ctr).ErrorMessage
                    msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(412) & " " & moColumns(ctr).ColId
                    Return False
                End If
            Next

            ' Always True at this point, because every failure above returns early.
            If ValidateColumns Then
                ValidateColumns = ValidateColumnOrder()
                If ValidateColumns Then
                    bTmp = False
                    For ctr = 0 To moColumns.Count - 1
                        If moColumns(ctr).Visible = True Then
                            bTmp = True
                            Exit For
                        End If

                    Next
                    ' At least one must be set
                    If bTmp = True Then
                        ValidateColumns = True
                    Else
                        ValidateColumns = False
                        msErrorMsg = GetLangString(409)
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            ValidateColumns = False
            msErrorMsg = GetLangString(310)
            ' As in ValidateColumnOrder, the extra line is appended only when the exception object
            ' has WriteToLog set.
            If moException.WriteToLog Then
                msErrorMsg = msErrorMsg & ControlChars.NewLine & GetLangString(308)
            End If
            moException.HandleException(ex)
        End Try
    End Function


    ''' <summary>
    ''' Changes to the title's text, alignment, colour or font all raise TextChanged, so each one
    ''' marks a loaded section modified.
    ''' </summary>
    Private Sub moTitle_TextChanged() Handles moTitle.TextChanged

        UpdateStatus()
    End Sub

#Region "IClonable implementation"
    ''' <summary>
    ''' MemberwiseClone copies every field, so reference fields that are not replaced below, such as
    ''' the exception object and the AvailablePositionOnReport array, stay shared with the original.
    ''' The column list and the title get fresh copies; the data array and the header collection
    ''' become new containers that hold the same element objects.
    ''' </summary>
    Friend Function Clone() As Object
        Dim ctr As Integer
        Dim oClone As New cSection
        ' Shallow copy to deal with all primitive types
        oClone = MemberwiseClone()

        ' Need to explicitly call Clone for the relevant classes.
        oClone.moColumns = New Collection(Of cColumn)
        For ctr = 0 To moColumns.Count - 1
            oClone.moColumns.Add(moColumns(ctr).Clone)
        Next

        oClone.moTitle = New cTextElement
        ' Assigning through the WithEvents field attaches this clone's handler to the copied
        ' title, so edits to it update the clone's Status rather than the original's.
        oClone.moTitle = moTitle.Clone

        ' Array.Clone is shallow, so the new array holds the same cell objects.
        oClone.moData = CType(moData.Clone(), Object(,))
        oClone.moHeaderObjects = New Collection(Of Object)
        For ctr = 0 To moHeaderObjects.Count - 1
            oClone.moHeaderObjects.Add(moHeaderObjects(ctr))
        Next

        Return oClone

    End Function

    ''' <summary>
    ''' Private implementation of ICloneable.Clone; callers that hold the interface reach the Friend
    ''' Clone through it.
    ''' </summary>
    Private Function System_ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
#End Region

    ' Add a row to the data array OR just increments the NoOfRows
    Public Function AddRow() As Integer
        ' Only ValueOnNextRow sections grow the table; for any other type nothing changes and the
        ' function returns 0. For example, with 3 columns, two calls leave moData sized (0 to 3, 0
        ' to 2) and return 2.
        If muSectionType = mEnumerations.EnumSectionType.ValueOnNextRow Then
            miNoOfRows = miNoOfRows + 1
            ' For the very 1st addrow, just need to redim with new Number of rows
            ' Need an extra column for the ID fields (so total dim size = colcount + 1)
            If miNoOfRows = 1 Then
                ' The first call uses ReDim without Preserve, which drops the initial 1-by-1 array
                ' and anything stored in it.
                ReDim moData(moColumns.Count, miNoOfRows)
            Else
                ' ReDim Preserve can resize only the last dimension, so the column count must stay
                ' the same after the first row is added, or this throws.
                ReDim Preserve moData(moColumns.Count, miNoOfRows)
            End If
            AddRow = miNoOfRows
        Else
            'Section is type 'E_VALUE_ON_SAME_ROW so the value(s) must be populated at the Section level 
            ' instead of below the Column object level
        End If
    End Function
    ' Total number of records (if section type = value on next row)
    Public ReadOnly Property NoOfRows() As Integer
        Get
            Return miNoOfRows
        End Get
    End Property

    '  Specfiy the actual table value (if section type = value on next row)
    Default Public Property CellValue(ByVal iColId As Integer, ByVal iRowNumber As Integer) As Object
        Get
            ' Reads with no range or type checks; an index outside moData throws.
            Return moData(iColId, iRowNumber)
        End Get
        Set(ByVal Value As Object)
            ' Writes are dropped without error for a row outside 1 to NoOfRows, or for a column id
            ' that matches no column in Columns.
            If iRowNumber <= 0 Or iRowNumber > miNoOfRows Then
                Exit Property
            End If
            If ValidateColumnId(iColId) Then
                moData(iColId, iRowNumber) = Value
            End If
        End Set
    End Property

    ' Specify the table value in the equivaelnt of column 1 (if section type = value on same row)
    ' NOTE: This method is only relevant for messages or section which have the type E_VALUE_ON_SAME_ROW
    ' Section which are of type E_VALUE_ON_NEXT_ROW contain a table where the user populates the table cell by cell
    Default Public Property CellValue(ByVal iColId As Integer) As Object
        Get
            ' Returns Nothing unless the section is ValueOnSameRow, the column id exists and row 1
            ' has been created.
            If muSectionType = mEnumerations.EnumSectionType.ValueOnSameRow Then
                If ValidateColumnId(iColId) AndAlso UBound(moData, 2) >= 1 Then
                    Return moData(iColId, 1)
                End If
            Else
                ' Do not do anything as the section is type E_VALUE_ON_NEXT ROW
            End If
        End Get
        Set(ByVal Value As Object)
            If muSectionType = mEnumerations.EnumSectionType.ValueOnSameRow Then
                ' An upper bound of 0 means row 1 does not exist yet. Creating it here without
                ' Preserve discards only the 1-by-1 default, and later calls skip this step and
                ' keep the stored values.
                If UBound(moData, 2) = 0 Then
                    ReDim moData(moColumns.Count, 1)
                End If
                If ValidateColumnId(iColId) Then
                    moData(iColId, 1) = Value
                End If
            Else
                ' Do not do anything as the section is type E_VALUE_ON_NEXT ROW
            End If
        End Set
    End Property

    ''' <summary>
    ''' Searches Columns in order for a matching ColId; any exception during the search yields
    ''' False.
    ''' </summary>
    Private Function ValidateColumnId(ByVal iColId As Integer) As Boolean
        Try
            ValidateColumnId = False
            Dim ctr As Integer
            For ctr = 0 To moColumns.Count - 1
                If moColumns(ctr).ColId = iColId Then
                    Return True
                End If
            Next
        Catch ex As Exception
            ValidateColumnId = False
        End Try

    End Function
#End Region

End Class
