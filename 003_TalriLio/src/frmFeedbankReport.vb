Option Strict On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Imports ElsaNix
Imports PriroZo
Imports DBModifyNet
Imports LanriVex

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private moGlobalGen As cGlobalGen = Nothing
    Private moException As cException = Nothing
    Private moReportFormat As cReportFormat = Nothing
    Private mbNewReport As Boolean = False      'Denotes that this is a new report and has never been saved
    Private mbHasChanges As Boolean = False     'Denotes that this report definition has changed since the last load or save     
    ''' <summary>
    ''' Because this field is WithEvents, assigning a new object moves any Handles-clause handlers
    ''' to it, and setting it to Nothing detaches them.
    ''' </summary>
    Private WithEvents moUserFeedbank As cFeed_UserFeedBank = Nothing
    Private mbSelectionCriteriaChanged As Boolean = False
    Private mbReportFormatChanged As Boolean = False
    Private msErrorMessage As String = ""
    Private moStringArray() As String
    ''' <summary>
    ''' Reassigning this WithEvents field likewise rebinds its event handlers to the new report
    ''' object.
    ''' </summary>
    Private WithEvents moReport As cReport = Nothing  'Denotes the base cReport object that will be used to create the reports
    Private mColGridColumnsForReport As Collection(Of GridColumnsForReport)
    Private mbReportGenerated As Boolean = False
 
    Private Const msGridCol_ChemCompName As String = "JALNENEXComponent"
    Private Const msGridCol_ColumnNo As String = "ColumnNo"
    Private Const msGridCol_FeedType As String = "FeedType"
    Private Const msGridCol_Include As String = "Include"

    Private Const miForm_MinWidth As Integer = 736 'Minimum width of the form (necessary for arrangement of controls)
    Private Const miForm_MinHeight As Integer = 738 'Minimum height of the form (necessary for arrangement of controls)
    Private Const msSection_UserFeedbankDetails As String = "UserFeedbankDetails"
    Private Const msSection_UserFeedbankRptHeader As String = "PageHeader"
    Private Const msSection_RptHeader As String = "ReportHeader"
    Private Const msSection_RptFooter As String = "ReportFooter"
    ''' <summary>
    ''' With "#0.0000", 3.14159 displays as 3.1416 and 0.5 as 0.5000, so the leading zero is always
    ''' kept and exactly four decimals are shown.
    ''' </summary>
    Private Const msNumberFormat As String = "#0.0000"  ' String giving 4 dp
    Private Const miRowIndex_FeedName As Integer = 1
    Private Const miRowIndex_SourceID As Integer = 2
    Private Const miRowIndex_PlantCode As Integer = 3
    ''' <summary>
    ''' Language ids of the feed type names, the same as the user feedbank form uses.
    ''' </summary>
    Private Const LANG_STRING_ALL As Integer = 100
    Private Const LANG_STRING_FAT As Integer = 104
    Private Const LANG_STRING_COMPOSITES As Integer = 813
    Private Const LANG_STRING_ADDITIVES As Integer = 870
    Private Const LANG_STRING_AMINOACID As Integer = 871
    Private Const LANG_STRING_ANIMALPROTEIN As Integer = 872
    Private Const LANG_STRING_COMMERCIALFAT As Integer = 873
    Private Const LANG_STRING_COMMERCIALMV As Integer = 874
    Private Const LANG_STRING_COMMERCIALPROTEIN As Integer = 875
    Private Const LANG_STRING_ENERGY As Integer = 876
    Private Const LANG_STRING_GRAINTYPEFORAGE As Integer = 877
    Private Const LANG_STRING_HAYFORAGE As Integer = 878
    Private Const LANG_STRING_MINVIT As Integer = 879
    Private Const LANG_STRING_PLANTPROTEIN As Integer = 880
    Private Const LANG_STRING_TROPICALENERGY As Integer = 881
    Private Const LANG_STRING_TROPICALGRAINFORAGE As Integer = 882
    Private Const LANG_STRING_TROPICALHAYCROPFORAGE As Integer = 883
    Private Const LANG_STRING_TROPICALPROTEIN As Integer = 884
    Private Const LANG_STRING_CALFLF As Integer = 885

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' Components are released only when disposing is True. On the finalizer path (False),
            ' other managed objects may already be finalized and must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
