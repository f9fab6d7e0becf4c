Option Strict Off
Option Explicit On
Imports System.IO

Module mGlobal

	'********************************************************************************
	'* Global Variables
	'********************************************************************************
	Friend Const gsProgramId As String = "SSIREPT"
	Friend gsSelectedReportName As String
	Friend gsReportType As String
	Friend gsHeaderText As String
	Friend gbActiveTemplateChanged As Boolean
	Friend gbMaintenanceMode As Boolean
	Friend gbDoNotUpdate As Boolean = False

	''' <summary>
	''' Passes the key to cLangInitialize.GetLangString. Callers pass numeric keys such as 414,
	''' which Option Strict Off converts to String.
	''' </summary>
	Friend Function GetLangString(ByVal sStr As String) As String
        '**********************************************************************************
        'FUNCTION      : GetLangString
        'DESCRIPTION   : Retrun the Language string according to the Language.
        '                 Get the Language from the Language files and return it
        'PARAMETERS    : sStr As String
        'RETURNS       : The String according to the language
        'CALLED BY     : Any function in the Modules
        '**********************************************************************************
        Dim sTmp As String

        sTmp = cLangInitialize.GetLangString(sStr)

        GetLangString = sTmp

    End Function

	''' <summary>
	''' Returns the text after the last backslash of the trimmed path: "C:\Reports\a.rpt" gives
	''' "a.rpt". A name with no backslash is returned as it is; blank input or a path ending in a
	''' backslash gives an empty string.
	''' </summary>
	Friend Function ExtractFileName(ByVal sFile As String) As String
        '**********************************************************************************
        'FUNCTION      : ExtractFileName
        'DESCRIPTION   : Extracts the File Name from the File Path.
        'PARAMETERS    : sFile As String
        'RETURNS       : The File Name < without Path
        'CALLED BY     : Any function in the Modules
        '**********************************************************************************
        Dim j As Integer
        Dim i As Integer
        Dim k As Integer

        j = 1
        i = 1
        k = 0
        ExtractFileName = ""
        sFile = Trim(sFile)
        If sFile <> "" Then
            ' j starts each search just after the previous hit and k keeps the last hit; the loop
            ' ends when InStr returns 0.
            Do While i > 0
                i = InStr(j, sFile, "\") 'get the position of the last backslash
                If i <= 0 Then
                    Exit Do
                Else
                    k = i
                    j = i + 1
                End If
            Loop
            If k > 0 Then

                ExtractFileName = Mid(sFile, k + 1)

            Else

                ExtractFileName = sFile
            End If

        End If
	End Function

End Module
