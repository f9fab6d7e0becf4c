Imports System.IO
Imports Xunit
Imports ZenroMex

' The language editor used by a caller as README's example has it, on a copy of the shipped
' AMTSAPPENG.LANG.
Public Class LanguageEditorTests

    ' ShowEditor; File > Open, id 1's text edited and saved, Export to .xls, id 4's text changed in the sheet,
    ' File > Close, Import merged back; Exit closes the editor, and a fresh ClsLangMaint reads both texts.
    <Fact>
    Public Sub Editor_OpenEditSaveExportImportExit()
        ' Each run gets its own GUID-named temp folder, so saving the copied language file never
        ' touches the shipped one or another run's copy.
        Dim sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        ' The export is written to the startup folder under the language file's base name with
        ' .xls, not into sDir. That is why sXls is built from Application.StartupPath.
        Dim sLang As String = Path.Combine(sDir, "AMTSAPPENG.LANG"), sXls As String = Path.Combine(Application.StartupPath, "AMTSAPPENG.xls")
        ' sPick is the path any file dialog is answered with. It starts at sLang for File > Open.
        ' bClosedByExit keeps whether the editor had already closed when the Exit click returned.
        Dim sPick As String = sLang, bClosed, bClosedByExit As Boolean, aoForms As New List(Of Form)
        File.Copy(Path.Combine(Application.StartupPath, "LanguageFile", "AMTSAPPENG.LANG"), sLang)
        ' Removing a sheet left by an earlier run makes sure the workbook opened below is the one
        ' this run exports.
        File.Delete(sXls)
        ' ExcelExport is set through the class name, so every ClsLangMaint, including the one
        ' ShowEditor uses, exports through this object.
        ClsLangMaint.ExcelExport = New PriroZo.cExcelClass
        ' The callback gets each form passed to it. It keeps them all for disposal and picks its
        ' answer by the form's type name.
        Answered(Sub() Call New ClsLangMaint().ShowEditor(), Sub(f)
                                                                 aoForms.Add(f)
                                                                 Select Case f.GetType().Name
                                                                     Case "frmLangMaint"
                                                                         Field(f, "OpenToolStripMenuItem").PerformClick()
                                                                         ' Row 0, column 2 holds the text of id 1, the id
                                                                         ' read back at the end.
                                                                         TypeIn(Field(f, "grdLanguage"), 0, 2, "Import prices from a CSV file")
                                                                         Field(f, "SaveToolStripMenuItem").PerformClick()
                                                                         Field(f, "mnuExport").PerformClick()
                                                                         Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(sXls).Worksheets(1)
                                                                         ' This finds the first of rows 1 to 9 whose column A
                                                                         ' reads 4 and writes the new text into column B.
                                                                         ' Concatenating with "" turns an empty cell's
                                                                         ' Nothing into "". If no row in that range matches,
                                                                         ' First throws.
                                                                         oSheet.Cells(Enumerable.Range(1, 9).First(Function(r) "4".Equals("" & oSheet.Cells(r, 1).Value)), 2) = "Kind of feed"
                                                                         oSheet.SaveAs(sXls)
                                                                         Field(f, "CloseToolStripMenuItem").PerformClick()
                                                                         Field(f, "mnuImport").PerformClick()
                                                                         ' The handler is added only now, so bClosed can only
                                                                         ' be set by the Exit click that follows.
                                                                         AddHandler f.FormClosed, Sub() bClosed = True
                                                                         Field(f, "ExitToolStripMenuItem").PerformClick()
                                                                         ' The flag is read straight after the click, so it
                                                                         ' is True only if the form closed during Exit
                                                                         ' itself.
                                                                         bClosedByExit = bClosed
                                                                     Case "frmImport"
                                                                         ' The DialogForm case answers with whatever sPick
                                                                         ' holds when the dialog appears, so sPick is set
                                                                         ' before each select click.
                                                                         sPick = sXls
                                                                         Invoke(f, "btnSelectFile_Click")
                                                                         Field(f, "rdbMerge").Checked = True
                                                                         ' sPick is switched back so the existing language
                                                                         ' file picked is the edited copy, not the sheet.
                                                                         sPick = sLang
                                                                         Invoke(f, "btnSelectExistingLangFile_Click")
                                                                         ' Column A is where the export put the ids, as the
                                                                         ' search in the sheet shows.
                                                                         Field(f, "txtExcelCol").Text = "A"
                                                                         Field(f, "chkDisplay").Checked = True
                                                                         Field(f, "mnuAccept").PerformClick()
                                                                         Field(f, "mnuClose").PerformClick()
                                                                     Case "DialogForm"
                                                                         Reply(f, DialogResult.OK, sPick, "Open")
                                                                     Case Else
                                                                         ' Every other form, such as a message box, is
                                                                         ' confirmed with OK.
                                                                         Reply(f, DialogResult.OK)
                                                                 End Select
                                                             End Sub)
        aoForms.ForEach(Sub(f) f.Dispose()) ' Mono's finalizer of an undisposed dialog can crash the run's exit
        ' A new instance reads AMTSAPPENG.LANG from sDir on disk, so the checks see what was saved
        ' rather than the editor's memory.
        Dim oRead As New ClsLangMaint With {.ProgramID = "AMTSAPP", .LanguageID = "ENG", .LanguageFilePath = sDir}
        Assert.True(oRead.LoadLanguageFileNewFormat())
        Assert.Equal({"Import prices from a CSV file", "Kind of feed", "True"}, {oRead.GetLanguageString("1"), oRead.GetLanguageString("4"), CStr(bClosedByExit)})
        File.Delete(sXls)
        ' The log in the startup folder goes with the sheet, so later runs start from the same
        ' folder.
        File.Delete(Path.Combine(Application.StartupPath, "LanguageImport.Log"))
    End Sub

    ' In language setup a language with its own character set, only renamed and accepted, keeps that character set.
    <Fact>
    Public Sub LanguageSetup_RenameKeepsCharacterSet()
        ' Only the name of app.exe matters here. ClientConfigPath takes the exe path, and the
        ' settings are read from and written back to the .config beside it.
        Dim sExe As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName, "app.exe")
        File.WriteAllText(sExe, "")
        ' Language 2 alone has its own font name, size and character set. Rename must leave those
        ' three untouched.
        File.WriteAllText(sExe & ".config", "<configuration><appSettings><add key=""LangId1"" value=""ENG""/><add key=""LangName1"" value=""English""/>" &
            "<add key=""LangId2"" value=""RUS""/><add key=""LangName2"" value=""Russian""/><add key=""FontName2"" value=""Arial""/>" &
            "<add key=""FontSize2"" value=""9""/><add key=""FontCharSet2"" value=""204""/></appSettings></configuration>")
        Answered(Sub() Call New ClsLangMaint With {.ClientConfigPath = sExe}.LanguageSetup(), Sub(f)
                                                                                                  ' Russian is chosen by its display name, which
                                                                                                  ' selects language 2's entries.
                                                                                                  Field(f, "cboLanguage").Text = "Russian"
                                                                                                  Field(f, "txtLangName").Text = "Russisch"
                                                                                                  CType(Field(f, "mnuAccept"), ToolStripItem).PerformClick()
                                                                                              End Sub)
        Dim sConfig As String = File.ReadAllText(sExe & ".config")
        Assert.Contains("""LangName2"" value=""Russisch""", sConfig)
        ' The character set must still read 204 after the rename is accepted and written back.
        Assert.Contains("""FontCharSet2"" value=""204""", sConfig)
    End Sub
End Class
