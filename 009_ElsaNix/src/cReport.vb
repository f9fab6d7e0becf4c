' Holds a report definition and validates and saves it to the database. The definition covers the
' name, type and description, page settings, header and footer text elements, two logos and a
' collection of sections. Scalar property setters call UpdateStatus only when the new value
' differs, while setters for object-valued members just replace the reference. SaveReport is the
' entry point for persisting: it runs ValidateReportSave, which checks the name, ValidateCommon
' and page settings, then calls ValidateReportData, whose per-section column-width checks rely on
' mnPageWidth taken from the page settings. Failures leave a user-facing text in msErrorMsg (read
' through ErrorMessage), progress text goes out through the ShowStatus event, and the database
' object, application name, colour settings and print-preview customisation values are Shared
' across all instances.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Report
Imports C1.C1Preview
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports PriroZo


Partial Public Class cReport

    '==================================
    'Variables
    Private miPageIndex As Integer = 0
    Private mbResetPageNoOnEveryBreak As Boolean = False

    'Variables
    Private mlReportId As Long
    ''' <summary>
    ''' Shared even though ApplicationName is an instance property, so assigning it on any cReport
    ''' changes the value seen by every instance.
    ''' </summary>
    Private Shared msApplicationName As String = ""
    Private msReportName As String = ""
    Private msReportType As String = ""
    Private mbMasterTemplate As Boolean
    Private mbDefault As Boolean
    Private msReportDescription As String = ""
    ''' <summary>
    ''' Created empty in the constructor; ValidateReportData walks it in index order and stops at
    ''' the first section that fails.
    ''' </summary>
    Private moSections As Collection(Of cSection)
    ''' <summary>
    ''' Declared WithEvents, so handlers bound with Handles follow the object; assigning a new
    ''' object through PageSettings moves those handlers from the old object to the new one.
    ''' </summary>
    Private WithEvents moPageSettings As cPageSetting
    Private muPageNoLocation As EnumPageNoLocation
    Private muDateLocation As EnumDateLocation
    Private WithEvents moReportHeader As cTextElement
    Private WithEvents moReportFooter As cTextElement
    Private WithEvents moPageHeader As cTextElement
    Private WithEvents moPageFooter As cTextElement
    Private WithEvents moLogo1 As cGraphics
    Private WithEvents moLogo2 As cGraphics
    Private mnLogoWidth As Single
    Private mnLogoHeight As Single
    Private msErrorMsg As String = ""
    Private muStatus As ModifyStatus
    ''' <summary>
    ''' Used by both column-width checks to turn the two-decimal formatted width text back into a
    ''' Single before comparing it with the page width.
    ''' </summary>
    Private moGlobalGen As New cGlobalGen

    ''' <summary>
    ''' These five render-object collections are created empty in the constructor and are exposed
    ''' only through read-only properties, so callers fill the same collection objects rather than
    ''' replacing them.
    ''' </summary>
    Private moPageHeaderRenderObjects As Collection(Of Object)
    Private moPageFooterRenderObjects As Collection(Of Object)
    Private moReportHeaderRenderObjects As Collection(Of Object)
    Private moReportFooterRenderObjects As Collection(Of Object)
    Private moRenderObjects As Collection(Of Object)

    Private moCurrentSection As cSection
    Private moCurrentGraphics As cGraphics
    Private moCurrentText As cTextElement

    Private muOutPutFormat As EnumOututFormat
    Private mbViewReport As Boolean
    Private mbSaveToFile As Boolean
    Private msExportPath As String

    Private Shared moColorSettings As cColorSetting
    Private mbShowStatus As Boolean
    Private mbActiveTemplateChanged As Boolean

    'to display in print preview
    Private Shared msUserName As String
    Private Shared msCustHeader As String
    Private Shared msCustComments As String
    Private Shared msCustLogoFileName As String
    Private Shared msCustLogoAlign As String
    Private Shared WithEvents moCustLogo As New cGraphics
    Private Shared moIcon As Icon
    Private Shared msReportCaption As String

    'To implement stretch of columns on the report
    Private mbStrechColumn As Boolean = False

    ' flag to show pdf report
    Private mbShowPDF As Boolean = True
    Private mbShowExcel As Boolean = False
    Private mbShowRTF As Boolean = False


    ''' <summary>
    ''' Available page width used by both column-width checks. ValidateReportData and
    ''' ValidateColumnWidth_ValueOnNextRow refresh it from moPageSettings, but
    ''' ValidateColumnWidth_ValueOnSameRow only reads it, so that check depends on one of the others
    ''' having set it first.
    ''' </summary>
    Private mnPageWidth As Single

    ''' <summary>
    ''' Created at declaration and handed out as-is by ReportList, so callers read from and add to
    ''' this same collection object.
    ''' </summary>
    Private moReportList As New Collection(Of structReportList)
    ''' <summary>
    ''' One database wrapper for the whole type, created lazily by either the Database property or
    ''' the constructor; every instance's SaveReport opens, commits and closes on this same object.
    ''' </summary>
    Private Shared moDatabase As cDatabase
    ''' <summary>
    ''' Set by the IsDefault setter whenever the default flag actually changes value.
    ''' </summary>
    Private mbDefaultTemplateChanged As Boolean

    Private WithEvents moDocument As C1.C1Preview.C1PrintDocument
    Private mbReportStarted As Boolean
    Private mbSectionStarted As Boolean
    Private mbGraphicsStarted As Boolean
    Private mbTextStarted As Boolean

    Private moCurrentRender As Object

    Private mnClientAreaWidth As Single ' Store the report width
    Public Event ShowStatus As ShowStatusEventHandler
    Private mbPageJustStarted As Boolean

    'Report Definition for Current Selected Report Type
    Private msCurrentReportDefinition As String


    Private mbNewReport As Boolean
    Private mbForProgramerUse As Boolean

    Private msExportXMLFilePath As String
    Private msImportXMLFilePath As String
    Private mlExpImpReportID As Long


    ''' <summary>
    ''' Stays Nothing until the first ChartImages assignment, which sizes it to the highest index
    ''' set so far.
    ''' </summary>
    Private moChartImageArray() As Image

    ''V3
    Private mbDisplayTimeOnReport As Boolean = False


    'Added V3
    Private moException As cException

    ''' <summary>
    ''' PDF output starts enabled and Excel and RTF start disabled; these three flags are write-only
    ''' from outside.
    ''' </summary>
    Public WriteOnly Property ShowPDFReport() As Boolean
        Set(ByVal Value As Boolean)
            mbShowPDF = Value
        End Set
    End Property

    Public WriteOnly Property ShowExcelReport() As Boolean
        Set(ByVal Value As Boolean)
            mbShowExcel = Value
        End Set
    End Property

    Public WriteOnly Property ShowRTFReport() As Boolean
        Set(ByVal Value As Boolean)
            mbShowRTF = Value
        End Set
    End Property

    'start v3
    Public ReadOnly Property Exception() As cException
        Get
            Return moException
        End Get
    End Property

    Public WriteOnly Property StrechColumns() As Boolean
        Set(ByVal Value As Boolean)
            mbStrechColumn = Value
        End Set
    End Property
    'end v3

    Public Shared ReadOnly Property Database() As cDatabase
        Get
            ' Lazily creates the shared database if neither this property nor an earlier
            ' constructor has done so yet.
            If moDatabase Is Nothing Then
                moDatabase = New cDatabase
            End If
            Return moDatabase
        End Get
    End Property

    Public ReadOnly Property ReportList() As Collection(Of structReportList)
        Get
            Return moReportList
        End Get
    End Property

    Public Property ReportId() As Long
        Get
            Return mlReportId
        End Get
        Set(ByVal Value As Long)
            mlReportId = Value
        End Set
    End Property

    Public Property ApplicationName() As String
        Get
            ' Reads the shared field, so every instance returns the same application name.
            Return msApplicationName
        End Get
        Set(ByVal Value As String)
            msApplicationName = Value
        End Set
    End Property

    Public Property ReportName() As String
        Get
            Return msReportName
        End Get
        Set(ByVal Value As String)
            msReportName = Value
        End Set
    End Property

    Public Property ReportType() As String
        Get
            Return msReportType
        End Get
        Set(ByVal Value As String)
            ' UpdateStatus runs before the new value is stored and only when it differs, so
            ' assigning the current type again leaves the status untouched; the other scalar
            ' setters below follow the same pattern.
            If Value <> msReportType Then
                UpdateStatus()
            End If
            msReportType = Value
        End Set
    End Property

    Public Property MasterTemplate() As Boolean
        Get
            Return mbMasterTemplate
        End Get
        Set(ByVal Value As Boolean)
            If Value <> mbMasterTemplate Then
                UpdateStatus()
            End If
            mbMasterTemplate = Value
        End Set
    End Property

    Public Property IsDefault() As Boolean
        Get
            Return mbDefault
        End Get
        Set(ByVal Value As Boolean)
            ' Besides calling UpdateStatus, records in mbDefaultTemplateChanged that the default
            ' flag changed.
            If Value <> mbDefault Then
                mbDefaultTemplateChanged = True
                UpdateStatus()
            End If
            mbDefault = Value
        End Set
    End Property

    Public Property ReportDescription() As String
        Get
            Return msReportDescription
        End Get
        Set(ByVal Value As String)
            If Value <> msReportDescription Then
                UpdateStatus()
            End If
            msReportDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only protects only the reference; callers can still add or remove sections through the
    ''' returned collection.
    ''' </summary>
    Public ReadOnly Property Sections() As Collection(Of cSection)
        Get
            Return moSections
        End Get
    End Property

    Public Property PageSettings() As cPageSetting
        Get
            Return moPageSettings
        End Get
        Set(ByVal Value As cPageSetting)
            ' Replacing the page settings does not call UpdateStatus; if it is set to Nothing,
            ' ValidateReportSave fails with text 311 before any width checks run.
            moPageSettings = Value
        End Set
    End Property

    Public Property PageNoLocation() As EnumPageNoLocation
        Get
            Return muPageNoLocation
        End Get
        Set(ByVal Value As EnumPageNoLocation)
            If Value <> muPageNoLocation Then
                UpdateStatus()
            End If
            muPageNoLocation = Value
        End Set
    End Property

    Public Property DateLocation() As EnumDateLocation
        Get
            Return muDateLocation
        End Get
        Set(ByVal Value As EnumDateLocation)
            If Value <> muDateLocation Then
                UpdateStatus()
            End If
            muDateLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing any of the four text elements or the two logos does not call UpdateStatus, unlike
    ''' the scalar properties.
    ''' </summary>
    Public Property ReportHeader() As cTextElement
        Get
            Return moReportHeader
        End Get
        Set(ByVal Value As cTextElement)
            moReportHeader = Value
        End Set
    End Property

    Public Property ReportFooter() As cTextElement
        Get
            Return moReportFooter
        End Get
        Set(ByVal Value As cTextElement)
            moReportFooter = Value
        End Set
    End Property

    Public Property PageHeader() As cTextElement
        Get
            Return moPageHeader
        End Get
        Set(ByVal Value As cTextElement)
            moPageHeader = Value
        End Set
    End Property

    Public Property PageFooter() As cTextElement
        Get
            Return moPageFooter
        End Get
        Set(ByVal Value As cTextElement)
            moPageFooter = Value
        End Set
    End Property

    Public Property LogoFile1() As cGraphics
        Get
            Return moLogo1
        End Get
        Set(ByVal Value As cGraphics)
            moLogo1 = Value
        End Set
    End Property

    Public Property LogoFile2() As cGraphics
        Get
            Return moLogo2
        End Get
        Set(ByVal Value As cGraphics)
            moLogo2 = Value
        End Set
    End Property

    Public Property LogoHeight() As Single
        Get
            Return mnLogoHeight
        End Get
        Set(ByVal Value As Single)
            ' Singles are compared exactly, so any difference in value, however small, counts as a
            ' change and calls UpdateStatus.
            If mnLogoHeight <> Value Then
                UpdateStatus()
            End If
            mnLogoHeight = Value
        End Set
    End Property

    Public Property LogoWidth() As Single
        Get
            Return mnLogoWidth
        End Get
        Set(ByVal Value As Single)
            If mnLogoWidth <> Value Then
                UpdateStatus()
            End If
            mnLogoWidth = Value
        End Set
    End Property

    Public Property OutPutFormat() As EnumOututFormat
        Get
            Return muOutPutFormat
        End Get
        Set(ByVal Value As EnumOututFormat)
            muOutPutFormat = Value
        End Set
    End Property

    Public Property ViewReport() As Boolean
        Get
            Return mbViewReport
        End Get
        Set(ByVal Value As Boolean)
            mbViewReport = Value
        End Set
    End Property

    Public Property SaveToFile() As Boolean
        Get
            Return mbSaveToFile
        End Get
        Set(ByVal Value As Boolean)
            mbSaveToFile = Value
        End Set
    End Property

    Public Property ExportPath() As String
        Get
            Return msExportPath
        End Get
        Set(ByVal Value As String)
            msExportPath = Value
        End Set
    End Property

    Public ReadOnly Property RenderObjects() As Collection(Of Object)
        Get
            Return moRenderObjects
        End Get
    End Property

    Public ReadOnly Property ReportHeaderRenderObjects() As Collection(Of Object)
        Get
            Return moReportHeaderRenderObjects
        End Get
    End Property

    Public ReadOnly Property PageHeaderRenderObjects() As Collection(Of Object)
        Get
            Return moPageHeaderRenderObjects
        End Get
    End Property

    Public ReadOnly Property PageFooterRenderObjects() As Collection(Of Object)
        Get
            Return moPageFooterRenderObjects
        End Get
    End Property

    Public ReadOnly Property ReportFooterRenderObjects() As Collection(Of Object)
        Get
            Return moReportFooterRenderObjects
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMsg
        End Get
    End Property

    Public ReadOnly Property ColorSettings() As cColorSetting
        Get
            Return moColorSettings
        End Get
    End Property

    ''' <summary>
    ''' A plain flag backed by mbActiveTemplateChanged; setting it does not call UpdateStatus.
    ''' </summary>
    Public Property ReportDefinitionChanged() As Boolean
        Get
            Return mbActiveTemplateChanged
        End Get
        Set(ByVal Value As Boolean)
            mbActiveTemplateChanged = Value
        End Set
    End Property

    Public Property NewReport() As Boolean
        Get
            Return mbNewReport
        End Get
        Set(ByVal Value As Boolean)
            mbNewReport = Value
        End Set
    End Property

    Public Property ForProgrammerUse() As Boolean
        Get
            Return mbForProgramerUse
        End Get
        Set(ByVal Value As Boolean)
            mbForProgramerUse = Value
        End Set
    End Property

    ''' <summary>
    ''' These customisation values are Friend and Shared, so one assignment applies to every cReport
    ''' instance at once.
    ''' </summary>
    Friend Shared Property CustUserName() As String
        Get
            Return msUserName
        End Get
        Set(ByVal Value As String)
            msUserName = Value
        End Set
    End Property

    Friend Shared Property CustHeader() As String
        Get
            Return msCustHeader
        End Get
        Set(ByVal Value As String)
            msCustHeader = Value
        End Set
    End Property

    Friend Shared Property CustComments() As String
        Get
            Return msCustComments
        End Get
        Set(ByVal Value As String)
            msCustComments = Value
        End Set
    End Property

    Friend Shared Property CustLogofilePath() As String
        Get
            Return msCustLogoFileName
        End Get
        Set(ByVal Value As String)
            msCustLogoFileName = Value
        End Set
    End Property

    Friend Shared Property CustLogoAlign() As String
        Get
            Return msCustLogoAlign
        End Get
        Set(ByVal Value As String)
            msCustLogoAlign = Value
        End Set
    End Property

    Public Shared Property ReportIcon() As Icon
        Get
            Return moIcon
        End Get
        Set(ByVal Value As Icon)
            moIcon = Value
        End Set
    End Property

    Public Shared Property ReportCaption() As String
        Get
            Return msReportCaption
        End Get
        Set(ByVal Value As String)
            msReportCaption = Value
        End Set
    End Property

    Default Public WriteOnly Property ChartImages(ByVal iImgIndex As Integer) As Image
        Set(ByVal Value As Image)
            ' ReDim Preserve grows the array only when iImgIndex is past its end, so setting
            ' a lower index keeps the images already stored above it. Indexes
            ' need not be filled in order; skipped slots stay Nothing.
            If moChartImageArray Is Nothing OrElse UBound(moChartImageArray) < iImgIndex Then
                ReDim Preserve moChartImageArray(iImgIndex)
            End If
            moChartImageArray(iImgIndex) = Value
        End Set
    End Property

    Public WriteOnly Property DisplayTimeOnReport() As Boolean
        Set(ByVal Value As Boolean)
            mbDisplayTimeOnReport = Value
        End Set
    End Property

#Region "Constructor"
    ''' <summary>
    ''' Builds every collection and child object up front so the property getters return usable,
    ''' empty objects at once; the shared database is created only if no earlier instance or
    ''' Database call made one.
    ''' </summary>
    Public Sub New()
        moException = New cException()
        Dim lsMessage As String = ""
        Cursor.Current = Cursors.WaitCursor
        'Set the collections
        moSections = New Collection(Of cSection)
        moRenderObjects = New Collection(Of Object)
        moReportHeaderRenderObjects = New Collection(Of Object)
        moPageHeaderRenderObjects = New Collection(Of Object)
        moPageFooterRenderObjects = New Collection(Of Object)
        moReportFooterRenderObjects = New Collection(Of Object)
        'Create the database object
        If moDatabase Is Nothing Then
            moDatabase = New cDatabase
        End If
        're-initialise non static variable
        moPageSettings = New cPageSetting

        moReportHeader = New cTextElement
        moReportFooter = New cTextElement

        moPageHeader = New cTextElement
        moPageFooter = New cTextElement

        moLogo1 = New cGraphics
        moLogo2 = New cGraphics

        msCurrentReportDefinition = ""

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs its checks in a fixed order and stops at the first failure, leaving the reason in
    ''' msErrorMsg. The order is a blank or whitespace-only name (text 100), ValidateCommon, missing
    ''' page settings (text 311), then ValidateReportData. The page-settings check must stay before
    ''' ValidateReportData, which reads moPageSettings.AvailablePageWidth. Any exception returns
    ''' False with text 312.
    ''' </summary>
    Private Function ValidateReportSave() As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor

            ' The result starts as True so each check only has to clear it on failure.
            ValidateReportSave = True

            'Validate the report name
            If Trim(msReportName) = "" Then
                msErrorMsg = mGlobal.GetLangString(100)
                ValidateReportSave = False
                Exit Function
            End If

            'Validate the common elements
            If ValidateCommon() = False Then
                ValidateReportSave = False
                Exit Function
            End If

            'Validate the page settings
            If moPageSettings Is Nothing Then
                msErrorMsg = mGlobal.GetLangString(311)
                ValidateReportSave = False
                Exit Function
            End If

            If ValidateReportData() = False Then
                ValidateReportSave = False
                Exit Function
            End If

        Catch ex As Exception
            'Not Handling the error
            ValidateReportSave = False
            msErrorMsg = mGlobal.GetLangString(312)
            ' Text 308 is appended only when the exception object is set to write to a log; the
            ' same pattern is used in every Catch block below.
            If moException.WriteToLog Then
                msErrorMsg &= ControlChars.NewLine & mGlobal.GetLangString(308)
            End If
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Copies the available page width into mnPageWidth, requires at least one visible section, and
    ''' then checks the sections in order. Each section first runs its own ValidateSection, then the
    ''' column-width check that matches its layout type. The first failure ends the function with
    ''' its message in msErrorMsg. An exception returns False with text 335.
    ''' </summary>
    Private Function ValidateReportData() As Boolean

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim lsMessage As String = ""
            lsMessage = mGlobal.GetLangString(350)
            RaiseEvent ShowStatus(lsMessage)

            ValidateReportData = True
            ' Must be set before the loop, because ValidateColumnWidth_ValueOnSameRow compares
            ' against this value without refreshing it.
            mnPageWidth = moPageSettings.AvailablePageWidth

            'Validate the sections
            ValidateReportData = ValidateForVisibleSection()
            ' When ValidateForVisibleSection returns False, the per-section loop is skipped
            ' entirely and the visible-section message below is used.
            If ValidateReportData = True Then
                'Validate each section
                Dim i As Integer
                Dim loSection As cSection
                For i = 0 To moSections.Count - 1
                    loSection = moSections.Item(i)
                    ' A section that fails its own validation supplies its ErrorMsg here, and only
                    ' sections that pass get the width check chosen by their Type.
                    If loSection.ValidateSection = True Then
                        'Set the width validation is dependent on the layout type
                        If loSection.Type = EnumSectionType.ValueOnNextRow Then
                            ValidateReportData = ValidateColumnWidth_ValueOnNextRow(loSection)
                        Else
                            ValidateReportData = ValidateColumnWidth_ValueOnSameRow(loSection)
                        End If
                        ' The width check has already written its own message, so the function
                        ' just stops at the first section that overflows.
                        If ValidateReportData = False Then
                            Exit Function
                        End If
                    Else
                        msErrorMsg = loSection.ErrorMsg
                        ValidateReportData = False
                        Exit Function
                    End If
                Next i
            Else
                msErrorMsg = mGlobal.GetLangString("Report must have atleast one visible Sectoin")
                ValidateReportData = False
                Exit Function
            End If

        Catch ex As Exception
            'Nothing to be done. Error messaging done in the calling module
            ValidateReportData = False
            msErrorMsg = mGlobal.GetLangString(335)
            If moException.WriteToLog Then
                msErrorMsg &= ControlChars.NewLine & mGlobal.GetLangString(308)
            End If
            moException.HandleException(ex)
        Finally
            Cursor.Current = Cursors.Default
            ' Clears the status text whichever way the function exits, including after an
            ' exception.
            RaiseEvent ShowStatus("")
        End Try
    End Function

    ''' <summary>
    ''' Groups the visible columns into rows by the whole-number part of OrderNo and adds Width plus
    ''' DetailWidth for each row. It fails as soon as any row's total, rounded to two decimals,
    ''' exceeds mnPageWidth. It does not read the page settings itself, so it relies on mnPageWidth
    ''' already being set by ValidateReportData.
    ''' </summary>
    Private Function ValidateColumnWidth_ValueOnSameRow(ByVal oSection As cSection) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim i As Integer
            Dim loColumn As cColumn
            Dim lnRowWidth() As Single
            Dim lnRowNo As Single
            Dim lnIndex As Integer
            Dim lsMessage As String = ""
            lsMessage = mGlobal.GetLangString(351)
            RaiseEvent ShowStatus(lsMessage)


            ValidateColumnWidth_ValueOnSameRow = True
            'Validate the column width so that on each row the columns width
            'total is less than the available page width
            ReDim lnRowWidth(0)

            For i = 0 To oSection.Columns.Count - 1
                loColumn = oSection.Columns.Item(i)
                If loColumn.Visible Then
                    'Get the row no and index
                    lnRowNo = loColumn.OrderNo
                    ' Fix truncates toward zero, so OrderNo values 2.3 and 2.9 both land in row 2
                    ' and are added to the same total.
                    lnIndex = CInt(Fix(lnRowNo))
                    If UBound(lnRowWidth) < lnIndex Then
                        ' ReDim Preserve fills new slots with zero, so assigning the first
                        ' column's width here equals adding it to zero; rows with no visible
                        ' column stay at zero.
                        ReDim Preserve lnRowWidth(lnIndex)
                        lnRowWidth(lnIndex) = loColumn.Width + loColumn.DetailWidth
                    Else
                        lnRowWidth(lnIndex) = lnRowWidth(lnIndex) + loColumn.Width + loColumn.DetailWidth
                    End If
                    'Check the width
                    If moGlobalGen.CSng1(Format(lnRowWidth(lnIndex), "#0.00")) > mnPageWidth Then
                        ValidateColumnWidth_ValueOnSameRow = False
                        Exit For
                    End If
                End If
            Next i

            If ValidateColumnWidth_ValueOnSameRow = False Then
                ' The message quotes the page width and the section name, not the row or column
                ' that overflowed.
                msErrorMsg = mGlobal.GetLangString(336) & " '" & mnPageWidth & "'"
                msErrorMsg = msErrorMsg & ControlChars.NewLine & mGlobal.GetLangString(337) & " '" & oSection.Name
            End If

        Catch ex As Exception
            'Not handling the error
            ValidateColumnWidth_ValueOnSameRow = False
            msErrorMsg = mGlobal.GetLangString(338)
            If moException.WriteToLog Then
                msErrorMsg &= ControlChars.NewLine & mGlobal.GetLangString(308)
            End If
            moException.HandleException(ex)
        Finally
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Adds up only the Width of each visible column in the section, without DetailWidth, unlike
    ''' the same-row check. It fails at the first point where the running total passes the available
    ''' page width. It refreshes mnPageWidth from moPageSettings itself before the loop.
    ''' </summary>
    Private Function ValidateColumnWidth_ValueOnNextRow(ByVal oSection As cSection) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim i As Integer
            Dim loColumn As cColumn
            Dim lnRowWidth As Single
            Dim lsMessage As String = ""
            lsMessage = mGlobal.GetLangString(351)
            RaiseEvent ShowStatus(lsMessage)

            ValidateColumnWidth_ValueOnNextRow = True
            mnPageWidth = moPageSettings.AvailablePageWidth
            For i = 0 To oSection.Columns.Count - 1
                loColumn = oSection.Columns.Item(i)
                If loColumn.Visible Then
                    lnRowWidth += loColumn.Width
                    ' The rounded value is stored back into the running total, so rounding happens
                    ' at every step. For example, widths 2.004, 3.003 and 2.5 give 2.00, 5.00 and
                    ' then 7.50, which passes a page width of 7.5.
                    lnRowWidth = moGlobalGen.CSng1(Format(lnRowWidth, "#0.00"))
                    If lnRowWidth > mnPageWidth Then
                        ValidateColumnWidth_ValueOnNextRow = False
                        'Message '### section width greater than page width'
                        msErrorMsg = mGlobal.GetLangString(339) & " '" & oSection.Name & "' " & mGlobal.GetLangString(340) & " '" & mnPageWidth & "'"
                        msErrorMsg = msErrorMsg & ControlChars.NewLine & mGlobal.GetLangString(337) & " '" & oSection.Name

                        ValidateColumnWidth_ValueOnNextRow = False
                        Exit Function
                    End If
                End If
            Next i
        Catch ex As Exception
            'Not Handling the error
            ValidateColumnWidth_ValueOnNextRow = False
            msErrorMsg = mGlobal.GetLangString(338)
            If moException.WriteToLog Then
                msErrorMsg &= ControlChars.NewLine & mGlobal.GetLangString(308)
            End If
            moException.HandleException(ex)
        Finally
            RaiseEvent ShowStatus("")
            Cursor.Current = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' Validates the report, then writes it inside one database transaction and returns True only
    ''' if validation, the connection and all three saves succeed. On failure msErrorMsg holds the
    ''' reason, coming from validation, the database object or the generic text 322.
    ''' </summary>
    Public Function SaveReport() As Boolean

        Dim lbTransactionStarted, lbSuccess As Boolean

        Try

            Cursor.Current = Cursors.WaitCursor
            Dim lsMessage As String = ""
            lsMessage = mGlobal.GetLangString(352)
            RaiseEvent ShowStatus(lsMessage)

            'Validate the report
            lbSuccess = ValidateReportSave()

            If lbSuccess Then

                If moDatabase.OpenConnection = True Then

                    ' The three saves share one transaction and run in this order, each only if
                    ' the previous one succeeded, so a failure in any of them rolls back
                    ' everything the earlier ones wrote.
                    moDatabase.BeginTrans()
                    lbTransactionStarted = True

                    'Check if this report is the default for the report Type
                    lbSuccess = SaveAsDefault()
                    If lbSuccess Then
                        lbSuccess = SaveGeneralData()
                        If lbSuccess Then
                            lbSuccess = SaveSections()
                        End If
                    End If
                    If lbSuccess Then
                        moDatabase.CommitTrans()
                        ' SetStatus runs only after a successful commit, never after a rollback.
                        SetStatus()
                    Else
                        moDatabase.RollbackTrans()
                    End If
                    ' Cleared once the transaction is committed or rolled back, so the Catch rolls
                    ' back only when an exception occurs while it is still open, for example
                    ' inside one of the save calls or the commit itself.
                    lbTransactionStarted = False
                Else
                    'Failed to make database connection. Display the message.
                    msErrorMsg = moDatabase.ErrorMsg
                    lbSuccess = False
                End If
            End If

        Catch ex As Exception
            'Not Handling the error
            lbSuccess = False
            If lbTransactionStarted = True Then
                moDatabase.RollbackTrans()
                lbTransactionStarted = False
            End If
            msErrorMsg = mGlobal.GetLangString(322)
            If moException.WriteToLog Then
                msErrorMsg &= ControlChars.NewLine & mGlobal.GetLangString(308)
            End If
            moException.HandleException(ex)

        Finally
            ' Runs on every path, including when validation failed and no connection was opened.
            moDatabase.CloseConnection()

            RaiseEvent ShowStatus("")

            Cursor.Current = Cursors.Default
            ' Assigned in Finally, so the returned value is lbSuccess as it stands after any Catch
            ' has set it to False.
            SaveReport = lbSuccess
        End Try

    End Function



#End Region

End Class
