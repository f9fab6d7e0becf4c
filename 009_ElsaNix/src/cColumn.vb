' Holds the layout settings for one column: header and detail font, colour and alignment, widths,
' order number, description, format text, header text and visibility. It also tracks whether the
' column is new, unchanged or modified. Almost every setter, and the FontChanged events of both
' fonts, call UpdateStatus, which turns an OLD_RCD column into MOD_RCD. The constructor applies
' defaults and starts the column as NEW_RCD. ValidateColumnDetails checks both widths against a
' minimum and leaves the reason in ErrorMessage. Clone returns a copy that has its own font
' objects.
Option Strict Off
Option Explicit On
Imports PriroZo

Public Class cColumn
    Implements ICloneable

    ''' <summary>
    ''' Declared WithEvents so that a FontChanged event on whichever font object is currently
    ''' assigned marks the column modified. Assigning a new font moves the handler to that new
    ''' object.
    ''' </summary>
    Private WithEvents moHeaderFont As cFont
    Private moHeaderFontColor As Color
    Private muHeaderAlignment As mCommonGlobals.Alignments
    Private WithEvents moDetailFont As cFont
    Private moDetailFontColor As Color
    Private muDetailAlignment As mCommonGlobals.Alignments

    Private mnDetailWidth As Single
    Private mnOrderNumber As Single
    Private msDescription As String
    Private mnWidth As Single
    Private msFormat As String

    Private msHeaderText As String
    Private mbVisible As Boolean
    Private miColId As Integer

    ''' <summary>
    ''' Starts as NEW_RCD from SetDefaults. Only UpdateStatus moves it, and only from OLD_RCD to
    ''' MOD_RCD. Callers set OLD_RCD themselves through Status.
    ''' </summary>
    Private muStatus As mCommonGlobals.ModifyStatus
    ''' <summary>
    ''' Lower bound for any width that is not zero. A width of zero or below is never rejected by
    ''' ValidateColumnDetails.
    ''' </summary>
    Private Const mnMinColWidth As Single = 0.2
    Private msErrorMsg As String

    Public Property HeaderFont() As cFont
        Get
            Return moHeaderFont
        End Get
        Set(ByVal value As cFont)
            moHeaderFont = value
            ' The font, colour, alignment and DetailWidth setters call UpdateStatus even when the
            ' new value equals the old one.
            UpdateStatus()
        End Set
    End Property
    Public Property HeaderFontColor() As Color
        Get
            Return moHeaderFontColor
        End Get
        Set(ByVal value As Color)
            moHeaderFontColor = value
            UpdateStatus()
        End Set
    End Property
    Public Property HeaderAlignment() As mCommonGlobals.Alignments
        Get
            Return muHeaderAlignment
        End Get
        Set(ByVal value As mCommonGlobals.Alignments)
            muHeaderAlignment = value
            UpdateStatus()
        End Set
    End Property
    Public Property DetailFont() As cFont
        Get
            Return moDetailFont
        End Get
        Set(ByVal value As cFont)
            moDetailFont = value
            UpdateStatus()
        End Set
    End Property
    Public Property DetailFontColor() As Color
        Get
            Return moDetailFontColor
        End Get
        Set(ByVal value As Color)
            moDetailFontColor = value
            UpdateStatus()
        End Set
    End Property
    Public Property DetailAlignment() As mCommonGlobals.Alignments
        Get
            Return muDetailAlignment
        End Get
        Set(ByVal value As mCommonGlobals.Alignments)
            muDetailAlignment = value
            UpdateStatus()
        End Set
    End Property


    Public Property DetailWidth() As Single
        Get
            Return mnDetailWidth
        End Get
        Set(ByVal Value As Single)
            mnDetailWidth = Value
            UpdateStatus()
        End Set
    End Property

    Public Property OrderNo() As Single
        Get
            Return mnOrderNumber
        End Get
        Set(ByVal Value As Single)
            ' The value is compared before it is stored, so assigning the same value leaves the
            ' status unchanged.
            If Value <> mnOrderNumber Then
                UpdateStatus()
            End If

            mnOrderNumber = Value

        End Set
    End Property
    Public Property Description() As String
        Get
            Return msDescription
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' does not mark the column modified.
            If Value <> msDescription Then
                UpdateStatus()
            End If

            msDescription = Value
        End Set
    End Property
    Public Property Width() As Single
        Get
            Return mnWidth
        End Get
        Set(ByVal Value As Single)
            If Value <> mnWidth Then
                UpdateStatus()
            End If

            mnWidth = Value
        End Set
    End Property
    Public Property ColumnFormat() As String
        Get
            Return msFormat
        End Get
        Set(ByVal Value As String)
            If Value <> msFormat Then
                UpdateStatus()
            End If

            msFormat = Value
        End Set
    End Property
    Public Property HeaderText() As String
        Get
            Return msHeaderText
        End Get
        Set(ByVal Value As String)
            If Value <> msHeaderText Then
                UpdateStatus()
            End If

            msHeaderText = Value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return mbVisible
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mbVisible Then
                UpdateStatus()
            End If

            mbVisible = Value
        End Set
    End Property
    Public Property ColId() As Integer
        Get
            Return miColId
        End Get
        Set(ByVal Value As Integer)
            ' ColId is stored without calling UpdateStatus, so changing it never marks the column
            ' modified.
            miColId = Value
        End Set
    End Property
    Public Property Status() As mCommonGlobals.ModifyStatus
        Get
            Return muStatus
        End Get
        Set(ByVal Value As mCommonGlobals.ModifyStatus)
            ' Sets the status directly, with no transition rule applied.
            muStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMsg
        End Get
    End Property
    Private Sub SetDefaults()

        moHeaderFontColor = Color.Black
        muHeaderAlignment = mCommonGlobals.Alignments.LeftAlign
        moDetailFontColor = Color.Black
        muDetailAlignment = mCommonGlobals.Alignments.LeftAlign

        mnDetailWidth = 0.5
        mnWidth = 0.5
        msFormat = "String"

        mbVisible = True
        muStatus = mCommonGlobals.ModifyStatus.NEW_RCD

    End Sub
    Public Function ValidateColumnDetails() As Boolean
        'validate the column details
        Dim bIsValid As Boolean = True

        ' For example, a width of 0.1 fails, while 0, 0.2 and 0.5 pass. A width of exactly 0.2
        ' passes because the test is strictly less than.
        If mnWidth > 0 And mnWidth < mnMinColWidth Then
            msErrorMsg = mGlobal.GetLangString(296) & " " & mnMinColWidth
            bIsValid = False

        End If

        ' DetailWidth is checked only if Width passed, so the message describes the first failure.
        ' msErrorMsg is not cleared on success, so a message from an earlier failed call can
        ' remain.
        If bIsValid = True Then
            If mnDetailWidth > 0 And mnDetailWidth < mnMinColWidth Then
                msErrorMsg = mGlobal.GetLangString(296) & " " & mnMinColWidth
                bIsValid = False

            End If
        End If
        Return bIsValid

    End Function

    Public Sub UpdateStatus()
        ' NEW_RCD and MOD_RCD are left as they are, so a new column stays new however often it is
        ' edited.
        If muStatus = mCommonGlobals.ModifyStatus.OLD_RCD Then
            muStatus = mCommonGlobals.ModifyStatus.MOD_RCD
        End If
    End Sub
    Public Sub New()
        ' Defaults are written to the fields directly rather than through the setters, so the
        ' column keeps NEW_RCD.
        SetDefaults()
        moHeaderFont = New cFont
        moDetailFont = New cFont
    End Sub

    ''' <summary>
    ''' Changes made inside the current detail font count as changes to the column.
    ''' </summary>
    Private Sub moDetailFont_FontChanged() Handles moDetailFont.FontChanged
        UpdateStatus()
    End Sub


    Private Sub moHeaderFont_FontChanged() Handles moHeaderFont.FontChanged
        UpdateStatus()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim newColumn As cColumn
        newColumn = New cColumn


        ' MemberwiseClone copies every field, including the status and the ErrorMessage text. At
        ' this point the copy still points at the same font objects as the source.
        newColumn = Me.MemberwiseClone



        newColumn.HeaderFont = New cFont
        ' Assigning through the property gives the copy its own font and hooks the copy's handler
        ' to it. The setter also calls UpdateStatus, so cloning an OLD_RCD column yields a MOD_RCD
        ' copy, while a NEW_RCD source stays NEW_RCD.
        newColumn.HeaderFont = CType(Me.HeaderFont.Clone, cFont)

        newColumn.DetailFont = New cFont
        newColumn.DetailFont = CType(Me.DetailFont.Clone, cFont)

        Return newColumn
    End Function
End Class
