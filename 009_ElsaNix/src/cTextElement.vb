''' <summary>
''' Holds one piece of formatted report text: the string, a font, alignment, colour and a skip-line
''' flag. Changes to text, alignment or colour, and any FontChanged from its font, raise
''' TextChanged, which cSection handles to mark itself modified; SkipLineAfter and replacing the
''' font raise nothing. Clone gives the copy its own font and no subscribers.
''' </summary>
Public Class cTextElement
        Implements ICloneable

#Region "Events"
        Public Event TextChanged()
#End Region

    'local variable(s) to hold property value(s)
    Private msText As String
    'local variable(s) to hold property value(s)
    Private WithEvents moFont As ElsaNix.cFont
    'local variable(s) to hold property value(s)
    Private muAlign As PriroZo.mCommonGlobals.Alignments
    Private moColor As System.Drawing.Color
    'local variable(s) to hold property value(s)
    Private mbSkipLineAfter As Boolean


    Public Property Text() As String
        Get
            Text = msText
        End Get
        Set(ByVal Value As String)
            ' The field is updated before the event fires, so a handler reading Text sees the
            ' new value.
            Dim bChanged As Boolean = (Value <> msText)
            msText = Value
            If bChanged Then
                RaiseEvent TextChanged()
            End If
        End Set
    End Property

    Public Property Font() As cFont
        Get
            Font = moFont
        End Get
        Set(ByVal Value As cFont)
            ' Declared WithEvents, so the new font's FontChanged is handled from now on; the swap
            ' itself raises no TextChanged.
            moFont = Value
        End Set
    End Property

    Public Property Align() As PriroZo.mCommonGlobals.Alignments

        Get
            Align = muAlign
        End Get

        Set(ByVal Value As PriroZo.mCommonGlobals.Alignments)
            If muAlign <> Value Then
                muAlign = Value
                RaiseEvent TextChanged()
            End If

        End Set
    End Property
    Public Property Color() As System.Drawing.Color
        Get
            Return moColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If value <> moColor Then
                moColor = value
                RaiseEvent TextChanged()
            End If
        End Set
    End Property

    Public Property SkipLineAfter() As Boolean
        Get
            Return mbSkipLineAfter
        End Get
        Set(ByVal value As Boolean)
            mbSkipLineAfter = value
        End Set
    End Property

    Private Sub setDefaults()
        muAlign = PriroZo.mCommonGlobals.Alignments.LeftAlign
        moColor = Drawing.Color.Black
        mbSkipLineAfter = False
        ' Creating the font here hooks its FontChanged handler, so font edits raise TextChanged
        ' from the start.
        moFont = New cFont

    End Sub

    Public Sub New()
        setDefaults()
    End Sub

    Private Sub moFont_FontChanged() Handles moFont.FontChanged
        RaiseEvent TextChanged()
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim objTextElement As New cTextElement
        objTextElement = CType(MemberwiseClone(), cTextElement)
        ' MemberwiseClone copied the event's subscriber list; clearing it stops the copy from
        ' notifying this element's listeners.
        objTextElement.TextChangedEvent = Nothing
        objTextElement.moFont = New cFont
        ' The font is cloned so edits to the copy's font leave this one alone, and assigning it
        ' through the WithEvents field hooks the copy's FontChanged handler.
        objTextElement.moFont = CType(moFont.Clone(), cFont)
        Return objTextElement

    End Function
End Class
