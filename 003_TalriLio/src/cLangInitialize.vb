' Holds the process-wide language settings in shared fields and wraps one language maintenance
' object used for text lookups and font details. LoadLanguage builds a fresh maintenance object
' from the stored path, language id and config path, filling in defaults for the first two. On
' success it copies the language id and font back into the shared fields. GetLangString loads on
' demand whenever the loaded flag is clear, so setting a different LanguageId forces a reload on
' the next lookup. LanguageSetup and LanguageSelection reuse the object made by LoadLanguage, so
' LoadLanguage must have run first.
Option Strict Off
Option Explicit On 

Imports ZenroMex

Public Class cLangInitialize
    ''' <summary>
    ''' Replaced by a new instance on each LoadLanguage call and stays Nothing until the first one.
    ''' </summary>
    Private Shared mobjLang As ClsLangMaint
    Private Shared msLangId As String
    ''' <summary>
    ''' Cleared whenever the language id changes or a load fails, and checked by GetLangString
    ''' before each lookup.
    ''' </summary>
    Private Shared mbLangLoaded As Boolean
    Private Shared msLanguageFilePath As String
    Private Shared msClientConfigPath As String
    Private Shared msFontName As String
    Private Shared mnFontSize As Single
    Private Shared mnFontCharSet As Single
    Private Shared moLangDefFormIcon As System.Windows.Forms.Form
    ''' <summary>
    ''' Handed to the maintenance class only by LanguageSetup, not by LanguageSelection.
    ''' </summary>
    Private Shared mbHideAddLangButton As Boolean = False

    Public Shared WriteOnly Property HideAddLangButton() As Boolean
        Set(ByVal value As Boolean)
            mbHideAddLangButton = value
        End Set
    End Property

    Public Shared Property LangDefFormIcon() As System.Windows.Forms.Form
        Get
            Return moLangDefFormIcon
        End Get
        Set(ByVal Value As System.Windows.Forms.Form)
            moLangDefFormIcon = Value
        End Set
    End Property
    Public Shared Property LanguageId() As String
        Get
            LanguageId = msLangId
        End Get
        Set(ByVal Value As String)
            ' Only a real change clears the flag: setting "ENG" over "ENG" keeps the loaded
            ' strings, while switching from "ENG" to another id makes the next GetLangString
            ' reload.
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

    Public Shared Function LoadLanguage() As Boolean
        ' An empty path falls back to a LanguageFile folder beside the executable, and an empty id
        ' falls back to "ENG"; both defaults are written back into the shared fields.
        If msLanguageFilePath = "" Then
            msLanguageFilePath = System.Windows.Forms.Application.StartupPath + "\LanguageFile"
        End If
        If msLangId = "" Then
            msLangId = "ENG"
        End If
        If True Then
            ' A new object is made each time, so nothing set on an earlier instance carries over.
            mobjLang = New ClsLangMaint
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.LoadLangDefinitions()
            mobjLang.ProgramID = "AMTSAPP"
            ' The stored id is used only when the new object reports an empty LanguageID after its
            ' definitions are loaded.
            If (mobjLang.LanguageID = "") Then
                mobjLang.LanguageID = msLangId
            End If
            mobjLang.LanguageFilePath = msLanguageFilePath
            '------------------------------------------------------------------
            'Load Language File - New Format
            '------------------------------------------------------------------
            If (mobjLang.LoadLanguageFileNewFormat()) Then

                ' Language and font values are read back from the object so the shared state
                ' matches what was actually loaded.
                msLangId = mobjLang.LanguageID
                msFontName = mobjLang.FontName
                mnFontSize = mobjLang.FontSize
                mnFontCharSet = mobjLang.FontCharSet
                LoadLanguage = True
                mbLangLoaded = True
            Else
                ' On failure the function returns its default False, and the next lookup will try
                ' the whole load again.
                mbLangLoaded = False
            End If
        End If
    End Function
    Friend Shared Function GetLangString(ByVal sStr As String) As  _
            String
        ' Every call made while unloaded retries the full load, even right after a failed one.
        If mbLangLoaded = False Then
            LoadLanguage()
        End If
        If mbLangLoaded Then
            Return mobjLang.GetLanguageString(sStr)
        Else
            My.Application.Log.WriteEntry(("Unable to load language file" & " for " & My.Application.Info.AssemblyName))
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            ' This is the fallback when no strings are available: a numeric key such as "248"
            ' yields an empty string, while any other text is returned as given so it can still be
            ' shown.
            If (IsNumeric(sStr)) Then
                Return ""
            Else
                Return sStr
            End If
        End If
    End Function
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        ' Any exception, including a Nothing object when LoadLanguage has not run, makes the
        ' result False with bChanged left False.
        Try
            LanguageSetup = True
            bChanged = False
            With mobjLang
                .ClientConfigPath = msClientConfigPath
                .ProgramID = "AMTSAPP"
                .LanguageID = msLangId
                If Not moLangDefFormIcon Is Nothing Then
                    ClsLangMaint.FormIcon() = moLangDefFormIcon
                End If
                ClsLangMaint.HideAddLangButton = mbHideAddLangButton
                .LanguageSetup()
                .LoadLangDefinitions()
                '------------------------------------------------------------------------------------
                'Only this LoadLanguageFileNewFormat is needed when loading the Language Files,
                'because it loads *.nlg and *.Lang (Font information) file at the same time.
                '------------------------------------------------------------------------------------
                .LoadLanguageFileNewFormat()
                '------------------------------------------------------------------------------------
                '------------------------------------------------------------------------------------
                'update language cache if the language changes
                '------------------------------------------------------------------------------------
                If (.LanguageID <> msLangId) Or (.FontName <> msFontName) Or
                        (.FontSize <> mnFontSize) Or
                        (.FontCharSet <> mnFontCharSet) Then
                    ' Tells the caller that the language or any font value changed, and caches the
                    ' new values so later comparisons start from them.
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

    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) _
            As  _
            Boolean
        ' Failure is handled as in LanguageSetup: any exception returns False.
        Try
            bLangChanged = False
            With mobjLang
                .ClientConfigPath = msClientConfigPath
                .ProgramID = "AMTSAPP"
                .LanguageID = msLangId
                If Not moLangDefFormIcon Is Nothing Then
                    ClsLangMaint.FormIcon() = moLangDefFormIcon
                End If
                .LanguageSelection()
                ' Only the language id is compared here, so a font change on its own is not
                ' reported.
                If (.LanguageID <> msLangId) Then
                    bLangChanged = True
                    msLangId = .LanguageID
                    ' A changed id triggers a full reload into a new object, and the reload's
                    ' result becomes this method's result.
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
