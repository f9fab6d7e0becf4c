' Holds the settings a report layout needs: page size and margins with a derived printable width,
' an image to place with a bounded size, and font options that can be edited in a font dialog or
' turned into a System.Drawing.Font. In each class, each property setter stores the value first
' and raises the class's change event only when the value differs, so listeners can refresh by
' re-reading properties. Constructors fill the fields directly, so building an object raises no
' event. Each class supports copying through MemberwiseClone, and only cFont detaches event
' handlers on the copy.
Imports PriroZo

''' <summary>
''' Combines a paper type, an orientation and four margins into AvailablePageWidth; defaults are set
''' in New through SetDefaults.
''' </summary>
Public Class cPageSetting
    Implements ICloneable

    ''' <summary>
    ''' Carries no arguments, so a handler must read the properties to learn what changed; assigning
    ''' the current value again raises nothing.
    ''' </summary>
    Public Event PageSettingChanged()

    Private muOrientation As mEnumerations.EnumPageOrientation
    Public Property Orientation() As mEnumerations.EnumPageOrientation
        Get
            Return muOrientation
        End Get
        Set(ByVal Value As mEnumerations.EnumPageOrientation)
            ' The event is raised after the new value is stored, so a handler reading Orientation
            ' or AvailablePageWidth sees the new value. The margin and page type setters
            ' work the same way.
            If Not Value = muOrientation Then
                muOrientation = Value
                RaiseEvent PageSettingChanged()
            End If
            muOrientation = Value
        End Set
    End Property

    Private mnLeftMargin As Single
    ''' <summary>
    ''' Margins share the unit of the paper widths in GetAvailableWidth, for example 8.5 for Letter,
    ''' and any Single is accepted, so wide enough margins make AvailablePageWidth zero or negative.
    ''' </summary>
    Public Property LeftMargin() As Single
        Get
            Return mnLeftMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnLeftMargin Then
                mnLeftMargin = Value
                RaiseEvent PageSettingChanged()
            End If
            mnLeftMargin = Value
        End Set
    End Property

    Private mnRightMargin As Single
    Public Property RightMargin() As Single
        Get
            Return mnRightMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnRightMargin Then
                mnRightMargin = Value
                RaiseEvent PageSettingChanged()
            End If
            mnRightMargin = Value
        End Set
    End Property

    Private mnTopMargin As Single
    Public Property TopMargin() As Single
        Get
            Return mnTopMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnTopMargin Then
                mnTopMargin = Value
                RaiseEvent PageSettingChanged()
            End If
            mnTopMargin = Value
        End Set
    End Property

    Private mnBottomMargin As Single
    Public Property BottomMargin() As Single
        Get
            Return mnBottomMargin
        End Get
        Set(ByVal Value As Single)
            If Value <> mnBottomMargin Then
                mnBottomMargin = Value
                RaiseEvent PageSettingChanged()
            End If
            mnBottomMargin = Value
        End Set
    End Property

    Private muPageType As mEnumerations.EnumPaperSize
    Public Property PageType() As mEnumerations.EnumPaperSize
        Get
            Return muPageType
        End Get
        Set(ByVal Value As mEnumerations.EnumPaperSize)
            If Value <> muPageType Then
                muPageType = Value
                RaiseEvent PageSettingChanged()
            End If
            muPageType = Value
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on every read rather than cached, so it always reflects the latest page type,
    ''' orientation and margins.
    ''' </summary>
    Public ReadOnly Property AvailablePageWidth() As Single
        Get
            AvailablePageWidth = GetAvailableWidth()
        End Get
    End Property

    ''' <summary>
    ''' Writes the fields instead of the properties so no PageSettingChanged fires; Letter portrait
    ''' with 0.5 margins gives an initial AvailablePageWidth of 8.5 - 0.5 - 0.5 = 7.5.
    ''' </summary>
    Private Sub SetDefaults()
        muOrientation = mEnumerations.EnumPageOrientation.Potrait
        mnLeftMargin = 0.5
        mnRightMargin = 0.5
        mnTopMargin = 0.5
        mnBottomMargin = 0.5
        muPageType = mEnumerations.EnumPaperSize.PaperSize_Letter
    End Sub

    ''' <summary>
    ''' Picks the paper's short side for portrait and long side for landscape, then subtracts the
    ''' two margins lying across that width; A4 landscape with top 0.5 and bottom 0.75 gives 11.69 -
    ''' 1.25 = 10.44.
    ''' </summary>
    Private Function GetAvailableWidth() As Single
        ' A page type with no Case leaves the function's value at its default of 0, so the result
        ' is just the negated margin sum.
        Select Case muPageType
            Case mEnumerations.EnumPaperSize.PaperSize_Letter
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 8.5
                Else
                    GetAvailableWidth = 11
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_A4
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 8.27
                Else
                    GetAvailableWidth = 11.69
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_A3
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 11.69
                Else
                    GetAvailableWidth = 16.54
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_B4_JIS
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 10.12
                Else
                    GetAvailableWidth = 14.33
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_B5_JIS
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 7.17
                Else
                    GetAvailableWidth = 10.12
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_Envelope
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 4.125
                Else
                    GetAvailableWidth = 9.5
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_Executive
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 7.25
                Else
                    GetAvailableWidth = 10.5
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_Legal
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 8.5
                Else
                    GetAvailableWidth = 14
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_MonarchEnvelope
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 3.875
                Else
                    GetAvailableWidth = 7.5
                End If
            Case mEnumerations.EnumPaperSize.PaperSize_Tabloid
                If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
                    GetAvailableWidth = 11
                Else
                    GetAvailableWidth = 17
                End If
        End Select

        ' A landscape page is turned, so its top and bottom margins run along the printed width
        ' and are subtracted instead of left and right.
        If muOrientation = mEnumerations.EnumPageOrientation.Potrait Then
            GetAvailableWidth -= mnLeftMargin + mnRightMargin
        Else
            GetAvailableWidth -= mnBottomMargin + mnTopMargin
        End If
    End Function

    Public Sub New()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' The copy shares handlers with the original, because the hidden field behind
    ''' PageSettingChanged is copied along with the settings.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Clone = Me.MemberwiseClone()
    End Function

End Class

''' <summary>
''' Describes an image to place in a report: file path, alignment, a size bounded by the constants
''' below, and whether a line is skipped after it.
''' </summary>
Public Class cGraphics
    Implements ICloneable

    Public Event GraphicsChanged()

    ''' <summary>
    ''' Bounds used by the Height and Width setters; the 1.5 set in SetDefault lies inside them.
    ''' </summary>
    Private Const mnMaxHeight As Single = 2.0F
    Private Const mnMaxWidth As Single = 2.0F
    Private Const mnMinHeight As Single = 0.2F
    Private Const mnMinWidth As Single = 0.2F

    Private msFilePath As String
    Public Property FilePath() As String
        Get
            FilePath = msFilePath
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning "" to a new
            ' instance, whose path is still Nothing, raises no GraphicsChanged.
            If Value <> msFilePath Then
                msFilePath = Value
                RaiseEvent GraphicsChanged()
            End If
            msFilePath = Value
        End Set
    End Property

    Private muAlign As mCommonGlobals.Alignments
    Public Property Alignment() As mCommonGlobals.Alignments
        Get
            Alignment = muAlign
        End Get
        Set(ByVal Value As mCommonGlobals.Alignments)
            If Value <> muAlign Then
                muAlign = Value
                RaiseEvent GraphicsChanged()
            End If
            muAlign = Value
        End Set
    End Property

    Private mnHeight As Single
    Public Property Height() As Single
        Get
            Height = mnHeight
        End Get
        Set(ByVal Value As Single)
            ' Keeps Height between 0.2 and 2.0: 3.0 is stored as 2.0 and 0.1 as 0.2. The event
            ' compares the clamped value and fires after it is stored.
            If Value < mnMinHeight Then
                Value = mnMinHeight
            ElseIf Value > mnMaxHeight Then
                Value = mnMaxHeight
            End If
            If mnHeight <> Value Then
                mnHeight = Value
                RaiseEvent GraphicsChanged()
            End If
            mnHeight = Value
        End Set
    End Property

    Private mnWidth As Single
    Public Property Width() As Single
        Get
            Width = mnWidth
        End Get
        Set(ByVal Value As Single)
            ' Keeps Width between 0.2 and 2.0, the same limits and order as Height.
            If Value < mnMinWidth Then
                Value = mnMinWidth
            ElseIf Value > mnMaxWidth Then
                Value = mnMaxWidth
            End If
            If mnWidth <> Value Then
                mnWidth = Value
                RaiseEvent GraphicsChanged()
            End If
            mnWidth = Value
        End Set
    End Property

    Private mbSkipLineAfter As Boolean
    ''' <summary>
    ''' Unlike the other properties, this setter raises no GraphicsChanged, so listeners are not
    ''' told when it changes.
    ''' </summary>
    Public Property SkipLineAfter() As Boolean
        Get
            SkipLineAfter = mbSkipLineAfter
        End Get
        Set(ByVal Value As Boolean)
            mbSkipLineAfter = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills fields directly, skipping both clamping and the event; FilePath is left as Nothing.
    ''' </summary>
    Private Sub SetDefault()
        muAlign = mCommonGlobals.Alignments.LeftAlign
        mnHeight = 1.5
        mnWidth = 1.5
        mbSkipLineAfter = False
    End Sub

    Public Sub New()
        SetDefault()
    End Sub

    ''' <summary>
    ''' Copies every field, including the path reference and the event field, so handlers of the
    ''' original also hear changes made to the copy.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Clone = Me.MemberwiseClone()
    End Function

End Class

''' <summary>
''' Stores font choices as name, integer size, bold, italic and a character set number; SelectFont
''' edits them through a dialog, GetFont builds a font from them, and both report failure through a
''' False return plus ErrorMessage.
''' </summary>
Public Class cFont
    Implements ICloneable

    Public Event FontChanged()

    Private msName As String
    Public Property Name() As String
        Get
            Name = msName
        End Get
        Set(ByVal Value As String)
            If Value <> msName Then
                msName = Value
                RaiseEvent FontChanged()
            End If
            msName = Value

        End Set
    End Property

    Private miSize As Integer
    Public Property Size() As Integer
        Get
            Size = miSize
        End Get
        Set(ByVal Value As Integer)
            If Value <> miSize Then
                miSize = Value
                RaiseEvent FontChanged()
            End If
            miSize = Value

        End Set
    End Property

    Private mbBold As Boolean
    Public Property Bold() As Boolean
        Get
            Bold = mbBold
        End Get
        Set(ByVal Value As Boolean)
            If mbBold <> Value Then
                mbBold = Value
                RaiseEvent FontChanged()
            End If
            mbBold = Value
        End Set
    End Property

    Private mbItalic As Boolean
    Public Property Italic() As Boolean
        Get
            Italic = mbItalic
        End Get
        Set(ByVal Value As Boolean)
            If mbItalic <> Value Then
                mbItalic = Value
                RaiseEvent FontChanged()
            End If
            mbItalic = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the Font constructor as its character set byte in GetFont, so it must round to 0
    ''' through 255.
    ''' </summary>
    Private mnFontChar As Single
    Public Property FontChar() As Single
        Get
            FontChar = mnFontChar
        End Get
        Set(ByVal Value As Single)
            If mnFontChar <> Value Then
                mnFontChar = Value
                RaiseEvent FontChanged()
            End If
            mnFontChar = Value
        End Set
    End Property

    Private msErrMsg As String
    ''' <summary>
    ''' Set only by a failing SelectFont or GetFont and never cleared on success, so check the
    ''' Boolean result before reading it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrMsg
        End Get
    End Property
    Private moException As PriroZo.cException

    ''' <summary>
    ''' Fields are set directly, so no FontChanged fires; the starting font is 8 point bold with
    ''' character set 0.
    ''' </summary>
    Private Sub SetDefaults()
        msName = "MS Sans Serif"
        mbBold = True
        miSize = 8
        mbItalic = False
        mnFontChar = 0
    End Sub

    Public Sub New()
        SetDefaults()
    End Sub

    ''' <summary>
    ''' Preselects a font built from the current settings; on OK copies name, size, bold and italic
    ''' into the fields directly, so FontChanged is not raised and the caller must rely on the True
    ''' result. FontChar is never changed by the dialog.
    ''' </summary>
    Public Function SelectFont() As Boolean
        Dim oFont As System.Drawing.Font = Nothing
        Dim oDialog As New System.Windows.Forms.FontDialog

        Try
            ' Maps the two flags to a FontStyle the same way GetFont does, only with the branches
            ' in another order.
            If mbBold And Not mbItalic Then
                oFont = New System.Drawing.Font(msName, miSize, System.Drawing.FontStyle.Bold)
            ElseIf Not mbBold And mbItalic Then
                oFont = New System.Drawing.Font(msName, miSize, System.Drawing.FontStyle.Italic)
            ElseIf mbBold And mbItalic Then
                oFont = New System.Drawing.Font(msName, miSize, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic)
            Else
                oFont = New System.Drawing.Font(msName, miSize, System.Drawing.FontStyle.Regular)
            End If

            oDialog.Font = oFont
            If oDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                msName = oDialog.Font.Name
                ' CInt rounds half to even, so a dialog size of 10.5 is stored as 10 and 11.5 as
                ' 12.
                miSize = CInt(oDialog.Font.Size)
                mbBold = oDialog.Font.Bold
                mbItalic = oDialog.Font.Italic
                SelectFont = True
            Else
                SelectFont = False
            End If

        Catch ex As Exception
            msErrMsg = mGlobal.GetLangString(298)
            SelectFont = False
        Finally
            ' Runs after OK, Cancel or an exception; oFont is still Nothing when the Font
            ' constructor threw, hence the check.
            If oFont IsNot Nothing Then oFont.Dispose()
            oDialog.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns a new font through the ByRef argument, which the caller then owns and should
    ''' dispose; if creation throws, oFont keeps whatever the caller passed and the result is False.
    ''' </summary>
    Public Function GetFont(ByRef oFont As System.Drawing.Font) As Boolean
        Dim nstyle As System.Drawing.FontStyle
        Try
            ' The wait cursor covers font creation and is restored in Finally whether or not
            ' creation succeeds.
            Cursor.Current = Cursors.WaitCursor
            If mbBold And mbItalic Then
                nstyle = FontStyle.Bold Or FontStyle.Italic
            ElseIf mbBold Then
                nstyle = FontStyle.Bold
            ElseIf mbItalic Then
                nstyle = FontStyle.Italic
            Else
                nstyle = FontStyle.Regular
            End If

            ' GraphicsUnit.Point makes miSize a point size; CByte rounds FontChar, so 1.6 becomes
            ' 2, and a value above 255 throws an OverflowException that lands in the Catch.
            oFont = New System.Drawing.Font(msName, miSize, nstyle, _
                                            System.Drawing.GraphicsUnit.Point, CByte(mnFontChar))
            Return True
        Catch ex As Exception
            GetFont = False
            msErrMsg = mGlobal.GetLangString(297)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' FontChangedEvent is the hidden delegate field behind FontChanged; clearing it gives the copy
    ''' no handlers, so edits to the copy do not reach listeners of the original.
    ''' </summary>
    Function Clone() As Object Implements System.ICloneable.Clone
        Dim oCopy As cFont = CType(Me.MemberwiseClone(), cFont)
        oCopy.FontChangedEvent = Nothing
        Clone = oCopy
    End Function
End Class
