Option Explicit On

Imports PriroZo.mCommonGlobals
''' <summary>
''' Each property setter below calls UpdateStatus. A Clean column therefore turns Modified on
''' edit, and a New one stays New.
''' </summary>
Public Class cColumn : Implements ICloneable

    ' Constant minimum column width
    Const mnMinColWidth As Single = 0.2!

    ''' <summary>
    ''' SetDefaults writes the fields directly rather than through the properties, so a fresh
    ''' column keeps Status NEW_RCD.
    ''' </summary>
    Public Sub New()
        SetDefaults()

        ' for quicker access to detail font commands
        moHeaderFont = New cFont
        moDetailFont = New cFont

    End Sub

    ''' <summary>
    ''' hold font from HeaderSettings
    ''' </summary>
    Private WithEvents moHeaderFont As cFont
    ''' <summary>
    ''' detail column font
    ''' </summary>
    Private WithEvents moDetailFont As cFont

    ''' <summary>
    ''' Gets and Sets the Font in the column
    ''' </summary>
    Public Property HeaderFont() As cFont
        Get
            Return moHeaderFont
        End Get
        Set(ByVal Value As cFont)
            ' Assigning the WithEvents field moves the FontChanged handler to the new font.
            ' The column is flagged even if the same font is assigned again.
            moHeaderFont = Value
            UpdateStatus()
        End Set
    End Property
    Private moHeaderFontColor As System.Drawing.Color
    Property HeaderFontColor() As System.Drawing.Color
        Get
            Return moHeaderFontColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moHeaderFontColor = Value
            UpdateStatus()
        End Set
    End Property
    Private muHeaderAlignment As Alignments = Nothing
    Property HeaderAlignment() As Alignments
        Get
            Return muHeaderAlignment
        End Get
        Set(ByVal Value As Alignments)
            muHeaderAlignment = Value
            UpdateStatus()
        End Set
    End Property
    ''' <summary>
    ''' Gets and Sets the Column DetailFont
    ''' </summary>
    Property DetailFont() As cFont
        Get
            Return moDetailFont
        End Get
        Set(ByVal Value As cFont)
            moDetailFont = Value
            UpdateStatus()
        End Set
    End Property
    Private moDetailFontColor As System.Drawing.Color
    ''' <summary>
    ''' Gets and Sets the Column DetailFontColor
    ''' </summary>
    Property DetailFontColor() As System.Drawing.Color
        Get
            Return moDetailFontColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDetailFontColor = Value
            UpdateStatus()
        End Set
    End Property
    Private muDetailAlignment As Alignments
    ''' <summary>
    ''' Gets and Sets the Column DetailAlignment
    ''' </summary>
    Property DetailAlignment() As Alignments
        Get
            Return muDetailAlignment
        End Get
        Set(ByVal Value As Alignments)
            muDetailAlignment = Value
            UpdateStatus()
        End Set
    End Property
    Private mnDetailWidth As Single
    ''' <summary>
    ''' Gets and Sets the Column DetailWidth
    ''' </summary>
    ''' <remarks>
    ''' Column width when composing reports in WYSIWG
    ''' </remarks>
    Property DetailWidth() As Single
        Get
            DetailWidth = mnDetailWidth
        End Get
        Set(ByVal Value As Single)
            mnDetailWidth = Value
            UpdateStatus()
        End Set
    End Property
    Private mnOrderNumber As Single
    ''' <summary>
    ''' gets and sets the Column OrderNo 
    ''' </summary>
    Property OrderNo() As Single
        Get
            OrderNo = mnOrderNumber
        End Get
        Set(ByVal Value As Single)
            ' Compared before assigning, so only a real change flags the column. Unlike the
            ' font, colour, alignment and DetailWidth setters, setting the same value again is
            ' not an edit.
            If Value <> mnOrderNumber Then UpdateStatus()
            mnOrderNumber = Value
        End Set
    End Property
    Private msDescription As String
    ''' <summary>
    ''' Gets and Sets the Column Description
    ''' </summary>
    Property Description() As String
        Get
            Description = msDescription
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the
            ' other does not flag the column.
            If Value <> msDescription Then UpdateStatus()
            msDescription = Value
        End Set
    End Property
    Private mnWidth As Single
    ''' <summary>
    ''' Gets and Sets the Column ColWidth
    ''' </summary>
    ''' <remarks>
    ''' the width of the column for the report
    ''' </remarks>
    Property Width() As Single
        Get
            Width = mnWidth
        End Get
        Set(ByVal Value As Single)
            If Value <> mnWidth Then UpdateStatus()
            mnWidth = Value
        End Set
    End Property
    Private msFormat As String
    ''' <summary>
    ''' Gets and Sets the Column Format
    ''' </summary>
    Public Property ColumnFormat() As String
        Get
            ColumnFormat = msFormat
        End Get
        Set(ByVal Value As String)
            If Value <> msFormat Then UpdateStatus()
            msFormat = Value
        End Set
    End Property
    Private msHeaderText As String
    ''' <summary>
    ''' gets and sets the header text
    ''' </summary>
    Property HeaderText() As String
        Get
            Return msHeaderText
        End Get
        Set(ByVal Value As String)
            If Value <> msHeaderText Then UpdateStatus()
            msHeaderText = Value
        End Set
    End Property
    Private mbVisible As Boolean
    ''' <summary>
    ''' Gets and Sets the Column Visible
    ''' </summary>
    Public Property Visible() As Boolean
        Get
            Visible = mbVisible
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mbVisible Then UpdateStatus()
            mbVisible = Value
        End Set
    End Property
    Private miColId As Integer
    ''' <summary>
    '''  Gets and Sets the column's id
    ''' </summary>
    Property ColId() As Integer
        Get
            ColId = miColId
        End Get
        Set(ByVal Value As Integer)
            ' The id is not part of the tracked state, so changing it never marks the column
            ' modified.
            miColId = Value
        End Set
    End Property
    Private muStatus As ModifyStatus
    ''' <summary>
    ''' Gets and Sets the Column Status
    ''' </summary>
    Property Status() As ModifyStatus
        Get
            Status = muStatus
        End Get
        Set(ByVal Value As ModifyStatus)
            ' Assigned as given, without passing through UpdateStatus.
            muStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Set default values for the column
    ''' </summary>
    Private Sub SetDefaults()
        moHeaderFontColor = System.Drawing.Color.Black
        muHeaderAlignment = Alignments.LeftAlign
        moDetailFontColor = System.Drawing.Color.Black
        muDetailAlignment = Alignments.LeftAlign
        mnDetailWidth = 0.5
        mnWidth = 0.5
        msFormat = "String"
        mbVisible = True
        ' New columns start as NEW_RCD, which UpdateStatus leaves unchanged.
        muStatus = ModifyStatus.NEW_RCD
    End Sub

    Private msErrorMsg As String
    ''' <summary>
    ''' Gets the error message from the business layer
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Ensures that the column widths are valid for a commit
    ''' </summary>
    Public Function ValidateColumnDetails() As Boolean
        ' Assume that we will succeed
        ValidateColumnDetails = True

        ' Zero or negative widths pass, and only a positive width under the minimum fails. For
        ' example, 0.1 fails, while 0 and 0.2 pass. The message is language string 296
        ' followed by " 0.2".
        If mnWidth > 0.0 And mnWidth < mnMinColWidth Then
            msErrorMsg = GetLangString(296) & " " & mnMinColWidth
            Return False
        End If
        If mnDetailWidth > 0.0 And mnDetailWidth < mnMinColWidth Then
            msErrorMsg = GetLangString(296) & " " & mnMinColWidth
            Return False
        End If
    End Function
    ''' <summary>
    ''' Set the Modification State
    ''' </summary>
    Sub UpdateStatus()
        ' Only the Clean to Modified transition happens here. New and any other state are
        ' kept.
        If muStatus = ModifyStatus.OLD_RCD Then
            muStatus = ModifyStatus.MOD_RCD
        End If
    End Sub

    Private Sub moDetailFont_FontChanged() Handles moDetailFont.FontChanged
        UpdateStatus()
    End Sub

    Private Sub moHeaderFont_FontChanged() Handles moHeaderFont.FontChanged
        UpdateStatus()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        'create new column...
        Dim loColumn As New cColumn
        ' MemberwiseClone copies every field, including Status and the font references. The
        ' fonts are replaced below so the clone does not share them with this column.
        loColumn = CType(MemberwiseClone(), cColumn)
        loColumn.HeaderFont = New cFont
        ' Assigning through the property calls UpdateStatus on the clone. A Clean original
        ' therefore yields a Modified clone, while a New one stays New.
        loColumn.HeaderFont = CType(HeaderFont.Clone, cFont)
        loColumn.DetailFont = New cFont
        loColumn.DetailFont = CType(DetailFont.Clone, cFont)

        Clone = loColumn
    End Function
End Class
