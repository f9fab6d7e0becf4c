Option Strict Off
Imports LanriVex
Imports PriroZo
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

#Region " Constants "
    'Grid
    'Col Names
    Private Const msCol_SourceID As String = "SourceID"
    ''' <summary>
    ''' Each column-name constant is a fixed key. Changing a value here changes the key that every
    ''' use of the constant sees, while the constant's name stays the same.
    ''' </summary>
    Private Const msCol_FeedType As String = "FeedType"
    Private Const msCol_FeedName As String = "FeedName"
    Private Const msCol_FeedIndex As String = "FeedIndex"
    Private Const msCol_FeedSource As String = "FeedSource"
    Private Const msCol_MillID As String = "MillID"
    Private Const msCol_Select As String = "Select"
    Private Const msCol_Remove As String = "Remove"
    'Properties
    Private Const miForm_MinWidth As Integer = 628
    ''' <summary>
    ''' The designer sets the client area to 620 by 686, a little below these minimums of 628 by
    ''' 720.
    ''' </summary>
    Private Const miForm_MinHeight As Integer = 720
    ''' <summary>
    ''' Worked sum: 260 + 60 + 120 + 120 = 560, which fits inside grdFeedLibrary's designer width of
    ''' 580.
    ''' </summary>
    Private Const miWidth_Feedname As Integer = 260
    Private Const miWidth_SelectRemove As Integer = 60
    Private Const miWidth_SourceID As Integer = 120
    Private Const miWidth_FeedTypeMillID As Integer = 120
    Private Const msDefaultFeedLibrary As String = "FeedLibrary"
    Private Const msLab As String = "Lab"


    'New JALNENEXFeedType
    Private Const msLabSampleID As String = "LabSampleID"
    ''' <summary>
    ''' Some names differ from their values: msSampleSubmissionDate holds "LabSubmissionDate" and
    ''' msJALNENEX_ID holds "JALNENEX_SourceID". Use the value, not the name, when matching data.
    ''' </summary>
    Private Const msSampleSubmissionDate As String = "LabSubmissionDate"
    Private Const msTAGID As String = "TAG_ID"
    Private Const msALT_ID_1 As String = "ALT_ID_1"
    Private Const msALT_ID_2 As String = "ALT_ID_2"
    Private Const msALT_ID_3 As String = "ALT_ID_3"
    Private Const msALT_ID_4 As String = "ALT_ID_4"
    Private Const msProduct_Type As String = "Product_Type"
    Private Const msJALNENEX_ID As String = "JALNENEX_SourceID"
    Private Const msJALNENEX_Name As String = "JALNENEX_Name"
    Private Const msJALNENEX_CreateDate As String = "JALNENEX_CreateDate"
#End Region

#Region " Variables "
    ''' <summary>
    ''' Assigning a new object to a WithEvents field unhooks its handlers from the old object and
    ''' hooks them to the new one.
    ''' </summary>
    Private WithEvents moFeedsFromLibrary As cFeed_Master = Nothing
    Private WithEvents moFeedFromMaster As cFeed_Master = Nothing
    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private moMillsData As DataTable = Nothing
    ''' <summary>
    ''' msDefaultMill starts as an empty string rather than Nothing, so string members can be called
    ''' on it before it is assigned.
    ''' </summary>
    Private msDefaultMill As String = ""
    Private moPassword As cPasswordLabel = Nothing
    Private moFeedToGetFromFeedLibrary As DataTable = Nothing
    Private moDT_CompositeToImport As DataTable = Nothing
    Private moDT_CompositeToExport As DataTable = Nothing
    Private mbImportAllClicked As Boolean = False
    Private mbProcessComplete As Boolean = False
    Private moLog As cLogDetails = Nothing
    Private mbWriteLog As Boolean = False
    ''' <summary>
    ''' msUserFeedbankName has no initializer, so it is Nothing until set, unlike msDefaultMill.
    ''' mnFeedbankVersion is a Single and starts at 0.
    ''' </summary>
    Private msUserFeedbankName As String
    Private mnFeedbankVersion As Single
    Private mbMixInMix As Boolean = False
    Private mbFeedPresentTwice As Boolean = False
#End Region

    ''' <summary>
    ''' InitializeComponent must run first; every control field stays Nothing until it has.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False the call comes from finalization, and managed components
            ' must not be touched, so only the base call runs.
            If disposing AndAlso components IsNot Nothing Then
                ' This also disposes oImageList, which was created inside the components
                ' container.
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddFeedsToMFB))
        DataGridViewCellStyle3 = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpFeedLibraryFeeds = New System.Windows.Forms.GroupBox()
        Me.grdFeedLibrary = New System.Windows.Forms.DataGridView()
        Me.grpSelectedFeeds = New System.Windows.Forms.GroupBox()
        Me.btnViewLog = New System.Windows.Forms.Button()
        Me.btnImportAll = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grdSelectedFeeds = New System.Windows.Forms.DataGridView()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.oImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.grpSelectCriteria = New System.Windows.Forms.GroupBox()
        Me.lblFeedType = New System.Windows.Forms.Label()
        Me.cmbFeedType = New System.Windows.Forms.ComboBox()
        Me.lblSearchFor = New System.Windows.Forms.Label()
        Me.txtSearchFor = New System.Windows.Forms.TextBox()
        Me.lblFeedLibrary = New System.Windows.Forms.Label()
        Me.lblSelectFeeLibrary = New System.Windows.Forms.Label()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.grpFeedLibraryFeeds.SuspendLayout()
        CType(Me.grdFeedLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSelectedFeeds.SuspendLayout()
        CType(Me.grdSelectedFeeds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oStatusStrip.SuspendLayout()
        Me.grpSelectCriteria.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFeedLibraryFeeds
        '
        Me.grpFeedLibraryFeeds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFeedLibraryFeeds.Controls.Add(Me.grdFeedLibrary)
        Me.grpFeedLibraryFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFeedLibraryFeeds.Location = New System.Drawing.Point(13, 145)
        Me.grpFeedLibraryFeeds.Name = "grpFeedLibraryFeeds"
        Me.grpFeedLibraryFeeds.Size = New System.Drawing.Size(595, 242)
        Me.grpFeedLibraryFeeds.TabIndex = 4
        Me.grpFeedLibraryFeeds.TabStop = False
        Me.grpFeedLibraryFeeds.Text = "Feed Details from Feed Library"
        '
        'grdFeedLibrary
        '
        Me.grdFeedLibrary.AllowUserToAddRows = False
        Me.grdFeedLibrary.AllowUserToDeleteRows = False
        Me.grdFeedLibrary.AllowUserToResizeColumns = False
        Me.grdFeedLibrary.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedLibrary.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFeedLibrary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdFeedLibrary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedLibrary.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedLibrary.Location = New System.Drawing.Point(9, 19)
        Me.grdFeedLibrary.Name = "grdFeedLibrary"
        Me.grdFeedLibrary.RowHeadersVisible = False
        Me.grdFeedLibrary.RowHeadersWidth = 10
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        Me.grdFeedLibrary.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.grdFeedLibrary.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedLibrary.Size = New System.Drawing.Size(580, 217)
        Me.grdFeedLibrary.TabIndex = 0
        '
        'grpSelectedFeeds
        '
        Me.grpSelectedFeeds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSelectedFeeds.Controls.Add(Me.btnViewLog)
        Me.grpSelectedFeeds.Controls.Add(Me.btnImportAll)
        Me.grpSelectedFeeds.Controls.Add(Me.btnClear)
        Me.grpSelectedFeeds.Controls.Add(Me.btnImport)
        Me.grpSelectedFeeds.Controls.Add(Me.btnClose)
        Me.grpSelectedFeeds.Controls.Add(Me.grdSelectedFeeds)
        Me.grpSelectedFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSelectedFeeds.Location = New System.Drawing.Point(12, 393)
        Me.grpSelectedFeeds.Name = "grpSelectedFeeds"
        Me.grpSelectedFeeds.Size = New System.Drawing.Size(595, 259)
        Me.grpSelectedFeeds.TabIndex = 5
        Me.grpSelectedFeeds.TabStop = False
        Me.grpSelectedFeeds.Text = "Selected Feeds"
        '
        'btnViewLog
        '
        Me.btnViewLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLog.CausesValidation = False
        Me.btnViewLog.Enabled = False
        Me.btnViewLog.Image = CType(resources.GetObject("btnViewLog.Image"), System.Drawing.Image)
        Me.btnViewLog.Location = New System.Drawing.Point(356, 211)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(42, 42)
        Me.btnViewLog.TabIndex = 15
        Me.btnViewLog.UseVisualStyleBackColor = True
        '
        'btnImportAll
        '
        Me.btnImportAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportAll.CausesValidation = False
        Me.btnImportAll.Image = CType(resources.GetObject("btnImportAll.Image"), System.Drawing.Image)
        Me.btnImportAll.Location = New System.Drawing.Point(404, 211)
        Me.btnImportAll.Name = "btnImportAll"
        Me.btnImportAll.Size = New System.Drawing.Size(42, 42)
        Me.btnImportAll.TabIndex = 1
        Me.btnImportAll.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.CausesValidation = False
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(452, 211)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(42, 42)
        Me.btnClear.TabIndex = 2
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.CausesValidation = False
        Me.btnImport.Image = CType(resources.GetObject("btnImport.Image"), System.Drawing.Image)
        Me.btnImport.Location = New System.Drawing.Point(500, 211)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(42, 42)
        Me.btnImport.TabIndex = 3
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(548, 211)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 4
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grdSelectedFeeds
        '
        Me.grdSelectedFeeds.AllowUserToAddRows = False
        Me.grdSelectedFeeds.AllowUserToResizeColumns = False
        Me.grdSelectedFeeds.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.AliceBlue
        Me.grdSelectedFeeds.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdSelectedFeeds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdSelectedFeeds.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdSelectedFeeds.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdSelectedFeeds.Location = New System.Drawing.Point(9, 19)
        Me.grdSelectedFeeds.Name = "grdSelectedFeeds"
        Me.grdSelectedFeeds.RowHeadersVisible = False
        Me.grdSelectedFeeds.RowHeadersWidth = 10
        Me.grdSelectedFeeds.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdSelectedFeeds.Size = New System.Drawing.Size(581, 186)
        Me.grdSelectedFeeds.TabIndex = 0
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 666)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(620, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 6
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 15)
        Me.lblStatus.Text = "Status"
        '
        'oImageList
        '
        Me.oImageList.ImageStream = CType(resources.GetObject("oImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.oImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.oImageList.Images.SetKeyName(0, "Delete")
        '
        'grpSelectCriteria
        '
        Me.grpSelectCriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSelectCriteria.Controls.Add(Me.lblFeedType)
        Me.grpSelectCriteria.Controls.Add(Me.cmbFeedType)
        Me.grpSelectCriteria.Controls.Add(Me.lblSearchFor)
        Me.grpSelectCriteria.Controls.Add(Me.txtSearchFor)
        Me.grpSelectCriteria.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSelectCriteria.Location = New System.Drawing.Point(12, 65)
        Me.grpSelectCriteria.Name = "grpSelectCriteria"
        Me.grpSelectCriteria.Size = New System.Drawing.Size(596, 74)
        Me.grpSelectCriteria.TabIndex = 3
        Me.grpSelectCriteria.TabStop = False
        Me.grpSelectCriteria.Text = "Filter Criteria"
        '
        'lblFeedType
        '
        Me.lblFeedType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedType.ForeColor = System.Drawing.Color.Black
        Me.lblFeedType.Location = New System.Drawing.Point(22, 21)
        Me.lblFeedType.Name = "lblFeedType"
        Me.lblFeedType.Size = New System.Drawing.Size(94, 13)
        Me.lblFeedType.TabIndex = 0
        Me.lblFeedType.Text = "Feed Type"
        '
        'cmbFeedType
        '
        Me.cmbFeedType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFeedType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFeedType.FormattingEnabled = True
        Me.cmbFeedType.Items.AddRange(New Object() {"ALL", "Energy Feeds", "Plant Proteins", "Grain Type Forages", "Hay Crop Forages", "Generic Min/Vits", "Fats", "Animal Proteins", "Commercial Proteins", "Commercial Fats", "Amino Acids", "Commercial Min/Vits", "Additives", "Tropical Energy ", "Tropical Proteins", "Tropical Grain Forage ", "Tropical Hay Crop Forages", "Composites"})
        Me.cmbFeedType.Location = New System.Drawing.Point(122, 13)
        Me.cmbFeedType.Name = "cmbFeedType"
        Me.cmbFeedType.Size = New System.Drawing.Size(253, 21)
        Me.cmbFeedType.TabIndex = 1
        '
        'lblSearchFor
        '
        Me.lblSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchFor.ForeColor = System.Drawing.Color.Black
        Me.lblSearchFor.Location = New System.Drawing.Point(22, 49)
        Me.lblSearchFor.Name = "lblSearchFor"
        Me.lblSearchFor.Size = New System.Drawing.Size(84, 14)
        Me.lblSearchFor.TabIndex = 2
        Me.lblSearchFor.Text = "Filter For"
        Me.lblSearchFor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSearchFor
        '
        Me.txtSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchFor.Location = New System.Drawing.Point(122, 46)
        Me.txtSearchFor.Name = "txtSearchFor"
        Me.txtSearchFor.Size = New System.Drawing.Size(185, 20)
        Me.txtSearchFor.TabIndex = 3
        '
        'lblFeedLibrary
        '
        Me.lblFeedLibrary.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedLibrary.ForeColor = System.Drawing.Color.Black
        Me.lblFeedLibrary.Location = New System.Drawing.Point(10, 21)
        Me.lblFeedLibrary.Name = "lblFeedLibrary"
        Me.lblFeedLibrary.Size = New System.Drawing.Size(109, 41)
        Me.lblFeedLibrary.TabIndex = 0
        Me.lblFeedLibrary.Text = "Select Feed Library "
        '
        'lblSelectFeeLibrary
        '
        Me.lblSelectFeeLibrary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectFeeLibrary.Location = New System.Drawing.Point(133, 17)
        Me.lblSelectFeeLibrary.Name = "lblSelectFeeLibrary"
        Me.lblSelectFeeLibrary.Size = New System.Drawing.Size(443, 45)
        Me.lblSelectFeeLibrary.TabIndex = 1
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.Location = New System.Drawing.Point(582, 17)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(25, 23)
        Me.btnSelectFile.TabIndex = 2
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'frmAddFeedsToMFB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(620, 686)
        Me.Controls.Add(Me.btnSelectFile)
        Me.Controls.Add(Me.lblSelectFeeLibrary)
        Me.Controls.Add(Me.lblFeedLibrary)
        Me.Controls.Add(Me.grpSelectCriteria)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpSelectedFeeds)
        Me.Controls.Add(Me.grpFeedLibraryFeeds)
        Me.KeyPreview = True
        Me.Name = "frmAddFeedsToMFB"
        Me.ShowInTaskbar = False
        Me.Text = "Add Feeds to Master Feedbank"
        Me.grpFeedLibraryFeeds.ResumeLayout(False)
        CType(Me.grdFeedLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSelectedFeeds.ResumeLayout(False)
        CType(Me.grdSelectedFeeds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.grpSelectCriteria.ResumeLayout(False)
        Me.grpSelectCriteria.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' grdFeedLibrary blocks adding and deleting rows. With EditOnEnter, a cell enters edit mode as
    ''' soon as it gets focus.
    ''' </summary>
    Friend WithEvents grpFeedLibraryFeeds As System.Windows.Forms.GroupBox
    Friend WithEvents grdFeedLibrary As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' grpSelectedFeeds is anchored on all four sides, so it takes up any height the form gains.
    ''' grpFeedLibraryFeeds has no bottom anchor and keeps its height of 242.
    ''' </summary>
    Friend WithEvents grpSelectedFeeds As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Unlike grdFeedLibrary, this grid keeps the default that lets the user delete rows with the
    ''' Delete key.
    ''' </summary>
    Friend WithEvents grdSelectedFeeds As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' All five action buttons have CausesValidation False, so clicking one does not validate the
    ''' control that has focus. They are 42 by 42 at y 211 and anchored bottom-right, so they follow
    ''' the lower right corner of grpSelectedFeeds.
    ''' </summary>
    Friend WithEvents btnImport As System.Windows.Forms.Button
    ''' <summary>
    ''' btnClose is the form's CancelButton with DialogResult Cancel, so Esc closes the form and
    ''' ShowDialog returns Cancel.
    ''' </summary>
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    ''' <summary>
    ''' With AutoSize False, the strip keeps its designer height of 20 instead of sizing to its
    ''' label.
    ''' </summary>
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Holds one image, keyed "Delete" at index 0.
    ''' </summary>
    Friend WithEvents oImageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' This group holds the feed type list and the filter text box. It is anchored top, left and
    ''' right, so it widens with the form but keeps a height of 74.
    ''' </summary>
    Friend WithEvents grpSelectCriteria As System.Windows.Forms.GroupBox
    Friend WithEvents lblFeedType As System.Windows.Forms.Label
    ''' <summary>
    ''' DropDownList allows only the designer items, with "ALL" first; two items end in a space, so
    ''' text comparisons must keep it.
    ''' </summary>
    Friend WithEvents cmbFeedType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSearchFor As System.Windows.Forms.Label
    Friend WithEvents txtSearchFor As System.Windows.Forms.TextBox
    Friend WithEvents btnImportAll As System.Windows.Forms.Button
    Friend WithEvents lblFeedLibrary As System.Windows.Forms.Label
    ''' <summary>
    ''' This label has a single-line border and no designer text, so it shows an empty box until
    ''' code sets Text.
    ''' </summary>
    Friend WithEvents lblSelectFeeLibrary As System.Windows.Forms.Label
    ''' <summary>
    ''' btnSelectFile keeps the default Top-Left anchor, so it stays at x 582 when the form is
    ''' widened.
    ''' </summary>
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    ''' <summary>
    ''' Starts disabled.
    ''' </summary>
    Friend WithEvents btnViewLog As System.Windows.Forms.Button

End Class
