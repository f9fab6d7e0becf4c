Imports System.Configuration
Imports System.IO
Imports Xunit
Imports PriroZo

' PriroZo's shared helpers: SQL literals and converters, the grid search, grid colours in the exe's
' .config, the Users password encoding, and a keystroke in ZenroMex's language editor.
Public Class PriroZoTests

    <Fact>
    Public Sub GlobalGen_QuotesAndConvertsBlankAndBadInputSafely()
        Dim oGen As New cGlobalGen
        Assert.Equal({"Null", "Null", "'O''Brien'", "'  a b '", "' 12 '", "'1/2/2000'"},
                     {oGen.QuotedString(Nothing), oGen.QuotedString("  "), oGen.QuotedString(" O'Brien "), oGen.QuotedString("  a b ", True), oGen.QuotedString(" 12 "), oGen.QuotedString("1/2/2000")})
        Assert.Equal({0, 0, 2, 4, 7}, {oGen.CInt1(Nothing), oGen.CInt1("x"), oGen.CInt1("2.5"), oGen.CInt1("3.5"), oGen.CInt1(7)})
        Assert.Equal({0L, 0L, 12L}, {oGen.CLng1(DBNull.Value), oGen.CLng1("a1"), oGen.CLng1("12")})
        Assert.Equal({0.0, 1.5}, {oGen.CDbl1(""), oGen.CDbl1("1.5")})
        Assert.Equal({0.0F, 0.25F}, {oGen.CSng1("-"), oGen.CSng1("0.25")})
        Assert.Equal({Date.MinValue, #5/22/2024#}, {oGen.cDate1("no date"), oGen.cDate1("2024-05-22")})
        Assert.Equal({False, True, False}, {oGen.cBool1(""), oGen.cBool1("2"), oGen.cBool1("False")})
    End Sub

    ' A prefix search on Name finds rows 0 and 2 in grid order; Next stops after the last hit.
    <Fact>
    Public Sub Search_FirstAndNextRowWalkTheMatches()
        Dim oSet As New DataSet
        Dim oTable As DataTable = oSet.Tables.Add("Feeds")
        oTable.Columns.Add("ID", GetType(Integer))
        oTable.Columns.Add("Name", GetType(String))
        For Each sName As String In {"Apple", "Banana", "Apricot", "Cherry"}
            oTable.Rows.Add(oTable.Rows.Count + 1, sName)
        Next
        Using oForm As New Form, oGrid As New DataGridView With {.Dock = DockStyle.Fill}
            oForm.Controls.Add(oGrid)
            oGrid.DataSource = oTable
            oForm.Show()
            Dim oSearch As New cSearch With {.SourceForm = oForm, .SourceGrid = oGrid, .SourceDataSet = oSet, .SourceSortedColumn = "Name", .SourceSortedColumnIndex = 1, .SearchTypeEntireString = False}
            oSearch.GetFirstRow("ap")
            Assert.True(oSearch.SearchFound And oSearch.SearchNext And oGrid.Rows(0).Selected)
            oSearch.GetNextRow()
            Assert.True(oGrid.Rows(2).Selected)
            Assert.False(oSearch.SearchNext)
            oSearch.GetFirstRow("rr")
            Assert.False(oSearch.SearchFound)
            oSearch.SearchTypeEntireString = True
            oSearch.GetFirstRow("rr")
            Assert.True(oSearch.SearchFound And oGrid.Rows(3).Selected)
        End Using
    End Sub

    ' GetColorSettings seeds the keys; SaveColorSettings stores SetColors(1..14) as the 14 colours,
    ' which the next GetColorSettings reads back. The runner's .config is put back afterwards.
    <Fact>
    Public Sub ColorSettings_SaveAndReadBackThroughConfig()
        Dim sConfig As String = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath
        Dim abOld() As Byte = If(File.Exists(sConfig), File.ReadAllBytes(sConfig), Nothing)
        Try
            Assert.True(cColorSetting.GetColorSettings())
            For i As Integer = 1 To 14
                cColorSetting.SetColors(i) = -1000 * i
            Next
            Assert.True(cColorSetting.SaveColorSettings())
            Assert.True(cColorSetting.GetColorSettings())
            Assert.Equal(Enumerable.Range(1, 14).Select(Function(i) -1000 * i), Enumerable.Range(0, 14).Select(Function(i) cColorSetting.Colors(i).ToArgb()))
            Assert.Equal({-1000, -14000, -1}, {cColorSetting.OddColor.ToArgb(), cColorSetting.DifferenceColor.ToArgb(), cColorSetting.DefaultOddColor.ToArgb()})
        Finally
            If abOld Is Nothing Then File.Delete(sConfig) Else File.WriteAllBytes(sConfig, abOld)
        End Try
    End Sub

    ' Users.Password holds each character, last first, as Asc(c) * (10 + position), joined with "#".
    <Fact>
    Public Sub Login_PasswordEncodingRoundTrips()
        Dim oLogin As New cLogin
        Dim sPassword As String = "abc"
        oLogin.EncryptPassword(sPassword)
        Assert.Equal("1287#1176#1067", sPassword)
        oLogin.DecryptPassword(sPassword)
        Assert.Equal("abc", sPassword)
        For Each sPlain As String In {"x", "Feed#2024", ""}
            sPassword = sPlain
            oLogin.EncryptPassword(sPassword)
            oLogin.DecryptPassword(sPassword)
            Assert.Equal(sPlain, sPassword)
        Next
    End Sub

    ' Typing in the language editor's grid, with no colour settings given, must not throw.
    <Fact>
    Public Sub LangEditor_KeyPressWithoutColorSettings()
        Using oEditor As New ZenroMex.frmLangMaint
            oEditor.Show()
            GetType(ZenroMex.frmLangMaint).GetMethod("txt_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oEditor, {Nothing, New KeyPressEventArgs("a"c)})
        End Using
    End Sub

    ' A translation file line with an empty source is skipped; the lines after it are still read.
    <Fact>
    Public Sub Translation_LineWithEmptySourceIsSkipped()
        Dim sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "trans" & Guid.NewGuid().ToString("N"))).FullName
        File.WriteAllLines(Path.Combine(sDir, "Map.trn"), {"Corn|C1", "|C2", "Oats|O1"})
        Dim oTrans As New cTranslationSetup With {.DefaultTransFilePath = sDir, .TranslationFileNameWithoutExtension = "Map", .TranslationFileExtension = ".trn", .SeperatorCharater = "|"}
        Assert.True(oTrans.ReadDatafromTranslationFile(), oTrans.ErrorMessage)
        Assert.Equal({"Corn", "Oats"}, oTrans.TranslationDatatable.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Source"))))
    End Sub

End Class
