Option Strict Off
Option Explicit On
Module mReadWritwINI

  ''' <summary>
  ''' ANSI kernel32 profile functions for reading and writing INI-style key/value files.
  ''' </summary>
  Private Declare Function WritePrivateProfileString Lib "kernel32" _
          Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, _
          ByVal lpKeyName As String, ByVal lpString As String, _
          ByVal lpFileName As String) As Integer

  Private Declare Function GetPrivateProfileString Lib "kernel32" _
          Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, _
          ByVal lpKeyName As String, ByVal lpDefault As String, _
          ByVal lpReturnedString As String, ByVal nSize As Integer, _
          ByVal lpFileName As String) As Integer

  Public Function GetINIFileSettings(ByVal strINIFilePath As String, ByVal strHeading As String, _
                        ByVal strKey As String, ByVal strDefault As String) As String

    ' Returns the desired setting value for key under heading from file
    ' as a string.

    Dim nRc As Integer
    ' The buffer holds 100 characters, and 99 is passed as its size, so a value longer than 98
    ' characters is cut. nRc is the count actually copied, and Left keeps only those characters. A
    ' missing key yields strDefault.
    Dim strReturn As New VB6.FixedLengthString(100)
    nRc = GetPrivateProfileString(strHeading, strKey, strDefault, _
           strReturn.Value, 99, strINIFilePath)
    GetINIFileSettings = Left(strReturn.Value, nRc)

  End Function

  ''' <summary>
  ''' Writes directly through the API and returns its result, where zero signals failure.
  ''' </summary>
  Public Function WriteINIFileSettings1(ByVal strINIFilePath As String, ByVal strHeading As String, _
                        ByVal strKey As String, ByVal strSetting As String) As Integer

    ' Writes strSetting against strKey under strHeading to file.

    WriteINIFileSettings1 = WritePrivateProfileString(strHeading, strKey, _
           strSetting, strINIFilePath)

  End Function

  Public Sub WriteINIFileSettings(ByVal strINIFilePath As String, _
                                  ByVal strHeading As String, _
                                  ByVal strKey As String, _
                                  ByVal strSetting As String)

    ' Writes strSetting against strKey under strHeading to file.

    Dim oUtils As New JalleRio()
    ' The write is delegated to JalleRio rather than going through the API declared in this
    ' module.
    oUtils.WriteINIFileSettings(strINIFilePath, strHeading, strKey, strSetting)

  End Sub

End Module
