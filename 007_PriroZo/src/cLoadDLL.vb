' Loads an assembly file chosen at run time and creates an instance of one of its classes. The
' caller sets DLLPath, RootNamespace and ClassName, then calls CreateInstance_ForClass. That
' method checks that the file exists with a .dll extension and loads it. It then compares the
' namespace prefix of one of its types with RootNamespace, finds the type by short name and
' activates it. A failing step leaves the result as Nothing, some failures put a localized text in
' ErrorMessage, and exceptions go to the exception handler instead of reaching the caller.
Imports System.Reflection
Imports System.IO
<ComClass(cLoadDLL.ClassId, cLoadDLL.InterfaceId, cLoadDLL.EventsId)> _
Public Class cLoadDLL


    Public Const ClassId As String = "63B4F85D-CFFE-435c-98F7-88FF25E3BF22"
    Public Const InterfaceId As String = "FACE5008-5678-4ecf-AC10-9D77744AD5ED"
    Public Const EventsId As String = "0F64633E-5806-49a9-A047-250B4065B735"

    Private mocException As New cException
    Private msDLLPath As String = ""
    Private msRootNamespace As String = ""
    Private msClassName As String = ""
    Private msErrorMessage As String = ""

    Public WriteOnly Property DLLPath As String
        Set(ByVal value As String)
            msDLLPath = value
        End Set
    End Property

    Public WriteOnly Property RootNamespace As String
        Set(ByVal value As String)
            msRootNamespace = value
        End Set
    End Property

    Public WriteOnly Property ClassName As String
        Set(ByVal value As String)
            msClassName = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' The result is assigned in Finally, so the caller gets oInstance, or Nothing, even after an
    ''' exception was handled.
    ''' </summary>
    Public Function CreateInstance_ForClass() As Object
        Dim oInstance As Object = Nothing
        Dim oDllAssembly As Assembly = Nothing
        Dim sClassTypeString As Type = Nothing
        Dim sClassName As String = ""
        Try
            If ValidateDLLPath() Then
                oDllAssembly = Assembly.LoadFrom(msDLLPath)
            End If
            ' oDllAssembly stays Nothing when path validation fails, which skips every later step.
            If Not oDllAssembly Is Nothing Then

                If ValidateRootNamespace(oDllAssembly) Then
                    ' GetType needs the full name that ValidateClassName found, because the
                    ' ClassName setting is matched only against short names.
                    sClassName = ValidateClassName(oDllAssembly)
                    sClassTypeString = oDllAssembly.GetType(sClassName)
                    If Not sClassTypeString Is Nothing Then
                        ' Activator.CreateInstance uses the type's public parameterless
                        ' constructor; if that fails, the Catch handles it and Nothing is
                        ' returned.
                        oInstance = Activator.CreateInstance(sClassTypeString)
                    End If
                End If

            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            CreateInstance_ForClass = oInstance
        End Try
    End Function

    ''' <summary>
    ''' The extension comparison ignores case, so .dll and .DLL both pass; an empty path returns
    ''' False.
    ''' </summary>
    Private Function CheckIsDLLFile() As Boolean
        Dim bIsDLLFIle As Boolean = False
        Dim oFileInfo As FileInfo = Nothing
        Try
            If msDLLPath <> "" Then
                oFileInfo = New FileInfo(msDLLPath)
                If String.Compare(oFileInfo.Extension, ".DLL", True) = 0 Then
                    bIsDLLFIle = True
                Else
                    bIsDLLFIle = False
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            CheckIsDLLFile = bIsDLLFIle
        End Try
    End Function


    ''' <summary>
    ''' Only a missing file sets ErrorMessage, to text 140 followed by the path on a new line. An
    ''' empty path or a wrong extension returns False and leaves the message unchanged.
    ''' </summary>
    Private Function ValidateDLLPath() As Boolean
        Dim bValid As Boolean = False
        Try
            If msDLLPath <> "" Then
                If File.Exists(msDLLPath) Then
                    If CheckIsDLLFile() Then
                        bValid = True
                    Else
                        bValid = False
                    End If
                Else
                    bValid = False
                    msErrorMessage = GetLangString(140) + vbNewLine + msDLLPath
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            ValidateDLLPath = bValid
        End Try
    End Function

    ''' <summary>
    ''' Takes the last type the assembly reports and returns the text before the first dot of its
    ''' full name, so Alpha.Beta.Gamma gives Alpha. A type with no dot, an assembly with no types,
    ''' or a GetTypes exception gives an empty string.
    ''' </summary>
    Private Function GetRootNamespace(ByVal oAssembly As Assembly) As String
        Dim sRootNamespace As String = ""
        Dim sFullName As String = ""
        Dim index As Integer = 0
        Try
            If oAssembly.GetTypes.Length > 0 Then
                sFullName = oAssembly.GetTypes(oAssembly.GetTypes.Length - 1).FullName
                index = InStr(sFullName, ".", CompareMethod.Text)
                If index > 0 Then
                    sRootNamespace = Mid(sFullName, 1, index - 1)
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            GetRootNamespace = sRootNamespace
        End Try
    End Function

    ''' <summary>
    ''' An empty RootNamespace setting returns False without a message, so CreateInstance_ForClass
    ''' then creates nothing; the match ignores case.
    ''' </summary>
    Private Function ValidateRootNamespace(ByVal oAssembly As Assembly) As Boolean
        Dim bValid As Boolean = False
        Dim sRootNamespace As String = ""
        Try
            If msRootNamespace <> "" Then
                sRootNamespace = GetRootNamespace(oAssembly)
                If String.Compare(sRootNamespace, msRootNamespace, True) = 0 Then
                    bValid = True
                Else
                    bValid = False
                    msErrorMessage = GetLangString(141)
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
            ValidateRootNamespace = bValid
        End Try
    End Function

    ''' <summary>
    ''' Returns the full name of the first type whose short name matches ClassName, ignoring case,
    ''' or an empty string. Types are searched in the order GetTypes returns them, so when two
    ''' namespaces hold the same short name, the first one found wins.
    ''' </summary>
    Private Function ValidateClassName(ByVal oAssembly As Assembly) As String
        Dim bValid As Boolean = False
        Dim sFullName As String = ""
        Try
            If msClassName <> "" Then
                If oAssembly.GetTypes.Length > 0 Then
                    For index As Integer = 0 To oAssembly.GetTypes.Length - 1
                        If String.Compare(oAssembly.GetTypes(index).Name, msClassName, True) = 0 Then
                            bValid = True
                            sFullName = oAssembly.GetTypes(index).FullName
                            Exit For
                        End If
                    Next
                End If
                If Not bValid Then
                    msErrorMessage = GetLangString(142)
                End If
            End If
        Catch ex As Exception
            ' Clears any name already found, so an exception always gives the empty result.
            sFullName = ""
            mocException.HandleException(ex)
        Finally
            ValidateClassName = sFullName
        End Try
    End Function

End Class
