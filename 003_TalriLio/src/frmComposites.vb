' Declares part of the frmComposites Windows Form: its option, button, combo, label and checkbox
' controls, the string keys for its grid and output columns, a numeric display format, and state
' fields for the feed and composite master objects, mills and editing flags. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer component
' container before the base form's disposal.
Imports System.Math
Imports PriroZo
Imports LanriVex

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmComposites
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods bind to these controls through Handles clauses, and
    ''' assigning a new instance to a field moves those bindings to it.
    ''' </summary>
    Friend WithEvents optMacroNutrients As RadioButton
    Friend WithEvents optVitamines As RadioButton
    Friend WithEvents btnDeleteSelectedFeed As Button
    Friend WithEvents cboProductTypes As ComboBox
    Friend WithEvents lblProductType As Label
    Friend WithEvents chkDisplayNutrientsSpecs As CheckBox

    ''' <summary>
    ''' The string values, not the constant names, are the column keys, so a value must be kept
    ''' exactly as spelled to keep matching the same column.
    ''' </summary>
    Private Const msGridCol_FeedName As String = "FeedName"
    Private Const msGridCol_SourceID As String = "SourceID"
    Private Const msGridCol_MillID As String = "MillID"
    Private Const msGridCol_DMFeedAmount As String = "DM_FeedAmout"
    Private Const msGridCol_DMPercentValue As String = "DM_FeedDMPercent"
    Private Const msGridCol_FEDFeedAmount As String = "FED_FeedAmout"
    Private Const msGridCol_FEDDMPercentValue As String = "FED_FeedDMPercent"
    Private Const msGridCol_FeedPrice As String = "FeedPrice"
    Private Const msGridCol_Select As String = "Select"
    Private Const msGridCol_FeedIndex As String = "FeedIndex"
    Private Const msGridCol_FeedType As String = "FeedType"

    ''' <summary>
    ''' Keys for the output columns, which hold two name and value pairs separated by a blank
    ''' column.
    ''' </summary>
    Private Const msOutPut_Col1 As String = "Component1_Name"
    Private Const msOutPut_Col2 As String = "Component1_Value"
    Private Const msOutPut_Col3 As String = "BlankCol"
    Private Const msOutPut_Col4 As String = "Component2_Name"
    Private Const msOutPut_Col5 As String = "Component2_Value"
    Private Const msFeedPWD As String = "PWD"
    ''' <summary>
    ''' Custom .NET format with at least one integer digit and exactly four decimals, so 3.14159
    ''' shows as 3.1416 and 0.5 as 0.5000.
    ''' </summary>
    Private Const msNumber_Fromat As String = "#0.0000"

    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' WithEvents on the master objects lets this form handle events they raise.
    ''' </summary>
    Private WithEvents moMasterFeeds As cFeed_Master = Nothing
    Private moMills As DataTable = Nothing
    Private WithEvents moMasterComposites As cComposite_Master = Nothing
    Private mbChangesMade As Boolean = False
    Private mbNewComposite As Boolean = False
    Private mbTotalRowAdded As Boolean = False                  'This will be used to check if last row was added as total row
    Private miLastRowAdded As Integer = 0                       'This will be used to find the last total added row index
    Private miCompIndex As Integer = 0                          'Check if the current combo index was selected programatically from import routine.
    Private moFeedPasswordLabels As DataTable = Nothing
    Private mbAllowKey As Boolean = False
    Private moCompDataToGet As DataTable = Nothing
    Private msDefaultMill As String = "" 'Current Mill
    Private miDefaultMillIndex As Integer = 0 'Current Mill
    Private miDefaultProductType As Integer = 0
    Private Const miForm_MinWidth As Integer = 951
    Private Const miForm_MinHeight As Integer = 688
    Private celWasEndEdit As System.Windows.Forms.DataGridViewCell
    Private mbESCPressedOnGrid As Boolean = False
    Private miCurrentMillID As String
    Private mbImportingComposite As Boolean = False
    Private mbDataloading As Boolean = True

    ''' <summary>
    ''' Control fields stay Nothing until InitializeComponent runs, so it must come before any code
    ''' that touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form's disposal run even if disposing the component container
        ' throws.
        Try
            ' When disposing is False, managed objects are left alone and only the base disposal
            ' runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
