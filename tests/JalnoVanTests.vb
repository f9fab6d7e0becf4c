Imports System.IO
Imports Xunit
Imports JalnoVan
Imports IngFmt = JalnoVan.cIngredientImportExport.FileFormatType
Imports FrmFmt = JalnoVan.cFormulaImportExport.FileFormatType

Public Class JalnoVanTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test writes its inputs, outputs and logs
    ''' in a fresh folder of its own.
    ''' </summary>
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "jv" & Guid.NewGuid().ToString("N"))).FullName

    Private Function TempFile(ByVal sName As String) As String
        Return Path.Combine(msDir, sName)
    End Function

    Private Function WriteTempFile(ByVal sName As String, ParamArray asLines() As String) As String
        File.WriteAllLines(TempFile(sName), asLines)
        Return TempFile(sName)
    End Function

    ' XF1 ingredient header, 96 characters (106 with a 10-character price).
    Private Shared Function BI(ByVal sCode As String, ByVal iNuts As Integer, Optional ByVal sPrice As String = "") As String
        ' Traced from the concatenation: code at 7–14, name at 15–50, rounding factor 0.5 at
        ' 52–60, production minimum 1.0 at 61–72, nutrient count at 73–75, date at 84–91 and
        ' version 3 at 92–94, then the optional price and a closing space.
        Return "BI" & "P1   " & sCode.PadLeft(8) & "Corn".PadRight(36) & " " & "   0.5000" & "      1.0000" & CStr(iNuts).PadLeft(3) & Space(8) & "20240115" & "  3" & sPrice & " "
    End Function

    Private Shared Function FS(ByVal sCode As String, ByVal iIngs As Integer) As String
        ' A 101-character header: date at 51–58, stored cost 10.5 in 12 characters, batch size
        ' 1000.00 in 8, species " 1", two 5-character zero fields, the ingredient count at 93–95
        ' and version 4 at 96–100.
        Return "FS" & "P1   " & sCode.PadLeft(8) & "Layer".PadRight(36) & "20240115" & "     10.5000" & " 1000.00" & " 1" & "  " & "    0" & "    0" & CStr(iIngs).PadLeft(3) & "    4"
    End Function

    Private Shared Function FI(ByVal sCode As String, ByVal sAmt As String) As String
        ' A 43-character line: type, an 8-character right-aligned code, a 12-character amount and
        ' 21 spaces.
        Return "FI" & sCode.PadLeft(8) & sAmt.PadLeft(12) & Space(21)
    End Function

    Private Function NewIng(ByVal sFile As String, ByVal uFmt As IngFmt) As cIngredientImportExport
        ' For import FilePath holds the folder and FileName the file, and each importer logs to
        ' its own file so the log checks read only their own messages.
        Return New cIngredientImportExport With {.FilePath = msDir, .FileName = sFile, .FileFormat = uFmt, .LogFileName = TempFile("ing.log")}
    End Function

    Private Function NewFrm(ByVal sFile As String, ByVal uFmt As FrmFmt) As cFormulaImportExport
        Return New cFormulaImportExport With {.FilePath = msDir, .FileName = sFile, .FileFormat = uFmt, .LogFileName = TempFile("frm.log")}
    End Function

    <Fact>
    Public Sub IngredientXF1_ImportDropsShortOne_ExportRewritesIt()
        ' ING1 declares 2 nutrients and has 2 IN lines; the ING2 appended below declares 3 but has
        ' 1, so only ING1 should survive.
        Dim asGood() As String = {BI("ING1", 2), "IN  1     12.5000", "IN  2      7.2500", "EI"}
        WriteTempFile("ing.xf1", asGood.Concat({BI("ING2", 3), "IN  1      1.0000", "EI"}).ToArray())
        Dim o = NewIng("ing.xf1", IngFmt.XF1)
        Assert.True(o.ImportFile())
        Assert.Equal({"ING1", "Corn"}, {o.IngredientCode(0).Trim, o.IngredientName(0).Trim})
        Assert.Equal({0.5F, 1.0F}, {o.RoundingFactor(0), o.ProductionMinimum(0)})
        Assert.Equal(New Date(2024, 1, 15), o.IngredientStoredDate(0))
        ' Version 3 comes from the header's "  3" and nutrient number 2 from the second IN line's
        ' "IN  2".
        Assert.Equal({1, 3, 2, 2}, {o.NoOfIngredients, o.IngredientVersion(0), o.NoOfNutriennts(0), o.NutrientNo(0, 1)})
        Assert.Equal(7.25, o.NutrientValue(0, 1))
        Assert.Contains("less then provided NutrientCount", File.ReadAllText(TempFile("ing.log")))
        ' For export, FilePath carries the output file's full path rather than a folder.
        o.FilePath = TempFile("out.xf1")
        Assert.True(o.ExportFile())
        ' Exported line for line equal to ING1's input, so the header rebuilt with no price keeps
        ' the same padding as BI writes.
        Assert.Equal(asGood, File.ReadAllLines(TempFile("out.xf1")))
    End Sub

    ' A second ingredient dropped for a short IN line: its later IN lines must not land on the first ingredient.
    <Fact>
    Public Sub IngredientXF1_ShortNutrientLineLeavesPreviousIngredientAlone()
        ' ING2's second IN line is only "IN  2", with no value, so ING2 is dropped; its "IN  3"
        ' line after that must not be counted on ING1.
        WriteTempFile("ing.xf1", BI("ING1", 2), "IN  1     12.5000", "IN  2      7.2500", "EI", BI("ING2", 3), "IN  1      1.0000", "IN  2", "IN  3      9.0000", "EI")
        Dim o = NewIng("ing.xf1", IngFmt.XF1)
        Assert.True(o.ImportFile())
        Assert.Equal({1, 2, 2}, {o.NoOfIngredients, o.NoOfNutriennts(0), o.NutrientNo(0, 1)})
        Assert.Equal(7.25, o.NutrientValue(0, 1))
    End Sub

    ' A nutrient entry with no itemNumber attribute is imported and exported too.
    <Fact>
    Public Sub IngredientXML_ImportThenExportRoundTrips()
        ' The first nutrient has itemNumber="1" and the second none, so NutrientNo(0, 0) is
        ' expected to be 1.
        WriteTempFile("ing.xml", "<FormulationML><IngredientList><Ingredient><IngredientCode>ING9</IngredientCode>" &
          "<PlantCode>P1</PlantCode><DateCreated>2024-01-15</DateCreated><NutrientAnalysisList>" &
          "<NutrientAnalysis itemNumber=""1""><NutrientCode>ME</NutrientCode><NutAnalysis><Value>3300</Value><Units>kcal</Units></NutAnalysis></NutrientAnalysis>" &
          "<NutrientAnalysis><NutrientCode>CP</NutrientCode><NutAnalysis><Value>20</Value><Units>%</Units></NutAnalysis></NutrientAnalysis>" &
          "</NutrientAnalysisList></Ingredient></IngredientList></FormulationML>")
        Dim o = NewIng("ing.xml", IngFmt.XML)
        Assert.True(o.ImportFile())
        Assert.True(o.ExportXML(TempFile("out.xml")))
        Dim r = NewIng("out.xml", IngFmt.XML)
        Assert.True(r.ImportFile())
        ' The same values must come from the original file and from its exported copy.
        For Each x In {o, r}
            Assert.Equal({"ING9", "P1", "ME", "kcal", "CP"}, {x.IngredientCode(0), x.PlantCode(0), x.NutrientCode(0, 0), x.NutrientUnit(0, 0), x.NutrientCode(0, 1)})
            Assert.Equal({1, 2, 1}, {x.NoOfIngredients, x.NoOfNutriennts(0), x.NutrientNo(0, 0)})
            Assert.Equal(3300.0, x.NutrientValue(0, 0))
            Assert.Equal(New Date(2024, 1, 15), x.IngredientStoredDate(0))
        Next
        ' Imported again on the same instance, the file's one ingredient is not added to the earlier import's.
        Assert.True(o.ImportFile())
        Assert.Equal(1, o.NoOfIngredients)
    End Sub

    <Fact>
    Public Sub PriceFile_Reads_RejectsShortLine_MergesIntoImport()
        ' A 52-character price record: plant, code, current price 2.5, old price 2.0, in-stock
        ' flag "0" and add-on price 0.1.
        Dim sIP As String = "IP" & "P1   " & "    ING1" & "      2.5000" & "      2.0000" & "0" & "      0.1000"
        Dim oP As New cIngPrice With {.PriceFileToRead = WriteTempFile("price.txt", sIP)}
        Assert.True(oP.ImportPriceFile())
        ' The default indexer oP(0) yields the plant field, and fields keep their padding until
        ' trimmed.
        Assert.Equal({"1", "P1", "ING1", "2.5000", "2.0000", "0", "0.1000"}, {CStr(oP.NoOfIngredients), oP(0).Trim, oP.IngredientCode(0).Trim, oP.IngredientCurrentPrice(0).Trim, oP.IngredientOldPrice(0).Trim, oP.IngredientInStock(0), oP.IngredientAddOnPrice(0).Trim})
        ' One short line makes the whole file invalid: the count drops to -1 and even the good
        ' first line's code is left empty.
        Dim oBad As New cIngPrice With {.PriceFileToRead = WriteTempFile("bad.txt", sIP, "IP  P1")}
        Assert.False(oBad.ImportPriceFile())
        Assert.Contains("Invalid Price File", oBad.ErrorMessage)
        Assert.Equal({-1, 0}, {oBad.NoOfIngredients, oBad.IngredientCode(0).Length})

        ' The XF1 record carries its own price, 99.
        WriteTempFile("pr.xf1", BI("ING1", 1, "00099.0000"), "IN  1      1.0000", "EI")
        Dim o = NewIng("pr.xf1", IngFmt.XF1)
        o.ImportPrice = True
        o.PriceFileToRead = TempFile("price.txt")
        Assert.True(o.ImportFile())
        ' With ImportPrice set, the price file's current price, 2.5, replaces the record's 99.
        Assert.Equal(2.5F, o(0))
    End Sub

    <Fact>
    Public Sub FormulaXF1_ImportDropsOverfullOne_ExportRewritesIt()
        ' F001 declares 2 ingredients and has 2 FI lines; F002 declares 1 but has 2, so it is
        ' dropped and logged.
        Dim asGood() As String = {FS("F001", 2), FI("ING1", "60.0000"), FI("ING2", "40.0000"), "EF"}
        WriteTempFile("frm.xf1", asGood.Concat({FS("F002", 1), FI("ING1", "1.0000"), FI("ING2", "1.0000"), "EF"}).ToArray())
        Dim o = NewFrm("frm.xf1", FrmFmt.XF1)
        Assert.True(o.ImportFile())
        Assert.Equal({"F001", "Layer", "ING2"}, {o.FormulaCode(0).Trim, o.FormulaDescription(0).Trim, o.IngredientCode(0, 1).Trim})
        Assert.Equal(New Date(2024, 1, 15), o.StoredDate(0))
        ' Cost 10.5, batch 1000.00 and ING2's 40.0000, read from the fixed-width fields.
        Assert.Equal({10.5, 1000.0, 40.0}, {o.StoredCost(0), o.BatchSize(0), o.IngredientAmountValues(0, 1)})
        Assert.Equal({1, 1, 4, 2}, {o.NoOfFormulas, o.SpeciesCode(0), o.Version(0), o.NoOfIngredients(0)})
        Assert.Contains("exceed then provided IngredientCOunt", File.ReadAllText(TempFile("frm.log")))
        o.FilePath = TempFile("out.xf1")
        Assert.True(o.ExportFile())
        Assert.Equal(asGood, File.ReadAllLines(TempFile("out.xf1")))
    End Sub

    <Fact>
    Public Sub FormulaXML_ImportThenExportRoundTrips()
        ' A single recipe with version 2, batch 500 and one ingredient amount given in kg.
        WriteTempFile("frm.xml", "<FormulationML><ProductRecipeList><ProductRecipe><RecipeCode>F9</RecipeCode><RecipePlant>P1</RecipePlant>" &
          "<RecipeVersion>2</RecipeVersion><Batch>500</Batch><DateCreated>2024-01-15</DateCreated><IngredientAmountList>" &
          "<IngredientAmount><IngredientCode>ING2</IngredientCode><IngAmount><Value>40</Value><Units>kg</Units></IngAmount></IngredientAmount>" &
          "</IngredientAmountList></ProductRecipe></ProductRecipeList></FormulationML>")
        Dim o = NewFrm("frm.xml", FrmFmt.XML)
        Assert.True(o.ImportFile())
        Assert.True(o.ExportXML(TempFile("out.xml")))
        Dim r = NewFrm("out.xml", FrmFmt.XML)
        Assert.True(r.ImportFile())
        For Each x In {o, r}
            Assert.Equal({"F9", "P1", "ING2", "kg"}, {x.FormulaCode(0), x.PlantCode(0), x.IngredientCode(0, 0), x.IngredientAmountUnits(0, 0)})
            Assert.Equal({1, 2, 1}, {x.NoOfFormulas, x.Version(0), x.NoOfIngredients(0)})
            Assert.Equal({500.0, 40.0}, {x.BatchSize(0), x.IngredientAmountValues(0, 0)})
            Assert.Equal(New Date(2024, 1, 15), x.StoredDate(0))
        Next
        ' Imported again on the same instance, the file's one formula is not added to the earlier import's.
        Assert.True(o.ImportFile())
        Assert.Equal(1, o.NoOfFormulas)
    End Sub

    ' XML recipes carry no cost element; under a comma-decimal culture the header must still be copied whole.
    <Fact>
    Public Sub FormulaXML_ImportsUnderCommaDecimalCulture()
        ' The batch is 500.5 here, so a decimal point read by the current culture would give the
        ' wrong number.
        WriteTempFile("frm.xml", "<FormulationML><ProductRecipeList><ProductRecipe><RecipeCode>F9</RecipeCode><RecipePlant>P1</RecipePlant>" &
          "<RecipeVersion>2</RecipeVersion><Batch>500.5</Batch><DateCreated>2024-01-15</DateCreated><IngredientAmountList>" &
          "<IngredientAmount><IngredientCode>ING2</IngredientCode><IngAmount><Value>40</Value><Units>kg</Units></IngAmount></IngredientAmount>" &
          "</IngredientAmountList></ProductRecipe></ProductRecipeList></FormulationML>")
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE the comma is the decimal separator, so a culture-bound parse of "500.5"
        ' would not give 500.5.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim o = NewFrm("frm.xml", FrmFmt.XML)
            Assert.True(o.ImportFile())
            Assert.Equal({1, 2, 1}, {o.NoOfFormulas, o.Version(0), o.NoOfIngredients(0)})
            Assert.Equal({"ING2", "kg"}, {o.IngredientCode(0, 0), o.IngredientAmountUnits(0, 0)})
            Assert.Equal(500.5, o.BatchSize(0))
        Finally
            ' Restored in Finally, so later tests on this thread never run under de-DE, even when
            ' an assertion fails.
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
        End Try
    End Sub

    ' A price and a nutrient value set under a comma-decimal culture keep their decimals in the 10- and 12-character
    ' XF1 fields, written with "." so the file reads back under any culture.
    <Fact>
    Public Sub IngredientXF1_PriceAndNutrientSetUnderCommaDecimalCulture()
        ' Price and nutrient fields are read under the test's own culture before de-DE is set.
        WriteTempFile("ing.xf1", BI("ING1", 1, "00099.0000"), "IN  1      1.0000", "EI")
        Dim o = NewIng("ing.xf1", IngFmt.XF1), oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        o.ImportPrice = True
        o.ExportPrice = True
        Assert.True(o.ImportFile())
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' The price and the nutrient are set after the switch to de-DE, so formatting them for
            ' the file happens under the comma culture.
            o(0) = 12.5F
            o.NutrientValue(0, 0) = 7.25
            Assert.True(o.ExportXF1(TempFile("out.xf1")))
            Assert.Equal({12.5, 7.25}, {CDbl(o(0)), o.NutrientValue(0, 0)})
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
        End Try
        ' The price comes back as "00012.5000", 10 characters with 5 whole digits and 4 decimals,
        ' and the nutrient as "      7.2500" in 12.
        Assert.Equal({BI("ING1", 1, "00012.5000"), "IN  1      7.2500", "EI"}, File.ReadAllLines(TempFile("out.xf1")))
    End Sub
End Class
