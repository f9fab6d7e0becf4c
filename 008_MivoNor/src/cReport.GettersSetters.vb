' Holds the report's own and shared state and exposes it through properties. Eight setters,
' covering the type, description, template flags, page-number and date locations and logo size,
' call UpdateStatus only when the new value differs. They do so before storing it, and the other
' setters store without notifying. Members declared Shared, such as the application name, caption,
' icon, colour settings, custom logo and the Cust values, hold one copy for every cReport in the
' process, so setting them on one report changes them for all. The collection properties hand out
' the very objects the report holds, so callers fill and clear those collections in place.
Imports C1.C1Preview
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports System.Drawing.Printing
Imports System.Collections.ObjectModel


Partial Public Class cReport

    Private miPageIndex As Integer = 0 'page index count for report


    Private mbResetPageNoOnEveryBreak As Boolean = False

    ''' <summary>
    ''' This field is Shared, so ApplicationName, though an instance property, reads and writes one
    ''' value common to all reports.
    ''' </summary>
    Private Shared msApplicationName As String = ""
    Private msReportName As String = ""
    Private msReportType As String = ""
    Private msReportDescription As String = ""
    ''' <summary>
    ''' Created once for the class when it is first used, and shared by all instances.
    ''' </summary>
    Private Shared WithEvents moCustLogo As New cGraphics
    ''' <summary>
    ''' Holds the text of the most recent failed check. The validation methods write it only on
    ''' failure, and ErrorMessage returns it.
    ''' </summary>
    Private msErrorMsg As String = ""
    ''' <summary>
    ''' The column-width checks call CSng1 on this object with each formatted width total before
    ''' comparing it with the page width.
    ''' </summary>
    Private moGlobalGen As New cGlobalGen


    Private Shared moColorSettings As cColorSetting
    Private mbShowStatus As Boolean
    Private Shared moIcon As Icon
    Private Shared msReportCaption As String
    Private mbStrechColumn As Boolean = False
    ''' <summary>
    ''' PDF output starts enabled and Excel and RTF start disabled. The write-only ShowPDFReport,
    ''' ShowExcelReport and ShowRTFReport properties change these flags, but cannot read them back.
    ''' </summary>
    Private mbShowPDF As Boolean = True
    Private mbShowExcel As Boolean = False
    Private mbShowRTF As Boolean = False

    ''' <summary>
    ''' Usable page width, copied from the page settings by the validation methods and compared
    ''' against the column-width totals. It keeps the last value read until the next validation.
    ''' </summary>
    Private mnPageWidth As Single

    Private moReportList As New Collection(Of structReportList)



    Private msExportXMLFilePath As String
    Private msImportXMLFilePath As String
    Private mlExpImpReportID As Long

    ''' <summary>
    ''' Created with each report. Every validation Catch block reads its WriteToLog flag and passes
    ''' the exception to its HandleException method.
    ''' </summary>
    Private moException As New cException

#Region " Custom Properties for User Defined Contents "
    ''' <summary>
    ''' Gives callers the same exception object that the report's own Catch blocks use.
    ''' </summary>
    Public ReadOnly Property [Exception]() As cException
        Get
            Return moException
        End Get
    End Property
    Public WriteOnly Property ShowPDFReport() As Boolean
        Set(ByVal value As Boolean)
            mbShowPDF = value
        End Set
    End Property

    Public WriteOnly Property ShowExcelReport() As Boolean
        Set(ByVal value As Boolean)
            mbShowExcel = value
        End Set
    End Property

    Public WriteOnly Property ShowRTFReport() As Boolean
        Set(ByVal value As Boolean)
            mbShowRTF = value
        End Set
    End Property

    Public WriteOnly Property StrechColumns() As Boolean
        Set(ByVal Value As Boolean)
            mbStrechColumn = Value
        End Set
    End Property

    ''' <summary>
    ''' Creates the shared database object on first use if no constructor has done so yet, so it can
    ''' be read before any report exists.
    ''' </summary>
    Public Shared ReadOnly Property Database() As cDatabase
        Get
            If moDatabase Is Nothing Then
                moDatabase = New cDatabase
            End If
            Return moDatabase
        End Get
    End Property
    ''' <summary>
    ''' Returns the same collection instance the report holds, not a copy.
    ''' </summary>
    Public ReadOnly Property ReportList() As Collection(Of structReportList)
        Get
            Return moReportList
        End Get
    End Property
#End Region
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
            ' The comparison is made against the old value, and UpdateStatus runs before the field
            ' changes, so setting an unchanged value notifies nothing.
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
            ' IsDefault also sets mbDefaultTemplateChanged. This setter only ever sets that flag
            ' to True and never clears it.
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
    ''' Returns the collection created in the constructor, so adding or removing through it changes
    ''' the report's sections directly.
    ''' </summary>
    Public ReadOnly Property Sections() As Collection(Of cSection)
        Get
            Return moSections
        End Get
    End Property
    ''' <summary>
    ''' Nothing can be assigned here. ValidateReportSave then fails with message 311 instead of
    ''' throwing.
    ''' </summary>
    Public Property PageSettings() As cPageSetting
        Get
            Return moPageSettings
        End Get
        Set(ByVal Value As cPageSetting)
            moPageSettings = Value
        End Set
    End Property
    Public Property PageNoLocation() As mEnumerations.EnumPageNoLocation
        Get
            Return muPageNoLocation
        End Get
        Set(ByVal Value As mEnumerations.EnumPageNoLocation)
            If Value <> muPageNoLocation Then
                UpdateStatus()
            End If
            muPageNoLocation = Value
        End Set
    End Property
    Public Property DateLocation() As mEnumerations.EnumDateLocation
        Get
            Return muDateLocation
        End Get
        Set(ByVal Value As mEnumerations.EnumDateLocation)
            If Value <> muDateLocation Then
                UpdateStatus()
            End If
            muDateLocation = Value
        End Set
    End Property
    ''' <summary>
    ''' The header, footer and logo-object setters replace the stored object without calling
    ''' UpdateStatus, unlike the value setters.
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

    ''' <summary>
    ''' Changing the logo size notifies through UpdateStatus, but swapping the logo objects through
    ''' LogoFile1 or LogoFile2 does not.
    ''' </summary>
    Public Property LogoHeight() As Single
        Get
            Return mnLogoHeight
        End Get
        Set(ByVal Value As Single)
            If Value <> mnLogoHeight Then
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
            If Value <> mnLogoWidth Then
                UpdateStatus()
            End If
            mnLogoWidth = Value
        End Set
    End Property
    Public Property OutPutFormat() As mEnumerations.EnumOututFormat
        Get
            Return muOutPutFormat
        End Get
        Set(ByVal Value As mEnumerations.EnumOututFormat)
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

    ''' <summary>
    ''' Each render-object collection is created empty in the constructor and returned here as the
    ''' same instance.
    ''' </summary>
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
    ''' Reads and writes mbActiveTemplateChanged, a flag separate from the mbDefaultTemplateChanged
    ''' flag that IsDefault sets.
    ''' </summary>
    Public Property ReportDefinitionChanged() As Boolean
        Get
            Return mbActiveTemplateChanged
        End Get
        Set(ByVal value As Boolean)
            mbActiveTemplateChanged = value
        End Set
    End Property
    Public Property NewReport() As Boolean
        Get
            Return mbNewReport
        End Get
        Set(ByVal value As Boolean)
            mbNewReport = value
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
    ''' These Cust properties are Friend and Shared, so they are visible only inside this assembly
    ''' and hold one value for all reports.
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

    ''' <summary>
    ''' Shared as well, so one icon and one caption apply to every report.
    ''' </summary>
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

    ''' <summary>
    ''' ReDim Preserve grows the array to iImgIndex + 1 slots only when the index is past its end,
    ''' so images at higher indexes are kept, and a negative index throws.
    ''' </summary>
    Default Public WriteOnly Property ChartImages(ByVal iImgIndex As Integer) As Image
        Set(ByVal Value As Image)

            ' A Nothing array is grown here too. For example, a first assignment at index 2
            ' creates three slots, and slots 0 and 1 stay Nothing.
            If moChartImageArray Is Nothing OrElse iImgIndex > moChartImageArray.GetUpperBound(0) Then
                ReDim Preserve moChartImageArray(iImgIndex)
            End If
            moChartImageArray(iImgIndex) = Value
        End Set
    End Property

End Class
