''' <summary>
''' Shared language state for the whole library: one language id, file path and font set, loaded
''' lazily on the first string lookup.
''' </summary>
Public Class cLangInitialize
    Private Shared mobjLang As ZenroMex.ClsLangMaint
    Private Shared msLangId As String
    Private Shared mbLangLoaded As Boolean
    Private Shared msLanguageFilePath As String         'The path to the language
    Private Shared msClientConfigPath As String         'The path including the client id
    Private Shared msFontName As String                 'The Font Name
    Private Shared mnFontSize As Single                 'Font size
    Private Shared mnFontCharSet As Single              'Character set

    Public Shared Property LanguageId() As String
        Get
            Return msLangId
        End Get
        Set(ByVal value As String)
            ' Only a different id clears the loaded flag, so the next GetLangString reloads;
            ' assigning the same id keeps the strings already loaded.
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
        Set(ByVal Value As String)
            msLanguageFilePath = Value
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

        Set(ByVal Value As String)
            msFontName = Value
        End Set
    End Property

    Public Shared Property FontSize() As Single
        Get
            Return mnFontSize
        End Get
        Set(ByVal Value As Single)
            mnFontSize = Value
        End Set
    End Property

    Public Shared Property FontCharSet() As Single
        Get
            Return mnFontCharSet
        End Get
        Set(ByVal Value As Single)
            mnFontCharSet = Value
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
    ''' Empty path and id fall back to the LanguageFile folder under the startup path and "ENG".
    ''' Returns True only when the file loads. On failure the result is False, the loaded flag is
    ''' cleared and the font settings keep their old values, as mobjLang has already been replaced.
    ''' </summary>
    Public Shared Function LoadLanguage() As Boolean
        If msLanguageFilePath = "" Then
            msLanguageFilePath = Application.StartupPath & "\LanguageFile"
        End If
        If msLangId = "" Then
            msLangId = "ENG"
        End If
        mobjLang = New ZenroMex.ClsLangMaint
        mobjLang.ClientConfigPath = msClientConfigPath
        mobjLang.LoadLangDefinitions()
        mobjLang.ProgramID = "SSIREPT"
        mobjLang.LanguageID = msLangId
        mobjLang.LanguageFilePath = msLanguageFilePath
        If mobjLang.LoadLanguageFileNewFormat Then
            msFontName = mobjLang.FontName
            mnFontSize = mobjLang.FontSize
            mnFontCharSet = mobjLang.FontCharSet
            LoadLanguage = True
            mbLangLoaded = True
        Else
            mbLangLoaded = False
        End If

    End Function

    ''' <summary>
    ''' While loading fails, every call retries the load and writes a log entry. A numeric key
    ''' then yields an empty string; any other key is returned as given.
    ''' </summary>
    Friend Shared Function GetLangString(ByVal sStr As String) As String

        'The 1st time a language has to be used, need to load the requested language.

        If mbLangLoaded = False Then
            LoadLanguage()
        End If
        If mbLangLoaded Then
            GetLangString = mobjLang.GetLanguageString(sStr)
        Else
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            If IsNumeric(sStr) Then
                GetLangString = ""
            Else
                GetLangString = sStr
            End If
        End If

    End Function

    ''' <summary>
    ''' Needs mobjLang from an earlier LoadLanguage; without it the member access throws and the
    ''' function returns False. bChanged is True only when the id or any font setting differs
    ''' after the dialog.
    ''' </summary>
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        'Purpose ouput a Language setup screen 

        Try
            LanguageSetup = True
            bChanged = False
            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath
                mobjLang.ProgramID = "SSIREPT"
                mobjLang.LanguageID = msLangId
                Call .LanguageSetup()

                ' Reloaded after the dialog so the values compared below are the ones just
                ' chosen.
                .LoadLangDefinitions()
                .LoadLanguageFileNewFormat()

                '  If changed then store the new settings
                If .LanguageID <> msLangId Or .FontName <> msFontName _
                    Or .FontSize <> mnFontSize Or .FontCharSet <> mnFontCharSet Then
                    bChanged = True
                    ' The field is set directly, bypassing LanguageId, so the loaded flag is
                    ' not cleared; mobjLang has already loaded the file for this id.
                    msLangId = .LanguageID
                    msFontName = .FontName
                    mnFontSize = .FontSize
                    mnFontCharSet = .FontCharSet
                End If
            End With
        Catch
            LanguageSetup = False
        End Try
    End Function
    ''' <summary>
    ''' Same mobjLang precondition as LanguageSetup. A new id triggers LoadLanguage, whose
    ''' result is returned; an unchanged id returns True without reloading.
    ''' </summary>
    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean
        'Purpose ouput a Language selection box, select a laguage 

        Try
            bLangChanged = False

            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath
                mobjLang.ProgramID = "SSIREPT"
                mobjLang.LanguageID = msLangId
                .LanguageSelection()

                If .LanguageID <> msLangId Then
                    bLangChanged = True
                    msLangId = .LanguageID
                    LanguageSelection = LoadLanguage()
                Else
                    LanguageSelection = True
                End If
            End With


        Catch
            LanguageSelection = False
        End Try
    End Function
End Class
