Imports System.IO
Imports Xunit
Imports LanriVex

' Four small faults, each through the program's own code: a mapping formula written with blanks in the
' feed import (006's solver), ExportXF1's path (001), the analysis import's message (002), the preview's Print (stubs/C1).
Public Class SmallFaultsTests
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "sf" & Guid.NewGuid().ToString("N"))).FullName

    ' Master Corn (source SCorn, mill M1) imported from an XF1 file with nutrient 1 at 6 and 2 at 3, its CP (1) mapped
    ' by the formula "N1 * 0.5 + N2" (6 * 0.5 + 3).
    <Fact>
    Public Sub FeedImport_MappingFormulaWithBlanksSolved()
        StartJobs()
        AddDefaultMill()
        Dim oFeeds As New cFeed_Master, i As Integer
        oFeeds.AddFeed(i, "Corn", "SCorn", "M1")
        oFeeds.FeedType(i) = "Energy"
        oFeeds.IsFeedEdited(i) = True
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
        File.WriteAllLines(Path.Combine(msDir, "feeds.TXT"), {"BIM1   " & "SCorn".PadLeft(8) & "Corn".PadRight(36) & "    0.5000      1.0000  2" & Space(8) & "20240115  3 ", "IN  1      6.0000", "IN  2      3.0000", "EI"})
        File.WriteAllLines(Path.Combine(msDir, "map.FBM"), {"CP|1|%|N1 * 0.5 + N2|" & mGlobal.GetLangString(29), "SP|2|%|*1|" & mGlobal.GetLangString(29)})
        ' As frmImportData runs it: the file loaded, Corn sent to mill M1, then mapped and saved.
        Dim oImport As New cImportExportFeeds With {.FileNameToImport = "feeds.TXT", .FilePathToImport = msDir, .ImportDataSource = mGlobal.ImportExportData.XF1}
        Assert.True(oImport.ImportFeeds(), oImport.ErrorMessage)
        Assert.True(oImport.AddMillToTransferFeed(0, "M1", False))
        oImport.MappingFileName = Path.Combine(msDir, "map.FBM")
        Assert.True(oImport.MapBrillComponentsToJALNENEXAndImport(), oImport.ErrorMessage)
        Assert.Equal({6.0, 3.0}, {CDbl(Query("SELECT CP FROM Feeds_Data_1 WHERE Name='Corn'")), CDbl(Query("SELECT SP FROM Feeds_Data_1 WHERE Name='Corn'"))})
    End Sub

    ' An imported XF1 ingredient exported to the path given to ExportXF1, with FilePath left at the import's folder.
    <Fact>
    Public Sub IngredientXF1_ExportedToTheGivenPath()
        Dim asLines() As String = {"BIP1   " & "ING1".PadLeft(8) & "Corn".PadRight(36) & "    0.5000      1.0000  1" & Space(8) & "20240115  3 ", "IN  1     12.5000", "EI"}
        File.WriteAllLines(Path.Combine(msDir, "ing.xf1"), asLines)
        Dim oIngredients As New JalnoVan.cIngredientImportExport With {.FilePath = msDir, .FileName = "ing.xf1", .FileFormat = JalnoVan.cIngredientImportExport.FileFormatType.XF1, .LogFileName = Path.Combine(msDir, "ing.log")}
        Assert.True(oIngredients.ImportFile())
        Assert.True(oIngredients.ExportXF1(Path.Combine(msDir, "out.xf1")))
        Assert.Equal(asLines, File.ReadAllLines(Path.Combine(msDir, "out.xf1")))
    End Sub

    ' frmImportAnalysis loads a .xml file that is not XML and a .jalnenex_fa file of another kind: each error box says
    ' the file is not a lab analysis.
    <Fact>
    Public Sub ImportAnalysis_OtherFilesRefusedWithMessage()
        StartJobs()
        File.WriteAllText(Path.Combine(msDir, "notes.xml"), "Notes")
        File.WriteAllText(Path.Combine(msDir, "notes.jalnenex_fa"), "<Notes/>")
        For Each sFile As String In Directory.GetFiles(msDir)
            Using oForm As New TalriLio.frmImportAnalysis
                oForm.Show()
                Assert.Equal({"DialogForm[]", "MessageBoxForm[" & mGlobal.GetLangString(180) & sFile & "]"},
                             Answered(Sub() CType(Field(oForm, "mnuLoadAnalysis"), ToolStripItem).PerformClick(), Sub(f) Reply(f, DialogResult.OK, sFile, "Open")))
            End Using
        Next
    End Sub

    ' The user log report's preview: its Print button hands the document to a PrintDocument, which refuses here, where
    ' no printer is installed.
    <Fact>
    Public Sub ReportPreview_PrintButtonPrints()
        StartJobs()
        Assert.True(cInit.UserLog.SaveToLog())
        Dim oError As Exception = Nothing
        Using oForm As New TalriLio.frmUserLogReport
            oForm.Show()
            Answered(Sub() Invoke(oForm, "mnuShowReport_Click"), Sub(f)
                                                                     oError = Record.Exception(Sub() Field(f, "C1PrintPreview").ToolBars.File.Print.PerformClick())
                                                                     f.Close()
                                                                     f.Dispose()
                                                                 End Sub)
        End Using
        Assert.IsType(Of Drawing.Printing.InvalidPrinterException)(oError)
    End Sub
End Class
