' Loads and saves formulas, each a header with ingredient lines, in two formats: fixed-width XF1
' text and a FormulationML XML document. ImportFile and ExportFile check the path and then
' dispatch on FileFormat. XF1 import feeds each line to ParseEachLine. That method validates the
' line into staging records and commits it through AddFormula/AssignFormula and
' AddIngredientsInFormula/AssignIngredient. XML import maps each ProductRecipe element into the
' same staging header. Every value is held as text in the muFormulas array and exposed through
' indexed properties, which parse or format numbers according to the current culture's decimal
' separator. Import progress and rejected records go to a log file that each run overwrites and
' then appends to.
Imports System.Text
Imports System.IO
Imports System.Globalization
Imports System.Xml

''' <summary>
''' Holds the formulas of one import or export session. Callers set FileFormat, FilePath and, for
''' import, FileName, then call ImportFile. Alternatively they build formulas with AddFormula and
''' the indexed properties before calling ExportFile.
''' </summary>
Public Class cFormulaImportExport

    ''' <summary>
    ''' FileFormat selects the reader and writer, and also the date pattern that StoredDate parses
    ''' and formats with.
    ''' </summary>
    Public Enum FileFormatType
        XML = 0
        XF1 = 1
    End Enum

    Private Const msConst_True As String = "Y"
    Private Const msConst_False As String = "N"


    ''' <summary>
    ''' Each XF1 line begins with one of these two-character record ids. ParseEachLine switches on
    ''' them, and WriteDataToFile emits FS, FI and EF.
    ''' </summary>
    Private Const msConst_FormulaHeaderRecId As String = "FS"
    Private Const msConst_FormulaIngredientRecId As String = "FI"
    Private Const msConst_FormulaNutrientRecId As String = "FN"
    Private Const msConst_EndFormulaRecId As String = "EF"
    Private Const msConst_FormulaCommentRecId As String = "FC"
    Private Const msConst_FormulaUserIdRecId As String = "UI"

    ''' <summary>
    ''' Field widths, in characters, of the fixed-width XF1 layout. A full header is 101 characters
    ''' (2+5+8+36+8+12+8+2+2+5+5+3+5) and a full ingredient line is 43 (2+8+12+8+5+8).
    ''' ValidateFormulaHeader and WriteFormula must walk these fields in the same order.
    ''' </summary>
    Private Const miConst_RecIdLength As Integer = 2
    Private Const miConst_PlantCodeLength As Integer = 5
    Private Const miConst_FormulaCodeLength As Integer = 8
    Private Const miConst_FormulaDescLength As Integer = 36
    Private Const miConst_StrdFrmDateLength As Integer = 8
    Private Const miConst_StrdFrmCostLength As Integer = 12
    Private Const miConst_BatchSizeLength As Integer = 8
    Private Const miConst_SpeciesCodeLength As Integer = 2
    Private Const miConst_OldSpeciesVerLength As Integer = 2
    Private Const miConst_LeastCountCounterLength As Integer = 5
    Private Const miConst_SecLevelLength As Integer = 5
    Private Const miConst_NoOfIngredientsLength As Integer = 3
    Private Const miConst_SpeciesVersionLength As Integer = 5
    Private Const miConst_IngredientCodeLength As Integer = 8
    Private Const miConst_IngAmntsLength As Integer = 12
    Private Const miConst_IngBtchCdeLength As Integer = 8
    Private Const miConst_IngGrpNoLength As Integer = 5
    Private Const miConst_IngBinNoLength As Integer = 8


    ''' <summary>
    ''' Custom numeric formats passed to VB Format. A '#' place shows nothing for a leading zero, so
    ''' 7 with "##" gives "7" and 0 gives "" before padding.
    ''' </summary>
    Private Const msConst_FiveDigitFormat As String = "#####"
    Private Const msConst_ThreeDigitFormat As String = "###"
    Private Const msConst_TwoDigitFormat As String = "##"
    Private Const msConst_StdfrmCostFormat As String = "0.0000"
    Private Const msConst_BatchSizeFormat As String = "0.00"
    Private Const msConst_BatchSizeExpoFormat As String = "0000E+00"
    Private Const msConst_MeanFormat As String = "0.0000000"
    Private Const msConst_VarienceFormat As String = "0.0000000"
    Private Const msConst_IngAmountsFormat As String = "0.0000"

    Private Const msConst_StdfrmCostFormat_RegionalSettings As String = "0,0000"
    Private Const msConst_BatchSizeFormat_RegionalSettings As String = "0,00"
    Private Const msConst_BatchSizeExpoFormat_RegionalSettings As String = "0000E+00"
    Private Const msConst_MeanFormat_RegionalSettings As String = "0,0000000"
    Private Const msConst_VarienceFormat_RegionalSettings As String = "0,0000000"
    Private Const msConst_IngAmountsFormat_RegionalSettings As String = "0,0000"

    ''' <summary>
    ''' XF1 dates are eight digits with no separators, while XML dates use dashes. StoredDate picks
    ''' one by FileFormat.
    ''' </summary>
    Private Const msConst_DateFormat As String = "yyyyMMdd"
    Private Const msConst_DateXMLFormat As String = "yyyy-MM-dd"

    ''' <summary>
    ''' Absolute XPath with no namespace prefix, so ImportXML finds recipes only when FormulationML
    ''' is the root element and the elements carry no namespace.
    ''' </summary>
    Private Const msConst_Xpath As String = "/FormulationML/ProductRecipeList/ProductRecipe"

    ''' <summary>
    ''' Element names shared by the XML reader (ValidateFormulaXMLHeader) and the XML writer
    ''' (ExportXML), so renaming one changes both directions.
    ''' </summary>
    Private Const msConst_FormulationML As String = "FormulationML"
    Private Const msConst_ProductRecipeList As String = "ProductRecipeList"
    Private Const msConst_ProductRecipe As String = "ProductRecipe"
    Private Const msConst_RecipeCode As String = "RecipeCode"
    Private Const msConst_RecipePlant As String = "RecipePlant"
    Private Const msConst_RecipeVersion As String = "RecipeVersion"
    Private Const msConst_RecipeDescription As String = "RecipeDescription"
    Private Const msConst_FormulaType As String = "FormulaType"
    Private Const msConst_PlantCode As String = "PlantCode"
    Private Const msConst_Batch As String = "Batch"
    Private Const msConst_DateCreated As String = "DateCreated"
    Private Const msConst_DateUpdated As String = "DateUpdated"
    Private Const msConst_IngredientAmountList As String = "IngredientAmountList"
    Private Const msConst_IngredientCode As String = "IngredientCode"
    Private Const msConst_IngredientType As String = "IngredientType"
    Private Const msConst_IngredientAmount As String = "IngredientAmount"
    Private Const msConst_IngAmount As String = "IngAmount"
    Private Const msConst_IngredientAmountValue As String = "Value"
    Private Const msConst_IngredientAmountUnits As String = "Units"
    Private Const msConst_itemindex As String = "itemindex"

    ''' <summary>
    ''' Helper objects created in the constructor. moException receives most exceptions caught in
    ''' this class.
    ''' </summary>
    Private moGlobalGen As cGlobalGen
    Private moException As cException

    ''' <summary>
    ''' Count of committed formulas. The import code raises and lowers it together with
    ''' mlformulaIndex, and both exports loop from 0 to this count minus one.
    ''' </summary>
    Private miNoOfFormulas As Integer
    ''' <summary>
    ''' Filled by ValidateFile through the mGlobal helpers, and by the imports when a file holds no
    ''' formulas. Read through ErrorMessage.
    ''' </summary>
    Private msErrorMsg As String

    Private msFileName As String
    Private msFilePath As String
    Private msLogName As String
    Private muFileFormat As FileFormatType

    Private muIngredients() As IngredientsInfo
    Private muFormulas() As FormulaHeader 'FormaulationML formulation
    ''' <summary>
    ''' True from an FS line until its EF line, or until surplus ingredients close the formula
    ''' early. Ingredient, comment and user lines require it to be set.
    ''' </summary>
    Private mbFrmHdrProcessing As Boolean
    ''' <summary>
    ''' Whether the open formula is still accepted. It is cleared when the header or an ingredient
    ''' line fails, after which that formula's FI lines are ignored. The rollback code checks it
    ''' first, so a slot is given back only once.
    ''' </summary>
    Private mbValidIngredient As Boolean
    ''' <summary>
    ''' Next ingredient slot in the formula being filled. It is shared across formulas, so it must
    ''' be reset (by SetIngIndexToZero or a valid FS line) before another formula's ingredients are
    ''' added.
    ''' </summary>
    Private mlIngIndex As Integer
    Private mlValueIndex As Integer
    ''' <summary>
    ''' Next free formula slot. The formula being built is at mlformulaIndex - 1.
    ''' </summary>
    Private mlformulaIndex As Integer
    ''' <summary>
    ''' Number of the most recent FS line, quoted in log messages about that formula.
    ''' </summary>
    Private mlFormulaLineNo As Integer
    ''' <summary>
    ''' When True, the next WriteLog call overwrites the log file and the next WriteDataToFile call
    ''' overwrites the export file; each of them clears it. The flag is therefore shared between the
    ''' log and XF1 export.
    ''' </summary>
    Private mbFirstLog As Boolean

    ''' <summary>
    ''' Staging records filled by the validators. AssignFormula and AssignIngredient copy them into
    ''' muFormulas only after validation passes. Both are reset to Nothing before each new record so
    ''' no field carries over.
    ''' </summary>
    Private muTempFormulaHeader As FormulaHeader
    Private muTempIngredient As IngredientsInfo

    ''' <summary>
    ''' One formula header kept as raw field text. Values have XF1 widths when set through the
    ''' properties or read from XF1. Numbers are parsed only when a property getter runs.
    ''' </summary>
    Private Structure FormulaHeader
        Friend sRecId As String
        Friend sPlantCode As String
        Friend sFormulaCode As String
        Friend sFormlaDesc As String
        Friend sSFDate As String
        Friend sSFCost As String
        Friend sBtchSze As String
        Friend sSpCde As String
        Friend sNumOfIngs As String
        Friend sSpVersion As String
        ''' <summary>
        ''' Ingredients of this formula; the array stays Nothing until the first ingredient is
        ''' added.
        ''' </summary>
        Friend uIngredient() As IngredientsInfo
    End Structure

    ''' <summary>
    ''' One ingredient line. sAmountUnits is filled only from XML or the IngredientAmountUnits
    ''' property, because XF1 lines have no units field.
    ''' </summary>
    Private Structure IngredientsInfo
        Friend sRecId As String
        Friend sIngCode As String
        Friend sAmountValues As String
        Friend sAmountUnits As String
    End Structure

    Public Event DisplayProcessing(ByVal sMessage As String)
    Public Event AbortProcessing(ByVal sMessage As String)


    ''' <summary>
    ''' Creates the conversion and exception helpers; New calls it.
    ''' </summary>
    Private Sub InitCommonObjects()
        moGlobalGen = New cGlobalGen
        moException = New cException
    End Sub

    ''' <summary>
    ''' Releases the helper references. Conversions and exception reporting then fail until
    ''' InitCommonObjects runs again.
    ''' </summary>
    Private Sub CloseCommonObjects()
        moGlobalGen = Nothing
        moException = Nothing
    End Sub

    ''' <summary>
    ''' Despite its name, this stores any value into the shared ingredient cursor. Callers building
    ''' a formula by hand set 0 here before calling AddIngredientsInFormula for that formula.
    ''' </summary>
    Public WriteOnly Property SetIngIndexToZero() As Integer
        Set(ByVal lValue As Integer)
            mlIngIndex = lValue
        End Set
    End Property
#Region "Formula Properties"
    ''' <summary>
    ''' Default property, so obj(i) reads the record id of formula i. An index below zero or above
    ''' NoOfFormulas returns "", and a set with such an index is ignored.
    ''' </summary>
    Default Public Property RecId(ByVal iFormulaIndex As Integer) As String
        Get
            If VerifyFormIndex(iFormulaIndex) Then
                Return muFormulas(iFormulaIndex).sRecId
            Else
                Return ""
            End If
        End Get
        Set(ByVal sValue As String)
            If VerifyFormIndex(iFormulaIndex) Then
                muFormulas(iFormulaIndex).sRecId = sValue
            End If
        End Set
    End Property

    Public Property PlantCode(ByVal iFormulaIndex As Integer) As String
        Get
            If VerifyFormIndex(iFormulaIndex) Then
                Return muFormulas(iFormulaIndex).sPlantCode
            Else
                Return ""
            End If
        End Get
        Set(ByVal sValue As String)
            If VerifyFormIndex(iFormulaIndex) Then
                ' Plant codes are left-aligned and padded with spaces to 5 characters. A longer
                ' value is kept whole, which widens the XF1 header.
                muFormulas(iFormulaIndex).sPlantCode = sValue.PadRight(miConst_PlantCodeLength)
            End If
        End Set
    End Property

    Public Property FormulaCode(ByVal iFormulaIndex As Integer) As String
        Get
            If VerifyFormIndex(iFormulaIndex) Then
                Return muFormulas(iFormulaIndex).sFormulaCode
            Else
                Return ""
            End If
        End Get
        Set(ByVal sValue As String)
            If VerifyFormIndex(iFormulaIndex) Then
                ' Formula codes are right-aligned in 8 characters, e.g. "123" becomes five spaces
                ' followed by "123".
                muFormulas(iFormulaIndex).sFormulaCode = sValue.PadLeft(miConst_FormulaCodeLength)
            End If
        End Set
    End Property

    Public Property FormulaDescription(ByVal iFormulaIndex As Integer) As String
        Get
            If VerifyFormIndex(iFormulaIndex) Then
                Return muFormulas(iFormulaIndex).sFormlaDesc
            Else
                Return ""
            End If
        End Get
        Set(ByVal sValue As String)
            If VerifyFormIndex(iFormulaIndex) Then
                ' Descriptions are left-aligned and padded to 36 characters.
                muFormulas(iFormulaIndex).sFormlaDesc = sValue.PadRight(miConst_FormulaDescLength)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The text is parsed with the pattern that matches FileFormat, so a date read from XF1 must be
    ''' read while FileFormat is still XF1. Any parse failure, including a stored value of Nothing,
    ''' is swallowed and the getter returns the default Date.
    ''' </summary>
    Public Property StoredDate(ByVal iFormulaIndex As Integer) As DateTime
        Get
            Try
                If VerifyFormIndex(iFormulaIndex) Then
                    ' A blank date goes to moGlobalGen.cDate1 instead of ParseExact, which would
                    ' throw on it.
                    If muFormulas(iFormulaIndex).sSFDate.Trim = "" Then
                        Return moGlobalGen.cDate1(muFormulas(iFormulaIndex).sSFDate)
                    End If

                    Select Case muFileFormat
                        Case FileFormatType.XF1
                            ' ParseExact with a Nothing provider uses the current culture's
                            ' formatting rules.
                            Return System.DateTime.ParseExact(muFormulas(iFormulaIndex).sSFDate, msConst_DateFormat, Nothing)
                        Case FileFormatType.XML
                            Return System.DateTime.ParseExact(muFormulas(iFormulaIndex).sSFDate, msConst_DateXMLFormat, Nothing)
                    End Select

                End If
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal dValue As Date)
            If VerifyFormIndex(iFormulaIndex) Then
                ' The default Date is stored as eight spaces, the XF1 form of an empty date; the
                ' getter sends that blank text through cDate1.
                If dValue = Nothing Then
                    muFormulas(iFormulaIndex).sSFDate = "".PadLeft(miConst_StrdFrmDateLength)
                Else
                ' XF1 gives exactly 8 characters. XML adds dashes and gives 10, so the field width
                ' holds only for XF1.
                Select Case muFileFormat
                    Case FileFormatType.XF1
                            muFormulas(iFormulaIndex).sSFDate = Format(dValue, msConst_DateFormat)
                    Case FileFormatType.XML
                            muFormulas(iFormulaIndex).sSFDate = Format(dValue, msConst_DateXMLFormat)
                End Select
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' On comma-decimal cultures the getter rewrites any dot in the stored text to a comma, which
    ''' changes the stored value, before converting it. Any other separator, or a bad index, returns
    ''' 0.
    ''' </summary>
    Public Property StoredCost(ByVal iFormulaIndex As Integer) As Double
        Get
            If VerifyFormIndex(iFormulaIndex) Then

                Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Case "."
                        Return moGlobalGen.CDbl1("" & muFormulas(iFormulaIndex).sSFCost)
                    Case ","
                        If muFormulas(iFormulaIndex).sSFCost.Contains(".") Then
                            muFormulas(iFormulaIndex).sSFCost = muFormulas(iFormulaIndex).sSFCost.Replace(".", ",")
                        End If
                        Return moGlobalGen.CDbl1(muFormulas(iFormulaIndex).sSFCost)

                    Case Else
                End Select
            End If
        End Get
        Set(ByVal dValue As Double)
            If VerifyFormIndex(iFormulaIndex) Then

                ' Format uses the current culture, so both branches produce that culture's
                ' separator. For example, 12.5 becomes "     12.5000" (12 characters) on a dot
                ' culture and "     12,5000" on a comma culture.
                Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Case "."
                        muFormulas(iFormulaIndex).sSFCost = Format(dValue, msConst_StdfrmCostFormat).PadLeft(miConst_StrdFrmCostLength)
                    Case ","
                        muFormulas(iFormulaIndex).sSFCost = Format(dValue, msConst_StdfrmCostFormat).PadLeft(miConst_StrdFrmCostLength)
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same separator handling as StoredCost; other separators and bad indexes return 0.
    ''' </summary>
    Public Property BatchSize(ByVal iFormulaIndex As Integer) As Double
        Get
            If VerifyFormIndex(iFormulaIndex) Then

                Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Case "."
                        Return moGlobalGen.CDbl1(muFormulas(iFormulaIndex).sBtchSze)
                    Case ","
                        If muFormulas(iFormulaIndex).sBtchSze.Contains(".") Then
                            muFormulas(iFormulaIndex).sBtchSze = muFormulas(iFormulaIndex).sBtchSze.Replace(".", ",")
                        End If
                        Return moGlobalGen.CDbl1(muFormulas(iFormulaIndex).sBtchSze)
                    Case Else
                End Select
            End If
        End Get
        Set(ByVal dValue As Double)
            If VerifyFormIndex(iFormulaIndex) Then
                ' When the plain "0.00" form is longer than 8 characters, the value switches to a
                ' four-digit exponent form. For example, 1234.5 becomes " 1234.50", but 123456.78
                ' ("123456.78", 9 characters) becomes "1235E+02".
                Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Case "."
                        If Format(dValue, msConst_BatchSizeFormat).Length > miConst_BatchSizeLength Then
                            muFormulas(iFormulaIndex).sBtchSze = Format(dValue, msConst_BatchSizeExpoFormat).PadLeft(miConst_BatchSizeLength)
                        Else
                            muFormulas(iFormulaIndex).sBtchSze = Format(dValue, msConst_BatchSizeFormat).PadLeft(miConst_BatchSizeLength)
                        End If
                    Case ","
                        If Format(dValue, msConst_BatchSizeFormat).Length > miConst_BatchSizeLength Then
                            muFormulas(iFormulaIndex).sBtchSze = Format(dValue, msConst_BatchSizeExpoFormat).PadLeft(miConst_BatchSizeLength)
                        Else
                            muFormulas(iFormulaIndex).sBtchSze = Format(dValue, msConst_BatchSizeFormat).PadLeft(miConst_BatchSizeLength)
                        End If
                End Select
            End If
        End Set
    End Property

    Public Property SpeciesCode(ByVal iFormulaIndex As Integer) As Integer
        Get
            If VerifyFormIndex(iFormulaIndex) Then
                ' Concatenating with "" keeps a Nothing field from reaching moGlobalGen.CInt1. A
                ' bad index returns 0.
                Return moGlobalGen.CInt1("" & muFormulas(iFormulaIndex).sSpCde)
            Else
            End If
        End Get
        Set(ByVal lValue As Integer)
            If VerifyFormIndex(iFormulaIndex) Then
                ' "##" produces nothing for 0, so 0 is stored as two spaces and 7 as " 7". A
                ' three-digit value is not cut and widens the header.
                muFormulas(iFormulaIndex).sSpCde = Format(lValue, msConst_TwoDigitFormat).PadLeft(miConst_SpeciesCodeLength)
            End If
        End Set
    End Property

    Public Property Version(ByVal iFormulaIndex As Integer) As Integer
        Get
            If VerifyFormIndex(iFormulaIndex) Then
                Return moGlobalGen.CInt1("" & muFormulas(iFormulaIndex).sSpVersion)
            Else
            End If
        End Get
        Set(ByVal lValue As Integer)
            If VerifyFormIndex(iFormulaIndex) Then
                ' Stored in the 5-character version field. The XF1 reader fills this field only
                ' from header lines of at least 101 characters.
                muFormulas(iFormulaIndex).sSpVersion = Format(lValue, msConst_FiveDigitFormat).PadLeft(miConst_SpeciesVersionLength)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the count declared by the header, not the number of ingredients actually present.
    ''' VerifyIngIndex, WriteDataToFile and ExportXML all use this text as their loop bound.
    ''' </summary>
    Public Property NoOfIngredients(ByVal iFormulaIndex As Integer) As Integer
        Get
            If VerifyFormIndex(iFormulaIndex) Then
                Return moGlobalGen.CInt1(muFormulas(iFormulaIndex).sNumOfIngs)
            Else
            End If
        End Get
        Set(ByVal lValue As Integer)
            If VerifyFormIndex(iFormulaIndex) Then
                ' "###" right-aligns the count in 3 characters, e.g. 12 becomes " 12".
                muFormulas(iFormulaIndex).sNumOfIngs = Format(lValue, msConst_ThreeDigitFormat).PadLeft(miConst_NoOfIngredientsLength)
            End If
        End Set
    End Property

#End Region

#Region "FormulaIngredient Properties"

    ''' <summary>
    ''' Valid ingredient indexes run from 0 to NoOfIngredients - 1, so NoOfIngredients must be set
    ''' before ingredients are read or written here. Codes are right-aligned in 8 characters.
    ''' </summary>
    Public Property IngredientCode(ByVal iFormulaIndex As Integer, ByVal iIngredientIndex As Integer) As String
        Get
            If VerifyIngIndex(iFormulaIndex, iIngredientIndex) Then
                Return muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sIngCode
            Else
                Return ""
            End If
        End Get
        Set(ByVal sValue As String)
            If VerifyIngIndex(iFormulaIndex, iIngredientIndex) Then
                muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sIngCode = sValue.PadLeft(miConst_IngredientCodeLength)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same separator rules as StoredCost, using 12-character "0.0000" formatting, e.g.
    ''' 30 becomes "     30.0000".
    ''' </summary>
    Public Property IngredientAmountValues(ByVal iFormulaIndex As Integer, ByVal iIngredientIndex As Integer) As Double
        Get
            If VerifyIngIndex(iFormulaIndex, iIngredientIndex) Then
                Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Case "."
                        Return moGlobalGen.CDbl1(muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues)
                    Case ","
                        If muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues.Contains(".") Then
                            muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues = muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues.Replace(".", ",")
                        End If
                        Return moGlobalGen.CDbl1(muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues)
                    Case Else
                End Select
            End If
        End Get
        Set(ByVal dValue As Double)
            If VerifyIngIndex(iFormulaIndex, iIngredientIndex) Then
                Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                    Case "."
                        muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues = Format(dValue, msConst_IngAmountsFormat).PadLeft(miConst_IngAmntsLength)
                    Case ","
                        muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues = Format(dValue, msConst_IngAmountsFormat).PadLeft(miConst_IngAmntsLength)
                        ' Any dot left after formatting becomes a comma, so on these cultures the
                        ' stored text always uses the comma form.
                        If muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues.Contains(".") Then
                            muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues = muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountValues.Replace(".", ",")
                        End If
                End Select
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only XML carries units; the XF1 writer does not output them.
    ''' </summary>
    Public Property IngredientAmountUnits(ByVal iFormulaIndex As Integer, ByVal iIngredientIndex As Integer) As String
        Get
            If VerifyIngIndex(iFormulaIndex, iIngredientIndex) Then
                Return muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountUnits
            Else
                Return ""
            End If
        End Get
        Set(ByVal sValue As String)
            If VerifyIngIndex(iFormulaIndex, iIngredientIndex) Then
                muFormulas(iFormulaIndex).uIngredient(iIngredientIndex).sAmountUnits = sValue
            End If
        End Set
    End Property


#End Region

    ''' <summary>
    ''' The export loops and every index check depend on this count.
    ''' </summary>
    Public ReadOnly Property NoOfFormulas() As Integer
        Get
            Return miNoOfFormulas
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Used only for import; ImportFile joins FilePath and FileName with a backslash.
    ''' </summary>
    Public WriteOnly Property FileName() As String
        Set(ByVal sFileName As String)
            msFileName = sFileName
        End Set
    End Property

    ''' <summary>
    ''' For import this is the folder. For export, ExportFile uses it alone as the full output file
    ''' path.
    ''' </summary>
    Public WriteOnly Property FilePath() As String
        Set(ByVal sFilePath As String)
            msFilePath = sFilePath
        End Set
    End Property

    ''' <summary>
    ''' Set this before importing or exporting, and keep it unchanged while reading StoredDate.
    ''' Parsing, XF1 record handling and date text all depend on it, and ParseEachLine ignores every
    ''' record while it is XML.
    ''' </summary>
    Public Property FileFormat() As FileFormatType
        Get
            Return muFileFormat
        End Get
        Set(ByVal uFileFormat As FileFormatType)
            muFileFormat = uFileFormat
        End Set
    End Property

    ''' <summary>
    ''' Each import run overwrites this file with its first log line and appends everything after
    ''' that.
    ''' </summary>
    Public Property LogFileName() As String
        Get
            Return msLogName
        End Get
        Set(ByVal value As String)
            msLogName = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies a default file name, folder and log location, so the object can run before the
    ''' caller sets them.
    ''' </summary>
    Public Sub New()
        msFileName = "BRILL_PR_EXPORT.XF1"
        msFilePath = "C:\vss 2011\JALNENEX\Documents\Sample Files"
        msLogName = "C:\vss 2011\JALNENEX\FormulasImport.Log"
        InitCommonObjects()
    End Sub

    ''' <summary>
    ''' Appends one empty formula slot, tags it FS and advances both counters, so the new formula is
    ''' at NoOfFormulas - 1. VerifyFormIndex accepts an index equal to the count, which lets the
    ''' next free slot pass. Returns False on failure.
    ''' </summary>
    Public Function AddFormula() As Boolean
        Dim bReturn As Boolean
        bReturn = False
        Try
            If VerifyFormIndex(mlformulaIndex) Then
                ReDim Preserve muFormulas(mlformulaIndex)
                muFormulas(mlformulaIndex).sRecId = msConst_FormulaHeaderRecId
                mlformulaIndex += 1
                miNoOfFormulas += 1
                bReturn = True
            End If

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            AddFormula = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Grows the ingredient array of iFormulaIndex by one at the shared cursor mlIngIndex and tags
    ''' the new entry FI. It fails once the cursor reaches the header's declared count: with " 3"
    ''' declared, the fourth call (cursor 3) is rejected. ParseEachLine relies on this to detect
    ''' surplus ingredient lines.
    ''' </summary>
    Public Function AddIngredientsInFormula(ByVal iFormulaIndex As Integer) As Boolean

        Dim bReturn As Boolean
        bReturn = False
        Try
            If VerifyIngIndex(iFormulaIndex, mlIngIndex) Then
                ' ReDim Preserve also creates the array when uIngredient is still Nothing.
                ReDim Preserve muFormulas(iFormulaIndex).uIngredient(mlIngIndex)
                muFormulas(iFormulaIndex).uIngredient(mlIngIndex).sRecId = msConst_FormulaIngredientRecId
                mlIngIndex += 1
                bReturn = True
            End If

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            AddIngredientsInFormula = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Reads the XF1 file line by line and passes each non-blank line to ParseEachLine, which does
    ''' all validation and storing. Returns True only if the first non-blank line is an FS header,
    ''' even if every formula is rejected later.
    ''' </summary>
    Private Function ImportXF1(ByVal sFileFullPath As String) As Boolean
        Dim oStream As FileStream = Nothing
        Dim oReader As StreamReader = Nothing
        Dim bIsStreamOpen As Boolean
        Dim sLine As String = ""
        Dim lLineNumber As Long = 0
        Dim sRecType As String = ""
        Dim sParsedLine As String
        Dim bFirstFormaulFound As Boolean


        ImportXF1 = False
        bIsStreamOpen = False
        bFirstFormaulFound = False

        Try
            oStream = File.Open(sFileFullPath, FileMode.Open, FileAccess.Read)
            oReader = New StreamReader(oStream)
            bIsStreamOpen = True


            ' Resets the parse state and counters so a fresh import starts at slot 0. mbFirstLog
            ' makes the first log line overwrite the log file.
            mbFrmHdrProcessing = False
            mlformulaIndex = 0
            miNoOfFormulas = 0
            mbFirstLog = True
            WriteLog("----------------------------------------------------------", mlFormulaLineNo)
            WriteLog(mGlobal.GetLangString("Imported Started on ") & Now.Date & mGlobal.GetLangString(" at ") & Now.ToLongTimeString, mlFormulaLineNo)
            WriteLog("----------------------------------------------------------", mlFormulaLineNo)
            While Not oReader.EndOfStream
                sLine = oReader.ReadLine()
                ' Blank lines are skipped without being counted, so the line numbers written to
                ' the log count non-blank lines only.
                If Not sLine = "" Then
                    lLineNumber += 1
                    ' The result of ParseEachLine is ignored; problems are reported only through
                    ' the log. sRecType comes back ByRef for the first-line check.
                    ParseEachLine(sLine, lLineNumber, sRecType)
                    If lLineNumber = 1 Then   'the first line must be a formula header
                        If sRecType = msConst_FormulaHeaderRecId Then
                            bFirstFormaulFound = True
                        Else
                            msErrorMsg = "The Import File " & sFileFullPath & vbCrLf & " does not contain Formula Data"
                            WriteLog(msErrorMsg, lLineNumber)
                            ' Stops reading entirely, so a file that does not begin with a header
                            ' imports nothing.
                            Exit While
                        End If
                    End If

                End If

            End While

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Closing the reader also closes the FileStream beneath it.
            If bIsStreamOpen = True Then
                oReader.Close()
                bIsStreamOpen = False
            End If
            oReader = Nothing
            oStream = Nothing
        End Try
        ImportXF1 = bFirstFormaulFound
    End Function

    ''' <summary>
    ''' Loads the whole XML document and maps each ProductRecipe element into a formula through
    ''' ValidateFormulaXMLHeader, AddFormula and AssignFormula. Returns True when at least one
    ''' recipe element exists, however many were stored, and False if loading throws.
    ''' </summary>
    Private Function ImportXML(ByVal sFileFullPath As String) As Boolean

        Dim oXmlDoc As New XmlDocument
        Dim formulaNode As XmlNode
        Dim formulaNodes As XmlNodeList
        Dim lLoop As Integer

        ImportXML = False
        Try
            ' As in ImportXF1, an earlier import's formulas are not kept or counted again.
            mlformulaIndex = 0
            miNoOfFormulas = 0
            mbFirstLog = True
            WriteLog("----------------------------------------------------------", mlFormulaLineNo)
            WriteLog(mGlobal.GetLangString("Imported Started on ") & Now.Date & mGlobal.GetLangString(" at ") & Now.ToLongTimeString, mlFormulaLineNo)
            WriteLog("----------------------------------------------------------", mlFormulaLineNo)

            ' With no resolver, external DTDs or entities referenced by the document are not
            ' fetched.
            oXmlDoc.XmlResolver = Nothing
            oXmlDoc.Load(sFileFullPath)

            ' Load throws on a missing or malformed file, so this check passes whenever Load
            ' returned.
            If Not oXmlDoc Is Nothing Then
                formulaNode = oXmlDoc.FirstChild.NextSibling
                formulaNodes = oXmlDoc.SelectNodes(msConst_Xpath)
                If formulaNodes.Count > 0 Then
                    For lLoop = 0 To formulaNodes.Count - 1

                        ' Reset so values from the previous recipe, including its ingredient
                        ' array, cannot leak into this one.
                        muTempFormulaHeader = Nothing
                        ' A recipe is added only if its mapping finished without an exception.
                        If ValidateFormulaXMLHeader(formulaNodes.Item(lLoop)) Then
                            If AddFormula() Then
                                AssignFormula()
                            End If
                        End If
                    Next
                    ImportXML = True
                Else
                    msErrorMsg = "The Import File " & sFileFullPath & vbCrLf & " does not contain Formula Data"
                    WriteLog(msErrorMsg, mlFormulaLineNo)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Function



    ''' <summary>
    ''' Entry point for import. It requires both FilePath and FileName and checks through
    ''' ValidateFile that the file exists. It then dispatches on FileFormat and returns False on any
    ''' failure.
    ''' </summary>
    Public Function ImportFile() As Boolean
        Dim bReturn As Boolean
        Dim sFilePath As String = ""
        Dim bFileValidationStatus As Boolean

        bReturn = False
        bFileValidationStatus = False
        Try
            ' Uses And rather than AndAlso, so both tests always run. An empty value in either one
            ' skips the import and returns False.
            If Not msFilePath = "" And Not msFileName = "" Then
                sFilePath = msFilePath & "\" & msFileName
                bFileValidationStatus = ValidateFile(False, sFilePath)
                If bFileValidationStatus Then
                    Select Case muFileFormat
                        Case FileFormatType.XF1
                            bReturn = ImportXF1(sFilePath)
                        Case FileFormatType.XML
                            bReturn = ImportXML(sFilePath)
                    End Select
                End If
            End If
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ImportFile = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Entry point for export, where FilePath is the complete output file name. ValidateFile
    ''' creates the file if it is missing or checks its attributes. Then the writer for FileFormat
    ''' runs over all NoOfFormulas formulas.
    ''' </summary>
    Public Function ExportFile() As Boolean
        Dim bReturn As Boolean
        Dim sFilePath As String = ""
        Dim bFileValidationStatus As Boolean
        bReturn = False
        bFileValidationStatus = False
        Try
            ' Arms the first-write flag so the output file is overwritten rather than appended to.
            mbFirstLog = True
            If Not msFilePath = "" Then
                sFilePath = msFilePath
                bFileValidationStatus = ValidateFile(True, sFilePath)
                If bFileValidationStatus Then
                    Select Case muFileFormat
                        Case FileFormatType.XF1
                            bReturn = ExportXF1(sFilePath)
                        Case FileFormatType.XML
                            bReturn = ExportXML(sFilePath)
                    End Select
                End If
            End If
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ExportFile = bReturn
        End Try
    End Function


    ''' <summary>
    ''' Writes each formula through WriteDataToFile, which reopens the file for each formula.
    ''' mbFirstLog makes the first formula overwrite the file and the rest append. With FileFormat
    ''' set to XML, it still empties the file but writes no records.
    ''' </summary>
    Public Function ExportXF1(ByVal sFileFullPath As String) As Boolean
        Dim bReturn As Boolean
        bReturn = False

        Try
            mbFirstLog = True
            For iFormulaIndex As Integer = 0 To miNoOfFormulas - 1
                WriteDataToFile(iFormulaIndex, sFileFullPath)
            Next
            bReturn = True
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ExportXF1 = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Writes one FormulationML document with one ProductRecipe per formula. Field texts are
    ''' trimmed, which removes the fixed-width XF1 padding. FormulaType, DateUpdated and
    ''' IngredientType are written as empty elements.
    ''' </summary>
    Public Function ExportXML(ByVal sFileFullPath As String) As Boolean
        Dim oXmlWtr As XmlWriter = Nothing
        Dim bReturn As Boolean

        bReturn = False
        Try

            oXmlWtr = Xml.XmlWriter.Create(sFileFullPath)
            oXmlWtr.WriteStartDocument()
            oXmlWtr.WriteStartElement(msConst_FormulationML)
            oXmlWtr.WriteStartElement(msConst_ProductRecipeList)

            For iFormulaIndex As Integer = 0 To miNoOfFormulas - 1
                oXmlWtr.WriteStartElement(msConst_ProductRecipe)
                '<RecipeCode>AFF5000000</RecipeCode>
                'Chnaged RecIpeCode to FOrmulaCode becuase In Sprint def file Formula code is there not recipe code 
                'And also sometimes Recipeducode not have any value so when exporting shows error
                oXmlWtr.WriteStartElement(msConst_RecipeCode)
                oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).sFormulaCode).Trim)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_RecipePlant)
                oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).sPlantCode).Trim)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_RecipeVersion)
                ' The version field is written as RecipeVersion, and the XML reader reads
                ' RecipeVersion back into the same field, so a round trip keeps it.
                oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).sSpVersion).Trim)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_RecipeDescription)
                oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).sFormlaDesc).Trim)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_FormulaType)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_PlantCode)
                ' The plant code is written twice, as RecipePlant and as PlantCode. On import both
                ' set the same field, so the later element wins.
                oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).sPlantCode).Trim)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_Batch)
                oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).sBtchSze).Trim)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_DateCreated)
                ' The date text is written as stored. A formula read from XF1 therefore produces
                ' an eight-digit DateCreated, which StoredDate parses only while FileFormat is
                ' XF1.
                oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).sSFDate).Trim)
                oXmlWtr.WriteEndElement()
                oXmlWtr.WriteStartElement(msConst_DateUpdated)
                oXmlWtr.WriteEndElement()
                '<IngredientAmountList>
                oXmlWtr.WriteStartElement(msConst_IngredientAmountList)
                ' The loop bound is the declared ingredient count converted from text, so
                ' ingredient slots up to that count must exist or an exception aborts the export.
                ' itemindex is numbered from 1.
                For lLoopval As Integer = 0 To muFormulas(iFormulaIndex).sNumOfIngs - 1
                    '<IngredientAmount itemindex='1'>
                    oXmlWtr.WriteStartElement(msConst_IngredientAmount)
                    oXmlWtr.WriteAttributeString(msConst_itemindex, lLoopval + 1)
                    '<IngredientCode>AAA7055010</IngredientCode>
                    oXmlWtr.WriteStartElement(msConst_IngredientCode)
                    oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).uIngredient(lLoopval).sIngCode).Trim)
                    oXmlWtr.WriteEndElement()
                    '<IngredientType/>
                    oXmlWtr.WriteStartElement(msConst_IngredientType)
                    oXmlWtr.WriteEndElement()
                    '<IngAmount>
                    oXmlWtr.WriteStartElement(msConst_IngAmount)
                    '<Value>30</Value>
                    oXmlWtr.WriteStartElement(msConst_IngredientAmountValue)
                    oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).uIngredient(lLoopval).sAmountValues).Trim)
                    oXmlWtr.WriteEndElement()
                    '</Value>
                    '<Units>Kg</Units>
                    oXmlWtr.WriteStartElement(msConst_IngredientAmountUnits)
                    oXmlWtr.WriteValue(("" & muFormulas(iFormulaIndex).uIngredient(lLoopval).sAmountUnits).Trim)
                    oXmlWtr.WriteEndElement()
                    '</IngAmount>
                    oXmlWtr.WriteEndElement()
                    '</IngredientAmount>
                    oXmlWtr.WriteEndElement()

                Next

                '</IngredientAmountList>
                oXmlWtr.WriteEndElement()
                '</ProductRecipe>
                oXmlWtr.WriteEndElement()
            Next
            oXmlWtr.WriteEndElement()
            '</ProductRecipeList>
            oXmlWtr.WriteEndElement()
            '</FormulationML>
            oXmlWtr.WriteEndDocument()
            ' In the normal path the writer is flushed and closed here. The Finally closes it
            ' after an error as well, so the file handle is released.
            oXmlWtr.Flush()
            oXmlWtr.Close()
            bReturn = True

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            If Not oXmlWtr Is Nothing Then
                Try
                    oXmlWtr.Close()
                Catch exClose As Exception
                    moException.HandleException(exClose)
                End Try
            End If
            ExportXML = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Accepts 0 through NoOfFormulas inclusive. The upper bound equal to the count is the next
    ''' free slot, which AddFormula needs in order to append.
    ''' </summary>
    Private Function VerifyFormIndex(ByVal iFormulaIndex As Integer) As Boolean

        Dim bReturn As Boolean = True

        If iFormulaIndex < 0 Or iFormulaIndex > miNoOfFormulas Then
            bReturn = False
        End If
        VerifyFormIndex = bReturn

    End Function

    ''' <summary>
    ''' Requires a valid formula index and an ingredient index below the header's declared count
    ''' (sNumOfIngs converted to a number). For example, with "  2" declared only 0 and 1 pass. The
    ''' array's actual length is not checked.
    ''' </summary>
    Private Function VerifyIngIndex(ByVal iFormulaIndex As Integer, ByVal iIngredientIndex As Integer) As Boolean

        Dim bReturn As Boolean = True

        If VerifyFormIndex(iFormulaIndex) Then
            If iIngredientIndex < 0 Or iIngredientIndex >= muFormulas(iFormulaIndex).sNumOfIngs Then
                bReturn = False
            End If
        Else
            bReturn = False
        End If
        VerifyIngIndex = bReturn

    End Function

    ''' <summary>
    ''' Opens and closes the log file on every call. The first call after mbFirstLog is set
    ''' overwrites the file and later calls append. A nonzero lLine adds a " &gt;&gt; line No #n : "
    ''' prefix; a blank message writes only that prefix, or an empty line when lLine is 0.
    ''' </summary>
    Private Function WriteLog(ByVal sMessage As String, ByVal lLine As Long) As Boolean
        Dim oWriter As StreamWriter = Nothing
        Dim sMsg As String = ""

        Try
            If sMessage.Trim <> "" Then
                sMsg = sMessage
            End If
            If mbFirstLog Then
                oWriter = New StreamWriter(msLogName, False)
                mbFirstLog = False
            Else
                oWriter = New StreamWriter(msLogName, True)
            End If

            oWriter.WriteLine(IIf(Not lLine = 0, " >> line No #" & lLine & " : ", "") & sMsg)

        Catch ex As Exception

            moException.HandleException(ex)
        Finally
            If Not oWriter Is Nothing Then
                oWriter.Close()
                oWriter.Dispose()
                oWriter = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' For import (bCreateFileForWrite False), it succeeds only if the file exists. For export, a
    ''' missing file is created empty, closed at once, and ErrorMessage is cleared. An existing file
    ''' passes only if mGlobal.CheckAttributesOfFile accepts it.
    ''' </summary>
    Private Function ValidateFile(ByVal bCreateFileForWrite As Boolean, ByVal sFilePath As String) As Boolean
        Dim oStream As FileStream = Nothing
        Dim bRetVal As Boolean = False
        Dim bFileCreatedFlag As Boolean = False

        Try
            oStream = Nothing

            If Not mGlobal.CheckFileExists(sFilePath, msErrorMsg) Then
                If bCreateFileForWrite Then
                    oStream = File.Open(sFilePath, FileMode.Create, FileAccess.ReadWrite)
                    bFileCreatedFlag = True
                    msErrorMsg = ""
                    bRetVal = True
                Else
                    bRetVal = False
                End If
            Else
                If bCreateFileForWrite Then
                    bRetVal = mGlobal.CheckAttributesOfFile(sFilePath, msErrorMsg)
                Else
                    bRetVal = True
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Only a stream opened by this method is closed, so Close is never called on Nothing.
            If bFileCreatedFlag = True Then
                oStream.Close()
            End If
            oStream = Nothing
            ValidateFile = bRetVal
        End Try
    End Function

    ''' <summary>
    ''' Processes one XF1 line as a state machine driven by mbFrmHdrProcessing and
    ''' mbValidIngredient. FS opens a formula, FI lines go to the last formula, and EF closes it and
    ''' checks the ingredient count. A formula that fails at any point is rolled back by lowering
    ''' mlformulaIndex and NoOfFormulas, so the next header reuses its slot. FC and UI lines are
    ''' only checked for an open header. Nothing is parsed unless FileFormat is XF1.
    ''' </summary>
    Private Function ParseEachLine(ByVal sLine As String, ByVal lLinenumber As Long, ByRef sRecType As String) As Boolean
        Dim bReturn As Boolean
        Dim sSubString As String = ""
        Dim lNotValidCol As Long
        bReturn = False
        lNotValidCol = 0

        Try

            ' A line shorter than two characters throws here. moException handles the exception,
            ' and sRecType keeps its previous value.
            sSubString = sLine.Substring(0, miConst_RecIdLength)
            sRecType = sSubString
            Select Case sSubString
                Case msConst_FormulaHeaderRecId
                    If muFileFormat = FileFormatType.XF1 Then

                        muTempFormulaHeader = Nothing
                        ' If an FS line arrives while a formula is still open with no EF yet, the
                        ' open formula's slot is given back and the new header overwrites it.
                        If Not mbFrmHdrProcessing Then
                            mbFrmHdrProcessing = True
                        Else
                            mlformulaIndex -= 1
                            miNoOfFormulas -= 1
                            WriteLog(mGlobal.GetLangString("Already Formula is Opened at ") & mlFormulaLineNo & mGlobal.GetLangString(", So New ingredient ll be overwrite"), lLinenumber)
                        End If

                        ' The header is validated before it is added, so a malformed header never
                        ' takes a slot. Failure also clears mbValidIngredient, so that formula's
                        ' FI lines are ignored.
                        If ValidateFormulaHeader(sLine, lNotValidCol) Then
                            If AddFormula() Then
                                If AssignFormula() Then
                                    ' A newly stored header restarts the shared ingredient cursor
                                    ' and begins accepting ingredient lines.
                                    mlIngIndex = 0
                                    mbValidIngredient = True
                                End If
                            End If

                        Else
                            mbValidIngredient = False
                            WriteLog(mGlobal.GetLangString("Formula Header not Valid at Column #") & lNotValidCol, mlFormulaLineNo)
                        End If
                        ' Recorded after the header is handled, so messages about this formula's
                        ' later lines quote this header's line.
                        mlFormulaLineNo = lLinenumber
                    End If

                Case msConst_FormulaIngredientRecId
                    If muFileFormat = FileFormatType.XF1 Then

                        ' Ingredient lines count only while a header is open and still valid.
                        If mbFrmHdrProcessing And mbValidIngredient Then
                            muTempIngredient = Nothing
                            If ValidateIngredients(sLine, lNotValidCol) Then
                                ' The ingredient goes to the most recently added formula, at
                                ' mlformulaIndex - 1.
                                If AddIngredientsInFormula(mlformulaIndex - 1) Then
                                    If AssignIngredient(mlformulaIndex - 1) Then
                                        'Nothing to do
                                    End If
                                Else
                                    ' Surplus ingredient line: AddIngredientsInFormula refused it
                                    ' because the declared count was reached. The whole formula is
                                    ' dropped and closed, and any later FI lines log that no
                                    ' formula is present.
                                    If mbValidIngredient Then
                                        mlformulaIndex -= 1
                                        miNoOfFormulas -= 1
                                        mbValidIngredient = False
                                    End If
                                    WriteLog(mGlobal.GetLangString("Formula Header at ") & mlFormulaLineNo & mGlobal.GetLangString(" is not imported as No of Ingredients exceed then provided IngredientCOunt "), lLinenumber)
                                    mbFrmHdrProcessing = False
                                    bReturn = False
                                End If

                            Else

                                ' A malformed ingredient drops the formula but leaves the header
                                ' open, so the following EF line reports it as not imported.
                                If mbValidIngredient Then
                                    mlformulaIndex -= 1
                                    miNoOfFormulas -= 1
                                    mbValidIngredient = False
                                End If
                                WriteLog(mGlobal.GetLangString("Ingredients Values not Valid at Column #") & lNotValidCol, lLinenumber)
                                bReturn = False
                            End If

                        Else
                            WriteLog(mGlobal.GetLangString("Formula is not Present for Current Ingredient"), lLinenumber)
                            bReturn = False
                        End If
                    End If

                ' Comment and user lines are not stored; they only have to fall inside an open
                ' formula.
                Case msConst_FormulaCommentRecId
                    If muFileFormat = FileFormatType.XF1 Then
                        If Not mbFrmHdrProcessing Then
                            WriteLog(mGlobal.GetLangString("Formula is not Present for Current Comment"), lLinenumber)
                            bReturn = False
                        End If
                    End If

                Case msConst_FormulaUserIdRecId
                    If muFileFormat = FileFormatType.XF1 Then
                        If Not mbFrmHdrProcessing Then
                            WriteLog(mGlobal.GetLangString("Formula is not Present for Current User/Author"), lLinenumber)
                            bReturn = False
                        End If
                    End If

                Case msConst_EndFormulaRecId
                    If muFileFormat = FileFormatType.XF1 Then
                        ' When a valid formula closes, it is kept only if it received as many
                        ' ingredients as its header declared. For example, with " 3" declared and
                        ' two FI lines, 3 > 2 and the formula is dropped; with "  0" declared and
                        ' no lines, it stays.
                        If mbFrmHdrProcessing And mbValidIngredient Then
                            mbFrmHdrProcessing = False
                            If (muFormulas(mlformulaIndex - 1).uIngredient Is Nothing AndAlso muFormulas(mlformulaIndex - 1).sNumOfIngs > 0) OrElse (Not muFormulas(mlformulaIndex - 1).uIngredient Is Nothing AndAlso muFormulas(mlformulaIndex - 1).sNumOfIngs > muFormulas(mlformulaIndex - 1).uIngredient.Length) Then
                                mlformulaIndex -= 1
                                miNoOfFormulas -= 1
                                WriteLog(mGlobal.GetLangString("Formula Header at ") & mlFormulaLineNo & mGlobal.GetLangString(" is not imported as No of Ingredients are less then provided IngredientCount"), lLinenumber)
                            End If
                        Else
                            ' The formula was already rolled back when its header or ingredient
                            ' failed, so this branch only closes it and logs.
                            If mbFrmHdrProcessing Then
                                mbFrmHdrProcessing = False
                                WriteLog(mGlobal.GetLangString("Formula Header at ") & mlFormulaLineNo & mGlobal.GetLangString(" is not imported as Ingredients values are not valid"), lLinenumber)
                            Else
                                ' An EF with no open formula is logged only while
                                ' mbValidIngredient is True. After a formula dropped for surplus
                                ' ingredients, its EF passes silently.
                                If mbValidIngredient Then
                                    WriteLog(mGlobal.GetLangString("Formula is not Opened yet"), lLinenumber)
                                    bReturn = False
                                End If
                            End If

                        End If
                    End If

                ' Unknown record ids are skipped without logging.
                Case Else

            End Select

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ParseEachLine = bReturn
        End Try

    End Function
    ''' <summary>
    ''' Cuts an FS line into fixed-width fields and stores them in muTempFormulaHeader. lColPosition
    ''' marks where the next field starts and lFileCol where it ends. A field is read only if its
    ''' end fits within the line; otherwise lNotValidCol gets the field's start column and the
    ''' header is rejected. Old species version, least-count counter and security level are stepped
    ''' over without being stored.
    ''' </summary>
    Private Function ValidateFormulaHeader(ByVal sParsedLine As String, ByRef lNotValidCol As Long) As Boolean

        Dim bReturn As Boolean
        Dim lEOL As Integer
        Dim lColPosition As Integer
        Dim lFileCol As Integer

        bReturn = False
        lEOL = 0
        lColPosition = 0
        lFileCol = 0

        Try


            lEOL = sParsedLine.Length
            lFileCol = lColPosition + miConst_RecIdLength
            ' The record id needs no length check, because ParseEachLine already took the first
            ' two characters.
            muTempFormulaHeader.sRecId = sParsedLine.Substring(lColPosition, miConst_RecIdLength)
            lColPosition += miConst_RecIdLength

            lFileCol += miConst_PlantCodeLength
            ' Up to batch size the field ends are 7, 15, 51, 59, 71 and 79. For example, a
            ' 60-character line stores the date, fails at the cost field and reports column 59.
            If lFileCol <= lEOL Then
                muTempFormulaHeader.sPlantCode = sParsedLine.Substring(lColPosition, miConst_PlantCodeLength)
                lColPosition += miConst_PlantCodeLength
                lFileCol += miConst_FormulaCodeLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            If lFileCol <= lEOL Then
                muTempFormulaHeader.sFormulaCode = sParsedLine.Substring(lColPosition, miConst_FormulaCodeLength)
                lColPosition += miConst_FormulaCodeLength
                lFileCol += miConst_FormulaDescLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            If lFileCol <= lEOL Then
                muTempFormulaHeader.sFormlaDesc = sParsedLine.Substring(lColPosition, miConst_FormulaDescLength)
                lColPosition += miConst_FormulaDescLength
                lFileCol += miConst_StrdFrmDateLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            If lFileCol <= lEOL Then
                muTempFormulaHeader.sSFDate = sParsedLine.Substring(lColPosition, miConst_StrdFrmDateLength)
                lColPosition += miConst_StrdFrmDateLength
                lFileCol += miConst_StrdFrmCostLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            If lFileCol <= lEOL Then
                muTempFormulaHeader.sSFCost = sParsedLine.Substring(lColPosition, miConst_StrdFrmCostLength)
                lColPosition += miConst_StrdFrmCostLength
                lFileCol += miConst_BatchSizeLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If


            If lFileCol <= lEOL Then
                muTempFormulaHeader.sBtchSze = sParsedLine.Substring(lColPosition, miConst_BatchSizeLength)
                lColPosition += miConst_BatchSizeLength
                lFileCol += miConst_SpeciesCodeLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            'checking length for compatibility with 99 character files
            If lFileCol <= lEOL Then
                muTempFormulaHeader.sSpCde = sParsedLine.Substring(lColPosition, miConst_SpeciesCodeLength)
                lColPosition += miConst_SpeciesCodeLength
                ' A line of exactly 99 characters is treated as the older layout, where the old
                ' species version is one character wide instead of two. Every later field shifts
                ' one column left.
                If lEOL = 99 Then
                    lFileCol += miConst_SpeciesCodeLength - 1
                Else
                    lFileCol += miConst_SpeciesCodeLength

                End If
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            ' Steps over the old species version field without storing it.
            If lFileCol <= lEOL Then
                If lEOL = 99 Then

                    lColPosition += miConst_SpeciesCodeLength - 1
                Else

                    lColPosition += miConst_SpeciesCodeLength
                End If

                lFileCol += miConst_LeastCountCounterLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            If lFileCol <= lEOL Then
                ' Least-count counter and security level are stepped over; WriteFormula writes a
                ' padded "0" into both.
                lColPosition += miConst_LeastCountCounterLength
                lFileCol += miConst_SecLevelLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If


            If lFileCol <= lEOL Then
                lColPosition += miConst_SecLevelLength
                lFileCol += miConst_NoOfIngredientsLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If


            If lFileCol <= lEOL Then
                ' The ingredient count ends at column 96, or at 95 in the 99-character layout.
                muTempFormulaHeader.sNumOfIngs = sParsedLine.Substring(lColPosition, miConst_NoOfIngredientsLength)
                lColPosition += miConst_NoOfIngredientsLength
                lFileCol += miConst_SpeciesVersionLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            'Checking for FS01 and FS99 leagth
            If lFileCol <= lEOL Then
                ' The version ends at column 101, so only headers of at least 101 characters carry
                ' it.
                muTempFormulaHeader.sSpVersion = sParsedLine.Substring(lColPosition, miConst_SpeciesVersionLength)
                lColPosition += miConst_SpeciesVersionLength
                lFileCol = lEOL
            Else
                ' A missing version is not an error. The header is accepted and sSpVersion stays
                ' Nothing.
                bReturn = True
                Exit Try
            End If

            bReturn = True

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ValidateFormulaHeader = bReturn
        End Try


    End Function
    ''' <summary>
    ''' Cuts an FI line into record id, 8-character ingredient code and 12-character amount. Only
    ''' those two fields are required, so the line must be at least 22 characters; a 20-character
    ''' line fails and reports column 10. Batch code, group and bin are optional and never stored.
    ''' </summary>
    Private Function ValidateIngredients(ByVal sParsedLine As String, ByRef lNotValidCol As Long) As Boolean

        Dim bReturn As Boolean
        Dim lEOL As Integer
        Dim lColPosition As Integer
        Dim lFileCol As Integer

        bReturn = False
        lEOL = 0
        lColPosition = 0
        lFileCol = 0

        Try


            lEOL = sParsedLine.Length
            lFileCol = lColPosition + miConst_RecIdLength
            muTempIngredient.sRecId = sParsedLine.Substring(lColPosition, miConst_RecIdLength)
            lColPosition += miConst_RecIdLength

            lFileCol += miConst_IngredientCodeLength
            If lFileCol <= lEOL Then
                muTempIngredient.sIngCode = sParsedLine.Substring(lColPosition, miConst_IngredientCodeLength)
                lColPosition += miConst_IngredientCodeLength
                lFileCol += miConst_IngAmntsLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If

            If lFileCol <= lEOL Then
                muTempIngredient.sAmountValues = sParsedLine.Substring(lColPosition, miConst_IngAmntsLength)
                lColPosition += miConst_IngAmntsLength
                lFileCol += miConst_IngBtchCdeLength
            Else
                lNotValidCol = lColPosition
                bReturn = False
                Exit Try
            End If


            ' These checks only advance the counters; shorter lines are still accepted.
            If lFileCol <= lEOL Then
                lColPosition += miConst_IngBtchCdeLength
                lFileCol += miConst_IngGrpNoLength
            End If

            If lFileCol <= lEOL Then
                lColPosition += miConst_IngGrpNoLength
                lFileCol += miConst_IngBinNoLength
            End If
            'Checking for FSXX and FSXX leagth
            If lFileCol <= lEOL Then
                lFileCol = lEOL
            End If


            bReturn = True

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ValidateIngredients = bReturn
        End Try


    End Function

    ''' <summary>
    ''' Copies the validated staging header into the last added slot (mlformulaIndex - 1), so it
    ''' must follow a successful AddFormula. On comma-decimal cultures, dots in the cost and batch
    ''' text become commas first so the property getters can parse them. The ingredient array is
    ''' copied too: Nothing for XF1, or the array built from XML.
    ''' </summary>
    Private Function AssignFormula() As Boolean

        Dim bReturn As Boolean
        bReturn = False

        Try


            muFormulas(mlformulaIndex - 1).sPlantCode = muTempFormulaHeader.sPlantCode
            muFormulas(mlformulaIndex - 1).sFormulaCode = muTempFormulaHeader.sFormulaCode
            muFormulas(mlformulaIndex - 1).sFormlaDesc = muTempFormulaHeader.sFormlaDesc
            muFormulas(mlformulaIndex - 1).sSFDate = muTempFormulaHeader.sSFDate

            Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Case "."
                    muFormulas(mlformulaIndex - 1).sSFCost = muTempFormulaHeader.sSFCost
                Case ","
                    If Not muTempFormulaHeader.sSFCost Is Nothing AndAlso muTempFormulaHeader.sSFCost.Contains(".") Then
                        muTempFormulaHeader.sSFCost = muTempFormulaHeader.sSFCost.Replace(".", ",")
                    End If
                    muFormulas(mlformulaIndex - 1).sSFCost = muTempFormulaHeader.sSFCost
            End Select

            Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Case "."
                    muFormulas(mlformulaIndex - 1).sBtchSze = muTempFormulaHeader.sBtchSze
                Case ","
                    If muTempFormulaHeader.sBtchSze.Contains(".") Then
                        muTempFormulaHeader.sBtchSze = muTempFormulaHeader.sBtchSze.Replace(".", ",")
                    End If
                    muFormulas(mlformulaIndex - 1).sBtchSze = muTempFormulaHeader.sBtchSze
            End Select

            muFormulas(mlformulaIndex - 1).sSpCde = muTempFormulaHeader.sSpCde
            muFormulas(mlformulaIndex - 1).sNumOfIngs = muTempFormulaHeader.sNumOfIngs
            muFormulas(mlformulaIndex - 1).sSpVersion = muTempFormulaHeader.sSpVersion
            ' Replaces the FS tag set by AddFormula with the id read from the line or set by the
            ' XML mapper.
            muFormulas(mlformulaIndex - 1).sRecId = muTempFormulaHeader.sRecId

            muFormulas(mlformulaIndex - 1).uIngredient = muTempFormulaHeader.uIngredient

            bReturn = True

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            AssignFormula = bReturn
        End Try

    End Function

    ''' <summary>
    ''' Fills the ingredient slot that AddIngredientsInFormula just created (mlIngIndex - 1), so it
    ''' must run right after that call, before the cursor moves. On comma cultures, amounts get the
    ''' same dot-to-comma rewrite as in AssignFormula.
    ''' </summary>
    Private Function AssignIngredient(ByVal iFormulaIndex As Integer) As Boolean

        Dim bReturn As Boolean
        bReturn = False

        Try

            muFormulas(iFormulaIndex).uIngredient(mlIngIndex - 1).sIngCode = muTempIngredient.sIngCode

            Select Case CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Case "."
                    muFormulas(iFormulaIndex).uIngredient(mlIngIndex - 1).sAmountValues = muTempIngredient.sAmountValues
                Case ","
                    If muTempIngredient.sAmountValues.Contains(".") Then
                        muTempIngredient.sAmountValues = muTempIngredient.sAmountValues.Replace(".", ",")
                    End If
                    muFormulas(iFormulaIndex).uIngredient(mlIngIndex - 1).sAmountValues = muTempIngredient.sAmountValues
            End Select

            bReturn = True

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            AssignIngredient = bReturn
        End Try

    End Function

    ''' <summary>
    ''' Appends one formula to the XF1 file: a header line, one line per declared ingredient, then a
    ''' bare EF line. The file is opened on each call, overwritten when mbFirstLog is set and
    ''' appended to otherwise. No records are written unless FileFormat is XF1.
    ''' </summary>
    Private Function WriteDataToFile(ByVal iFormulaIndex As Integer, ByVal sFileFullPath As String) As Boolean
        Dim oStreamWrite As System.IO.FileStream = Nothing
        Dim oSW As System.IO.StreamWriter = Nothing
        Dim oStrBdr As System.Text.StringBuilder = Nothing
        Dim oStrBdrIng As System.Text.StringBuilder = Nothing
        Dim bFileCreatedFlag As Boolean = False

        Try
            oStrBdr = Nothing
            oStreamWrite = Nothing
            oSW = Nothing

            If mbFirstLog Then
                oSW = New System.IO.StreamWriter(sFileFullPath, False)
                mbFirstLog = False
            Else
                oSW = New System.IO.StreamWriter(sFileFullPath, True)
            End If

            Dim bValue As Boolean

            If muFileFormat = FileFormatType.XF1 Then

                If WriteFormula(oStrBdr, iFormulaIndex) Then
                    oSW.WriteLine(oStrBdr.ToString)

                    ' The loop bound is the declared count. An ingredient whose line fails to
                    ' build is skipped, leaving fewer FI lines in the file than the header
                    ' declares.
                    For lIngLOOP As Integer = 0 To muFormulas(iFormulaIndex).sNumOfIngs - 1
                        bValue = WriteIngredient(oStrBdrIng, iFormulaIndex, lIngLOOP)
                        If bValue Then
                            oSW.WriteLine(oStrBdrIng.ToString)
                        End If
                    Next
                    'Writing End Formula
                    oSW.WriteLine(msConst_EndFormulaRecId)
                Else

                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If Not oSW Is Nothing Then
                oSW.Close()
                oSW.Dispose()
                oSW = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Builds a fresh header line in the order ValidateFormulaHeader reads it, 101 characters long
    ''' when every field has its padded width. A field that is Nothing adds no text and shifts the
    ''' columns after it. The old species version is written as two spaces and the two counters as "
    ''' 0".
    ''' </summary>
    Private Function WriteFormula(ByRef sLine As System.Text.StringBuilder, ByVal iFormulaIndex As Integer) As Boolean
        Dim bReturn As Boolean
        bReturn = False
        Try


            sLine = New System.Text.StringBuilder

            sLine.Append(muFormulas(iFormulaIndex).sRecId)
            sLine.Append(muFormulas(iFormulaIndex).sPlantCode)
            sLine.Append(muFormulas(iFormulaIndex).sFormulaCode)
            sLine.Append(muFormulas(iFormulaIndex).sFormlaDesc)
            sLine.Append(muFormulas(iFormulaIndex).sSFDate)
            sLine.Append(muFormulas(iFormulaIndex).sSFCost)
            sLine.Append(muFormulas(iFormulaIndex).sBtchSze)
            sLine.Append(muFormulas(iFormulaIndex).sSpCde)
            sLine.Append("".PadLeft(miConst_OldSpeciesVerLength))
            sLine.Append("0".PadLeft(miConst_LeastCountCounterLength))
            sLine.Append("0".PadLeft(miConst_SecLevelLength))
            sLine.Append(muFormulas(iFormulaIndex).sNumOfIngs)
            sLine.Append(muFormulas(iFormulaIndex).sSpVersion)

            bReturn = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            WriteFormula = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Builds one ingredient line: record id, code and amount, followed by 21 blank characters for
    ''' batch code, group and bin. The line is 43 characters when the fields are padded. Units are
    ''' not part of the XF1 layout.
    ''' </summary>
    Private Function WriteIngredient(ByRef sLine As System.Text.StringBuilder, ByVal iFormulaIndex As Integer, ByVal iIngIndex As Integer) As Boolean
        Dim bReturn As Boolean
        bReturn = False
        Try


            sLine = New System.Text.StringBuilder

            sLine.Append(muFormulas(iFormulaIndex).uIngredient(iIngIndex).sRecId)
            sLine.Append(muFormulas(iFormulaIndex).uIngredient(iIngIndex).sIngCode)
            sLine.Append(muFormulas(iFormulaIndex).uIngredient(iIngIndex).sAmountValues)
            sLine.Append("".PadLeft(miConst_IngBtchCdeLength))
            sLine.Append("".PadLeft(miConst_IngGrpNoLength))
            sLine.Append("".PadLeft(miConst_IngBinNoLength))

            bReturn = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            WriteIngredient = bReturn
        End Try
    End Function
    ''' <summary>
    ''' Maps one ProductRecipe element into muTempFormulaHeader by child element name. Unknown names
    ''' are ignored, and values are stored as read, without the padding the property setters apply.
    ''' Each element's value is its first child's Value, so an element whose first child is another
    ''' element yields Nothing. Returns True unless an exception occurs.
    ''' </summary>
    Private Function ValidateFormulaXMLHeader(ByVal xFormulaNode As XmlNode) As Boolean

        Dim bReturn As Boolean
        Dim lEOL As Integer
        Dim lColPosition As Integer
        Dim lFileCol As Integer

        bReturn = False
        lEOL = 0
        lColPosition = 0
        lFileCol = 0

        Try
            If xFormulaNode.HasChildNodes Then
                Dim xNode As XmlNode
                Dim xNodeName As String
                Dim xNodeValue As String

                muTempFormulaHeader.sRecId = msConst_FormulaHeaderRecId
                For iLoop As Integer = 0 To xFormulaNode.ChildNodes.Count - 1

                    xNode = xFormulaNode.ChildNodes(iLoop)
                    xNodeName = xNode.Name
                    xNodeValue = ""
                    If xNode.HasChildNodes Then
                        xNodeValue = xNode.FirstChild.Value
                    End If

                    Select Case xNodeName
                        Case msConst_RecipeCode
                            muTempFormulaHeader.sFormulaCode = xNodeValue
                        Case msConst_RecipePlant
                            ' RecipePlant and PlantCode both fill the plant code, so whichever
                            ' comes later in the element wins.
                            muTempFormulaHeader.sPlantCode = xNodeValue
                        Case msConst_RecipeVersion
                            muTempFormulaHeader.sSpVersion = xNodeValue
                        Case msConst_RecipeDescription
                            muTempFormulaHeader.sFormlaDesc = xNodeValue
                        Case msConst_PlantCode
                            muTempFormulaHeader.sPlantCode = xNodeValue
                        Case msConst_Batch
                            muTempFormulaHeader.sBtchSze = xNodeValue
                        Case msConst_DateCreated
                            ' Empty date elements are skipped so they do not clear a date already
                            ' read. A non-empty DateUpdated that follows DateCreated replaces it,
                            ' because both share one field.
                            If Not "" = xNodeValue Then
                                muTempFormulaHeader.sSFDate = xNodeValue
                            End If
                        Case msConst_DateUpdated
                            If Not "" = xNodeValue Then
                                muTempFormulaHeader.sSFDate = xNodeValue
                            End If

                        Case msConst_IngredientAmountList
                            Dim xIngAmountListNode As XmlNode

                            For iLoop2 As Integer = 0 To xNode.ChildNodes.Count - 1
                                ' The count includes every child node of the list, not only
                                ' IngredientAmount elements. An empty list leaves the count unset.
                                muTempFormulaHeader.sNumOfIngs = xNode.ChildNodes.Count
                                If xNode.ChildNodes(iLoop2).Name = msConst_IngredientAmount Then
                                    ' Sized to Count + 1 slots (upper bound Count) and indexed by
                                    ' child position. For example, three IngredientAmount children
                                    ' fill slots 0 to 2 and slot 3 stays empty.
                                    ReDim Preserve muTempFormulaHeader.uIngredient(xNode.ChildNodes.Count)

                                    For iloop3 As Integer = 0 To xNode.ChildNodes(iLoop2).ChildNodes.Count - 1
                                        xIngAmountListNode = xNode.ChildNodes(iLoop2).ChildNodes(iloop3)
                                        xNodeValue = ""
                                        If xNode.ChildNodes(iLoop2).ChildNodes(iloop3).HasChildNodes Then
                                            xNodeValue = xNode.ChildNodes(iLoop2).ChildNodes(iloop3).FirstChild.Value
                                        End If

                                        Select Case xIngAmountListNode.Name
                                            Case msConst_IngredientCode
                                                muTempFormulaHeader.uIngredient(iLoop2).sRecId = msConst_FormulaIngredientRecId
                                                muTempFormulaHeader.uIngredient(iLoop2).sIngCode = xNodeValue
                                            Case msConst_IngredientType
                                            Case msConst_IngAmount
                                                '<IngAmount>
                                                '  <Value />
                                                '  <Units />
                                                '</IngAmount>
                                                If xIngAmountListNode.ChildNodes(0).Name = msConst_IngredientAmountValue Then
                                                    If xIngAmountListNode.ChildNodes(0).HasChildNodes Then
                                                        muTempFormulaHeader.uIngredient(iLoop2).sAmountValues = xIngAmountListNode.ChildNodes(0).FirstChild.Value
                                                    End If
                                                End If

                                                If xIngAmountListNode.ChildNodes(1).Name = msConst_IngredientAmountUnits Then
                                                    If xIngAmountListNode.ChildNodes(1).HasChildNodes Then
                                                        muTempFormulaHeader.uIngredient(iLoop2).sAmountUnits = xIngAmountListNode.ChildNodes(1).FirstChild.Value
                                                    End If
                                                End If
                                        End Select
                                    Next
                                End If
                            Next

                    End Select
                Next

            End If
            ' Also reached when the recipe element has no children, so an empty recipe is still
            ' added with no fields read.
            bReturn = True

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ValidateFormulaXMLHeader = bReturn
        End Try


    End Function

End Class
