''' <summary>
''' Holds module-wide report state flags and strings together with two helpers. GetLangString passes
''' its key, given as a string, to cLangInitialize.GetLangString, so integer keys from callers are
''' converted to text first. ExtractFileName trims a path and returns the text after its last
''' backslash.
''' </summary>
Module mGlobal
    'declare Global variables
    Friend Const gsProgramId As String = "SSIREPT"
    Friend gsSelectedReportName As String
    Friend gsReportType As String
    Friend gsHeaderText As String
    Friend gbDoNotUpdate As Boolean = False
    Friend gbActiveTemplateChanged As Boolean
    Friend gbMaintenanceMode As Boolean
    Friend Function GetLangString(ByVal sStr As String) As String
        GetLangString = cLangInitialize.GetLangString(sStr)
    End Function

    ' Purpose : Extract filename from a full path name
    ' Inputs  : sFile - Full path name
    ' Returns : Filename with extension
    Friend Function ExtractFileName(ByVal sFile As String) As String
        Dim i As Integer, lStart As Integer, lLastPos As Integer

        lStart = 1
        i = 1
        lLastPos = 0

        ExtractFileName = ""

        sFile = Trim(sFile)

        If sFile <> "" Then

            ' Each InStr search starts one past the previous backslash, so lLastPos ends at the
            ' last backslash. For "C:\a\b.txt" the matches fall at 3 and then 5, and Mid from 6
            ' returns "b.txt"; forward slashes are not treated as separators.
            Do While i > 0
                i = InStr(lStart, sFile, "\")

                If i > 0 Then
                    lLastPos = i
                Else
                    Exit Do
                End If

                lStart = i + 1

            Loop

        End If

        If lLastPos > 0 Then
            ExtractFileName = Mid(sFile, lLastPos + 1)
        Else
            ExtractFileName = sFile
        End If
    End Function
End Module
