''' <summary>
''' Keeps the program's language state in shared fields and wraps a ZenroMex.ClsLangMaint that
''' supplies translated strings and font settings for the "DBModify" program. Callers set the paths
''' and LanguageId, then LoadLanguage builds the object; GetLangString triggers that load on first
''' use. LanguageSetup and LanguageSelection reuse the object LoadLanguage created, so a load must
''' come first; without one, the exception is caught and they return False.
''' </summary>
Friend Class cLangInitialize
    Private Shared mobjLang As ZenroMex.ClsLangMaint
    Private Shared msLangId As String
    Private Shared mbLangLoaded As Boolean
    Private Shared msLanguageFilePath As String
    Private Shared msClientConfigPath As String
    Private Shared msFontName As String
    Private Shared mnFontSize As Single
    Private Shared mnFontCharSet As Single

    Public Shared Property LanguageId() As String
        Get
            Return msLangId
        End Get
        Set(ByVal value As String)
            ' Only a different id clears the loaded flag, so the next GetLangString reloads;
            ' assigning the same id keeps the current strings.
            If msLangId <> value Then
                mbLangLoaded = False
            End If
            msLangId = value
        End Set
    End Property
    Public Shared Property LanguageFilePath() As String
        Get
            Return msLanguageFilePath
        End Get
        Set(ByVal value As String)
            msLanguageFilePath = value
        End Set
    End Property
    Public Shared Property ClientConfigPath() As String
        Get
            Return msClientConfigPath
        End Get
        Set(ByVal value As String)
            msClientConfigPath = value
        End Set
    End Property
    Public Shared Property FontName() As String
        Get
            Return msFontName
        End Get
        Set(ByVal value As String)
            msFontName = value
        End Set
    End Property
    Public Shared Property FontSize() As Single
        Get
            Return mnFontSize
        End Get
        Set(ByVal value As Single)
            mnFontSize = value
        End Set
    End Property
    Public Shared Property FontCharSet() As Single
        Get
            Return mnFontCharSet
        End Get
        Set(ByVal value As Single)
            mnFontCharSet = value
        End Set
    End Property
    Public Shared Property LanguageLoaded() As Boolean
        Get
            Return mbLangLoaded
        End Get
        Set(ByVal value As Boolean)
            mbLangLoaded = value
        End Set
    End Property
    ''' <summary>
    ''' Builds a new ClsLangMaint on every call. An empty path defaults to the startup folder's
    ''' LanguageFile and an empty id defaults to ENG. The fonts change only when the file loads; a
    ''' failed load clears the loaded flag.
    ''' </summary>
    Public Shared Function LoadLanguage() As Boolean
        ' Starts as False, so a failed file load returns False without an explicit assignment.
        Dim bSucceeded As Boolean

        If msLanguageFilePath = "" Then
            msLanguageFilePath = Application.StartupPath & "\LanguageFile"
        End If

        If msLangId = "" Then
            msLangId = "ENG"
        End If

        mobjLang = New ZenroMex.ClsLangMaint
        mobjLang.ClientConfigPath() = msClientConfigPath
        mobjLang.LoadLangDefinitions()
        mobjLang.ProgramID() = "DBModify"
        mobjLang.LanguageID() = msLangId
        mobjLang.LanguageFilePath = msLanguageFilePath
        If mobjLang.LoadLanguageFileNewFormat() Then
            msFontName = mobjLang.FontName
            mnFontSize = mobjLang.FontSize
            mnFontCharSet = mobjLang.FontCharSet

            bSucceeded = True
            mbLangLoaded = True
        Else
            mbLangLoaded = False
        End If

        Return bSucceeded
    End Function

    Friend Shared Function GetLangString(ByVal sStr As String) As String
        ' If the load fails, the flag stays False, so every later call tries LoadLanguage again.
        If Not mbLangLoaded Then
            LoadLanguage()
        End If

        If mbLangLoaded Then
            Return mobjLang.GetLanguageString(sStr)
        Else
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            ' Fallback when no language is loaded: a numeric key such as "1024" yields an empty
            ' string, while a text key such as "Save" is returned unchanged as its own display
            ' text.
            If IsNumeric(sStr) Then
                Return ""
            Else
                Return sStr
            End If
        End If
    End Function

    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean

        Dim bSucceeded As Boolean


        Try
            bSucceeded = True
            ' Cleared first so that a caught exception still leaves it False.
            bChanged = False
            With mobjLang
                mobjLang.ClientConfigPath() = msClientConfigPath
                mobjLang.ProgramID() = "DBModify"
                mobjLang.LanguageID() = msLangId

                .LanguageSetup()
                .LoadLangDefinitions()
                ' The result of this load is not checked, and the loaded flag is left as it was;
                ' only the values read back below matter here.
                .LoadLanguageFileNewFormat()

                ' Or does not short-circuit, so all four comparisons run; a change to any one,
                ' such as font size 9 becoming 10, sets bChanged and copies all four values into
                ' the shared fields.
                If .LanguageID() <> msLangId Or .FontName() <> msFontName Or _
                     .FontSize <> mnFontSize Or .FontCharSet <> mnFontCharSet Then
                    bChanged = True
                    msLangId = .LanguageID()
                    msFontName = .FontName
                    mnFontSize = .FontSize
                    mnFontCharSet = .FontCharSet
                End If
            End With

        Catch
            bSucceeded = False
        Finally
            ' Runs on both paths, so an exception from the library returns False instead of
            ' propagating.
            LanguageSetup = bSucceeded
        End Try
    End Function
    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean

        Dim bSucceeded As Boolean
        Dim bLangLoaded As Boolean

        Try
            bLangChanged = False
            With mobjLang
                mobjLang.ClientConfigPath() = msClientConfigPath
                mobjLang.ProgramID() = "DBModify"
                mobjLang.LanguageID() = msLangId

                ' Only the language id is compared after selection; font changes alone do not
                ' count as a change here.
                .LanguageSelection()
                If .LanguageID() <> msLangId Then
                    bLangChanged = True
                    ' The id is stored before LoadLanguage so the new object it builds loads the
                    ' chosen language; that reload replaces mobjLang.
                    msLangId = .LanguageID()
                    bLangLoaded = LoadLanguage()
                    ' A changed id whose file then fails to load reports failure, although
                    ' bLangChanged stays True.
                    bSucceeded = bLangLoaded
                Else
                    bSucceeded = True
                End If
            End With

        Catch
            bSucceeded = False
        Finally
            LanguageSelection = bSucceeded
        End Try
    End Function

End Class
