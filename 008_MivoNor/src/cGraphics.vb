Option Explicit On

Imports PriroZo
Imports PriroZo.mCommonGlobals

''' -----------------------------------------------------------------------------
''' Project	 : BRASATECReports
''' Class	 : clsGraphics
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This class provides object of Image. This will be used to add images in the 
''' Report.
''' </summary>
''' <remarks>
''' </remarks>
''' --- End of Comments
Public Class cGraphics
    Implements ICloneable
#Region " Publicly Exposed Variables and Properties "
    Public Event GraphicsChanged()

    Private msFilePath As String
    ''' <summary>
    ''' Gets or sets the path of Image file.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --- End of Comments
    Public Property FilePath() As String
        Get
            FilePath = msFilePath
        End Get
        Set(ByVal Value As String)
            If Value <> msFilePath Then
                msFilePath = Value
                RaiseEvent GraphicsChanged()
            End If
            msFilePath = Value
        End Set
    End Property

    Private muAlign As Alignments
    ''' <summary>
    ''' Gets or sets the alignment of Image.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --- End of Comments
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
    ''' <summary>
    ''' Gets or sets the height of Image.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --- End of Comments
    Public Property Height() As Single
        Get
            Height = mnHeight
        End Get
        Set(ByVal Value As Single)
            ' The change test uses the value after it is clamped and after it is stored.
            ' Height is kept within 0.2 to 2. For example, 5 is stored as 2 and 0.1 is stored as
            ' 0.2.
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
    ''' <summary>
    ''' Gets or sets the width of Image.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --- End of Comments
    Public Property Width() As Single
        Get
            Width = mnWidth
        End Get
        Set(ByVal Value As Single)
            ' Same order as Height: the value is clamped to 0.2 to 2, stored, then the event
            ' fires.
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
    ''' Gets or sets the flag that determines whether Image will be skip to next
    ''' line after printing.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --- End of Comments
    Public Property SkipLineAfter() As Boolean
        Get
            SkipLineAfter = mbSkipLineAfter
        End Get
        Set(ByVal Value As Boolean)
            ' Unlike the other properties, this setter raises no GraphicsChanged.
            mbSkipLineAfter = Value
        End Set
    End Property

#End Region

#Region " Common Constants "

    ''' <summary>
    ''' These limits bound Height and Width only through the setters. SetDefault writes 1.5
    ''' directly, which lies inside them.
    ''' </summary>
    Private Const mnMaxHeight As Single = 2
    Private Const mnMaxWidth As Single = 2
    Private Const mnMinHeight As Single = 0.2
    Private Const mnMinWidth As Single = 0.2
#End Region

#Region " Common Record Set block "
#End Region

#Region " Private Methods "

    Private Sub SetDefault()
        muAlign = Alignments.LeftAlign
        mnHeight = 1.5
        mnWidth = 1.5
        mbSkipLineAfter = False
    End Sub

#End Region

#Region "Class Level Variables"
#End Region

#Region " Constructor "

    Public Sub New()
        SetDefault()
    End Sub

#End Region

#Region " Public Methods "

#End Region

    ''' <summary>
    ''' This is a shallow copy that starts with no GraphicsChanged subscribers.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim oCopy As cGraphics = DirectCast(MemberwiseClone(), cGraphics)
        oCopy.GraphicsChangedEvent = Nothing
        Return oCopy
    End Function
End Class
