' Answers one yes/no question for the caller through GetProcessStatus. The StatusToCheck property
' picks the question. It can ask whether the session is local rather than a terminal server
' session. It can ask whether more than one process with the configured name exists on this
' machine. It can ask whether more than one such process belongs to one user, using WMI owner
' lookups. The write-only properties are only read when GetProcessStatus runs, so callers set them
' first. Errors in every check are passed to the shared cException helper rather than thrown.
Option Explicit On

Imports System

Imports System.Windows.Forms

Imports System.Management


<Microsoft.VisualBasic.ComClass(cCheckExeInstance.ClassId, cCheckExeInstance.InterfaceId, cCheckExeInstance.EventsId)> Public Class cCheckExeInstance

#Region "COM GUIDs"

    ''' <summary>
    ''' These constants feed the ComClass attribute and fix the class's COM identities, so changing
    ''' them alters what COM clients are bound to.
    ''' </summary>
    Public Const ClassId As String = "D04CF3DC-7922-4771-B255-5C3F8B260A95"
    Public Const InterfaceId As String = "CF2490BE-09F1-41ce-B2F2-769F47C55A17"
    Public Const EventsId As String = "104B853E-0555-4329-AF79-AFCD28ED97FB"

#End Region

#Region "Members and Components"

    ' object references
    Dim muStatusToCheck As StatusCheck
    ''' <summary>
    ''' Held without an extension, as Process.GetProcessesByName expects; the WMI query adds ".exe"
    ''' itself.
    ''' </summary>
    Dim msProcessName As String = ""
    ''' <summary>
    ''' Left empty, the WMI check compares owners with the current Windows user name instead.
    ''' </summary>
    Dim msUserName As String = ""
    Dim moException As New cException()
    Dim moGlobalGen As New cGlobalGen()

#End Region

#Region "Properties"

    ' ------------------------------------------------
    ' enum props
    ' ------------------------------------------------

    Public WriteOnly Property StatusToCheck() As StatusCheck

        Set(ByVal tvNewValue As StatusCheck)

            ' If this is never set, the field keeps its enum default of zero, which is
            ' IsLocalProcess.
            muStatusToCheck = tvNewValue

        End Set

    End Property

    ' ------------------------------------------------
    ' string props
    ' ------------------------------------------------

    Public WriteOnly Property ProcessName() As String

        Set(ByVal tvNewValue As String)

            msProcessName = tvNewValue

        End Set

    End Property

    Public WriteOnly Property UserName() As String

        Set(ByVal tvNewValue As String)

            msUserName = tvNewValue

        End Set

    End Property

    ' ------------------------------------------------
    ' functions
    ' ------------------------------------------------

    Private Function CheckAppRun_IsLocalOrRemote() As ProcessType

        Try

            ' TerminalServerSession is True inside a Remote Desktop session, so only a
            ' console-style session counts as Local.
            If SystemInformation.TerminalServerSession = False Then

                CheckAppRun_IsLocalOrRemote = ProcessType.Local

            Else

                CheckAppRun_IsLocalOrRemote = ProcessType.Remote

            End If

        Catch ex As Exception

            ' After an exception the function result is never assigned, so it returns the default
            ' zero, which is Local.
            moException.HandleException(ex)


        End Try

    End Function

    Private Function IsMultiple_Instance_Running() As RunningType

        Try

            ' The count includes the calling process if it has this name, so two matching
            ' processes means Running.
            If (Process.GetProcessesByName(msProcessName).Length > 1) Then

                IsMultiple_Instance_Running = RunningType.Running

            Else

                IsMultiple_Instance_Running = RunningType.NotRunning

            End If

        Catch ex As Exception

            ' On failure the unassigned result defaults to NotRunning.
            moException.HandleException(ex)


        End Try

    End Function


    Private Function IsMultiple_InstanceForUsers() As RunningType

        Dim oProcQ As ManagementObjectSearcher
        Dim oProcessQuery As ObjectQuery
        Dim sLocalServerName, sProcessFileName, sCurrentUser As String
        Dim oProcNameFound As ManagementObjectCollection
        Dim iProcCount As Integer = 0
        Dim bOkToCont As Boolean = True
        Dim oMgtHlpr As ManagementScope
        Dim oConnOptsHlpr As ConnectionOptions
        Dim oProcess As ManagementObject
        Dim aArgs(1) As String
        Dim sQuery As String = ""

        Try

            ' Set first so that any failure later in the method still yields NotRunning.
            IsMultiple_InstanceForUsers = RunningType.NotRunning

            sLocalServerName = Environment.MachineName

            sProcessFileName = msProcessName & ".exe"

            'automatically find the current user name if not specified
            If (msUserName = "") Then
                sCurrentUser = Environment.UserName
            Else
                sCurrentUser = msUserName
            End If

            'always impersonate when querying processess on client machines
            oConnOptsHlpr = New ConnectionOptions()

            With oConnOptsHlpr

                .Impersonation = ImpersonationLevel.Impersonate
                .Authentication = AuthenticationLevel.Packet

            End With

            'create helper objects for the process query
            oMgtHlpr = New ManagementScope("\\" & sLocalServerName & "\root\cimv2", oConnOptsHlpr)

            ' Win32_Process.Name holds the full file name, which is why the extension was added
            ' above.
            sQuery = "SELECT * FROM Win32_Process WHERE Name=" & moGlobalGen.QuotedString(sProcessFileName, False)

            oProcessQuery = New ObjectQuery(sQuery)

            oProcQ = New ManagementObjectSearcher(oMgtHlpr, oProcessQuery)

            oProcNameFound = oProcQ.Get

            'get instance(s) running then check he owner of each instance if any
            If (Not oProcNameFound.Count = 0) Then

                'try to get every object's owner
                For Each oProcess In oProcNameFound

                    ' Return is a String Array.
                    ReDim aArgs(1)

                    ' GetOwner fills aArgs(0) with the user and aArgs(1) with the domain. The
                    ' domain is not compared. If no owner is returned, aArgs(0) stays Nothing
                    ' and that process is not counted.
                    oProcess.InvokeMethod("GetOwner", aArgs)

                    ' The user comparison is an exact, case-sensitive string match.
                    If (aArgs(0) IsNot Nothing AndAlso aArgs(0).ToString() = sCurrentUser) Then

                        iProcCount = iProcCount + 1

                    End If

                    'check for a previous instance of the exe for the current user
                    If (iProcCount > 1) Then

                        ' For example, with three processes owned by A, B and A and the user A,
                        ' the count reaches 2 at the third process and the flag flips. Once False,
                        ' it never goes back to True.
                        bOkToCont = False

                    End If

                    oProcess.Dispose()

                Next

            End If

            'return if it's ok to continue (not running previously)
            If (Not bOkToCont) Then

                IsMultiple_InstanceForUsers = RunningType.Running

            End If

        Catch ex As Exception

            moException.HandleException(ex)

        Finally

            If oProcess IsNot Nothing Then oProcess.Dispose()
            If oProcNameFound IsNot Nothing Then oProcNameFound.Dispose()
            If oProcQ IsNot Nothing Then oProcQ.Dispose()

        End Try

    End Function

    Public Function GetProcessStatus() As Boolean

        Dim bAllowAppToContinue As Boolean = False

        Try

            ' There is no Case Else, so any other value leaves the result False.
            Select Case muStatusToCheck

                Case StatusCheck.IsLocalProcess

                    If (CheckAppRun_IsLocalOrRemote() = ProcessType.Local) Then

                        bAllowAppToContinue = True

                    End If

                Case StatusCheck.IsPrevInstance

                    ' True here means another instance already exists. The caller decides what to
                    ' do with that.
                    If (IsMultiple_Instance_Running() = RunningType.Running) Then

                        bAllowAppToContinue = True

                    End If

                Case StatusCheck.IsPrevInstanceForUser

                    If (IsMultiple_InstanceForUsers() = RunningType.Running) Then

                        bAllowAppToContinue = True

                    End If

            End Select

        Catch ex As Exception

            ' An exception from any check always gives False, whatever had been decided before.
            bAllowAppToContinue = False

            moException.HandleException(ex)


        Finally

            ' Assigning in Finally ensures the function returns the flag on both the normal path
            ' and the exception path.
            GetProcessStatus = bAllowAppToContinue

        End Try

    End Function

#End Region

    ' ********************************
    '   user defined enumerations
    ' ********************************

#Region "User defined enumerations"

    ''' <summary>
    ''' The values select the branch in GetProcessStatus. Zero is also what an unset StatusToCheck
    ''' holds.
    ''' </summary>
    Public Enum StatusCheck

        IsLocalProcess = 0
        IsPrevInstance = 1
        IsPrevInstanceForUser = 2

    End Enum

    ''' <summary>
    ''' Local is also what CheckAppRun_IsLocalOrRemote returns after an exception.
    ''' </summary>
    Public Enum ProcessType

        Local = 0
        Remote = 1

    End Enum

    ''' <summary>
    ''' NotRunning is the fallback result of both instance checks when they fail.
    ''' </summary>
    Public Enum RunningType

        NotRunning = 0
        Running = 1

    End Enum

#End Region

End Class
