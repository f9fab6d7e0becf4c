Public Class cIngredientImportExport

    'Event Declarations
    Event DisplayProcessing(ByVal sMessage As String)
    Event AbortProcessing(ByVal sMessage As String)


    'Constants for True or False to write Y or N in ruminant DB
    Private Const msConst_True As String = "Y"
    Private Const msConst_False As String = "N"
    'Common Constants to identify Record Type in both Import and Export process
    Private Const msConst_BaseIngredientHeaderRecId As String = "BI"
    Private Const msConst_OverLayIngredientHeaderRecId As String = "OI"
    Private Const msConst_NutrientRecId As String = "IN"

    ''' <summary>
    ''' Written alone on the line after an ingredient's nutrient lines by WriteDataToFile, and read
    ''' by ParseEachLine to close the open header and compare the nutrient count.
    ''' </summary>
    Private Const msConst_EndIngredient As String = "EI"

    'Constants for the length of IngredientRecord
    Private Const miConst_RecIdLength As Integer = 2
    ''' <summary>
    ''' Field widths of a header line, in the order WriteIngredient writes them and
    ''' ValidateIngredientHeader reads them; the overlay flag, the premix code and the include flag
    ''' are written as blanks and skipped on read. Without a price the line is
    ''' 2+5+8+36+1+9+12+3+8+8+3+1 = 96 characters, the length ValidateIngredientHeader tests for.
    ''' </summary>
    Private Const miConst_PlantCodeLength As Integer = 5
    Private Const miConst_IngredientCodeLength As Integer = 8
    Private Const miConst_IngredientNameLength As Integer = 36
    Private Const miConst_IsOverLayLength As Integer = 1
    Private Const miConst_RoundingFactorLength As Integer = 9
    Private Const miConst_ProductionMinimumLength As Integer = 12
    Private Const miConst_IngredientDateLength As Integer = 8
    Private Const miConst_IngredientVersionLength As Integer = 3
    Private Const miConst_IncludeFlagLength As Integer = 1
    Private Const miConst_NoOfNutrientsLength As Integer = 3

    'Constants for the length of Nutrient Record
    Private Const miConst_PremixCodeLength = 8
    ''' <summary>
    ''' A nutrient line is the two-character ID, a three-character nutrient number and a
    ''' twelve-character value, so ValidateNutrientsValue needs at least 2+3+12 = 17 characters.
    ''' </summary>
    Private Const miConst_NutrientNoLength As Integer = 3
    Private Const miConst_NutrientValLength As Integer = 12
    Private Const miConst_MeanLength As Integer = 15
    Private Const miConst_VarienceLength As Integer = 15

    'Constants Format for Export
    Private Const msConst_ThreeDigitFormat As String = "###"
    ''' <summary>
    ''' Rounding factor, production minimum and nutrient value are written with four decimals
    ''' through these patterns, and the setters below then pad the result to the field width.
    ''' </summary>
    Private Const msConst_RoundingFactorFormat = "0.0000"
    Private Const msConst_ProductionMinimumFormat = "0.0000"
    Private Const msConst_NutrientValFormat As String = "0.0000"
    Private Const msConst_MeanFormat As String = "0.0000000"
    Private Const msConst_VarienceFormat As String = "0.0000000"

    'Constants Format for Export With RegionalSetting
    Private Const msConst_RoundingFactorFormat_RegionalSetting = "0,0000"
    Private Const msConst_ProductionMinimumFormat_RegionalSetting = "0,0000"
    Private Const msConst_NutrientValFormat_RegionalSetting As String = "0,0000"
    Private Const msConst_MeanFormat_RegionalSetting As String = "0,0000000"
    Private Const msConst_VarienceFormat_RegionalSetting As String = "0,0000000"

    ''' <summary>
    ''' Eight characters, matching IngredientDateLength, for the text layout; the XML layout uses
    ''' the dashed ten-character form below, and IngredientStoredDate picks between them by
    ''' FileFormat.
    ''' </summary>
    Private Const msConst_DateFormat As String = "yyyyMMdd"
    Private Const msConst_DateXMLFormat As String = "yyyy-MM-dd"

    'XML Import Constants
    Private Const msConst_Xpath As String = "/FormulationML/IngredientList/Ingredient"

    ''' <summary>
    ''' Element names used both by ImportXML while reading and by ExportXML while writing, so a file
    ''' written here reads back under the same names.
    ''' </summary>
    Private Const msConst_FormulationML As String = "FormulationML"
    Private Const msConst_IngredientList As String = "IngredientList"
    Private Const msConst_Ingredient As String = "Ingredient"
    Private Const msConst_IngredientCode As String = "IngredientCode"
    Private Const msConst_IngredientDescription As String = "IngredientDescription"
    Private Const msConst_PlantCode As String = "PlantCode"
    Private Const msConst_MinimumWeighingQuantity As String = "MinimumWeighingQuantity"
    Private Const msConst_RoundingFactor As String = "RoundingFactor"
    Private Const msConst_DateCreated As String = "DateCreated"
    Private Const msConst_DateUpdated As String = "DateUpdated"

    Private Const msConst_NutrientAnalysisList As String = "NutrientAnalysisList"
    Private Const msConst_NutrientAnalysis As String = "NutrientAnalysis"
    Private Const msConst_NutrientCode As String = "NutrientCode"
    Private Const msConst_NutAnalysis As String = "NutAnalysis"
    Private Const msConst_NutAnalysisValue As String = "Value"
    Private Const msConst_NutAnalysisUnits As String = "Units"

    Private Const msConst_TimePeriodList As String = "TimePeriodList"
    Private Const msConst_TimePeriod As String = "TimePeriod"
    Private Const msConst_TimePeriodRef As String = "TimeRef"
    Private Const msConst_TimePeriodDescription As String = "TimePeriodDescription"

    Private Const msConst_CostList As String = "CostList"
    Private Const msConst_Cost As String = "Cost"
    Private Const msConst_CostType As String = "CostType"
    Private Const msConst_Value As String = "Value"
    Private Const msConst_CostCurrency As String = "Currency"
    Private Const msconst_Quantity As String = "Quantity"

    ''' <summary>
    ''' Attribute on each NutrientAnalysis element that carries the nutrient number in both
    ''' directions.
    ''' </summary>
    Private Const msConst_itemNumber As String = "itemNumber"
    Private Const msConst_available As String = "available"
    Private Const msConst_IngredientPrice As String = "IngredientPrice"

    ''' <summary>
    ''' Width of the optional price column, read only when ImportPrice is set; the pattern
    ''' "#00000.0000" gives ten characters for prices below 100000, for example 12.5 becomes
    ''' "00012.5000".
    ''' </summary>
    Private Const miConst_IngredientPriceLength As Integer = 10
    Private Const msConst_PriceFormat As String = "#00000.0000"
    Private Const msConst_PriceFormat_RegionalSetting As String = "#00000,0000"

    'Basic Object Declaration
    Private moGlobalGen As cGlobalGen
    ''' <summary>
    ''' Helper objects created by the constructor; conversions go through moGlobalGen and every
    ''' Catch block hands its exception to moException, so both must exist before any method runs.
    ''' </summary>
    Private moException As cException

    'Total Number of Ingredients Imported
    Private miNoOfIngredients As Integer

    'Error Encountered During import and export
    Private msErrorMsg As String

    'File Details
    Private msFileName As String
    ''' <summary>
    ''' Folder of the import file, joined with FileName by ImportFile; ExportFile instead treats it
    ''' as the full path of the file to write.
    ''' </summary>
    Private msFilePath As String
    Private msLogName As String
    ''' <summary>
    ''' Shared by WriteLog and WriteDataToFile: while True, the next write of either replaces its
    ''' file instead of appending, and then clears the flag. Import and export set it at the start
    ''' of each run.
    ''' </summary>
    Private mbFirstLog As Boolean

    'Import Export File Format
    Private muFileFormat As FileFormatType

    'Array will Store the IngredientDetails
    Private muIngredients() As IngredientHeader
    'Array Will Store the Nutirents Value for Perticular Ingredient
    Private muNutrients() As NutrientsValue


    'Following variables used by Import Function to keep track of ingredient procesing counter
    Private mbIngHdrProcessing As Boolean
    'verification variable for nutrient
    Private mbValidNutrient As Boolean
    ''' <summary>
    ''' mbValidIngredient says the current header was added and still takes IN lines.
    ''' mbValidNutrient says it is still counted and all of its nutrient lines have passed so far.
    ''' </summary>
    Private mbValidIngredient As Boolean
    'To keep Pointer of Transfered Ingredients
    Private mlIngIndex As Integer
    'TO keep Pointer of Trasndfered Nutrient Values
    Private mlNutIndex As Integer

    ''' <summary>
    ''' Line number of the most recent BI or OI header, set by ParseEachLine and used in log
    ''' messages that refer to that header, while the current line number goes in the message
    ''' prefix.
    ''' </summary>
    Private mlIngredientLIneNo As Integer
    'Following Datatype Will Store data Time by time
    Private muTempIngredientHeader As IngredientHeader
    ''' <summary>
    ''' Scratch records filled by the Validate functions and copied into muIngredients by
    ''' Assigningredient and AssignNutrient; each is reset to Nothing before the next line or
    ''' element is parsed so no field carries over.
    ''' </summary>
    Private muTempNutrient As NutrientsValue

    ''' <summary>
    ''' BI or OI of the header being parsed; AddIngredient stamps it on the new slot before
    ''' Assigningredient copies the header's own ID over it.
    ''' </summary>
    Private ms_IngredientHeaderRecId As String


    'Variables added with the intetion of supporting nutrient cost import/Export
    Private mlTimePeriodIndex As Integer
    Private mlCostIndex As Integer
    Private mlQuantityIndex As Integer
    Private mlValueIndex As Integer

    ''' <summary>
    ''' ImportPrice makes ValidateIngredientHeader read the price column from header lines that are
    ''' not exactly 96 characters; ExportPrice adds that column to written header lines and an
    ''' IngredientPrice element to XML output.
    ''' </summary>
    Private mbImportPrice As Boolean = False
    Private mbExportPrice As Boolean = False
    Private msPriceFileToRead As String = ""
    ''' <summary>
    ''' Price list loaded by ReadPriceFile; ParseIngredientHeader looks up each new header's code in
    ''' it whenever it is set, including a list read by an earlier import when no price file is
    ''' named now.
    ''' </summary>
    Private moIngPrice As cIngPrice = Nothing

    'set defaault in nutrient indexer to zero
    WriteOnly Property SetNutIndexToZero() As Long
        Set(ByVal value As Long)
            ' Sets the next slot AddNutrient will fill for the current ingredient. Only
            ' ParseIngredientHeader resets this counter on its own, so code building nutrients
            ' through AddNutrient must set it to 0 before each new ingredient.
            mlNutIndex = value
        End Set
    End Property

    Public WriteOnly Property ImportPrice() As Boolean
        Set(ByVal value As Boolean)
            mbImportPrice = value
        End Set

    End Property

    Public WriteOnly Property ExportPrice() As Boolean
        Set(ByVal value As Boolean)
            mbExportPrice = value
        End Set
    End Property

    ''' <summary>
    ''' When non-blank, ImportXF1 loads this file through cIngPrice before reading any line and
    ''' stops the import if that load fails; ImportXML does not use it.
    ''' </summary>
    Public WriteOnly Property PriceFileToRead() As String
        Set(ByVal value As String)
            msPriceFileToRead = value
        End Set
    End Property


    ' Property added with the intention of supporting price import
#Region "Property of Ingredient Details "
    ''' <summary>
    ''' The price is kept as text in its file form. The getter and setter pick a format by the
    ''' current culture's decimal separator; under both the setter writes a "." decimal point, which
    ''' the getter reads back under either. Any other separator leaves the getter at 0 and the
    ''' setter storing nothing.
    ''' </summary>
    Default Public Property IngredientPrice(ByVal iIngredientIndex As Integer) As Single
        Get
            ' Unlike the other indexed properties there is no VerifyIngIndex check here, so an
            ' index outside muIngredients throws.
            Dim sIngPrice As Single
            Dim Nfo As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
            Select Case Nfo.NumberDecimalSeparator

                Case "."
                    ' Prefixing "" turns a Nothing price into an empty string before CSng1
                    ' converts it.
                    sIngPrice = moGlobalGen.CSng1("" & muIngredients(iIngredientIndex).sIngPrice)
                Case ","
                    If Not muIngredients(iIngredientIndex).sIngPrice Is Nothing Then

                        ' This rewrites the stored text itself, so after one read under a comma
                        ' culture the ingredient's price is held with a comma and is exported that
                        ' way.
                        If muIngredients(iIngredientIndex).sIngPrice.Contains(".") Then
                            muIngredients(iIngredientIndex).sIngPrice = muIngredients(iIngredientIndex).sIngPrice.Replace(".", ",")
                        End If
                    End If

                    sIngPrice = moGlobalGen.CSng1("" & muIngredients(iIngredientIndex).sIngPrice)
            End Select


            Nfo = Nothing
            Return sIngPrice
        End Get

        Set(ByVal value As Single)
            Dim Nfo As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
            Select Case Nfo.NumberDecimalSeparator

                Case "."
                    ' Under a "." culture 12.5 is stored as "00012.5000", ten characters, the
                    ' width of the price column WriteIngredient appends.
                    muIngredients(iIngredientIndex).sIngPrice = Format$(value, msConst_PriceFormat)
                Case ","
                    ' Invariant culture keeps the "." in the stored text even though the current
                    ' culture uses a comma, so the written column looks the same under both
                    ' cultures.
                    muIngredients(iIngredientIndex).sIngPrice = value.ToString(msConst_PriceFormat, Globalization.CultureInfo.InvariantCulture)


            End Select

            Nfo = Nothing
        End Set

    End Property


#End Region


#Region "Ingredient/Nutrient Details"
    Public Property RecId(ByVal iIngredientIndex As Integer) As String
        Get
            ' Each indexed property checks the index with VerifyIngIndex first; an index it
            ' rejects makes this getter return "" and the setter do nothing.
            If VerifyIngIndex(iIngredientIndex) = True Then
                Return muIngredients(iIngredientIndex).sRecId
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If VerifyIngIndex(iIngredientIndex) = True Then
                muIngredients(iIngredientIndex).sRecId = value
            End If
        End Set
    End Property

    Public Property PlantCode(ByVal iIngredientIndex As Integer) As String
        Get
            If VerifyIngIndex(iIngredientIndex) = True Then
                Return muIngredients(iIngredientIndex).sPlantCode
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' Trimmed, then padded right to the five-character column; PadRight does not cut,
                ' so a longer code is stored whole and widens the written header line.
                muIngredients(iIngredientIndex).sPlantCode = value.Trim.PadRight(miConst_PlantCodeLength)
            End If
        End Set
    End Property

    Public Property IngredientCode(ByVal iIngredientIndex As Integer) As String
        Get
            If VerifyIngIndex(iIngredientIndex) = True Then
                Return muIngredients(iIngredientIndex).sIngredientCode
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' Right-aligned in the eight-character column, for example "123" becomes five
                ' spaces and then "123"; the price lookup trims both sides, so the padding does
                ' not affect matching.
                muIngredients(iIngredientIndex).sIngredientCode = value.Trim.PadLeft(miConst_IngredientCodeLength)
            End If
        End Set
    End Property

    Public Property IngredientName(ByVal iIngredientIndex As Integer) As String
        Get
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' Padded on read as well, because ImportXML stores the description unpadded.
                Return muIngredients(iIngredientIndex).sIngredientName.PadRight(miConst_IngredientNameLength)
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If VerifyIngIndex(iIngredientIndex) = True Then
                muIngredients(iIngredientIndex).sIngredientName = value.Trim.PadRight(miConst_IngredientNameLength)
            End If
        End Set
    End Property

    Public Property RoundingFactor(ByVal iIngredientIndex As Integer) As Single
        Get
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' An index VerifyIngIndex rejects falls off the end of the getter, which yields
                ' the type's default, 0 here; ProductionMinimum, IngredientVersion and
                ' NoOfNutriennts behave the same.
                Return moGlobalGen.CSng1(muIngredients(iIngredientIndex).sRoundingFactor)
            Else
            End If
        End Get
        Set(ByVal value As Single)
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' Format$ follows the current culture and the text is then padded left to nine
                ' characters; under a "." culture 0.5 gives "0.5000" and then "   0.5000".
                muIngredients(iIngredientIndex).sRoundingFactor = Format$(value, msConst_RoundingFactorFormat).PadLeft(miConst_RoundingFactorLength)
            End If
        End Set

    End Property

    Public Property ProductionMinimum(ByVal iIngredientIndex As Integer) As Single
        Get
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' Same conversion as RoundingFactor, with "" & guarding a Nothing field; the
                ' setter pads to the twelve-character column.
                ProductionMinimum = moGlobalGen.CSng1("" & muIngredients(iIngredientIndex).sProductionMinimum)
            Else
            End If
        End Get
        Set(ByVal value As Single)
            If VerifyIngIndex(iIngredientIndex) = True Then
                muIngredients(iIngredientIndex).sProductionMinimum = Format$(value, msConst_ProductionMinimumFormat).PadLeft(miConst_ProductionMinimumLength)
            End If
        End Set

    End Property

    Public Property IngredientStoredDate(ByVal iIngredientIndex As Integer) As Date
        Get
            Try
                If VerifyIngIndex(iIngredientIndex) = True Then
                    ' A Nothing date makes .Trim throw and a failed ParseExact throws too, both
                    ' landing in the empty Catch so the getter returns Date.MinValue. The stored
                    ' text must match the current FileFormat, since an XML-style date read while
                    ' FileFormat is XF1 fails to parse.
                    If muIngredients(iIngredientIndex).sIngredientDate.Trim <> "" Then
                        If muFileFormat = FileFormatType.XF1 Then
                            Return Date.ParseExact(muIngredients(iIngredientIndex).sIngredientDate, msConst_DateFormat, Nothing)
                        ElseIf muFileFormat = FileFormatType.XML Then
                            Return Date.ParseExact(muIngredients(iIngredientIndex).sIngredientDate, msConst_DateXMLFormat, Nothing)
                        End If
                    Else
                        ' A blank field is handed to cDate1 rather than parsed with a fixed
                        ' format.
                        Return moGlobalGen.cDate1(muIngredients(iIngredientIndex).sIngredientDate)
                    End If
                Else
                End If
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal value As Date)
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' Date.MinValue stands for no date and becomes eight spaces, the blank width of
                ' the text column.
                If value = Date.MinValue Then
                    muIngredients(iIngredientIndex).sIngredientDate = "".PadLeft(miConst_IngredientDateLength)
                Else
                    If muFileFormat = FileFormatType.XF1 Then
                        ' yyyyMMdd gives the eight digits the text layout expects; the XML branch
                        ' stores the dashed ten-character form instead.
                        muIngredients(iIngredientIndex).sIngredientDate = Format$(value, msConst_DateFormat)
                    ElseIf muFileFormat = FileFormatType.XML Then
                        muIngredients(iIngredientIndex).sIngredientDate = Format$(value, msConst_DateXMLFormat)
                    End If
                End If
            End If
        End Set
    End Property

    Public Property IngredientVersion(ByVal iIngredientIndex As Integer) As Integer
        Get

            If VerifyIngIndex(iIngredientIndex) = True Then
                IngredientVersion = moGlobalGen.CInt1("" & muIngredients(iIngredientIndex).sIngredientVersion)
            Else
            End If

        End Get
        Set(ByVal value As Integer)
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' The "###" pattern writes no digit for 0, so 0 is stored as three spaces, while 7
                ' becomes "  7"; values above 999 produce more than three characters.
                muIngredients(iIngredientIndex).sIngredientVersion = Format$(value, msConst_ThreeDigitFormat).PadLeft(miConst_IngredientVersionLength)
            End If
        End Set

    End Property

    Public Property NoOfNutriennts(ByVal iIngredientIndex As Integer) As Integer
        Get
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' This stored count is also the limit VerifyNutIndex applies and the number of
                ' nutrient lines or elements written on export.
                Return moGlobalGen.CInt1(muIngredients(iIngredientIndex).sNoOfNutrients)
            Else
            End If
        End Get
        Set(ByVal value As Integer)
            If VerifyIngIndex(iIngredientIndex) = True Then
                ' Set the count before calling AddNutrient for a built-up ingredient, because
                ' AddNutrient refuses any slot at or beyond it.
                muIngredients(iIngredientIndex).sNoOfNutrients = Format$(value, msConst_ThreeDigitFormat).PadLeft(miConst_NoOfNutrientsLength)
            End If
        End Set
    End Property

    Public Property NutrientNo(ByVal iIngredientIndex As Integer, ByVal iNutIndex As Integer) As Integer
        Get
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                ' VerifyNutIndex checks only the declared count, not the array, so this getter
                ' also checks uNutrients; the setters below expect AddNutrient to have already
                ' grown uNutrients past iNutIndex.
                If Not muIngredients(iIngredientIndex).uNutrients Is Nothing Then
                    Return moGlobalGen.CInt1("" & muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientNo)
                End If
            Else
            End If
        End Get
        Set(ByVal value As Integer)
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                ' Three characters right-aligned, for example 12 becomes " 12", matching the
                ' nutrient number column of a text line.
                muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientNo = Format$(value, msConst_ThreeDigitFormat).PadLeft(miConst_NutrientNoLength)
            End If
        End Set
    End Property

    Public Property NutrientCode(ByVal iIngredientIndex As Integer, ByVal iNutIndex As Integer) As String
        Get
            Dim sNutrientCode As String
            sNutrientCode = ""
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                If Not muIngredients(iIngredientIndex).uNutrients Is Nothing Then
                    Return "" & muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientCode
                End If
            Else
            End If
            Return sNutrientCode
        End Get
        Set(ByVal value As String)
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                ' Only the XML layout carries a nutrient code; a text nutrient line has no column
                ' for it.
                muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientCode = value

            End If
        End Set
    End Property

    Public Property NutrientValue(ByVal iIngredientIndex As Integer, ByVal iNutIndex As Integer) As Double
        Get
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                Dim Nfo As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
                Select Case Nfo.NumberDecimalSeparator

                    Case "."
                        ' Under a "." culture the twelve-character text converts directly; a
                        ' separator other than "." or "," falls out of the Select and the getter
                        ' returns 0.
                        Return moGlobalGen.CDbl1(muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal)
                    Case ","
                        ' Stored text uses ".", so it is rewritten with "," before conversion, for
                        ' example "      2.5000" becomes "      2,5000"; the rewrite stays in
                        ' muIngredients.
                        If muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal.Contains(".") Then
                            muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal = muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal.Replace(".", ",")
                        End If
                        Return moGlobalGen.CDbl1(muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal)

                End Select


                Nfo = Nothing
            Else
            End If

        End Get
        Set(ByVal value As Double)
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                Dim Nfo As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
                Select Case Nfo.NumberDecimalSeparator

                    Case "."
                        ' Four decimals, then padded left to twelve characters: 2.5 becomes
                        ' "2.5000" with six spaces ahead of it. Longer text is cut to its first
                        ' twelve characters, so 12345678.123 formats as "12345678.1230" and is
                        ' stored as "12345678.123".
                        If Format$(value, msConst_RoundingFactorFormat).Length > miConst_NutrientValLength Then
                            muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal = Format$(value, msConst_RoundingFactorFormat).Substring(0, miConst_NutrientValLength)
                        Else
                            muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal = Format$(value, msConst_RoundingFactorFormat).PadLeft(miConst_NutrientValLength)
                        End If

                    Case ","
                        ' Invariant culture keeps a "." in the stored value, the same form the "."
                        ' branch writes.
                        If value.ToString(msConst_RoundingFactorFormat, Globalization.CultureInfo.InvariantCulture).Length > miConst_NutrientValLength Then
                            muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal = value.ToString(msConst_RoundingFactorFormat, Globalization.CultureInfo.InvariantCulture).Substring(0, miConst_NutrientValLength)
                        Else
                            muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientVal = value.ToString(msConst_RoundingFactorFormat, Globalization.CultureInfo.InvariantCulture).PadLeft(miConst_NutrientValLength)
                        End If


                End Select


                Nfo = Nothing
            Else
            End If
        End Set
    End Property


#End Region

    Public ReadOnly Property NoOfIngredients() As Integer
        Get
            Return miNoOfIngredients
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMsg
        End Get
    End Property

    Public WriteOnly Property FileName() As String
        Set(ByVal value As String)
            ' Used only by ImportFile; export writes to FilePath alone.
            msFileName = value
        End Set
    End Property

    Public WriteOnly Property FilePath() As String
        Set(ByVal value As String)
            msFilePath = value
        End Set
    End Property

#Region "Format Property"
    ''' <summary>
    ''' Chooses the layout for import, export and IngredientStoredDate; a new instance starts at
    ''' XML, the enum's zero value.
    ''' </summary>
    Public Property FileFormat() As FileFormatType
        Get
            Return muFileFormat
        End Get
        Set(ByVal value As FileFormatType)
            muFileFormat = value
        End Set
    End Property

#End Region

#Region "LogFileName"
    Public Property LogFileName() As String
        Get
            Return msLogName
        End Get
        Set(ByVal value As String)
            ' WriteLog opens this path for every message, so it must be set before an import
            ' starts.
            msLogName = value
        End Set
    End Property
#End Region

#Region "Nutrient Unit Name"
    Public Property NutrientUnit(ByVal iIngredientIndex As Integer, ByVal iNutIndex As Integer) As String
        Get
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                ' Units come only from the XML layout; the text import leaves them Nothing, which
                ' ExportXML writes as an empty Units element.
                Return muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientUnit
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            If VerifyNutIndex(iIngredientIndex, iNutIndex) = True Then
                muIngredients(iIngredientIndex).uNutrients(iNutIndex).sNutrientUnit = value
            End If
        End Set
    End Property
#End Region

#Region "Initialize and Terminate common class objects"

    Private Sub InitCommonObjects()
        ' Called from the constructor, so the helpers exist before any conversion or Catch block
        ' needs them.
        moGlobalGen = New cGlobalGen
        moException = New cException
    End Sub

    Private Sub CloseCommonObjects()
        ' After this runs, conversions and exception handling have no helper objects until
        ' InitCommonObjects is called again.
        moGlobalGen = Nothing
        moException = Nothing
        moIngPrice = Nothing

    End Sub

#End Region

#Region "Ingredient Nutrient Details Intialization"

    Public Function AddIngredient() As Boolean
        Dim bAdd As Boolean = False
        Try
            ' VerifyIngIndex accepts an index equal to miNoOfIngredients, which is where
            ' mlIngIndex normally stands, so the check passes while the two counters move
            ' together.
            If VerifyIngIndex(mlIngIndex) = True Then
                ' ReDim Preserve sets the upper bound to mlIngIndex, growing the array by one slot
                ' or cutting it back after the counters were lowered. After ParseEachLine drops
                ' the third of three ingredients, mlIngIndex is 2 and this call reuses slot 2;
                ' after an import resets the counters to 0, earlier entries are cut away.
                ReDim Preserve muIngredients(mlIngIndex)
                muIngredients(mlIngIndex).sRecId = ms_IngredientHeaderRecId
                ' Both counters move together; ParseEachLine lowers both when it takes an
                ' ingredient back.
                mlIngIndex += 1
                miNoOfIngredients += 1
                bAdd = True
            Else
            End If
        Catch ex As Exception
            bAdd = False
            moException.HandleException(ex)
        Finally
            AddIngredient = bAdd
        End Try
    End Function

    Private Function Assigningredient() As Boolean
        Dim bAssign As Boolean = False
        Try
            ' Fills the slot AddIngredient just opened at mlIngIndex - 1, so it must run right
            ' after a successful AddIngredient.
            muIngredients(mlIngIndex - 1).sPlantCode = muTempIngredientHeader.sPlantCode
            muIngredients(mlIngIndex - 1).sIngredientCode = muTempIngredientHeader.sIngredientCode
            muIngredients(mlIngIndex - 1).sIngredientName = muTempIngredientHeader.sIngredientName
            muIngredients(mlIngIndex - 1).sRoundingFactor = muTempIngredientHeader.sRoundingFactor
            muIngredients(mlIngIndex - 1).sProductionMinimum = muTempIngredientHeader.sProductionMinimum
            muIngredients(mlIngIndex - 1).sNoOfNutrients = muTempIngredientHeader.sNoOfNutrients
            muIngredients(mlIngIndex - 1).sIngredientDate = muTempIngredientHeader.sIngredientDate
            muIngredients(mlIngIndex - 1).sIngredientVersion = muTempIngredientHeader.sIngredientVersion
            muIngredients(mlIngIndex - 1).sRecId = muTempIngredientHeader.sRecId
            ' The nutrient array is taken over by reference; ImportXML and ParseIngredientHeader
            ' reset muTempIngredientHeader before the next header, so the two no longer share it
            ' afterwards.
            muIngredients(mlIngIndex - 1).uNutrients = muTempIngredientHeader.uNutrients
            muIngredients(mlIngIndex - 1).sIngPrice = muTempIngredientHeader.sIngPrice

            ' Ensures one slot exists for the text import, where headers carry no nutrient array;
            ' AddNutrient then fills slot 0 first, so after two IN lines the array length is 2.
            If muIngredients(mlIngIndex - 1).uNutrients Is Nothing Then
                ReDim muIngredients(mlIngIndex - 1).uNutrients(0)
            End If

            bAssign = True

        Catch ex As Exception
            bAssign = False
            moException.HandleException(ex)
        Finally
            Assigningredient = bAssign
        End Try
    End Function

    Public Function AddNutrient(ByVal iIngredientIndex As Integer) As Boolean
        Dim bAdd As Boolean = False
        Try
            If VerifyNutIndex(iIngredientIndex, mlNutIndex) = True Then
                ' VerifyNutIndex refuses mlNutIndex at or above the declared count, so with a
                ' count of 3 the fourth call returns False and ParseEachLine drops the ingredient.
                ReDim Preserve muIngredients(iIngredientIndex).uNutrients(mlNutIndex)
                muIngredients(iIngredientIndex).uNutrients(mlNutIndex).sRecId = msConst_NutrientRecId
                mlNutIndex += 1
                bAdd = True
            Else
            End If
        Catch ex As Exception
            bAdd = False
            moException.HandleException(ex)
        Finally
            AddNutrient = bAdd
        End Try
    End Function

    Private Function AssignNutrient(ByVal iIngredientIndex As Integer) As Boolean
        Dim bAssing As Boolean = False
        Try
            ' Writes into the slot AddNutrient just created at mlNutIndex - 1, so it belongs right
            ' after AddNutrient returns True.
            muIngredients(iIngredientIndex).uNutrients(mlNutIndex - 1).sNutrientNo = muTempNutrient.sNutrientNo
            muIngredients(iIngredientIndex).uNutrients(mlNutIndex - 1).sNutrientVal = muTempNutrient.sNutrientVal
            muIngredients(iIngredientIndex).uNutrients(mlNutIndex - 1).sRecId = muTempNutrient.sRecId
        Catch ex As Exception
            bAssing = False
            moException.HandleException(ex)
        Finally
            AssignNutrient = bAssing
        End Try
    End Function

#End Region

#Region "Import File"

    Public Function ImportFile() As Boolean
        Dim bReturn As Boolean = False
        Dim sFileFullPath As String = ""
        Dim bValid As Boolean = False
        Try
            ' Both the folder and the name must be set; the full path is joined with a backslash,
            ' and a file that does not exist leaves the result False.
            If msFilePath <> "" And msFileName <> "" Then
                sFileFullPath = msFilePath & "\" & msFileName
                ' False selects read mode, in which ValidateFile only checks that the file exists.
                bValid = ValidateFile(False, sFileFullPath)
                If bValid = True Then
                    If muFileFormat = FileFormatType.XF1 Then
                        bReturn = ImportXF1(sFileFullPath)
                    ElseIf muFileFormat = FileFormatType.XML Then
                        bReturn = ImportXML(sFileFullPath)
                    End If

                End If
            Else
            End If
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ImportFile = bReturn
        End Try
    End Function

    Private Function ImportXF1(ByVal sFileFullPath As String) As Boolean
        Dim ofsCurrFile As IO.FileStream = Nothing
        Dim osrReadFile As IO.StreamReader = Nothing
        Dim bReturn As Boolean = False
        Dim sLine As String = ""
        Dim lLineCounter As Long = 0
        Dim sRecType As String = ""
        Dim bDataStart As Boolean = False
        Dim bPriceFileRead As Boolean

        Try
            ofsCurrFile = IO.File.Open(sFileFullPath, IO.FileMode.Open, IO.FileAccess.Read)
            osrReadFile = New IO.StreamReader(ofsCurrFile)
            ' bReturn here only records that the reader exists, so the Finally block knows to
            ' close it; the function's result is bDataStart.
            bReturn = True
            mbIngHdrProcessing = False
            ' Resetting the counters makes the first AddIngredient cut muIngredients back to one
            ' slot, so entries from an earlier import are replaced.
            mlIngIndex = 0
            miNoOfIngredients = 0

            ' The first WriteLog of this run replaces the log file; later ones append.
            mbFirstLog = True
            WriteLog("----------------------------------------------------------", mlIngredientLIneNo)
            WriteLog(mGlobal.GetLangString("Imported Started on ") & Now.Date & mGlobal.GetLangString(" at ") & Now.ToLongTimeString, mlIngredientLIneNo)
            WriteLog("----------------------------------------------------------", mlIngredientLIneNo)

            'To read price File and union with current file
            If msPriceFileToRead.Trim <> "" Then
                bPriceFileRead = ReadPriceFile()
                If bPriceFileRead = False Then
                    msErrorMsg = moIngPrice.ErrorMessage
                    Exit Try
                End If
            End If

            While osrReadFile.EndOfStream = False
                sLine = osrReadFile.ReadLine
                ' Empty lines are skipped and not counted, so line numbers in the log count only
                ' non-empty lines.
                If sLine <> "" Then
                    lLineCounter += 1
                    Call ParseEachLine(sLine, lLineCounter, sRecType)
                    ' Only the first counted line is tested, after ParseEachLine has already
                    ' handled it: it must be a BI or OI header, otherwise the import stops with a
                    ' message. From then on the result stays True however many later ingredients
                    ' are rejected.
                    If lLineCounter = 1 Then
                        If sRecType = msConst_BaseIngredientHeaderRecId Or sRecType = msConst_OverLayIngredientHeaderRecId Then
                            bDataStart = True
                        Else
                            msErrorMsg = "The Import File " & sFileFullPath & vbCrLf & " does not contain Ingredient Data"
                            WriteLog(msErrorMsg, mlIngredientLIneNo)
                            Exit While
                        End If
                    End If
                End If
            End While

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If bReturn = True Then
                ' Closing the reader also closes the FileStream it wraps.
                osrReadFile.Close()
                bReturn = False
            End If
            osrReadFile = Nothing
            ofsCurrFile = Nothing
            ImportXF1 = bDataStart
        End Try
    End Function


    Private Function ReadPriceFile() As Boolean
        Dim bRead As Boolean = False

        Try
            moIngPrice = New cIngPrice
            moIngPrice = New cIngPrice
            moIngPrice.PriceFileToRead = msPriceFileToRead
            ' The price file counts as read only when ImportPriceFile returns True; otherwise
            ' ImportXF1 reports cIngPrice's own message.
            If moIngPrice.ImportPriceFile = True Then
                bRead = True
            End If
        Catch ex As Exception
            bRead = False
            msErrorMsg = mGlobal.GetLangString("Error occure while Reading Price File")
            moException.HandleException(ex)
        Finally
            ReadPriceFile = bRead
        End Try

    End Function
    Private Function ImportXML(ByVal sFileFullPath As String) As Boolean
        Dim sTempVal As String = ""
        Dim bReturn As Boolean = False
        Dim xmlDoc As New Xml.XmlDocument
        Dim bDataStart As Boolean = False

        Try
            ' As in ImportXF1, an earlier import's ingredients are not kept or counted again.
            mlIngIndex = 0
            miNoOfIngredients = 0
            mbFirstLog = True
            WriteLog("----------------------------------------------------------", mlIngredientLIneNo)
            WriteLog(mGlobal.GetLangString("Imported Started on ") & Now.Date & mGlobal.GetLangString(" at ") & Now.ToLongTimeString, mlIngredientLIneNo)
            WriteLog("----------------------------------------------------------", mlIngredientLIneNo)
            ' With no resolver, Load does not fetch external resources such as a referenced DTD.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(sFileFullPath)
            If Not xmlDoc Is Nothing Then

                Dim aRootNode As Xml.XmlNode = xmlDoc.FirstChild.NextSibling
                ' An absolute path, so only Ingredient elements directly under IngredientList in a
                ' FormulationML root are found.
                Dim oIngredientList As Xml.XmlNodeList = xmlDoc.SelectNodes(msConst_Xpath)
                If oIngredientList.Count > 0 Then
                    For iCtr = 0 To oIngredientList.Count - 1
                        ' Clears every field so nothing from the previous element carries into
                        ' this one.
                        muTempIngredientHeader = Nothing
                        ' ValidateIngredientXMLHeader returns False only after an exception, which
                        ' it passes to moException; a rejected element is skipped with no log
                        ' entry.
                        If ValidateIngredientXMLHeader(oIngredientList.Item(iCtr)) Then
                            bDataStart = True
                            If AddIngredient() = True Then

                                Call Assigningredient()
                            End If

                        End If

                    Next
                    ' The result becomes True once any Ingredient element is found, even if every
                    ' one was rejected.
                    bDataStart = True
                Else
                    ' This message is not written to the log, unlike the load failures below.
                    msErrorMsg = "The Import File " & sFileFullPath & vbCrLf & " does not contain Ingredient Data"


                End If
            Else
                msErrorMsg = "Error Reading XML File  " & sFileFullPath
                WriteLog(msErrorMsg, mlIngredientLIneNo)
            End If

        Catch ex As Exception
            msErrorMsg = "Error Reading XML File  " & sFileFullPath
            WriteLog(msErrorMsg, mlIngredientLIneNo)
            moException.HandleException(ex)
        End Try
        Return bDataStart
    End Function
    Private Function ValidateIngredientXMLHeader(ByVal xIngredientNode As Xml.XmlNode) As Boolean

        Dim blnReturn As Boolean = False
        Dim lLength As Integer = 0
        Dim lNext As Integer = 0
        Dim lPosition As Integer = 0
        Try
            ' An Ingredient element with no children still returns True, and ImportXML then adds
            ' an entry whose fields are all Nothing.
            If xIngredientNode.HasChildNodes Then
                muTempIngredientHeader.sRecId = msConst_BaseIngredientHeaderRecId
                For iCount As Integer = 0 To xIngredientNode.ChildNodes.Count - 1
                    Dim xIngredientItemHead As Xml.XmlNode = xIngredientNode.ChildNodes.Item(iCount)
                    Dim sNodeName As String = xIngredientItemHead.Name
                    Dim sNodeValue As String = ""
                    If xIngredientItemHead.HasChildNodes Then
                        ' FirstChild.Value is the text of a simple element; when the first child
                        ' is itself an element, Value is Nothing.
                        sNodeValue = xIngredientItemHead.FirstChild.Value
                    End If
                    Select Case sNodeName
                        Case msConst_IngredientCode
                            muTempIngredientHeader.sIngredientCode = sNodeValue
                        Case msConst_IngredientDescription
                            muTempIngredientHeader.sIngredientName = sNodeValue
                        Case msConst_PlantCode
                            muTempIngredientHeader.sPlantCode = sNodeValue
                        Case msConst_MinimumWeighingQuantity
                            muTempIngredientHeader.sProductionMinimum = sNodeValue
                        Case msConst_RoundingFactor
                            muTempIngredientHeader.sRoundingFactor = sNodeValue
                        Case msConst_DateCreated
                            muTempIngredientHeader.sIngredientDate = sNodeValue
                        ' DateCreated and DateUpdated fill the same field, so whichever comes
                        ' later in the element wins; ExportXML writes the same date into both.
                        Case msConst_DateUpdated
                            muTempIngredientHeader.sIngredientDate = sNodeValue
                        Case msConst_IngredientPrice
                            muTempIngredientHeader.sIngPrice = sNodeValue
                        Case msConst_NutrientAnalysisList
                            For iNalCount As Integer = 0 To xIngredientItemHead.ChildNodes.Count - 1
                                ' The count is every child of the list, not only NutrientAnalysis
                                ' elements, and each nutrient is stored at its child position, so
                                ' a comment between two elements leaves an empty slot and still
                                ' counts.
                                muTempIngredientHeader.sNoOfNutrients = xIngredientItemHead.ChildNodes.Count
                                If xIngredientItemHead.ChildNodes.Item(iNalCount).Name = msConst_NutrientAnalysis Then
                                    ' The upper bound equals the child count, one more than
                                    ' needed: three children give four slots, and the last stays
                                    ' empty because VerifyNutIndex and ExportXML stop at the
                                    ' count.
                                    ReDim Preserve muTempIngredientHeader.uNutrients(xIngredientItemHead.ChildNodes.Count)
                                    ' If the element has attributes but none named itemNumber,
                                    ' ItemOf returns Nothing and .Value throws, which rejects the
                                    ' whole ingredient.
                                    If xIngredientItemHead.ChildNodes.Item(iNalCount).Attributes.Count > 0 Then
                                        muTempIngredientHeader.uNutrients(iNalCount).sNutrientNo = xIngredientItemHead.ChildNodes.Item(iNalCount).Attributes.ItemOf(msConst_itemNumber).Value
                                    End If
                                    For iNutVaues As Integer = 0 To xIngredientItemHead.ChildNodes.Item(iNalCount).ChildNodes.Count - 1
                                        Dim xNutValue As Xml.XmlNode = xIngredientItemHead.ChildNodes.Item(iNalCount).ChildNodes.Item(iNutVaues)
                                        sNodeValue = ""
                                        If xIngredientItemHead.ChildNodes.Item(iNalCount).ChildNodes.Item(iNutVaues).HasChildNodes Then
                                            sNodeValue = xIngredientItemHead.ChildNodes.Item(iNalCount).ChildNodes.Item(iNutVaues).FirstChild.Value
                                        End If
                                        Select Case xNutValue.Name
                                            Case msConst_NutrientCode
                                                ' RecId "IN" is set only when a NutrientCode element
                                                ' is present.
                                                muTempIngredientHeader.uNutrients(iNalCount).sRecId = msConst_NutrientRecId
                                                muTempIngredientHeader.uNutrients(iNalCount).sNutrientCode = sNodeValue
                                            Case msConst_NutAnalysis
                                                ' Value and Units are read by position as the first
                                                ' and second child of NutAnalysis; a NutAnalysis
                                                ' with fewer than two children throws and rejects
                                                ' the whole ingredient. ExportXML writes them in
                                                ' this order.
                                                If xNutValue.ChildNodes.Item(0).Name = msConst_NutAnalysisValue Then
                                                    If xNutValue.ChildNodes.Item(0).HasChildNodes Then
                                                        muTempIngredientHeader.uNutrients(iNalCount).sNutrientVal = xNutValue.ChildNodes.Item(0).FirstChild.Value
                                                    End If
                                                End If
                                                If xNutValue.ChildNodes.Item(1).Name = msConst_NutAnalysisUnits Then
                                                    If xNutValue.ChildNodes.Item(1).HasChildNodes Then
                                                        muTempIngredientHeader.uNutrients(iNalCount).sNutrientUnit = xNutValue.ChildNodes.Item(1).FirstChild.Value
                                                    End If
                                                End If
                                        End Select
                                    Next
                                End If
                            Next
                    End Select
                Next

            End If
            blnReturn = True
        Catch ex As Exception
            blnReturn = False
            moException.HandleException(ex)
        Finally
            ValidateIngredientXMLHeader = blnReturn
        End Try

    End Function
#End Region

#Region "Validate File For Write and Read"
    Private Function ValidateFile(ByVal bCreateFileForWrite As Boolean, ByVal sFilePath As String) As Boolean
        Dim bValid As Boolean = False
        Dim bCreate As Boolean
        bCreate = False
        Dim osCreateFile As IO.FileStream = Nothing
        Try
            osCreateFile = Nothing
            ' Missing file: write mode creates it empty and closes it again in Finally, read mode
            ' fails. Existing file: write mode takes its answer from
            ' mGlobal.CheckAttributesOfFile, read mode succeeds.
            If mGlobal.CheckFileExists(sFilePath, msErrorMsg) = False Then
                If bCreateFileForWrite = True Then
                    ' FileMode.Create makes a zero-length file; the export functions then open it
                    ' again themselves.
                    osCreateFile = IO.File.Open(sFilePath, IO.FileMode.Create, IO.FileAccess.ReadWrite)
                    bCreate = True
                    msErrorMsg = ""
                    bValid = True
                Else
                    bValid = False
                End If
            Else
                If bCreateFileForWrite = True Then
                    bValid = mGlobal.CheckAttributesOfFile(sFilePath, msErrorMsg)
                Else
                    bValid = True
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Only a handle this function opened is closed; if Open threw, bCreate is still False.
            If bCreate = True Then
                osCreateFile.Close()
            End If
            osCreateFile = Nothing
            ValidateFile = bValid
        End Try
    End Function
#End Region

#Region "Export File"

    Public Function ExportFile() As Boolean
        Dim bReturn As Boolean = False
        Dim sFileFullPath As String = ""
        Dim bValid As Boolean = False
        Try
            ' Makes the first WriteDataToFile call replace the file's contents.
            mbFirstLog = True
            ' Unlike ImportFile, FilePath alone is the destination and FileName is not used; write
            ' mode creates the file if it is missing.
            If msFilePath <> "" Then
                sFileFullPath = msFilePath
                bValid = ValidateFile(True, sFileFullPath)
                If bValid = True Then
                    If muFileFormat = FileFormatType.XF1 Then
                        bReturn = ExportXF1(sFileFullPath)
                    ElseIf muFileFormat = FileFormatType.XML Then
                        bReturn = ExportXML(sFileFullPath)

                    End If
                End If

            Else
            End If
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ExportFile = bReturn
        End Try
    End Function

    Public Function ExportXF1(ByVal sFileFullPath As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            mbFirstLog = True
            ' Each ingredient gets its own open, write and close in WriteDataToFile, replacing the
            ' file on the first and appending after; an error inside WriteDataToFile is handled
            ' there and this function still returns True.
            For iIngIndex As Integer = 0 To miNoOfIngredients - 1
                Call WriteDataToFile(iIngIndex, sFileFullPath)
            Next
            bReturn = True
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            ExportXF1 = bReturn
        End Try
    End Function

    Public Function ExportXML(ByVal sFileFullPath As String) As Boolean
        Dim bReturn As Boolean = False
        Dim oXmlWriter As Xml.XmlWriter = Nothing
        Try

            ' XmlWriter.Create replaces any existing file at the path.
            oXmlWriter = Xml.XmlWriter.Create(sFileFullPath)
            oXmlWriter.WriteStartDocument()
            oXmlWriter.WriteStartElement(msConst_FormulationML)
            oXmlWriter.WriteStartElement(msConst_IngredientList)

            For iIngIndex As Integer = 0 To miNoOfIngredients - 1

                oXmlWriter.WriteStartElement(msConst_Ingredient)

                oXmlWriter.WriteStartElement(msConst_IngredientCode)
                ' Values go out as their stored text, trimmed of the padding the text layout
                ' needs, so numbers keep the culture form in which they were stored.
                oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sIngredientCode).Trim)
                oXmlWriter.WriteEndElement()
                oXmlWriter.WriteStartElement(msConst_IngredientDescription)
                oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sIngredientName).Trim)
                oXmlWriter.WriteEndElement()
                oXmlWriter.WriteStartElement(msConst_PlantCode)

                oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sPlantCode).Trim)
                oXmlWriter.WriteEndElement()
                oXmlWriter.WriteStartElement(msConst_MinimumWeighingQuantity)
                oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sProductionMinimum).Trim)
                oXmlWriter.WriteEndElement()
                oXmlWriter.WriteStartElement(msConst_RoundingFactor)
                oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sRoundingFactor).Trim)
                oXmlWriter.WriteEndElement()
                oXmlWriter.WriteStartElement(msConst_DateCreated)
                oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sIngredientDate).Trim)
                oXmlWriter.WriteEndElement()
                oXmlWriter.WriteStartElement(msConst_DateUpdated)
                oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sIngredientDate).Trim)
                oXmlWriter.WriteEndElement()
                '---- Export ingredient price item under condition.
                If mbExportPrice = True Then
                    oXmlWriter.WriteStartElement(msConst_IngredientPrice)
                    oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).sIngPrice).Trim)
                    oXmlWriter.WriteEndElement()
                End If

                oXmlWriter.WriteStartElement(msConst_NutrientAnalysisList)
                ' The loop runs to the declared count, so uNutrients must hold at least that many
                ' slots.
                For iNutIndex As Integer = 0 To (muIngredients(iIngIndex).sNoOfNutrients) - 1
                    oXmlWriter.WriteStartElement(msConst_NutrientAnalysis)
                    oXmlWriter.WriteAttributeString(msConst_itemNumber, ("" & muIngredients(iIngIndex).uNutrients(iNutIndex).sNutrientNo).Trim)

                    oXmlWriter.WriteStartElement(msConst_NutrientCode)
                    oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).uNutrients(iNutIndex).sNutrientCode).Trim)
                    oXmlWriter.WriteEndElement()


                    oXmlWriter.WriteStartElement(msConst_NutAnalysis)
                    ' Value before Units, the order ValidateIngredientXMLHeader reads them by
                    ' position.
                    oXmlWriter.WriteStartElement(msConst_NutAnalysisValue)
                    oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).uNutrients(iNutIndex).sNutrientVal).Trim)
                    oXmlWriter.WriteEndElement()

                    oXmlWriter.WriteStartElement(msConst_NutAnalysisUnits)
                    oXmlWriter.WriteValue(("" & muIngredients(iIngIndex).uNutrients(iNutIndex).sNutrientUnit).Trim)
                    oXmlWriter.WriteEndElement()
                    ' Closes NutAnalysis; the next EndElement closes NutrientAnalysis.
                    oXmlWriter.WriteEndElement()

                    oXmlWriter.WriteEndElement()

                Next
                ' Closes NutrientAnalysisList, then Ingredient.
                oXmlWriter.WriteEndElement()
                oXmlWriter.WriteEndElement()
            Next
            oXmlWriter.WriteEndElement()
            oXmlWriter.WriteEndElement()
            oXmlWriter.WriteEndDocument()
            oXmlWriter.Flush()
            oXmlWriter.Close()
            bReturn = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Close runs again here so the writer is released on the error path as well; a failure
            ' of that second close goes to moException.
            If Not oXmlWriter Is Nothing Then
                Try
                    oXmlWriter.Close()
                Catch exClose As Exception
                    moException.HandleException(exClose)
                End Try
            End If
            ExportXML = bReturn
        End Try

    End Function

#End Region

#Region "Import and Export File Parsing"


    Private Function ParseEachLine(ByVal sLine As String, ByVal lLinenumber As Long, ByRef sRecType As String) As Boolean
        Dim bParse As Boolean = False
        Dim lColCtr As Long
        Dim sInputFileType As String = ""
        lColCtr = 0
        Try

            ' A line shorter than two characters throws here and is handled by the Catch, leaving
            ' sRecType as it was.
            sInputFileType = sLine.Substring(0, miConst_RecIdLength)
            sRecType = sInputFileType

            ' Each branch acts only for the XF1 format, the only one whose import calls this
            ' function.
            Select Case sInputFileType
                Case msConst_BaseIngredientHeaderRecId
                    If muFileFormat = FileFormatType.XF1 Then
                        ' Remembered so AddIngredient stamps the new entry with BI or OI, and the
                        ' header line number is kept for later messages about this ingredient.
                        ms_IngredientHeaderRecId = msConst_BaseIngredientHeaderRecId
                        mlIngredientLIneNo = lLinenumber
                        Call ParseIngredientHeader(sLine, lColCtr, lLinenumber)
                    End If
                Case msConst_OverLayIngredientHeaderRecId
                    If muFileFormat = FileFormatType.XF1 Then
                        ms_IngredientHeaderRecId = msConst_OverLayIngredientHeaderRecId
                        mlIngredientLIneNo = lLinenumber
                        Call ParseIngredientHeader(sLine, lColCtr, lLinenumber)
                    End If
                Case msConst_NutrientRecId
                    If muFileFormat = FileFormatType.XF1 Then
                        ' A nutrient is taken only while a header is open and has not been
                        ' dropped; otherwise it is logged as having no ingredient.
                        If mbIngHdrProcessing = True And mbValidIngredient = True Then
                            muTempNutrient = Nothing
                            If ValidateNutrientsValue(sLine, lColCtr) = True Then

                                ' AddNutrient fails when this IN line is beyond the declared
                                ' count. The ingredient is then taken back by lowering both
                                ' counters, so the next header reuses its slot, and the header is
                                ' closed, so later IN lines are logged as having no ingredient and
                                ' the EI line passes without a message.
                                If AddNutrient(mlIngIndex - 1) = True Then
                                    If AssignNutrient(mlIngIndex - 1) = True Then

                                    End If
                                Else
                                    ' mbValidNutrient ensures only an ingredient that is still
                                    ' counted is taken back.
                                    If mbValidNutrient = True Then
                                        mlIngIndex -= 1
                                        miNoOfIngredients -= 1
                                        mbValidNutrient = False
                                    End If
                                    WriteLog(mGlobal.GetLangString("Ingredient Header at ") & mlIngredientLIneNo & mGlobal.GetLangString(" is not imported as No of Nutrients exceed then provided NutrientCount "), lLinenumber)
                                    mbIngHdrProcessing = False
                                    bParse = False
                                End If

                            Else
                                ' An invalid IN line also takes the ingredient back but leaves the
                                ' header open, so the coming EI line logs why it was not imported.
                                If mbValidNutrient = True Then
                                    mlIngIndex -= 1
                                    miNoOfIngredients -= 1
                                    mbValidNutrient = False
                                End If
                                ' The dropped ingredient takes no more IN lines, so they cannot
                                ' fall on the previous one.
                                mbValidIngredient = False
                                WriteLog(mGlobal.GetLangString("Nutrient Values not Valid at Column #") & lColCtr, lLinenumber)
                                bParse = False
                            End If
                        Else
                            WriteLog(mGlobal.GetLangString("Ingredient is not Present for Current Nutrient"), lLinenumber)
                            bParse = False
                        End If
                    End If
                Case msConst_EndIngredient
                    If muFileFormat = FileFormatType.XF1 Then
                        ' Normal close: the header is open and every IN line so far has passed.
                        If mbIngHdrProcessing = True And mbValidNutrient = True Then
                            'Check no of nutrient should be equal and MbValidNutrient Flage should be true then only nutrient values will considerred as true 
                            mbIngHdrProcessing = False
                            ' Drops the ingredient when fewer IN lines arrived than declared,
                            ' comparing the text count numerically through Visual Basic's
                            ' conversion: a count of 3 with two IN lines gives an array length of
                            ' 2, and 3 > 2 lowers both counters by one.
                            If (muIngredients(mlIngIndex - 1).uNutrients Is Nothing AndAlso muIngredients(mlIngIndex - 1).sNoOfNutrients > 0) OrElse (Not muIngredients(mlIngIndex - 1).uNutrients Is Nothing AndAlso muIngredients(mlIngIndex - 1).sNoOfNutrients > muIngredients(mlIngIndex - 1).uNutrients.Length) Then
                                mlIngIndex -= 1
                                miNoOfIngredients -= 1
                                WriteLog(mGlobal.GetLangString("Ingredient Header at ") & mlIngredientLIneNo & mGlobal.GetLangString(" is not imported as No of Nutrients are less then provided NutrientCount "), lLinenumber)
                            End If

                        ElseIf mbIngHdrProcessing = True Then
                            mbIngHdrProcessing = False
                            WriteLog(mGlobal.GetLangString("Ingredient Header at ") & mlIngredientLIneNo & mGlobal.GetLangString(" is not imported as nutrient values are not valid"), lLinenumber)
                        ElseIf mbValidNutrient = True Then
                            WriteLog(mGlobal.GetLangString("Ingredient is not Opened yet"), lLinenumber)
                            bParse = False
                        End If

                    End If
            End Select
        Catch ex As Exception
            bParse = False
            moException.HandleException(ex)
        Finally
            ParseEachLine = bParse
        End Try
    End Function

    Private Sub ParseIngredientHeader(ByVal sLine As String, ByRef lNotValidColumn As Long, ByVal lLinenumber As Integer)
        Try
            muTempIngredientHeader = Nothing
            ' A header arriving while another is still open is logged, and the earlier ingredient
            ' stays as imported without the EI count check.
            If mbIngHdrProcessing = False Then
                mbIngHdrProcessing = True
            Else
                WriteLog(mGlobal.GetLangString("EI is Expected at this Line "), lLinenumber)
            End If
            ' Set before validation so IN lines are accepted again after a dropped ingredient,
            ' then cleared below if this header is rejected.
            mbValidIngredient = True
            If ValidateIngredientHeader(sLine, lNotValidColumn) = True Then
                If AddIngredient() = True Then
                    If Assigningredient() = True Then
                        If muFileFormat = FileFormatType.XF1 Then
                            Dim bPriceFound As Boolean
                            ' The price list is searched from the start for the first entry whose
                            ' trimmed code equals this header's trimmed code; the found price
                            ' replaces whatever the header line carried, and a miss is logged and
                            ' keeps the header's own price.
                            If Not moIngPrice Is Nothing Then
                                If moIngPrice.NoOfIngredients > 0 Then
                                    For iCounter As Integer = 0 To moIngPrice.NoOfIngredients - 1
                                        If moIngPrice.IngredientCode(iCounter).Trim = muIngredients(mlIngIndex - 1).sIngredientCode.Trim Then
                                            muIngredients(mlIngIndex - 1).sIngPrice = moIngPrice.IngredientCurrentPrice(iCounter)
                                            bPriceFound = True
                                            Exit For

                                        End If
                                    Next

                                    If bPriceFound = False Then
                                        WriteLog(mGlobal.GetLangString("Price Not Found For Ingredient:- ") & muIngredients(mlIngIndex - 1).sIngredientCode, lLinenumber)

                                    End If
                                End If
                            End If
                            ' Starts this ingredient's nutrient slots at 0 and marks it as
                            ' counted, which ParseEachLine relies on before it accepts an IN line
                            ' or takes the ingredient back.
                            mlNutIndex = 0
                            mbValidNutrient = True
                        End If
                    Else
                    End If

                Else
                    mbValidIngredient = False
                End If
            Else
                mbValidIngredient = False
                ' The log entry uses the header's line number and the column where the missing
                ' field starts, as set by ValidateIngredientHeader.
                WriteLog(mGlobal.GetLangString("Ingredient Header not Valid at Column #") & lNotValidColumn, mlIngredientLIneNo)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Function VerifyIngIndex(ByVal iIngIndex As Integer) As Boolean
        Dim bVerify As Boolean = True
        ' Accepts 0 through miNoOfIngredients inclusive; the upper end lets AddIngredient pass
        ' with mlIngIndex equal to the count, and the indexed properties share the same range.
        If iIngIndex < 0 Or iIngIndex > miNoOfIngredients Then
            bVerify = False
        End If
        Return bVerify
    End Function

    Private Function VerifyNutIndex(ByVal iIngredientIndex As Integer, ByVal iNutIndex As Integer) As Boolean
        Dim bVerify As Boolean = True
        If VerifyIngIndex(iIngredientIndex) = True Then
            ' The limit is the declared count in sNoOfNutrients, converted from its text, not the
            ' array length: a count of "  3" allows indexes 0 to 2.
            If iNutIndex < 0 Or iNutIndex >= muIngredients(iIngredientIndex).sNoOfNutrients Then
                bVerify = False
            End If
        Else
            bVerify = False
        End If
        Return bVerify
    End Function

    Private Function WriteLog(ByVal sMessage As String, ByVal lLine As Long) As Boolean
        Dim oSwIO As IO.StreamWriter = Nothing
        Dim sTemp As String = ""
        Try
            If sMessage.Trim <> "" Then
                sTemp = sMessage
            End If
            ' The first message of a run replaces the log file and later ones append; the file is
            ' opened and closed for every message.
            If mbFirstLog = True Then
                oSwIO = New IO.StreamWriter(msLogName, False)
                mbFirstLog = False
            Else
                oSwIO = New IO.StreamWriter(msLogName, True)
            End If
            oSwIO.WriteLine(IIf(lLine <> 0, " >> line No #" & lLine & " : ", "") & sTemp)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If Not oSwIO Is Nothing Then
                oSwIO.Close()
                oSwIO.Dispose()
                oSwIO = Nothing
            End If
        End Try
    End Function


    Private Function WriteDataToFile(ByVal iIngIndex As Integer, ByVal sWriteFilepath As String) As Boolean
        Dim ofsCurrFile As IO.FileStream = Nothing
        Dim oswWriteFile As IO.StreamWriter = Nothing
        Dim oWriteIng As System.Text.StringBuilder = Nothing
        Dim oNutPart As System.Text.StringBuilder = Nothing
        Dim bValid As Boolean = False
        Dim iNutrientIndex As Integer
        Try
            If sWriteFilepath <> "" Then
                ' The file is checked and opened for every ingredient, and mbFirstLog decides
                ' whether this call replaces it or appends. If the check fails no writer exists,
                ' the first WriteLine throws into the Catch, and nothing is written for this
                ' ingredient.
                bValid = ValidateFile(True, sWriteFilepath)
                If bValid = True Then
                    If mbFirstLog = True Then
                        oswWriteFile = New IO.StreamWriter(sWriteFilepath, False)
                        mbFirstLog = False
                    Else
                        oswWriteFile = New IO.StreamWriter(sWriteFilepath, True)
                    End If
                End If
            End If
            If WriteIngredient(oWriteIng, iIngIndex) = True Then
                oswWriteFile.WriteLine(oWriteIng.ToString)
                ' One line per declared nutrient, then the EI line; a nutrient line that cannot be
                ' built is left out without a message.
                For iNutrientIndex = 0 To (muIngredients(iIngIndex).sNoOfNutrients) - 1
                    If WriteNutrient(oNutPart, iIngIndex, iNutrientIndex) = True Then
                        oswWriteFile.WriteLine(oNutPart.ToString)
                    Else
                    End If
                Next
                oswWriteFile.WriteLine(msConst_EndIngredient)
            Else
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If Not oswWriteFile Is Nothing Then
                oswWriteFile.Close()
                oswWriteFile.Dispose()
                oswWriteFile = Nothing
            End If
        End Try
    End Function

    Private Function WriteIngredient(ByRef sLine As System.Text.StringBuilder, ByVal iIngIndex As String) As Boolean
        Dim bReturn As Boolean = False
        Try
            sLine = New System.Text.StringBuilder
            ' Fields are joined as stored, so the line keeps its columns only when each stored
            ' string has its column width, as the property setters and the text import leave them.
            ' Without a price the line is 96 characters; with ExportPrice set, the ten-character
            ' price after the version makes it 106.
            sLine.Append(muIngredients(iIngIndex).sRecId)
            sLine.Append(muIngredients(iIngIndex).sPlantCode)
            sLine.Append(muIngredients(iIngIndex).sIngredientCode)
            sLine.Append(muIngredients(iIngIndex).sIngredientName)
            sLine.Append(Space(miConst_IsOverLayLength))
            sLine.Append(muIngredients(iIngIndex).sRoundingFactor)
            sLine.Append(muIngredients(iIngIndex).sProductionMinimum)
            sLine.Append(muIngredients(iIngIndex).sNoOfNutrients)
            sLine.Append(Space(miConst_PremixCodeLength))
            sLine.Append(muIngredients(iIngIndex).sIngredientDate)
            sLine.Append(muIngredients(iIngIndex).sIngredientVersion)
            '--- Write Ingredient Price if in Export setting it is set.
            If mbExportPrice = True Then
                sLine.Append(muIngredients(iIngIndex).sIngPrice)
            End If
            sLine.Append(Space(miConst_IncludeFlagLength))

            bReturn = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            WriteIngredient = bReturn
        End Try
    End Function

    Private Function WriteNutrient(ByRef sLine As System.Text.StringBuilder, ByVal iIngIndex As String, ByVal iNutIndex As Integer) As Boolean
        Dim bReturn As Boolean = False
        Try
            sLine = New System.Text.StringBuilder
            ' Two-character ID, three-character number and twelve-character value: 17 characters,
            ' the minimum ValidateNutrientsValue accepts.
            sLine.Append(muIngredients(iIngIndex).uNutrients(iNutIndex).sRecId)
            sLine.Append(muIngredients(iIngIndex).uNutrients(iNutIndex).sNutrientNo)
            sLine.Append(muIngredients(iIngIndex).uNutrients(iNutIndex).sNutrientVal)
            bReturn = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            WriteNutrient = bReturn
        End Try
    End Function

    Public Sub New()
        MyBase.New()
        Call InitCommonObjects()
    End Sub

#End Region

#Region "Validation Of Ingredient/ Nutrient Header"

    Private Function ValidateIngredientHeader(ByVal sParsedLine As String, ByRef lNotValidCol As Long) As Boolean

        Dim bValid As Boolean = False
        Dim lLength As Integer = 0
        Dim lNext As Integer = 0
        Dim lPosition As Integer = 0

        Try
            lLength = sParsedLine.Length
            ' lNext is the end of the field about to be read and lPosition its start; a field is
            ' taken only when lNext fits within the line, else lNotValidCol gets its start column.
            ' A 60-character line reaches the rounding factor at column 52, needs 61 characters,
            ' and fails with column 52.
            lNext = lPosition + miConst_RecIdLength
            muTempIngredientHeader.sRecId = sParsedLine.Substring(lPosition, miConst_RecIdLength)
            lPosition += miConst_RecIdLength
            lNext += miConst_PlantCodeLength
            If lNext <= lLength Then
                muTempIngredientHeader.sPlantCode = sParsedLine.Substring(lPosition, miConst_PlantCodeLength)
                lPosition += miConst_PlantCodeLength
                lNext += miConst_IngredientCodeLength
            Else
                lNotValidCol = lPosition
                bValid = False
                ' Exit Function still runs the Finally block, which returns bValid, False here.
                Exit Function
            End If
            If lNext <= lLength Then
                muTempIngredientHeader.sIngredientCode = sParsedLine.Substring(lPosition, miConst_IngredientCodeLength)
                lPosition += miConst_IngredientCodeLength
                lNext += miConst_IngredientNameLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            If lNext <= lLength Then
                muTempIngredientHeader.sIngredientName = sParsedLine.Substring(lPosition, miConst_IngredientNameLength)
                lPosition += miConst_IngredientNameLength
                lNext += miConst_IsOverLayLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            ' The overlay flag is skipped, not stored; the record ID already carries BI or OI.
            If lNext <= lLength Then
                lPosition += miConst_IsOverLayLength
                lNext += miConst_RoundingFactorLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            If lNext <= lLength Then
                muTempIngredientHeader.sRoundingFactor = sParsedLine.Substring(lPosition, miConst_RoundingFactorLength)
                lPosition += miConst_RoundingFactorLength
                lNext += miConst_ProductionMinimumLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            If lNext <= lLength Then
                muTempIngredientHeader.sProductionMinimum = sParsedLine.Substring(lPosition, miConst_ProductionMinimumLength)
                lPosition += miConst_ProductionMinimumLength
                lNext += miConst_NoOfNutrientsLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            If lNext <= lLength Then
                muTempIngredientHeader.sNoOfNutrients = sParsedLine.Substring(lPosition, miConst_NoOfNutrientsLength)
                lPosition += miConst_NoOfNutrientsLength
                lNext += miConst_PremixCodeLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            ' The premix code column is skipped, not stored.
            If lNext <= lLength Then
                lPosition += miConst_PremixCodeLength
                lNext += miConst_IngredientDateLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            If lNext <= lLength Then
                muTempIngredientHeader.sIngredientDate = sParsedLine.Substring(lPosition, miConst_IngredientDateLength)
                lPosition += miConst_IngredientDateLength
                lNext += miConst_IngredientVersionLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            If lNext <= lLength Then
                muTempIngredientHeader.sIngredientVersion = sParsedLine.Substring(lPosition, miConst_IngredientVersionLength)
                lPosition += miConst_IngredientVersionLength
                lNext += miConst_IncludeFlagLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            ' for IngredientPrice since it is optional export.DBCode
            ' it requires this much complicated change 
            If sParsedLine.Length = 96 Then

                muTempIngredientHeader.sIngPrice = 0

            ElseIf mbImportPrice = True Then
                ' The price starts at column 95 and is ten characters, so a line shorter than 105
                ' characters makes Substring throw and the Catch returns False.
                If lNext <= lLength Then

                    muTempIngredientHeader.sIngPrice = sParsedLine.Substring(lPosition, miConst_IngredientPriceLength)
                    lPosition += miConst_IngredientPriceLength
                    lNext += miConst_IncludeFlagLength
                Else
                    lNotValidCol = lPosition
                    bValid = False
                    Exit Function
                End If

            End If

            ' The include flag needs one more character, so a line without a price column must
            ' have at least 96 characters.
            If lNext <= lLength Then
                lNext = lLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            bValid = True
        Catch ex As Exception
            bValid = False
            moException.HandleException(ex)
        Finally

            ValidateIngredientHeader = bValid
        End Try

    End Function

    Private Function ValidateNutrientsValue(ByVal sParsedLine As String, ByRef lNotValidCol As Long) As Boolean
        Dim bValid As Boolean = False
        Dim lLength As Integer = 0
        Dim lNext As Integer = 0
        Dim lPosition As Integer = 0

        Try
            lLength = sParsedLine.Length
            lNext = lPosition + miConst_RecIdLength
            muTempNutrient.sRecId = sParsedLine.Substring(lPosition, miConst_RecIdLength)
            lPosition += miConst_RecIdLength
            lNext += miConst_NutrientNoLength
            ' The two-character ID is taken without a length check, since ParseEachLine has
            ' already read it from the same line. A 10-character line passes the number check (5
            ' is within 10) but fails the value check (17 is beyond 10) and returns column 5.
            If lNext <= lLength Then
                muTempNutrient.sNutrientNo = sParsedLine.Substring(lPosition, miConst_NutrientNoLength)
                lPosition += miConst_NutrientNoLength
                lNext += miConst_NutrientValLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            If lNext <= lLength Then
                muTempNutrient.sNutrientVal = sParsedLine.Substring(lPosition, miConst_NutrientValLength)
                lPosition += miConst_NutrientValLength
                lNext += miConst_MeanLength
            Else
                lNotValidCol = lPosition
                bValid = False
                Exit Function
            End If
            ' Nothing after the value is read, so characters past the 17th are ignored.
            bValid = True
        Catch ex As Exception
            bValid = False
            moException.HandleException(ex)
        Finally
            ValidateNutrientsValue = bValid
        End Try
    End Function

#End Region

    Private Sub cIngredientImportExport_AbortProcessing(ByVal sMessage As String) Handles Me.AbortProcessing

    End Sub

    Private Sub cIngredientImportExport_DisplayProcessing(ByVal sMessage As String) Handles Me.DisplayProcessing

    End Sub

#Region "Structure Used to pass the Ingredient Data for Import and Export"

    ''' <summary>
    ''' XML is the zero value, so it is the format of a new instance until FileFormat is set.
    ''' </summary>
    Public Enum FileFormatType
        XML = 0
        XF1 = 1
    End Enum

    ''' <summary>
    ''' Every field is kept as text in its file form, including numbers and the nutrient count, and
    ''' the properties above convert on access. uNutrients may hold more slots than sNoOfNutrients,
    ''' and only the first sNoOfNutrients are reached through VerifyNutIndex or written on export.
    ''' </summary>
    Private Structure IngredientHeader
        Friend sRecId As String
        Friend sPlantCode As String
        Friend sIngredientCode As String
        Friend sIngredientName As String
        Friend sRoundingFactor As String
        Friend sProductionMinimum As String
        Friend sIngredientDate As String
        Friend sIngredientVersion As String
        Friend sNoOfNutrients As String
        Friend sIngPrice As String
        Friend uNutrients() As NutrientsValue
    End Structure

    ''' <summary>
    ''' sNutrientCode and sNutrientUnit come only from the XML layout; a text nutrient line carries
    ''' only the ID, number and value.
    ''' </summary>
    Private Structure NutrientsValue
        Friend sRecId As String
        Friend sNutrientNo As String
        Friend sNutrientVal As String
        Friend sNutrientUnit As String
        Friend sNutrientCode As String
    End Structure
#End Region

End Class
