Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZenroMex

' The language editor's Export to .xls and the import dialog's Accept, with PriroZo's cExcelClass as
' ClsLangMaint.ExcelExport and the Excel stand-in (stubs/Excel) under it.
Public Class ExcelTests
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' Runs a form's private handler or routine.
    Private Shared Sub Run(ByVal oForm As Form, ByVal sName As String, ParamArray aoArgs() As Object)
        oForm.GetType().GetMethod(sName, Flags).Invoke(oForm, If(aoArgs.Length = 0, {oForm, EventArgs.Empty}, aoArgs))
    End Sub

    Private Shared Function Ctl(ByVal oForm As Form, ByVal sName As String) As Object
        Return oForm.GetType().GetProperty(sName, Flags).GetValue(oForm)
    End Function

    Private Shared Function Msg(ByVal iId As Short, ByVal sText As String) As ClsLangMaint.MessageRcd
        Return New ClsLangMaint.MessageRcd With {.MessageID = iId, .MessageDate = Now, .Message = sText.ToCharArray}
    End Function

    <Fact>
    Public Sub ExportsLanguageFileToXlsAndImportsItBack()
        Dim sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "xl" & Guid.NewGuid().ToString("N"))).FullName
        Dim sXls As String = Path.Combine(Application.StartupPath, "XTENG.xls")
        File.Delete(sXls)
        Dim oSource As New ClsLangMaint With {.ProgramID = "XT", .LanguageFile = Path.Combine(sDir, "XTENG.LANG"), .Messages = {Nothing, Msg(1, "Open file"), Msg(2, "Zürich 007")}}
        oSource.mbCreateNewFile = True
        Assert.True(oSource.SaveLanguageFile())
        ClsLangMaint.ExcelExport = New PriroZo.cExcelClass

        ' The timer closes any message box the forms show (Accept ends with one).
        Using oTimer As New Timer With {.Interval = 200, .Enabled = True}, oEditor As New frmLangMaint, oImport As New frmImport
            AddHandler oTimer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot oEditor).ToList.ForEach(Sub(f) f.Close())
            oEditor.Show()
            Run(oEditor, "ReadFile", "XT", "ENG", sDir, False)
            Run(oEditor, "mnuExport_Click")
            Assert.True(File.Exists(sXls))

            CType(Ctl(oImport, "lblExcelFileDisplay"), Label).Text = sXls
            CType(Ctl(oImport, "txtExcelCol"), TextBox).Text = "A"
            CType(Ctl(oImport, "rdbNew"), RadioButton).Checked = True
            CType(Ctl(oImport, "txtTargetLangPath"), TextBox).Text = Path.Combine(sDir, "XUENG.LANG")
            Run(oImport, "mnuAccept_Click")

            Dim oResult As New ClsLangMaint With {.ProgramID = "XU", .LanguageID = "ENG", .LanguageFilePath = sDir}
            Assert.True(oResult.LoadLanguageFileNewFormat())
            Assert.Equal({"Open file", "Zürich 007", ""}, {oResult.GetLanguageString("1"), oResult.GetLanguageString("2"), oResult.GetLanguageString("3")})
        End Using
        File.Delete(sXls)
        File.Delete(Path.Combine(Application.StartupPath, "LanguageImport.Log"))
    End Sub

    ' Saving over an existing file that may not be overwritten fails and leaves the file as it was.
    <Fact>
    Public Sub SaveOverFileNotToBeOverwritten_KeepsTheFile()
        Dim sXls As String = Path.Combine(Path.GetTempPath(), "keep" & Guid.NewGuid().ToString("N") & ".xls")
        File.WriteAllText(sXls, "mine")
        Dim oExcel As New cExcel With {.ExcelExportPath = sXls, .Overwrite = "False"}
        Dim oSet As New DataSet
        oSet.Tables.Add("t").Columns.Add("A")
        Assert.False(oExcel.SendDataToExcel(oSet, 1, 1, cExcel.EnumExcelExportOptions.SaveOnly))
        Assert.Equal("mine", File.ReadAllText(sXls))
        File.Delete(sXls)
    End Sub

    ' Saved with the default options (no data types applied) the export succeeds and the sheet holds the rows.
    <Fact>
    Public Sub SaveWithDefaultOptions_WritesTheRows()
        Dim sXls As String = Path.Combine(Path.GetTempPath(), "def" & Guid.NewGuid().ToString("N") & ".xls")
        Dim oExcel As New cExcel With {.ExcelExportPath = sXls}
        oExcel.LangNames(0) = "English"
        oExcel.LangNames(1) = ""
        Dim oSet As New DataSet
        oSet.Tables.Add("t").Columns.Add("ID")
        oSet.Tables(0).Columns.Add("Message")
        oSet.Tables(0).Rows.Add("1", "Open file")
        Assert.True(oExcel.SendDataToExcel(oSet, 1, 1, cExcel.EnumExcelExportOptions.SaveOnly), oExcel.ErrorMessage)
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(sXls).Worksheets(1)
        Assert.Equal("Open file", "" & oSheet.Cells(1, 2).Value)
        File.Delete(sXls)
    End Sub

    ' Two tables sent from row 2, column B with their header lines, by cExcel with data types (the first table has
    ' no text column) and by cExcelClass: both fill column B, the second table below the first.
    <Fact>
    Public Sub TwoTablesFromRowTwoColumnB_SecondBelowFirst()
        Dim oSet As New DataSet
        oSet.Tables.Add("a").Columns.Add("N", GetType(Integer))
        oSet.Tables(0).Rows.Add(7)
        oSet.Tables.Add("b").Columns.Add("Code")
        oSet.Tables(1).Rows.Add("007")
        Dim asXls() As String = {"two", "twoc"}.Select(Function(s) Path.Combine(Path.GetTempPath(), s & Guid.NewGuid().ToString("N") & ".xls")).ToArray
        Dim oExcel As New cExcel With {.ExcelExportPath = asXls(0)}
        oExcel.LangNames(0) = "English"
        oExcel.LangNames(1) = ""
        Assert.True(oExcel.SendDataToExcel(oSet, 2, 2, cExcel.EnumExcelExportOptions.SaveOnly, True, False, True), oExcel.ErrorMessage)
        Dim oClass As New PriroZo.cExcelClass With {.ExcelExportPath = asXls(1)}
        Assert.True(oClass.SendDataToExcel(oSet, 2, 2, PriroZo.cExcelClass.EnumExcelExportOptions.SaveOnly, True), oClass.ErrorMessage)
        For Each sXls As String In asXls
            Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(sXls).Worksheets(1)
            Assert.Equal({"N", "7", "Code", "007"}, Enumerable.Range(2, 4).Select(Function(r) Trim("" & oSheet.Cells(r, 2).Value)))
            File.Delete(sXls)
        Next
    End Sub
    ' cExcelClass in one session: a 2-D array sent to row 2, column C fills C2:D3, and the two date formats
    ' keep a date a date.
    <Fact>
    Public Sub ExcelClass_ArrayAtStartColumnAndDateFormats()
        Dim oClass As New PriroZo.cExcelClass
        Assert.True(oClass.InitExcel(), oClass.ErrorMessage)
        oClass.SendDataToExcel(New Object(,) {{"a", "b"}, {"c", "d"}}, 2, 3)
        oClass.RangeFormat = PriroZo.cExcelClass.XLCellFormat.Date_Format
        oClass.PutValueInCell(1, 1, #2/14/2027#)
        oClass.RangeFormat = PriroZo.cExcelClass.XLCellFormat.Date_Format_Short
        oClass.PutValueInCell(1, 2, #2/14/2027#)
        Dim oCells As Object = oClass.XlsWorkSheet.Cells
        Assert.Equal({"a", "b", "c", "d"}, {oCells(2, 3).Value, oCells(2, 4).Value, oCells(3, 3).Value, oCells(3, 4).Value})
        Assert.Equal({#2/14/2027#, #2/14/2027#}, {oCells(1, 1).Value, oCells(1, 2).Value})
        oClass.EndExcel()
    End Sub

    ' cExcelClass: FastExport writes a file that did not exist yet; an import of a sheet the file lacks and a save
    ' with no path fail and leave the caller's culture as it was.
    <Fact>
    Public Sub ExcelClass_FastExportToNewFileAndFailuresKeepCulture()
        Dim sTxt As String = Path.Combine(Path.GetTempPath(), "fx" & Guid.NewGuid().ToString("N") & ".txt")
        Dim oClass As New PriroZo.cExcelClass
        oClass.FastExport(sTxt, New Object(,) {{"ID", "Message"}, {"1", "Open file"}}, 2)
        Assert.Equal({"ID" & vbTab & "Message" & vbTab, "1" & vbTab & "Open file" & vbTab}, File.ReadAllLines(sTxt))
        File.Delete(sTxt)
        Dim sXls As String = Path.ChangeExtension(sTxt, ".xls")
        Call New Microsoft.Office.Interop.Excel.Application().Workbooks.Add().Worksheets(1).SaveAs(sXls)
        Dim oCulture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.False(oClass.FastImport(sXls, Nothing, 2))
            Assert.False(oClass.SendDataToExcel(New DataSet, 1, 1, PriroZo.cExcelClass.EnumExcelExportOptions.SaveOnly))
            Assert.Equal("de-DE", Globalization.CultureInfo.CurrentCulture.Name)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCulture
            File.Delete(sXls)
        End Try
    End Sub
End Class
