' Defines the enumerations for report layout choices: page and paper, line spacing, section type,
' output format, font style, position on the report, page number and date location, and table
' border style. A member without an explicit value is one more than the member before it, so
' inserting or reordering members changes the numbers stored or compared elsewhere.
Option Strict Off
Option Explicit On

Public Module mEnumerations

    ''' <summary>
    ''' Starts at 1, so an uninitialised variable of this type holds 0, which matches no member.
    ''' </summary>
    Public Enum EnumPageOrientation
        Potrait = 1
        Landscape = 2
    End Enum

    Public Enum EnumPaperSize
        PaperSize_Letter = 0
        PaperSize_A4
        PaperSize_A3
        PaperSize_B4_JIS
        PaperSize_B5_JIS
        PaperSize_Envelope
        PaperSize_MonarchEnvelope
        PaperSize_Executive
        PaperSize_Legal
        PaperSize_Tabloid
    End Enum

    Public Enum EnumLineSpacing
        Spacing_Default = 0
        Spacing_Half
        Spacing_Double
        Spacing_OneAndHalf
        Spacing_Custom
    End Enum

    Public Enum EnumSectionType
        NotSet
        ValueOnNextRow
        ValueOnSameRow

    End Enum

    Public Enum EnumOututFormat
        NotSet
        PDF
        HTML
        WORD
        EXCEL
    End Enum

    ''' <summary>
    ''' Regular is 0, Italic 1, Bold 2 and BoldItalic 3; SaveColumn compares grid cell values
    ''' against these.
    ''' </summary>
    Public Enum EnumFontStyle
        Regular
        Italic
        Bold
        BoldItalic
    End Enum

    Public Enum EnumPosOnReport
        Notset
        ReportHeader
        PageHeader
        ReportDetail
        PageFooter
        ReportFooter
    End Enum

    Public Enum EnumPageNoLocation
        None
        Header
        Footer
    End Enum

    Public Enum EnumDateLocation
        None
        Header
    End Enum

    Public Enum EnumTableBorderStyle
        None
        BelowHeader
        Top
        TopBottom
        Box
        BoxRows
        BoxColumns
        Columns
        All
        TableHeaderFooter
    End Enum

End Module
