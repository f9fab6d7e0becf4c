' Declares the fields behind a report setup form: its designer-managed controls, a set of fixed
' column index constants, and the report, section, font, colour, flag and text fields that the
' form's other code reads and writes. The Dispose override at the end releases the designer's
' component container and then hands off to the base Form's cleanup.
Option Strict Off
Option Explicit On 

Imports ZenroMex
Imports PriroZo
Imports System.Globalization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods attach to these controls through Handles clauses. The
    ''' designer assigns the control instances.
    ''' </summary>
    Friend WithEvents txtReportType As System.Windows.Forms.TextBox
    Friend WithEvents txtRpt As System.Windows.Forms.TextBox
    Friend WithEvents lblReportType As System.Windows.Forms.Label
    Friend WithEvents lblRpt As System.Windows.Forms.Label
    Friend WithEvents lblSectionSeqNo As System.Windows.Forms.Label
    Friend WithEvents txtSequenceNo As System.Windows.Forms.TextBox
    Friend WithEvents btnSectionDelete As System.Windows.Forms.Button
    Friend WithEvents lblAvaiblablePosOnReport As System.Windows.Forms.Label
    Friend WithEvents chkPosOnReport As System.Windows.Forms.CheckedListBox

    ''' <summary>
    ''' The initializer runs when the form is constructed, so this captures the current culture at
    ''' that moment. A later change to the thread's culture does not update it.
    ''' </summary>
    Private cultureInfo As CultureInfo = CultureInfo.CurrentCulture
    ''' <summary>
    ''' Consecutive indices 0 through 17, one per named setting. They must stay distinct, so
    ''' inserting a new position means renumbering every constant after it.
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

    ''' <summary>
    ''' These start as Nothing, so code that reads them must run after they have been assigned.
    ''' </summary>
    Private mocReport As cReport
    Private mocSection As cSection
    Private mocFont As cFont
    Private moColor As Color
    Private moPreviousColor As Color
    ''' <summary>
    ''' Boolean fields start as False, so each of these flags stays cleared until code explicitly
    ''' sets it.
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
    ''' <summary>
    ''' String fields start as Nothing, not an empty string, until they are assigned. Comparisons
    ''' and concatenations that run before assignment see Nothing.
    ''' </summary>
    Private msCopyReportName As String
    Private miSequenceNo As Integer
    Private msFontName As String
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
    Private mnSeqNo As Single
    ''' <summary>
    ''' The field initializer creates one instance per form, and it lives as long as the form does.
    ''' </summary>
    Private moException As New cException

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on an explicit Dispose call (disposing True), not during
        ' finalization. The null check covers a form whose designer never created a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call always runs, whichever branch above was taken, so the Form still releases
        ' its own handle and child controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
