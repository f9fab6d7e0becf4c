''' <summary>
''' Declares the enum codes that the report setup stores for section type, font style, page
''' orientation, table border style, position on the report, line spacing, page number and date
''' location, and output format. Explicitly numbered values are fixed codes, and list item classes
''' pair each one with display text.
''' </summary>
Public Module mEnumerations
    Public Enum EnumSectionType
        NotSet = 0
        ValueOnNextRow = 1
        ValueOnSameRow = 2
    End Enum
    Public Enum EnumFontStyle
        Regular = 0
        Italic = 1
        Bold = 2
        BoldItalic = 3
    End Enum
    Public Enum EnumPageOrientation
        Potrait = 1
        Landscape = 2
    End Enum
    Public Enum EnumTableBorderStyle
        None = 0
        BelowHeader = 1
        Top = 2
        TopBottom = 3
        Box = 4
        BoxRows = 5
        BoxColumns = 6
        Columns = 7
        All = 8
        TableHeaderFooter = 9

    End Enum
    Public Enum EnumPosOnReport
        Notset = 0
        ReportHeader = 1
        PageHeader = 2
        ReportDetail = 3
        PageFooter = 4
        ReportFooter = 5
    End Enum
    ''' <summary>
    ''' Without explicit values, the members number from 0 in declared order, so Spacing_Custom is
    ''' 4.
    ''' </summary>
    Public Enum EnumLineSpacing
        Spacing_Default
        Spacing_Half
        Spacing_Double
        Spacing_OneAndHalf
        Spacing_Custom
    End Enum
    Public Enum EnumPageNoLocation
        None = 0
        Header = 1
        Footer = 2
    End Enum
    Public Enum EnumDateLocation
        None = 0
        Header = 1
    End Enum
    Public Enum EnumOututFormat
        NotSet = 0
        PDF = 1
        HTML = 2
        WORD = 3
        EXCEL = 4
    End Enum
End Module
