Option Strict Off
Option Explicit On

Imports ElsaNix

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImportAnalysis
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpSearchInGrid As System.Windows.Forms.GroupBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents lblSearchFor As System.Windows.Forms.Label
    Friend WithEvents btnSearchInGrid As System.Windows.Forms.Button
    Friend WithEvents txtSearchForInGrid As System.Windows.Forms.TextBox
    Friend WithEvents mnuLoadAnalysis As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnViewLog As System.Windows.Forms.Button
    Friend WithEvents grpLabSampleDetails As System.Windows.Forms.GroupBox
    Friend WithEvents lblSubmissionDate As System.Windows.Forms.Label
    Friend WithEvents txtSubmissionDate As System.Windows.Forms.TextBox
    Friend WithEvents lblLabSampleID As System.Windows.Forms.Label
    Friend WithEvents txtLabSampleID As System.Windows.Forms.TextBox
    Friend WithEvents lblLab As System.Windows.Forms.Label
    Friend WithEvents txtLab As System.Windows.Forms.TextBox

    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private mbChangesMade As Boolean = False
    ''' <summary>
    ''' With WithEvents, handlers declared with Handles on this field follow whichever object is
    ''' assigned, and assigning Nothing detaches them.
    ''' </summary>
    Private WithEvents moImportAnalysis As LanriVex.cImportFeedAnalysis = Nothing

    Private moSearch As PriroZo.cSearch
    Private moComponentData As DataTable = Nothing
    Private msFileToImport As String = "" 'This form will only work with foat and foas lab systems, so this will be returned from the previous form pre-populated with the correct file
    Private WithEvents moMasterFeeds As LanriVex.cFeed_Master = Nothing
    Private moSelectedMasterFeed As LanriVex.cFeed_Master = Nothing
    Private moDataTable As DataTable = Nothing

    ''' <summary>
    ''' These names must match the grid's column names exactly, since a renamed column would no
    ''' longer be found under them.
    ''' </summary>
    Private Const msGridCol_ChemCompName As String = "JALNENEXComponent" 'This column should ALWAYS have the ChemCompName in it, so that all transfers are correct etc.
    Private Const msGridCol_ImportedValues As String = "ImportedValue" 'This column should always store the ImportedFeed value from the component. NB This can be blank in the db if not imported.
    Private Const msGridCol_MasterFeedValues As String = "MasterFeedValue" 'This column should always store the MasterFeed value from the component.  NB This can be blank in the db if not imported.
    ''' <summary>
    ''' Worked example: an imported value of 12.5 against a master value of 10 gives a Difference of
    ''' 2.5; a master value above the imported one gives a negative Difference.
    ''' </summary>
    Private Const msGridCol_Varation As String = "Difference" 'This column should alwyas store the Variation value = ImportedValue - MasterFeedValue.  If analysing an analysis, this value can be NULL in imported componnents, but should be 0 in "transfered" components
    Private Const msGridCol_Transfer As String = "Transfer"

    'Minimum width and height constants
    Private Const miForm_MinWidth As Integer = 736
    Private Const miForm_MinHeight As Integer = 738
    Private WithEvents moReport As cReport = Nothing

    Private Const msSection_ImpFeed As String = "ImpFeed"
    Private Const msSection_MstFeed As String = "MstFeed"
    Private Const msSection_ImportAnalysisDetails As String = "AnalysisDetails"
    Private Const msSection_ImpAnalysisRptHeader As String = "PageHeader"
    Private Const msSection_RptHeader As String = "ReportHeader"
    Private Const msSection_RptFooter As String = "ReportFooter"

    ''' <summary>
    ''' InitializeComponent creates the controls declared above, so none of them may be used before
    ''' this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, so managed components must
            ' not be touched; components stays Nothing if the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base form dispose even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
