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

    ''' <summary>
    ''' A language's file with fewer messages than the English one (here GENUT's first 30) gets the rest from the
    ''' English file, and their texts are found like its own.
    ''' </summary>
    <Fact>
    Public Sub ShorterLanguageFileTakesTheRestFromEnglish()
        Dim sPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(LanguageTests).Assembly.Location), "LanguageFile")
        Dim sDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName
        IO.File.Copy(IO.Path.Combine(sPath, "GENUTENG.LANG"), IO.Path.Combine(sDir, "GENUTENG.LANG"))
        Dim oEnglish As New ZenroMex.ClsLangMaint With {.ProgramID = "GENUT", .LanguageID = "ENG", .LanguageFilePath = sDir}
        Try
            Assert.True(oEnglish.LoadLanguageFileNewFormat())
            Dim aoMessages() As ZenroMex.ClsLangMaint.MessageRcd = oEnglish.Messages
            ReDim Preserve aoMessages(30)
            oEnglish.Messages = aoMessages
            oEnglish.LanguageFile = IO.Path.Combine(sDir, "GENUTFRA.LANG")
            Assert.True(oEnglish.SaveLanguageFile())
            Dim oLang As New ZenroMex.ClsLangMaint With {.ProgramID = "GENUT", .LanguageID = "FRA", .LanguageFilePath = sDir}
            Assert.True(oLang.LoadLanguageFileNewFormat())
            Assert.Equal({"Color Settings", "For Import"}, {oLang.GetLanguageString("23"), oLang.GetLanguageString("194")})
        Finally
            ' Language id and path are shared by every ClsLangMaint.
            oEnglish.LanguageID = "ENG"
            oEnglish.LanguageFilePath = sPath
        End Try
    End Sub

End Class
