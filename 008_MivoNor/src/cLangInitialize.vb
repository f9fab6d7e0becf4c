Imports ZenroMex


Public Class cLangInitialize

#Region "Private Member Variables"
    ''' <summary>
    ''' All state is Shared, so every section and report in the process uses the same language and
    ''' font settings.
    ''' </summary>
    Private Shared mobjLang As ClsLangMaint
    Private Shared msLangId As String
    Private Shared mbLangLoaded As Boolean
    Private Shared msLanguageFilePath As String
    Private Shared msClientConfigPath As String
    Private Shared msFontName As String
    Private Shared mnFontSize As Single
    Private Shared mnFontCharSet As Single
#End Region
#Region "Public Properties"
    Public Shared Property LanguageId() As String
        Get
            Return msLangId
        End Get
        Set(ByVal sLangId As String)
            If msLangId <> sLangId Then
                ' Changing the id forces the next GetLangString call to reload the language file.
                mbLangLoaded = False
            End If
            msLangId = sLangId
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
        Set(ByVal Value As String)
            msClientConfigPath = Value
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
        Set(ByVal Value As Boolean)
            mbLangLoaded = Value
        End Set
    End Property
#End Region
#Region "Public Methods"
    Public Shared Function LoadLanguage() As Boolean
        Dim bSuccess As Boolean


        If msLanguageFilePath = "" Then
            ' Defaults: the LanguageFile folder under the application start-up path, and language
            ' "ENG".
            msLanguageFilePath = Application.StartupPath() & "\LanguageFile"
        End If

        If msLangId = "" Then
            msLangId = "ENG"
        End If
        bSuccess = True

        If bSuccess = True Then
            ' Set up the Language Class
            mobjLang = New ClsLangMaint
            ' ClientConfigPath must be set before LoadLangDefinitions is called.
            mobjLang.ClientConfigPath = msClientConfigPath ' This needs to set by parent application or get against Operator ID
            mobjLang.LoadLangDefinitions()
            ' Set various properties - ProgramId, LanguageID, LanguageFilePath
            mobjLang.ProgramID = "SSIREPT"
            mobjLang.LanguageID = msLangId
            mobjLang.LanguageFilePath = msLanguageFilePath

            ' Load the language
            bSuccess = mobjLang.LoadLanguageFileNewFormat()
            If bSuccess = True Then
                ' Store the font so that can access it if need to 
                ' (in printer/export migration code)
                msFontName = mobjLang.FontName
                ' The font is stored only when loading succeeds; on failure the return value stays
                ' False and the previous font values are kept.
                mnFontSize = mobjLang.FontSize
                mnFontCharSet = mobjLang.FontCharSet
                LoadLanguage = True
                mbLangLoaded = True
            Else
                mbLangLoaded = False
            End If
        End If

    End Function

    Friend Shared Function GetLangString(ByVal sStr As String) As String

        ' Loading is lazy; while it keeps failing, every call retries the load and writes a log
        ' entry.
        If mbLangLoaded = False Then
            LoadLanguage()
        End If

        ' Check we loaded language 1st time
        If mbLangLoaded Then
            GetLangString = mobjLang.GetLanguageString(sStr)
        Else
            ' Really only get here if the language file location is invalid...
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            ' Callers pass numeric ids such as 299, which become "299", so a failed load yields
            ' empty error messages rather than bare ids.
            If IsNumeric(sStr) Then
                ' Don't want to just display any message ID, so return something
                Return ""
            Else
                Return sStr
            End If
        End If

    End Function
    ''' <summary>
    ''' Needs mobjLang from a previous LoadLanguage; if it is Nothing the exception is caught and
    ''' False is returned with bChanged False.
    ''' </summary>
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        Try
            ' Function to initialise the language
            LanguageSetup = True
            bChanged = False
            Dim objLang As ClsLangMaint
            ' objLang and mobjLang refer to the same object.
            objLang = mobjLang
            ' Set various properties - ProgramId, LanguageID, LanguageFilePath
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.ProgramID = "SSIREPT"
            mobjLang.LanguageID = msLangId


            ' Now, do the language setup
            objLang.LanguageSetup()
            objLang.LoadLangDefinitions()
            objLang.LoadLanguageFileNewFormat()
            ' If the language has changed, then bChanged is true
            ' objLang still retains the existing language until we do the next statement, 
            ' so we can test to see if it has changed
            If objLang.LanguageID <> msLangId Or objLang.FontName <> msFontName _
             Or objLang.FontSize <> mnFontSize Or objLang.FontCharSet <> mnFontCharSet Then
                ' The stored id and font are replaced only when something differs, so bChanged
                ' stays False on an unchanged reload.
                bChanged = True
                ' Store the current language settings
                msLangId = objLang.LanguageID
                msFontName = objLang.FontName
                mnFontSize = objLang.FontSize
                mnFontCharSet = objLang.FontCharSet
            End If
            objLang = Nothing
        Catch
            LanguageSetup = False
        End Try

    End Function
    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean
        Try
            ' Function to select the language 
            bLangChanged = False
            ' Local reference to the language object
            Dim objLang As ClsLangMaint
            objLang = mobjLang
            ' Set various properties - ProgramId, LanguageID, LanguageFilePath
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.ProgramID = "SSIREPT"
            mobjLang.LanguageID = msLangId


            ' Any exception here is swallowed and reported only as a False return.
            objLang.LanguageSelection()

            If objLang.LanguageID <> msLangId Then
                bLangChanged = True
                ' The language has changed, so store the new ID
                msLangId = objLang.LanguageID
                ' A new language creates a fresh ClsLangMaint through LoadLanguage; the result
                ' reflects whether that file loaded.
                LanguageSelection = LoadLanguage()
            Else
                LanguageSelection = True
            End If
            objLang = Nothing

        Catch
            LanguageSelection = False
        End Try

    End Function

#End Region

End Class
