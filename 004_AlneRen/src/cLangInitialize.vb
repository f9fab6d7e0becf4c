Imports System.IO

''' <summary>
''' Holds shared language state for the whole application, with one language and one font setting at
''' a time.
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

    Private Shared mbHideAddLangButton As Boolean = False
    Public Shared WriteOnly Property HideAddLangButton() As Boolean
        Set(ByVal value As Boolean)
            mbHideAddLangButton = value
        End Set
    End Property

    Private Shared moLangDefFormIcon As Form

    Public Shared Property LangDefFormIcon() As Form
        Get
            Return moLangDefFormIcon
        End Get
        Set(ByVal Value As Form)
            moLangDefFormIcon = Value
        End Set
    End Property

    Public Shared Property LanguageId() As String
        Get
            LanguageId = msLangId
        End Get
        Set(ByVal Value As String)
            ' Changing the id clears the loaded flag so the next GetLangString reloads. Setting
            ' the same id keeps the loaded file.
            If msLangId <> Value Then
                mbLangLoaded = False
            End If
            msLangId = Value
        End Set
    End Property

    Public Shared Property LanguageFilePath() As String
        Get
            LanguageFilePath = msLanguageFilePath
        End Get
        Set(ByVal Value As String)
            msLanguageFilePath = Value
        End Set
    End Property

    Public Shared Property ClientConfigPath() As String
        Get
            ClientConfigPath = msClientConfigPath
        End Get
        Set(ByVal Value As String)
            msClientConfigPath = Value
        End Set
    End Property

    Public Shared Property FontName() As String
        Get
            FontName = msFontName
        End Get
        Set(ByVal Value As String)
            msFontName = Value
        End Set
    End Property

    Public Shared Property FontSize() As Single
        Get
            FontSize = mnFontSize
        End Get
        Set(ByVal Value As Single)
            mnFontSize = Value
        End Set
    End Property

    Public Shared Property FontCharSet() As Single
        Get
            FontCharSet = mnFontCharSet
        End Get
        Set(ByVal Value As Single)
            mnFontCharSet = Value
        End Set
    End Property

    Public Shared Property LanguageLoaded() As Boolean
        Get
            LanguageLoaded = mbLangLoaded
        End Get
        Set(ByVal Value As Boolean)
            mbLangLoaded = Value
        End Set
    End Property

    ' '************************************************************************
    ' '*
    ' '*  Routine:		LoadLanguage
    ' '*  Purpose:	This routine will be responsible for loading the current
    ' '*				language file.
    ' '*  Returns:	[out] True if the language was successfuly loaded
    ' '*  Notes:
    ' '*
    ' '************************************************************************
    Public Shared Function LoadLanguage() As Boolean

        ' When the file fails to load, this returns False and LanguageLoaded becomes False;
        ' nothing is thrown. By default the path is the LanguageFile folder under the startup path
        ' and the language is ENG.
        If msLanguageFilePath = "" Then
            msLanguageFilePath = Application.StartupPath & "\LanguageFile"
        End If

        If msLangId = "" Then
            msLangId = "ENG"
        End If

        If True Then
            ' Each call creates a new ClsLangMaint, which replaces the one used by LanguageSetup
            ' and LanguageSelection.
            mobjLang = New ZenroMex.ClsLangMaint
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.LoadLangDefinitions()
            mobjLang.ProgramID = "AMTSUSERFBAPP"
            ' msLangId is used only if LanguageID is still empty after the definitions load.
            If mobjLang.LanguageID = "" Then
                mobjLang.LanguageID = msLangId
            End If
            mobjLang.LanguageFilePath = msLanguageFilePath
            If mobjLang.LoadLanguageFileNewFormat() = True Then
                ' After a load, the cached id and font settings follow the loaded object and may
                ' differ from what was requested.
                msLangId = mobjLang.LanguageID
                msFontName = mobjLang.FontName
                mnFontSize = mobjLang.FontSize
                mnFontCharSet = mobjLang.FontCharSet
                LoadLanguage = True
                mbLangLoaded = True
            Else
                mbLangLoaded = False
            End If
        End If
    End Function

    ' '************************************************************************
    ' '*
    ' '*  Routine:		GetLangString
    ' '*  Purpose:	This routine will return the Language string if the
    ' '*				language is configured properly.
    ' '*
    ' '*  Parameters:	[in] StrVal - The language Str Id of the string to return
    ' '*  Returns:	String
    ' '*  Notes:
    ' '*
    ' '************************************************************************
    Friend Shared Function GetLangString(ByVal sStr As String) As String

        ' Loads the language lazily on first use. While loading keeps failing, the load is retried
        ' and a log entry is written on every call.
        If mbLangLoaded = False Then
            LoadLanguage()
        End If

        If mbLangLoaded = True Then
            GetLangString = mobjLang.GetLanguageString(sStr)
        Else
            'Log errors in the applications event log
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            'return a string empty form for SSIUT because SSIUT code expects empty string
            If IsNumeric(sStr) Then
                ' Example: "15" returns "" and "Save" returns "Save". Numeric ids give an empty
                ' string when no file is loaded; any other id is returned as its own text.
                GetLangString = ""
            Else
                GetLangString = sStr
            End If
        End If
    End Function

    ' '************************************************************************
    ' '*
    ' '*  Routine:		LanguageSetup
    ' '*  Purpose:	This routine will interact with the Language setup
    ' '*           classs
    ' '*  Parameters:	[out] bChanged - True if the language settings changed
    ' '*
    ' '*  Returns:
    ' '*  Notes:
    ' '*
    ' '************************************************************************
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        ' LoadLanguage must have run first, because mobjLang is used directly; if it is Nothing,
        ' the Catch returns False. bChanged is True if the id or any font setting differs
        ' afterwards.
        Dim oClass As ZenroMex.ClsLangMaint

        Try
            LanguageSetup = True
            bChanged = False
            ' oClass refers to the same object as mobjLang, not a copy.
            oClass = mobjLang
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.ProgramID = "AMTSUSERFBAPP"
            mobjLang.LanguageID = msLangId
            If moLangDefFormIcon Is Nothing = False Then
                ' FormIcon and HideAddLangButton are set on the type itself, so they apply to
                ' every ClsLangMaint.
                ZenroMex.ClsLangMaint.FormIcon = moLangDefFormIcon
            End If

            ZenroMex.ClsLangMaint.HideAddLangButton = mbHideAddLangButton

            With oClass
                .LanguageSetup()
                .LoadLangDefinitions()
                .LoadLanguageFileNewFormat()

                ' The cached values are compared before they are overwritten, so bChanged reflects
                ' this call only.
                If (.LanguageID <> msLangId) Or (.FontName <> msFontName) Or (.FontSize <> mnFontSize) Or (.FontCharSet <> mnFontCharSet) Then
                    bChanged = True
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

    ' '************************************************************************
    ' '*
    ' '*  Routine:		LanguageSelection
    ' '*  Purpose:	This routine will interact with the Language setup
    ' '*           classsn
    ' '*  Parameters:	[out] bLangChanged - True if the language changed
    ' '*
    ' '*  Returns:
    ' '*  Notes:
    ' '*
    ' '************************************************************************
    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean
        ' Only the language id is compared here. When it changes, the file is reloaded through
        ' LoadLanguage and that result is returned. The preconditions are the same as for
        ' LanguageSetup.
        Dim oClass As ZenroMex.ClsLangMaint

        Try
            bLangChanged = False
            oClass = mobjLang
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.ProgramID = "AMTSUSERFBAPP"
            mobjLang.LanguageID = msLangId
            If moLangDefFormIcon Is Nothing = False Then
                ZenroMex.ClsLangMaint.FormIcon = moLangDefFormIcon
            End If

            With oClass
                .LanguageSelection()
                If .LanguageID <> msLangId Then
                    bLangChanged = True
                    msLangId = .LanguageID
                    ' LoadLanguage creates a new ClsLangMaint with the id set just above as its
                    ' fallback and refreshes the cached font settings.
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
