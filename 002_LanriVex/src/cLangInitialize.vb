Option Strict Off
Option Explicit On
Imports ZenroMex
Imports System

Public Class cLangInitialize


    ''' <summary>
    ''' Created only by LoadLanguage once ProgramID is set. LanguageSetup and LanguageSelection
    ''' dereference it, so LoadLanguage must have succeeded in creating it first.
    ''' </summary>
    Private Shared mobjLang As ClsLangMaint
    Private Shared msLangId As String
    Private Shared mbLangLoaded As Boolean
    Private Shared msLanguageFilePath As String
    Private Shared msClientConfigPath As String
    Private Shared msFontName As String
    Private Shared mnFontSize As Single
    Private Shared mnFontCharSet As Single
    Private Shared msProgrameID As String

    Public Shared Property ProgramID() As String
        Get
            Return msProgrameID
        End Get
        Set(ByVal value As String)
            msProgrameID = value
        End Set
    End Property
    Public Shared Property LanguageId() As String
        Get
            Return msLangId
        End Get
        Set(ByVal Value As String)
            ' Changing the language, for example from "ENG" to "FRA", clears the loaded flag, so
            ' the next GetLangString reloads strings in the new language. Assigning the same value
            ' keeps the loaded strings.
            If msLangId <> Value Then
                mbLangLoaded = False
            End If
            msLangId = Value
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
    ''' Builds a new ClsLangMaint on every call. ClientConfigPath is set before LoadLangDefinitions,
    ''' and the program, language and file path are set before the file load. On success, the font
    ''' settings are copied back. The function returns False, leaving the loaded flag unchanged,
    ''' when ProgramID is empty. It also returns False when the file load fails.
    ''' </summary>
    Public Shared Function LoadLanguage() As Boolean
        If msLanguageFilePath = "" Then
        End If
        If msLangId = "" Then
            ' This writes the field directly, so the setter's reset of the loaded flag is
            ' bypassed. Nothing is loaded at this point anyway.
            msLangId = "ENG"
        End If

        If msProgrameID <> "" Then
            mobjLang = New ClsLangMaint 'This will be the variable that handles language strings (in most cases, it will be a module level variable). It is declared as of ClsLangMaint type.
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.LoadLangDefinitions()
            mobjLang.ProgramID = msProgrameID 'The Program ID for the current program must be assigned to the language class
            mobjLang.LanguageID = msLangId

            mobjLang.LanguageFilePath = msLanguageFilePath

            If mobjLang.LoadLanguageFileNewFormat() Then 'This will load the language file in memory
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
    ''' Loads the language on first use. While loading keeps failing, every call retries
    ''' LoadLanguage and writes another log entry.
    ''' </summary>
    Friend Shared Function GetLangString(ByVal sStr As String) As String
        If Not mbLangLoaded Then
            LoadLanguage()
        End If
        If mbLangLoaded Then
            Return mobjLang.GetLanguageString(sStr)
        Else
            My.Application.Log.WriteEntry("Unable to load language file for " & My.Application.Info.AssemblyName)
            ' Closed after each entry: under Mono an open log holds its file, which every part's log shares.
            My.Application.Log.DefaultFileLogWriter.Close()
            ' Callers such as cLogDetails pass numeric IDs like 137, which Option Strict Off turns
            ' into "137". Without a language file these IDs return "", while a text key such as
            ' "Save" is returned unchanged.
            If IsNumeric(sStr) Then
                Return ""
            Else
                Return sStr
            End If

        End If
    End Function

    ''' <summary>
    ''' Pushes the current settings into the shared ClsLangMaint, runs its setup dialog, and reloads
    ''' the definitions and file. bChanged reports whether the language ID or any font value differs
    ''' from the stored values, and the new values are then copied in. If LoadLanguage has not yet
    ''' created mobjLang, the resulting exception makes this return False.
    ''' </summary>
    Friend Shared Function LanguageSetup(ByRef bChanged As Boolean) As Boolean
        Dim LangMaint As ClsLangMaint
        Try
            LanguageSetup = True
            bChanged = False

            ' LangMaint and mobjLang point to the same object, so the assignments made through
            ' mobjLang are what LanguageSetup runs with.
            LangMaint = mobjLang
            mobjLang.ClientConfigPath = msClientConfigPath
            mobjLang.ProgramID = msProgrameID
            mobjLang.LanguageID = msLangId

            LangMaint.LanguageSetup()
            LangMaint.LoadLangDefinitions()
            LangMaint.LoadLanguageFileNewFormat()
            If LangMaint.LanguageID <> msLangId Or LangMaint.FontName <> msFontName Or LangMaint.FontSize <> mnFontSize Or LangMaint.FontCharSet <> mnFontCharSet Then
                bChanged = True
                msLangId = LangMaint.LanguageID
                msFontName = LangMaint.FontName
                mnFontSize = LangMaint.FontSize
                mnFontCharSet = LangMaint.FontCharSet
            End If
            ' Only the local reference is dropped; mobjLang keeps the object.
            LangMaint = Nothing
        Catch
            LanguageSetup = False
        End Try
    End Function

    ''' <summary>
    ''' Like LanguageSetup, but only the language ID is compared. When it changes, LoadLanguage
    ''' replaces mobjLang with a new instance, picks up the new fonts, and supplies this function's
    ''' result. An unchanged language returns True.
    ''' </summary>
    Friend Shared Function LanguageSelection(ByRef bLangChanged As Boolean) As Boolean
        Dim LangMaint As ClsLangMaint

        Try
            bLangChanged = False

            LangMaint = mobjLang
            mobjLang.ClientConfigPath = msClientConfigPath

            mobjLang.ProgramID = msProgrameID
            mobjLang.LanguageID = msLangId

            LangMaint.LanguageSelection()
            LangMaint.LoadLangDefinitions()
            LangMaint.LoadLanguageFileNewFormat()

            If LangMaint.LanguageID <> msLangId Then
                bLangChanged = True
                msLangId = LangMaint.LanguageID
                LanguageSelection = LoadLanguage()
            Else
                LanguageSelection = True
            End If
            LangMaint = Nothing
        Catch
            LanguageSelection = False
        End Try
    End Function

End Class
