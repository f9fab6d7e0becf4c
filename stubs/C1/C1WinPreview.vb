' Stand-in for ComponentOne C1.Win.C1Preview (the C1PrintPreviewControl of frmReport): a panel
' with the file tool strip on top and the document's text below it, read-only; Print prints it.
Imports System.ComponentModel
Imports C1.C1Preview

Namespace C1.Win.C1Preview

    <Flags> Public Enum C1PreviewActionFlags
        None = 0
    End Enum

    Public Enum ZoomModeEnum
        Custom
    End Enum

    Public Class ExporterOptions
        ''' <summary>
        ''' All arguments are ignored in this stub, unlike the real class, which keeps them as the
        ''' exporter's settings.
        ''' </summary>
        Public Sub New(ByVal sProvider As String, ByVal sOptionsForm As String, ByVal bShowOptions As Boolean, ByVal bEnabled As Boolean, ByVal bVisible As Boolean)
        End Sub
    End Class

    Public Class ExportOptionsList
        Public Property Content As ExporterOptions()
    End Class

    Public Class PreviewPane
        Implements ISupportInitialize
        Public Property ZoomFactor As Double = 1
        Public Property ZoomMode As ZoomModeEnum
        Public Property IntegrateExternalTools As Boolean
        Public Property TabIndex As Integer
        Public ReadOnly Property ExportOptions As New ExportOptionsList
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class FileToolBar
        Public ReadOnly Property Open As New ToolStripButton
        Public ReadOnly Property Reflow As New ToolStripButton
        Public ReadOnly Property Save As New ToolStripButton
        Public ReadOnly Property PageSetup As New ToolStripButton
        Public ReadOnly Property Print As New ToolStripButton
        Public ReadOnly Property ToolStrip As New ToolStrip
    End Class

    Public Class NavigationToolBar
        Public ReadOnly Property HistoryNext As New ToolStripButton
        Public ReadOnly Property HistoryPrev As New ToolStripButton
        Public Property ToolTipPageNo As ToolTip
    End Class

    Public Class TextToolBar
        Public ReadOnly Property Find As New ToolStripButton
        Public ReadOnly Property Hand As New ToolStripButton
        Public ReadOnly Property SelectText As New ToolStripButton
    End Class

    Public Class ToolBarsList
        Public ReadOnly Property File As New FileToolBar
        Public ReadOnly Property Navigation As New NavigationToolBar
        Public ReadOnly Property Text As New TextToolBar
    End Class

    Public Class PreviewThumbnailView
        Inherits ListView
        Public Property ThumbnailSize As Size
        Public Property UseImageAsThumbnail As Boolean
    End Class

    Public Class C1PrintPreviewControl
        Inherits Panel
        Implements ISupportInitialize
        Private moDocument As Object
        Private moText As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Public ReadOnly Property PreviewPane As New PreviewPane
        Public ReadOnly Property ToolBars As New ToolBarsList
        ''' <summary>
        ''' Held only, with no effect in this stub; the real control uses these flags to decide
        ''' which preview actions it offers.
        ''' </summary>
        Public Property AvailablePreviewActions As C1PreviewActionFlags
        Public Property NavigationPanelVisible As Boolean
        Public ReadOnly Property PreviewOutlineView As New TreeView
        Public ReadOnly Property PreviewTextSearchPanel As New Panel
        Public ReadOnly Property PreviewThumbnailView As New PreviewThumbnailView

        Public Sub New()
            ToolBars.File.ToolStrip.Dock = DockStyle.Top
            Controls.Add(moText)
            Controls.Add(ToolBars.File.ToolStrip)
            ' Print prints the shown document on the default printer, as the report's own print call does.
            AddHandler ToolBars.File.Print.Click, Sub() If TypeOf moDocument Is C1PrintDocument Then CType(moDocument, C1PrintDocument).Print(New Printing.PrinterSettings)
        End Sub

        ' The shown document; setting it shows its text.
        Public Property Document As Object
            Get
                Return moDocument
            End Get
            Set(ByVal value As Object)
                moDocument = value
                ' The real control renders the document's pages; this stub shows only the
                ' document's text, and anything other than a C1PrintDocument shows nothing.
                moText.Text = If(TypeOf value Is C1PrintDocument, CType(value, C1PrintDocument).GetText(), "")
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
