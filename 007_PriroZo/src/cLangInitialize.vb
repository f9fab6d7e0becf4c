' Keeps one shared set of language settings (id, file path, client config path and font) and a
' single ClsLangMaint object that does the actual loading. LoadLanguage creates that object, fills
' in defaults, loads the language file and copies the resolved id and font values back into the
' shared fields. GetLangString loads on demand and translates strings, falling back to the key
' itself when loading fails. LanguageSetup and LanguageSelection reuse the object that
' LoadLanguage created, so LoadLanguage must run first, directly or through GetLangString.
' Otherwise the Nothing reference throws inside their Try blocks and they return False.
Imports System.Windows.Forms
Imports ZenroMex

' Class that provides language id, language file path, font name and font size used by 
'  Visual Basic .Net utility functions

Public Class cLangInitialize

    Private Shared mobjLang As ClsLangMaint
    Private Shared msLangId As String
    ''' <summary>
    ''' True only after a successful LoadLanguage, and GetLangString retries LoadLanguage on every
    ''' call while it stays False.
    ''' </summary>
    Private Shared mbLangLoaded As Boolean
    Private Shared msLanguageFilePath As String
    Private Shared msClientConfigPath As String
    Private Shared msFontName As String
    Private Shared mnFontSize, mnFontCharSet As Single
    Private Shared moLangDefFormIcon As Form
    Private Shared mbHideAddLangButton As Boolean = False
    Private Shared mbPrevLangLoaded As Boolean = False
    Private Shared msErrorMessage As String = ""

    Public Shared ReadOnly Property PrevLangLoaded() As Boolean
        Get
            Return mbPrevLangLoaded
        End Get
    End Property


    Public Shared WriteOnly Property HideAddLangButton() As Boolean
        Set(ByVal value As Boolean)
            mbHideAddLangButton = value
        End Set
    End Property

    Public Shared Property LangDefFormIcon() As Form
        Get
            Return moLangDefFormIcon
        End Get
        Set(ByVal value As Form)
            moLangDefFormIcon = value
        End Set
    End Property


    Public Shared Property LanguageId() As String
        Get
            Return msLangId
        End Get
        Set(ByVal sValue As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning "" to an unset id
            ' does not force a reload.
            If msLangId <> sValue Then mbLangLoaded = False
            msLangId = sValue
        End Set
    End Property

    Public Shared Property LanguageFilePath() As String
        Get
            Return msLanguageFilePath
        End Get
        Set(ByVal sValue As String)
            msLanguageFilePath = sValue
        End Set
    End Property

    Public Shared Property ClientConfigPath() As String
        Get
            Return msClientConfigPath
        End Get
        Set(ByVal sValue As String)
            msClientConfigPath = sValue
        End Set
    End Property

    Public Shared Property FontName() As String
        Get
            Return msFontName
        End Get
        Set(ByVal sValue As String)
            msFontName = sValue
        End Set
    End Property

    Public Shared Property FontSize() As Single
        Get
            Return mnFontSize
        End Get
        Set(ByVal nValue As Single)
            mnFontSize = nValue
        End Set
    End Property

    Public Shared Property FontCharSet() As Single
        Get
            Return mnFontCharSet
        End Get
        Set(ByVal nValue As Single)
            mnFontCharSet = nValue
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


    Public Shared ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Returns True only on success, and on failure it keeps the default False with ErrorMessage
    ''' holding the loader's message. A new ClsLangMaint replaces the previous one in either case.
    ''' </summary>
    Public Shared Function LoadLanguage() As Boolean
        ' Empty settings fall back to the LanguageFile folder under the startup path and to the id
        ' ENG.
        If msLanguageFilePath = "" Then msLanguageFilePath = Application.StartupPath & "\LanguageFile"
        If msLangId = "" Then msLangId = "ENG"
        msErrorMessage = ""

        If True Then
            mobjLang = New ClsLangMaint
            mobjLang.ClientConfigPath = msClientConfigPath

            mobjLang.LoadLangDefinitions()
            mobjLang.ProgramID = "GENUT"
            ' LoadLangDefinitions may already have set an id, and the shared id is used only when
            ' it leaves LanguageID empty.
            If mobjLang.LanguageID = "" Then mobjLang.LanguageID = msLangId
            mobjLang.LanguageFilePath = msLanguageFilePath
            If mobjLang.LoadLanguageFileNewFormat() Then
                ' The loader's resolved id and font replace the shared values, so callers read
                ' them through the properties after loading.
                msLangId = mobjLang.LanguageID
                msFontName = mobjLang.FontName
                mnFontSize = mobjLang.FontSize
                mnFontCharSet = mobjLang.FontCharSet
                LoadLanguage = True
                mbLangLoaded = True

            Else
                msErrorMessage = mobjLang.ErrorMessage
                mbLangLoaded = False
            End If
        End If

    End Function

    Friend Shared Function GetLangString(ByVal sStr As String) As String

        If Not mbLangLoaded Then LoadLanguage()

        If mbLangLoaded Then
            Return mobjLang.GetLanguageString(sStr)
        Else
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            ' When loading fails, a numeric key such as "123" yields an empty string, while a key
            ' such as "Save" comes back unchanged, so untranslated text still shows something
            ' readable.
            If IsNumeric(sStr) Then
                Return ""
            Else
                Return sStr
            End If
        End If

    End Function
    ''' <summary>
    ''' Pushes the shared config path, id and optional icon into the loader before its setup dialog
    ''' runs, so the dialog starts from the current state. The function returns False only when an
    ''' exception is thrown.
    ''' </summary>
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        Try
            LanguageSetup = True
            bChanged = False
            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath
                mobjLang.ProgramID = "GENUT"
                mobjLang.LanguageID = msLangId
                If Not moLangDefFormIcon Is Nothing Then ClsLangMaint.FormIcon = moLangDefFormIcon
                ClsLangMaint.HideAddLangButton = mbHideAddLangButton
                .LanguageSetup()
                .LoadLangDefinitions()
                .LoadLanguageFileNewFormat()
                ' bChanged is True only when the id or any font value differs; the new values are
                ' copied here and mbLangLoaded is left unchanged.
                If .LanguageID <> msLangId Or .FontName <> msFontName Or
                    .FontSize <> mnFontSize Or .FontCharSet <> mnFontCharSet Then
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

    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean
        Try
            bLangChanged = False
            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath
                mobjLang.ProgramID = "GENUT"
                mobjLang.LanguageID = msLangId
                If Not moLangDefFormIcon Is Nothing Then ClsLangMaint.FormIcon = moLangDefFormIcon

                .LanguageSelection()
                ' If the chosen id differs, the old id is kept as PrevLanguageID and the new one
                ' is loaded. If that load fails and the previous language had been loaded, the old
                ' id is reloaded and False is returned while bLangChanged stays True.
                If .LanguageID <> msLangId Then
                    bLangChanged = True
                    .PrevLanguageID = msLangId
                    msLangId = .LanguageID
                    ' The With block captured the object before LoadLanguage replaced mobjLang, so
                    ' .PrevLanguageID and .PrevLangLoaded below still read the object that ran the
                    ' selection.
                    LanguageSelection = LoadLanguage()
                    If Not LanguageSelection And .PrevLangLoaded Then
                        msLangId = .PrevLanguageID
                        LoadLanguage()
                        LanguageSelection = False
                    End If
                Else
                    LanguageSelection = True
                End If
            End With
        Catch
            LanguageSelection = False
        End Try
    End Function

End Class
