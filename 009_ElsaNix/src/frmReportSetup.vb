' Holds the designer-managed part of a Windows Forms class plus its private state, with no logic
' beyond disposal. The control fields are declared WithEvents, so handlers elsewhere in the class
' can attach to them with Handles clauses. The integer constants fix column positions that other
' code can index by. The Boolean, String and object fields are shared state for the rest of the
' class. Dispose releases the component container before handing off to the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning Dispose was called
        ' explicitly; on the finalizer path they may already be collected.
        If disposing Then
            ' components stays Nothing unless a container is assigned, so this check keeps Dispose
            ' from throwing NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether disposing is True or False, so the form's own handle and
        ' child controls are always released.
        MyBase.Dispose(disposing)
    End Sub
    ''' <summary>
    ''' Friend access lets other code in the same assembly reach these controls directly. WithEvents
    ''' lets Handles clauses bind their events.
    ''' </summary>
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents grpLookUp As System.Windows.Forms.GroupBox
    Friend WithEvents txtRptDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblReportDescription As System.Windows.Forms.Label
    Friend WithEvents chkSetDefault As System.Windows.Forms.CheckBox
    Friend WithEvents btnRptLookup As System.Windows.Forms.Button
    Friend WithEvents txtReportType As System.Windows.Forms.TextBox
    Friend WithEvents txtRpt As System.Windows.Forms.TextBox
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents lblRpt As System.Windows.Forms.Label
    Friend WithEvents lblSectionSeqNo As System.Windows.Forms.Label
    Friend WithEvents txtSequenceNo As System.Windows.Forms.TextBox
    Friend WithEvents btnSectionDelete As System.Windows.Forms.Button
    Friend WithEvents lblAvaiblablePosOnReport As System.Windows.Forms.Label
    Friend WithEvents chkPosOnReport As System.Windows.Forms.CheckedListBox
#End Region

    ''' <summary>
    ''' The culture is captured once, when the instance is created. A later change to the thread's
    ''' culture is not picked up by this field.
    ''' </summary>
    Private cultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
    ''' <summary>
    ''' These constants are consecutive, zero-based column indexes from 0 to 17; inserting a column
    ''' means renumbering every constant after it.
    ''' </summary>
    Private Const miColNo As Integer = 0
    Private Const miColDescription As Integer = 1
    Private Const miColOrderNo As Integer = 2
    Private Const miColSelect As Integer = 3
    Private Const miColWidth As Integer = 4
    Private Const miColFormat As Integer = 5
    Private Const miColHeaderText As Integer = 6
    Private Const miColHeadFont As Integer = 7
    Private Const miColHeadSize As Integer = 8
    Private Const miColHeadStyle As Integer = 9
    Private Const miColHeadAlign As Integer = 10
    Private Const miColHeadColor As Integer = 11
    Private Const miColDetailFont As Integer = 12
    Private Const miColDetailSize As Integer = 13
    Private Const miColDetailStyle As Integer = 14
    Private Const miColDetailAlign As Integer = 15
    Private Const miColDetailColor As Integer = 16
    Private Const miColDetailWidth As Integer = 17
    Private mocReport As cReport
    Private mocSection As cSection
    Private mocFont As cFont
    Private moColor As System.Drawing.Color
    Private moPreviousColor As System.Drawing.Color
    ''' <summary>
    ''' These flags are instance state shared across the class's handlers. Each starts as False
    ''' until code sets it.
    ''' </summary>
    Private mbFormControlChangeMade As Boolean
    Private mbGeneralChangeMade As Boolean
    Private mbDetailChangeMade As Boolean
    Private mbHandleEvent As Boolean
    Private mbBackSpace As Boolean
    Private mbNumeric As Boolean
    Private mbDecimal As Boolean
    Private mbSecondDecimal As Boolean
    Private mbSetGeneralSettings As Boolean
    Private mbSetSectionSettings As Boolean
    Private mbBold As Boolean
    Private mbItalic As Boolean
    Private mbDeleteKeyDown As Boolean
    Private msCopyReportName As String
    Private miSequenceNo As Integer
    Private msFontName As String
    ''' <summary>
    ''' This field is declared as String, so it holds text rather than a number.
    ''' </summary>
    Private miFontSize As String
    Private msLeft As String
    Private msRight As String
    Private msBottom As String
    Private msCenter As String
    Private msRegular As String
    Private msBold As String
    Private msItalic As String
    Private msBoldItalic As String
    Private msNone As String
    Private msHeader As String
    Private msFooter As String
    Private msNotSet As String
    Private msPageFooter As String
    Private msPageHeader As String
    Private msReportDetails As String
    Private msReportFooter As String
    Private msReportHeader As String
    Private msAll As String
    Private msBelowHeader As String
    Private msBox As String
    Private msBoxColumns As String
    Private msBoxRows As String
    Private msColumns As String
    Private msTop As String
    Private msTopBottom As String
    Private msTableHeaderFooter As String
    Private msSelect As String
    Private msWidth As String
    Private msHeight As String
    Private msFont As String
    Private msSize As String
    Private msStyle As String
    Private msAlign As String
    Private msColor As String
    Private msCustom As String
    Private msDefault As String
    Private msDoubleLineSpacing As String
    Private msHalfLineSpacing As String
    Private msOneHalfLineSpacing As String
    Private msBrowseGraphicsFile As String
    Private msFontSize As String
    Private msFileName As String
    Private msColumnHeader As String
    Private msColumnDetail As String
    Private miSectionIndex As Integer
    Private mbFromSave As Boolean
    Private mbNewReport As Boolean
    Private mbForProgramerUse As Boolean
    Private moNewSection As cSection
    Private mbNewSectionAdded As Boolean
    Private miIndex As Integer
    ''' <summary>
    ''' Single is a floating-point type, so a sequence number stored here can hold fractional
    ''' values.
    ''' </summary>
    Private mnSeqNo As Single
    ''' <summary>
    ''' Both helper objects are created by field initializers, which run before the constructor
    ''' body. They are available as soon as any instance method runs.
    ''' </summary>
    Private moGlobalGen As New PriroZo.cGlobalGen
    Private moException As New PriroZo.cException
End Class
