Imports Xunit

''' <summary>
''' The English language files the build writes into LanguageFile\ load through ZenroMex.ClsLangMaint,
''' the loader behind every part's GetLangString, and give the shipped texts.
''' </summary>
Public Class LanguageTests

    ''' <summary>iLastId is the highest id of the file; the id after it gives "".</summary>
    <Theory>
    <InlineData("GENUT", 23, "Color Settings", 194, "For Import")>
    <InlineData("AMTSAPP", 100, "All", 1080, "Country")>
    <InlineData("AMTSDLL", 28, "General", 345, "Error while reading or saving the user's permissions.")>
    <InlineData("DBModify", 1, "Database Modify", 140, "No")>
    <InlineData("EXSOL", 103, "Division by zero.", 126, "does not start with a valid character.")>
    <InlineData("SSIREPT", 51, "Report Setup", 430, "Tabloid")>
    <InlineData("AMTSUSERFBAPP", 1, "*** 1", 15, "No feed names need to be updated.")>
    Public Sub ShippedFileLoadsWithItsTexts(sProgramId As String, iId As Integer, sText As String, iLastId As Integer, sLastText As String)
        Dim sPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(LanguageTests).Assembly.Location), "LanguageFile")
        ' Without the file ClsLangMaint would stop at its "Language File Not Found" box, so check first.
        Assert.True(IO.File.Exists(IO.Path.Combine(sPath, sProgramId & "ENG.LANG")))
        Dim oLang As New ZenroMex.ClsLangMaint
        oLang.ProgramID = sProgramId
        oLang.LanguageID = "ENG"
        oLang.LanguageFilePath = sPath
        Assert.True(oLang.LoadLanguageFileNewFormat())
        Assert.Equal(sText, oLang.GetLanguageString(CStr(iId)))
        Assert.Equal(sLastText, oLang.GetLanguageString(CStr(iLastId)))
        Assert.Equal("", oLang.GetLanguageString(CStr(iLastId + 1)))
    End Sub

End Class
