''' <summary>
''' Build step: MakeLang &lt;text folder&gt; &lt;output folder&gt;. Each &lt;ProgramID&gt;&lt;LangId&gt;.txt holds
''' lines "id&lt;TAB&gt;text"; it becomes &lt;ProgramID&gt;&lt;LangId&gt;.LANG, written by ClsLangMaint.SaveLanguageFile.
''' </summary>
Module MakeLang

    Function Main(ByVal sArgs() As String) As Integer
        IO.Directory.CreateDirectory(sArgs(1))
        For Each sTextFile As String In IO.Directory.GetFiles(sArgs(0), "*.txt")
            Dim sName As String = IO.Path.GetFileNameWithoutExtension(sTextFile)
            Dim oTexts As New SortedDictionary(Of Integer, String)
            For Each sLine As String In IO.File.ReadAllLines(sTextFile)
                If sLine.Trim() = "" Then Continue For
                Dim sParts() As String = sLine.Split(ControlChars.Tab)
                oTexts.Add(CInt(sParts(0)), sParts(1).Trim())
            Next
            Dim oMessages(oTexts.Keys.Max()) As ZenroMex.ClsLangMaint.MessageRcd
            Dim oSeen As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For iId As Integer = 1 To oMessages.Length - 1
                ' An id the program never asks for gets the text the loader gives a blank record.
                Dim sText As String = If(oTexts.ContainsKey(iId), oTexts(iId), "*** " & iId)
                ' The loader keeps ENG texts in a unique, case-insensitive column of 80 characters.
                If sText = "" Or sText.Length > 80 Or Not oSeen.Add(sText) Then
                    Console.Error.WriteLine(sTextFile & ": id " & iId & ": text blank, too long or repeated: " & sText)
                    Return 1
                End If
                oMessages(iId).MessageID = CShort(iId)
                oMessages(iId).MessageDate = Date.Today
                oMessages(iId).Message = sText.ToCharArray()
            Next
            Dim oLang As New ZenroMex.ClsLangMaint
            oLang.ProgramID = sName.Substring(0, sName.Length - 3)
            oLang.mbCreateNewFile = True
            oLang.mnVersionNo = 1
            oLang.Messages = oMessages
            oLang.LanguageFile = IO.Path.Combine(sArgs(1), sName & ".LANG")
            If Not oLang.SaveLanguageFile() Then
                Console.Error.WriteLine(sTextFile & ": could not write " & sName & ".LANG")
                Return 1
            End If
        Next
        Return 0
    End Function

End Module
