' Declares the controls, fixed string keys, size values and form-level state of a Windows Forms
' form class whose declaration is split over partial files. Dispose releases the designer's
' component container before the base form tears down its own resources. The constructor builds
' the controls through InitializeComponent. The WithEvents fields route their objects' events to
' handlers of this class that use Handles clauses, and the flags and counter hold state those
' handlers share between calls.
Imports System.Data.SqlClient
Imports DBModifyNet.SSIDBModify2
Imports SSIAMTSQLGlobal
Imports System.Configuration.ConfigurationManager
Imports System.Drawing.Printing
Imports PriroZoSP
Imports System.Management
Imports LanriVex

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmUserFeedbank
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' The container is only disposed on an explicit Dispose call (disposing True), not
            ' during finalization. It stays Nothing when the form holds no designer components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The same disposing flag is passed on so the base form releases its handles in either
            ' case.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers bind to these controls with Handles clauses. Friend exposes
    ''' them to code in the same assembly. Each field is Nothing until InitializeComponent assigns
    ''' it.
    ''' </summary>
    Friend WithEvents grpMasterFeeds As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkFeedbanks As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnUnSelectAllFeedbanks As System.Windows.Forms.Button
    Friend WithEvents btnSelectAllFeedbanks As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents grpFeedbanks As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectedFeedbanks As System.Windows.Forms.Label
    Friend WithEvents btnOpenFeedbankSettings As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDeleteFeedbank As System.Windows.Forms.Button
    Friend WithEvents grpFeedSelection As System.Windows.Forms.GroupBox
    Friend WithEvents optFeedList As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectedFeeds As System.Windows.Forms.RadioButton
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents grpFeedDetails As System.Windows.Forms.GroupBox
    Friend WithEvents grpSearchInGrid As System.Windows.Forms.GroupBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblSearchIn As System.Windows.Forms.Label
    Friend WithEvents lblSearchFor As System.Windows.Forms.Label
    Friend WithEvents cmbSearchInForGrid As System.Windows.Forms.ComboBox
    Friend WithEvents btnSearchInGrid As System.Windows.Forms.Button
    Friend WithEvents txtSearchForInGrid As System.Windows.Forms.TextBox
    Friend WithEvents tabFeeds As System.Windows.Forms.TabControl
    Friend WithEvents grdMasterFeeds As System.Windows.Forms.DataGridView
    Friend WithEvents pnlSearchCriteria As System.Windows.Forms.Panel
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSearchIn As System.Windows.Forms.ComboBox
    Friend WithEvents lblfilterIn As System.Windows.Forms.Label
    Friend WithEvents lblFilterFor As System.Windows.Forms.Label
    Friend WithEvents txtSearchFor As System.Windows.Forms.TextBox
    Friend WithEvents chklistMill As System.Windows.Forms.CheckedListBox
    Friend WithEvents chklistFeedtype As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblFeedType As System.Windows.Forms.Label
    Friend WithEvents lblMill As System.Windows.Forms.Label
    Friend WithEvents pnlFeedSelection As System.Windows.Forms.Panel
    Friend WithEvents btnTransferToUserFB As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnSelectAll As System.Windows.Forms.Button
    Friend WithEvents grdSelectedFeeds As System.Windows.Forms.DataGridView
    Friend WithEvents btnShowLog As System.Windows.Forms.Button

#Region "Constants"
    ''' <summary>
    ''' Private string constants, so each use of a key shares one spelling, and changing a value
    ''' here changes every use together.
    ''' </summary>
    Private Const msFeedName As String = "Name"
    Private Const msSourceID As String = "SourceID"
    Private Const msMill_ID As String = "Mill_ID"
    Private Const msFeedType As String = "FeedType"
    Private Const msLastUpdateDate As String = "LastUpdateDate"
    Private Const msEditedBy As String = "EditedBy"
    Private Const msFeedPrice As String = "Price"
    Private Const msFeedIWP As String = "IWP"
    Private Const msFeedUnlockable As String = "Unlockable"
    Private Const msFeedPWD As String = "PWD"
    Private Const msSelect As String = "Select"
    Private Const msChangedRow As String = "ChangedRow"
    Private Const msFeedIndex As String = "FeedIndex"
    Private Const msFeedStatus As String = "FeedStatus"
    ''' <summary>
    ''' .NET custom numeric format with at least one integer digit and exactly four decimals, so
    ''' 3.14159 gives 3.1416 and 0.5 gives 0.5000.
    ''' </summary>
    Private Const msNumber_Fromat As String = "#0.0000"

    Private Const miForm_MinWidth As Integer = 1020
    Private Const miForm_MinHeight As Integer = 600
#End Region

#Region "Properties"
    ''' <summary>
    ''' Both start as Nothing, so their Handles-bound handlers cannot fire until an object is
    ''' assigned. Assigning a new instance to a WithEvents field unhooks the old object's events and
    ''' hooks the new one's.
    ''' </summary>
    Private WithEvents moUserFeedbankFeeds As cFeed_UserFeedBank = Nothing
    Private WithEvents moMasterFeeds As cFeed_Master = Nothing
#End Region

#Region "Attributes"
    ''' <summary>
    ''' Shared helper and lookup objects begin as Nothing and must be assigned before any member is
    ''' called on them.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private moMills As DataTable = Nothing
    Private moFeedTypes As DataTable = Nothing
    Private msErrorMessage As String = ""
    ''' <summary>
    ''' Flags and a counter that persist across event handler calls, starting False, False, 0 and
    ''' False.
    ''' </summary>
    Private mbDeleteMessageAsk As Boolean = False
    Private mbDataLoading As Boolean = False
    Private miDeleteCounter As Integer = 0
    Private mbAllowToDelete As Boolean = False

#End Region

#Region "Procedures"
    ''' <summary>
    ''' InitializeComponent must run first, because every control field is Nothing until it is
    ''' created there.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

End Class
