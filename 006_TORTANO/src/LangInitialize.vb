' Provides error reporting through cException and language string lookup through cLangInitialize.
' cException can show an exception in a message box and write it to the application log.
' cLangInitialize keeps one shared language-maintenance object and settings, loads the language
' file on first lookup, and returns strings by key. After a language or font change in its setup
' or selection dialogs, it reloads or adopts the new settings. Because all its members are shared,
' every caller sees the same language state.
Option Strict Off
Option Explicit On 

Friend Class cException
    Private mbWriteToLog As Boolean
    Private mbShowMessage As Boolean


    Public Sub HandleException(ByVal ex As Exception)

        Dim iIndex As Integer

        If mbShowMessage Then
            MsgBox(ex.Message, vbInformation, My.Application.Info.Title)
        End If

        If mbWriteToLog Then
            iIndex = InStr(ex.ToString, ex.Message)
            ' Only the text after the message is passed as extra log text. For example, if
            ' ToString is "System.Exception: boom" plus CR LF plus "   at X", InStr gives 19, and
            ' 19 + 4 + 1 = 24 is the zero-based start of "   at X", past the message and the line
            ' break. Math.Min keeps the start within the string.
            My.Application.Log.WriteException(ex, TraceEventType.Error, ex.ToString.Substring(Math.Min(iIndex + Len(ex.Message) + 1, ex.ToString.Length)))
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
        End If
    End Sub
    ''' <summary>
    ''' By default, exceptions are logged but not shown, and callers turn on ShowMessage where a
    ''' message box is wanted.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mbShowMessage = False
        mbWriteToLog = True
    End Sub

    Public Property ShowMessage() As Boolean
        Get
            Return mbShowMessage
        End Get
        Set(ByVal value As Boolean)
            mbShowMessage = value
        End Set
    End Property

    Public Property WriteToLog() As Boolean
        Get
            Return mbWriteToLog
        End Get
        Set(ByVal value As Boolean)
            mbWriteToLog = value
        End Set
    End Property
End Class

Friend Class cLangInitialize

    Private Shared mobjLang As ZenroMex.ClsLangMaint

    Private Shared msLangId As String
    Private Shared mbLangLoaded As Boolean
    Private Shared msLanguageFilePath As String
    Private Shared msClientConfigPath As String
    Private Shared msFontName As String
    Private Shared mnFontSize As Single
    Private Shared mnFontCharSet As Single
    Private Shared moLangDefFormIcon As System.Windows.Forms.Form

    Public Shared Property LangDefFormIcon() As System.Windows.Forms.Form
        Get
            Return moLangDefFormIcon
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            moLangDefFormIcon = value
        End Set
    End Property
    Public Shared Property LanguageId() As String
        Get
            Return msLangId
        End Get
        Set(ByVal value As String)
            ' Changing the id clears the loaded flag, so the next GetLangString reloads the file
            ' in the new language.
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
    ''' Returns True only when the file loaded. Otherwise it returns False and clears
    ''' mbLangLoaded. Each call creates a new ClsLangMaint.
    ''' </summary>
    Public Shared Function LoadLanguage() As Boolean
        Dim bLoaded As Boolean

        ' An empty file path or language id falls back to defaults before loading.
        If msLanguageFilePath = "" Then
            msLanguageFilePath = System.Windows.Forms.Application.StartupPath & "\LanguageFile"
        End If

        If msLangId = "" Then
            msLangId = "ENG"
        End If

        If True Then
            'load the language strings
            mobjLang = New ZenroMex.ClsLangMaint
            mobjLang.ClientConfigPath = msClientConfigPath

            ' Definitions are loaded before the id is set, and a language id the object already
            ' holds takes priority. msLangId is used only when that id is empty.
            mobjLang.LoadLangDefinitions()
            mobjLang.ProgramID = "EXSOL"
            If mobjLang.LanguageID = "" Then
                mobjLang.LanguageID = msLangId
            End If
            mobjLang.LanguageFilePath = msLanguageFilePath

            bLoaded = mobjLang.LoadLanguageFileNewFormat()

            ' On success, the object's language id and font settings replace the shared ones, so
            ' the object is where they come from.
            If bLoaded Then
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

    ''' <summary>
    ''' Loads the language on first use. If loading fails, the failure is logged and the lookup is
    ''' retried on every later call. Numeric keys then return an empty string and other keys are
    ''' returned as given, so "114" yields "" while "Hello" yields "Hello".
    ''' </summary>
    Friend Shared Function GetLangString(ByVal sStr As String) As String
        If mbLangLoaded = False Then
            LoadLanguage()
        End If
        If mbLangLoaded Then
            Return mobjLang.GetLanguageString(sStr)
        Else
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            If IsNumeric(sStr) Then
                Return ""
            Else
                Return sStr
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens the language editing dialog on the existing shared object, so LoadLanguage must
    ''' already have created it. Otherwise the call fails and returns False.
    ''' </summary>
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        'This function is used to edit strings in the custom language
        'which by default is managed by a delimited language file.
        Try

            LanguageSetup = True
            bChanged = False

            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath

                mobjLang.ProgramID = "EXSOL"
                mobjLang.LanguageID = msLangId
                If Not moLangDefFormIcon Is Nothing Then
                    ZenroMex.ClsLangMaint.FormIcon = moLangDefFormIcon
                End If

                .LanguageSetup()

                ' Definitions and the file are reloaded after editing so that the comparison below
                ' sees the edited settings.
                .LoadLangDefinitions()
                .LoadLanguageFileNewFormat()

                ' bChanged is set when the language id or any font setting differs, and the new
                ' values are adopted.
                If .LanguageID <> msLangId _
                        Or .FontName <> msFontName _
                        Or .FontSize <> mnFontSize _
                        Or .FontCharSet <> mnFontCharSet Then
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
    ''' <summary>
    ''' Opens the language choice dialog. A different id triggers a full LoadLanguage, which creates
    ''' a new object, and its result is returned. An unchanged id returns True without reloading.
    ''' </summary>
    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean
        Try
            bLangChanged = False
            With mobjLang
                mobjLang.ClientConfigPath = msClientConfigPath

                mobjLang.ProgramID = "EXSOL"
                mobjLang.LanguageID = msLangId
                If Not moLangDefFormIcon Is Nothing Then
                    ZenroMex.ClsLangMaint.FormIcon = moLangDefFormIcon
                End If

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
