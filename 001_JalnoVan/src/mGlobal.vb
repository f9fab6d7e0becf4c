' Checks a file before use and returns True or False. The reason for a False result goes back
' through a ByRef message whose text passes through GetLangString. CheckFileExists tests presence.
' CheckAttributesOfFile rejects read-only or hidden files. Any exception raised inside either
' check is caught, and its message becomes the reason.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module mGlobal

	Public Function GetLangString(ByVal sStr As String) As String

		' Returns its input unchanged, so every message text appears exactly as written.
		GetLangString = sStr

	End Function

	'-----------------------------------------------------------------------------------------------'
	' Purpose : Check whether file exists
	' Inputs  : Source file path, error message
	'-----------------------------------------------------------------------------------------------'
	Public Function CheckFileExists(ByVal sFilePath As String, ByRef sErrMsg As String) As Boolean
		Dim bRet As Boolean = False
		Try
			If System.IO.File.Exists(sFilePath) Then
				bRet = True
			Else
				sErrMsg = GetLangString("File not found...") & vbCrLf & sFilePath
				' Exit Function still runs the Finally block, which sets the result to bRet, still
				' False here.
				Exit Function
			End If
		Catch ex As Exception
			bRet = False
			sErrMsg = ex.Message
		Finally
			' The Finally block sets the result on every path, including the early exit and the
			' caught exception.
			CheckFileExists = bRet
		End Try
	End Function

	'-----------------------------------------------------------------------------------------------'
	' Purpose : Check Attributes of file
	'-----------------------------------------------------------------------------------------------'
	Public Function CheckAttributesOfFile(ByVal sFilePath As String, ByRef sErrMsg As String) As Boolean
		Dim bRet As Boolean = False
		Dim bReadOnly As Boolean = False
		Dim bHidden As Boolean = False
		Try
			If (System.IO.File.GetAttributes(sFilePath) And System.IO.FileAttributes.ReadOnly) <> 0 Then
				bReadOnly = True
			End If
			If (System.IO.File.GetAttributes(sFilePath) And System.IO.FileAttributes.Hidden) <> 0 Then
				bHidden = True
			End If
			' The message is filled in first. It is cleared below only when neither flag is set,
			' so a successful check leaves it empty.
			sErrMsg = GetLangString("Please check attributes of file:") & vbCrLf & sFilePath
			If bReadOnly AndAlso bHidden Then
				sErrMsg = sErrMsg & vbCrLf & GetLangString("File is Readonly and Hidden.")
			ElseIf bReadOnly Then
				sErrMsg = sErrMsg & vbCrLf & GetLangString("File is Readonly.")
			ElseIf bHidden Then
				sErrMsg = sErrMsg & vbCrLf & GetLangString("File is Hidden.")
			Else
				sErrMsg = ""
				bRet = True
			End If
		Catch ex As Exception
			bRet = False
			' For example, a missing file makes GetAttributes throw, so the check returns False
			' with that exception's message.
			sErrMsg = ex.Message
		Finally
			CheckAttributesOfFile = bRet
		End Try
	End Function

End Module
