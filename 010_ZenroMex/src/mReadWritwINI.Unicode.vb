' Reads and writes single key values in Windows INI files through the wide-character kernel32
' profile-string functions. Each call names the file, section and key directly, and nothing is
' cached between calls.
Imports System.Runtime.InteropServices

Friend Module mReadWritwINI



    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" ( _
                ByVal lpApplicationName As String, _
                ByVal lpKeyName As String, _
                ByVal lpString As String, _
                ByVal lpFileName As String) As Integer

    Private Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" ( _
                 ByVal lpApplicationName As String, _
                 ByVal lpKeyName As String, _
                 ByVal lpDefault As String, _
                 ByVal lpReturnedString As String, _
                 ByVal nSize As Integer, _
                 ByVal lpFileName As String) As Integer


    Public Sub WriteINIFileSettings(ByVal iniFileName As String, _
            ByVal Section As String, _
            ByVal ParamName As String, _
            ByVal ParamVal As String)
        Dim ReturnVal As Integer = 0


        ReturnVal = WritePrivateProfileString(Section, ParamName, ParamVal, iniFileName)

    End Sub


    Public Function GetINIFileSettings(ByVal IniFileName As String, _
            ByVal Section As String, _
            ByVal ParamName As String, _
            ByVal ParamDefault As String) As String


        Dim ReturnVal As Long
        Dim sResult As String
        ' This 1024-character buffer is filled by the API, and a longer value comes back cut to
        ' 1023 characters.
        sResult = Space(1024)

        ReturnVal = GetPrivateProfileString( _
            Section, ParamName, ParamDefault, _
            sResult, Len(sResult), IniFileName)
        ' The API returns the count of characters copied, so this drops the unused space padding.
        ' A missing key yields ParamDefault instead.
        Return Left$(sResult, CInt(ReturnVal))
    End Function

End Module
