' Holds one piece of report text together with its font, alignment, colour and a skip-line flag.
' It raises TextChanged when the text, alignment or colour actually changes, or when its cFont
' raises FontChanged, and cSection handles that event to mark itself modified.
Imports System.Drawing
Imports PriroZo.mCommonGlobals

Public Class cTextElement
    Implements System.ICloneable


#Region "Private private variables"
    Private msText As String

    Private WithEvents moFont As cFont
    Private muAlign As Alignments
    Private moColor As Color

    Private mbSkipLineAfter As Boolean
#End Region

#Region "Events"
    Public Event TextChanged()
#End Region

#Region "Properties"
    Public Property Text() As String
        Get
            Text = msText
        End Get
        Set(ByVal Value As String)
            ' The new value is stored before the event fires, so a handler reading Text sees
            ' the new text.
            Dim bChanged As Boolean = (Value <> msText)
            msText = Value
            If bChanged Then
                RaiseEvent TextChanged()
            End If
        End Set

    End Property

    Public Property Font() As cFont
        Get
            Return moFont
        End Get
        Set(ByVal Value As cFont)
            ' Replacing the font moves the FontChanged handler to the new cFont, but raises no
            ' TextChanged itself.
            moFont = Value
        End Set
    End Property

    Public Property Align() As Alignments
        Get
            Return muAlign
        End Get
        Set(ByVal Value As Alignments)
            If muAlign <> Value Then
                muAlign = Value
                RaiseEvent TextChanged()
            End If
        End Set
    End Property


    Public Property Color() As Color
        Get
            Return moColor
        End Get
        Set(ByVal Value As Color)
            If Value <> moColor Then
                moColor = Value
                RaiseEvent TextChanged()
            End If
        End Set
    End Property

    Public Property SkipLineAfter() As Boolean
        Get
            Return mbSkipLineAfter
        End Get
        Set(ByVal Value As Boolean)
            ' Changing this flag raises no event.
            mbSkipLineAfter = Value
        End Set
    End Property
#End Region

#Region "Methods"
    Private Sub setDefaults()
        muAlign = Alignments.LeftAlign
        moColor = Color.Black
        mbSkipLineAfter = False
        ' A default cFont is created so a new element starts with a font whose changes are already
        ' hooked.
        moFont = New cFont
    End Sub
    Sub New()
        setDefaults()
    End Sub
    Private Sub moFont_FontChanged() Handles moFont.FontChanged
        RaiseEvent TextChanged()
    End Sub

#Region "IClonable implementation"
    ''' <summary>
    ''' The copy's TextChanged listeners are cleared, because MemberwiseClone would otherwise keep
    ''' the original's listeners. Assigning the font through the WithEvents field then hooks the
    ''' copied font to the copy's own handler.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim oClone As New cTextElement
        oClone = MemberwiseClone()
        oClone.TextChangedEvent = Nothing
        oClone.moFont = New cFont
        oClone.moFont = moFont.Clone
        Return oClone
    End Function
#End Region
#End Region

End Class
