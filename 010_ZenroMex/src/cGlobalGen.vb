''' <summary>
''' The one general routine the language system uses (PriroZo's cGlobalGen holds the others).
''' </summary>
Friend Class cGlobalGen

    Public Function GetFilename(ByVal sPath As String, ByVal sFileName As String) As String

        If (Right(sPath, 1) = "\") Then
            GetFilename = sPath & sFileName
        Else
            GetFilename = sPath & "\" & sFileName
        End If
    End Function

End Class
