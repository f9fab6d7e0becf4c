Option Strict Off
Option Explicit On

''' <summary>
''' The permissions of one user, one digit per security slot 0 to NoOfSecurity, kept as text in
''' Users.Permissions. The ids are 1 no access, 2 read, 3 read/write, 4 read/write/delete, 5 full.
''' </summary>
Public Class cUserSecurity

    ''' <summary>
    ''' The table name is passed to GetDataTableUsingDataReader as the name of the loaded DataTable.
    ''' </summary>
    Private Const msTable_Users As String = "Users"
    Private Const msField_UserID As String = "UserID"
    Private Const msField_Permissions As String = "Permissions"
    ''' <summary>
    ''' Used both to load the whole Users table and as the select command that Save_To_Database
    ''' receives with the changed rows.
    ''' </summary>
    Private Const msSelectUsers As String = " SELECT * FROM Users"
    'A slot not yet stored reads as no access
    Private Const miNoAccess As Integer = 1

    Private moException As New PriroZo.cException
    Private moGlobalGen As New PriroZo.cGlobalGen
    Private msUserId As String = ""
    ''' <summary>
    ''' Upper bound is NoOfSecurity, so there are NoOfSecurity + 1 slots, numbered 0 to
    ''' NoOfSecurity.
    ''' </summary>
    Private miPermissions() As Integer
    Private msErrorMsg As String = ""

    Public Sub New(ByVal iNoOfSecurity As Integer)
        ' Sizes the array through the NoOfSecurity setter; for example, New(4) gives five slots,
        ' all 0 until GetUserSecurity fills them.
        NoOfSecurity = iNoOfSecurity
    End Sub

    Public Property UserId() As String
        Get
            Return msUserId
        End Get
        Set(ByVal value As String)
            msUserId = value
        End Set
    End Property

    Public Property NoOfSecurity() As Integer
        Get
            Return UBound(miPermissions)
        End Get
        Set(ByVal value As Integer)
            ' ReDim Preserve keeps the loaded digits in place. Shrinking drops the highest slots,
            ' and growing adds slots that hold 0.
            ReDim Preserve miPermissions(value)
        End Set
    End Property

    Public Property UserPermissions(ByVal iIndex As Integer) As Integer
        Get
            ' An index outside 0 to NoOfSecurity throws IndexOutOfRangeException.
            Return miPermissions(iIndex)
        End Get
        Set(ByVal value As Integer)
            miPermissions(iIndex) = value
        End Set
    End Property

    Public ReadOnly Property ErrorMsg() As String
        Get
            Return msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Loads the permissions of UserId. False, with ErrorMsg set, when the user does not exist.
    ''' </summary>
    Public Function GetUserSecurity() As Boolean
        Dim bRetVal As Boolean = False
        Dim sPermissions As String
        Dim iIndex As Integer
        msErrorMsg = ""
        Try
            ' When the connection cannot be opened, GetUsersTable returns Nothing and GetUserRow
            ' passes that on, so this reports message 27, the same as for an unknown user.
            Dim oRow As DataRow = GetUserRow(GetUsersTable())
            If oRow Is Nothing Then
                msErrorMsg = GetLangString(27)
            Else
                ' Prefixing "" turns a null Permissions field into an empty string, so every slot
                ' then reads as no access.
                sPermissions = "" & oRow.Item(msField_Permissions)
                For iIndex = 0 To UBound(miPermissions)
                    ' For example, a stored "325" with NoOfSecurity 4 gives slots 3, 2, 5, 1, 1.
                    ' Stored characters past the last slot are ignored.
                    miPermissions(iIndex) = If(iIndex < sPermissions.Length, moGlobalGen.CInt1(sPermissions.Substring(iIndex, 1)), miNoAccess)
                Next
                bRetVal = True
            End If
        Catch ex As Exception
            msErrorMsg = GetLangString(345)
            moException.HandleException(ex)
        End Try
        Return bRetVal
    End Function

    ''' <summary>
    ''' Writes the permissions of UserId into its Users row.
    ''' </summary>
    Public Function SaveUserSecurity() As Boolean
        Dim bRetVal As Boolean = False
        Dim sPermissions As String = ""
        msErrorMsg = ""
        Try
            Dim oUsers As DataTable = GetUsersTable()
            Dim oRow As DataRow = GetUserRow(oUsers)
            If oRow Is Nothing Then
                msErrorMsg = GetLangString(27)
            Else
                ' Each value is appended as its text, so only values 0 to 9 keep one character per
                ' slot and read back into the same slots.
                For Each iPermission As Integer In miPermissions
                    sPermissions &= CStr(iPermission)
                Next
                oRow.Item(msField_Permissions) = sPermissions
                With cInit.Database
                    If .OpenConnection Then
                        ' GetChanges passes only the modified rows of the freshly loaded table. If
                        ' the connection fails, bRetVal stays False and message 345 is set.
                        bRetVal = .Save_To_Database(oUsers.GetChanges, msSelectUsers)
                        .CloseConnection()
                    End If
                End With
                If Not bRetVal Then msErrorMsg = GetLangString(345)
            End If
        Catch ex As Exception
            msErrorMsg = GetLangString(345)
            moException.HandleException(ex)
        End Try
        Return bRetVal
    End Function

    Public Function CheckUserIdExists(ByVal sUserId As String) As Boolean
        Dim sCurrentUserId As String = msUserId
        Try
            ' GetUserRow filters on msUserId, so the id to check is put there for the lookup.
            ' Finally restores the caller's id whether the call returns or throws.
            msUserId = sUserId
            Return GetUserRow(GetUsersTable()) IsNot Nothing
        Catch ex As Exception
            moException.HandleException(ex)
            Return False
        Finally
            msUserId = sCurrentUserId
        End Try
    End Function

    Private Function GetUsersTable() As DataTable
        Dim oUsers As DataTable = Nothing
        With cInit.Database
            If .OpenConnection Then
                ' No WHERE clause is used; the user's row is picked from the loaded table in
                ' memory by GetUserRow.
                oUsers = .GetDataTableUsingDataReader(msSelectUsers, msTable_Users)
                .CloseConnection()
            End If
        End With
        Return oUsers
    End Function

    Private Function GetUserRow(ByVal oUsers As DataTable) As DataRow
        If oUsers Is Nothing Then Return Nothing
        Dim oRows() As DataRow = oUsers.Select(msField_UserID & " = " & moGlobalGen.QuotedString(msUserId, False))
        If oRows.Length = 0 Then Return Nothing
        ' If several rows share the id, the first row returned by Select is used.
        Return oRows(0)
    End Function

End Class
