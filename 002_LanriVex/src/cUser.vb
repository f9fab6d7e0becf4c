' Loads rows of the Users table into one in-memory DataTable and lets callers read and edit them
' by row position, with passwords encrypted on write and decrypted on read. GetUsers must run
' before the accessors, AddUser or SaveUsers: it fills the table and adds an Index column numbered
' from 0. AddUser and the property setters change the table only in memory until SaveUsers writes
' the pending changes. DeleteUser deletes from the database at once and then drops the matching
' row in memory. Option Strict Off lets the code compare and concatenate the Object values that
' the database calls return.
Option Strict Off
Option Explicit On
Imports System.Data
Public Class cUser

#Region "General Class Variables "
    Private moException As New PriroZo.cException
    Private moGlobalGen As New PriroZo.cGlobalGen
    ''' <summary>
    ''' Nothing until GetUsers or CheckAdminUserExists loads it; every indexed accessor checks it
    ''' through ValidateIndex and does nothing, or returns an empty string, while it is missing.
    ''' </summary>
    Private moUserData As DataTable = Nothing
    ''' <summary>
    ''' Filter used by GetUsers(False); it is set through UserNameToGet.
    ''' </summary>
    Private msUserIDToGet As String = ""
    Private msErrorMessage As String = ""
#End Region
#Region "Field Constants"
    Private Const msUserID As String = "UserID"
    Private Const msPassword As String = "UserPassword"
    Private Const msUserType As String = "UserType"
    Private Const msPermissions As String = "Permissions"

#End Region
#Region "Table Constants"
    Private Const msTable_Users As String = "Users"
#End Region
#Region "Other Constants"
    Private Const msIndex As String = "Index"
    ''' <summary>
    ''' Passed to StringEncrypt and StringDecrypt as the key for the password column.
    ''' </summary>
    Private Const msPassword_EncryptionText As String = "<PASSWORD_ENCRYPTION_KEY>"
#End Region

#Region "Access Functions"
    '''<summary>
    ''' iUserIndex is the index that will uniquely identify the password
    '''</summary>
    Default Public Property UserName(ByVal iUserIndex As Integer) As String
        Get
            Dim sUserID As String = ""
            If ValidateIndex(iUserIndex) Then
                ' An index outside the loaded rows returns an empty string instead of raising an
                ' error.
                sUserID = moUserData.Rows(iUserIndex).Item(msUserID).ToString & ""
            End If
            Return sUserID
        End Get
        Set(ByVal value As String)
            If ValidateIndex(iUserIndex) Then
                ' An invalid index makes the assignment a silent no-op; a valid one only marks the
                ' row modified for the next SaveUsers.
                moUserData.Rows(iUserIndex).Item(msUserID) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' iUserIndex is the index that will uniquely identify the password
    '''</summary>
    Public Property UserPassword(ByVal iUserIndex As Integer) As String
        Get
            Dim sPassword As String = ""
            Dim sDecrptPassword As String = ""
            If ValidateIndex(iUserIndex) Then
                ' The column holds the encrypted form, so each read decrypts it with the same key
                ' the setter used.
                sPassword = "" & moUserData.Rows(iUserIndex).Item(msPassword)
                sDecrptPassword = cInit.StringDecrypt(sPassword, msPassword_EncryptionText)
            End If
            Return sDecrptPassword
        End Get
        Set(ByVal value As String)

            If ValidateIndex(iUserIndex) Then
                ' Blank or whitespace-only values are stored as given without encryption, the same
                ' way AddUser puts an empty string into new rows.
                If Not (value.Trim = "") Then
                    value = cInit.StringEncrypt(value, msPassword_EncryptionText)
                End If
                moUserData.Rows(iUserIndex).Item(msPassword) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' iUserIndex is the index that will uniquely identify the password
    ''' </summary>
    Public Property UserType(ByVal iUserIndex As Integer) As String
        Get
            Dim sUserType As String = ""
            If ValidateIndex(iUserIndex) Then
                sUserType = moUserData.Rows(iUserIndex).Item(msUserType).ToString & ""
            End If
            Return sUserType
        End Get
        Set(ByVal value As String)
            If ValidateIndex(iUserIndex) Then
                moUserData.Rows(iUserIndex).Item(msUserType) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The index argument is ignored; the value only sets the UserID filter that GetUsers uses when
    ''' called with False.
    ''' </summary>
    Public WriteOnly Property UserNameToGet(ByVal iUserIndex As Integer) As String
        Set(ByVal value As String)
            msUserIDToGet = value
        End Set
    End Property
    '''<summary>
    ''' return the number of user stored
    '''</summary>
    Public ReadOnly Property NoOfUsers() As Integer
        Get
            ' With no table loaded the property returns 0, the default value of an Integer
            ' function.
            If Not moUserData Is Nothing Then
                Return moUserData.Rows.Count
            End If
        End Get
    End Property
    ''' <summary>
    ''' Return a message in case something goes wrong
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property
    Public ReadOnly Property UserDataSet() As DataSet
        Get
            Dim oReporData As DataSet = Nothing
            Dim oNewDataset As DataSet
            ' Copy duplicates the structure and rows, so changes made through the returned DataSet
            ' do not reach the table that SaveUsers writes; Nothing is returned when no users are
            ' loaded.
            If Not moUserData Is Nothing Then
                oNewDataset = New DataSet
                oNewDataset.Tables.Add(moUserData.Copy)
                oReporData = oNewDataset
            End If
            Return oReporData
        End Get
    End Property
#End Region
#Region "Private Function"
    ''' <summary>
    ''' <para> iUSerIndex = index of the user in the user data stored in tha class. </para>
    ''' <para> return true if the index is valid else return false </para>
    ''' </summary>
    Private Function ValidateIndex(ByVal iUSerIndex As Integer) As Boolean
        ' Valid positions run from 0 to Rows.Count - 1: with three rows, 0, 1 and 2 pass, while 3
        ' and -1 fail.
        Dim bValidate As Boolean = False
        Try
            If Not moUserData Is Nothing Then
                bValidate = True
                If iUSerIndex < 0 Or iUSerIndex >= moUserData.Rows.Count Then
                    bValidate = False
                End If
            End If
        Catch ex As Exception
            bValidate = False
            moException.HandleException(ex)
        Finally
            ValidateIndex = bValidate
        End Try
    End Function

    ''' <summary>
    ''' <para> sUserNm = User name in question. </para>
    ''' <para> return true if user name is used as password </para>
    ''' </summary>
    Private Function IsUserNamelnUse(ByVal sUserNm As String) As Boolean
        Dim bIsUserNameReturn As Boolean = False
        Dim sSQL As String = ""
        Dim iCount As Integer = 0

        Try

            ' Counts the rows of Feeds whose PWD column equals the name, quoted through
            ' QuotedString; any match blocks DeleteUser.
            sSQL = "SELECT COUNT(*) FROM Feeds WHERE PWD= " & moGlobalGen.QuotedString(sUserNm, False)

            With cInit.Database
                ' If the connection cannot be opened, iCount stays 0 and the name is reported as
                ' not in use.
                If .OpenConnection Then
                    iCount = moGlobalGen.CInt1("" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL))
                    .CloseConnection()
                End If
            End With

            If iCount > 0 Then
                bIsUserNameReturn = True
            End If

        Catch ex As Exception
            bIsUserNameReturn = False
            moException.HandleException(ex)
        Finally
            IsUserNamelnUse = bIsUserNameReturn
        End Try
    End Function

#End Region
#Region "Get Functions"
  '''<summary>
  ''' Get users data, if true Get all the data else, get data according to the input of usersessions properies 
  '''</summary>
    Public Function GetUsers(ByVal bAll As Boolean) As Boolean
        Dim bGetUsers As Boolean = False
        Dim sSQL As String = ""
        Dim sWhere As String = ""
        Dim i As Integer = 0

        Try
            ' WHERE 1=1 lets the UserID condition be appended with AND whether or not it is
            ' needed.
            sSQL = " SELECT * FROM Users"
            sWhere = " WHERE 1=1"
            If bAll Then
                sSQL = sSQL & sWhere
            Else
                ' A blank name stores an error text, but the load still goes on; for an empty name
                ' no UserID condition is added, so every user is loaded.
                If msUserIDToGet.ToString.Trim = "" Then
                    msErrorMessage = GetLangString(22)
                    bGetUsers = True
                Else
                    bGetUsers = True
                End If

                If bGetUsers Then
                    If Not (msUserIDToGet = "") Then
                        sWhere &= " AND UserID =" & moGlobalGen.QuotedString(msUserIDToGet, False)
                    End If

                    sSQL = sSQL & sWhere
                Else
                    sSQL = ""
                End If
            End If

            If Not (sSQL.Trim = "") Then
                With cInit.Database
                    If .OpenConnection Then
                        ' The loaded table replaces the previous one, so edits not yet saved by
                        ' SaveUsers are lost.
                        moUserData = .GetDataTableUsingDataReader(sSQL, msTable_Users)

                        If .ErrorMsg = "" Then
                            ' Index exists only in memory and is numbered 0, 1, 2 and so on in
                            ' load order; AddUser reads its maximum to number new rows.
                            moUserData.Columns.Add(New DataColumn(msIndex, System.Type.GetType("System.Int32")))

                            For i = 0 To moUserData.Rows.Count - 1
                                moUserData.Rows(i).Item(msIndex) = i
                            Next
                            ' Filling Index marks every row modified; AcceptChanges clears that,
                            ' so SaveUsers sends only later edits.
                            moUserData.AcceptChanges()
                            bGetUsers = True
                        Else
                            bGetUsers = False

                        End If
                        .CloseConnection()
                    End If
                End With
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(23)
            bGetUsers = False
            moException.HandleException(ex)
        Finally
            GetUsers = bGetUsers

        End Try
    End Function

    ''' <summary>
    ''' Return true if Admin user exists;
    ''' </summary>
    Public Function CheckAdminUserExists() As Boolean
        ' Stays False when the connection fails, the count is zero, an error message is set or an
        ' exception occurs; only a count above zero with no error and a loaded table sets True.
        Dim bReturn As Boolean = False
        Dim sSQL As String = ""
        Try
            ' The branch below reads moUserData, so the users are loaded first when no table is.
            If moUserData Is Nothing Then GetUsers(True)

            ' Admin users are those whose UserType is A; the count is taken from the database, not
            ' from the loaded rows.
            sSQL = " SELECT COUNT(*) FROM Users " & " WHERE UserType =" & moGlobalGen.QuotedString("A", False)

            With cInit.Database
                If .OpenConnection Then
                    ' Under Option Strict Off, the Object returned by ExecuteScalar is compared
                    ' with 0 at run time.
                    If .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL) > 0 Then

                        If .ErrorMsg = "" Then

                            If Not moUserData.Columns.Contains(msIndex) Then
                                moUserData.Columns.Add(New DataColumn(msIndex, System.Type.GetType("System.Int32")))
                            End If

                            If moUserData Is Nothing Then
                                moUserData.Rows(0).Item(msIndex) = 0
                                moUserData.AcceptChanges()
                                bReturn = False
                            Else
                                bReturn = True
                            End If
                        Else
                            bReturn = False
                        End If
                    End If

                    .CloseConnection()
                End If
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CheckAdminUserExists = bReturn
        End Try
    End Function
#End Region
#Region "Add , Save and Delete Function"
    ''' <summary>
    ''' Adds a new user row to the user data, or returns the index of the user if the user name already exists.
    ''' Returns true when a new user row was added.
    ''' </summary>
    Public Function AddUser(ByRef iUserIndex As Integer, ByVal sUserName As String) As Boolean
        ' Returns True only when a row was added. For an existing name, iUserIndex receives that
        ' row's position and the result is False.
        Dim aUserFound As DataRow() = Nothing
        Dim sFilter As String = ""
        Dim oUserRow As DataRow = Nothing
        Dim bFound As Boolean = False

        Try
            ' QuotedString builds the literal for the DataTable.Select filter, so the lookup runs
            ' against the loaded rows, not the database.
            sFilter = "UserID=" & moGlobalGen.QuotedString(sUserName, False)
            ' Requires GetUsers to have run; with no rows the name cannot be a duplicate, and the
            ' add goes ahead.
            If moUserData.Rows.Count > 0 Then
                aUserFound = moUserData.Select(sFilter)

                If Not (aUserFound Is Nothing) Then
                    If aUserFound.Length > 0 Then
                        ' Select returns DataRow objects, so IndexOf turns the first match back
                        ' into the row position that the accessors take.
                        iUserIndex = moUserData.Rows.IndexOf(aUserFound(0))
                        bFound = False
                    Else
                        bFound = True
                    End If
                End If
            Else
                bFound = True

            End If
            If bFound Then
                oUserRow = moUserData.NewRow
                oUserRow.Item(msUserID) = sUserName
                ' The filter compares each row's Index with the column maximum and picks the row
                ' with the highest Index; with Index values 0, 1 and 4 the new row gets 5.
                sFilter = "Index= MAX(Index)"
                aUserFound = moUserData.Select(sFilter)
                If Not (aUserFound Is Nothing) Then
                    If aUserFound.Length > 0 Then
                        iUserIndex = moGlobalGen.CInt1("" & aUserFound(0).Item(msIndex))
                        iUserIndex = iUserIndex + 1
                    End If
                End If

                oUserRow.Item(msIndex) = iUserIndex
                ' A blank password, type and permissions fill the row's other columns; the blank
                ' password stays unencrypted, like a blank set through UserPassword.
                oUserRow.Item(msPassword) = ""
                oUserRow.Item(msUserType) = ""
                oUserRow.Item(msPermissions) = ""
                ' Rows.Add leaves the row in the Added state, which is how GetChanges in SaveUsers
                ' picks it up.
                moUserData.Rows.Add(oUserRow)
                ' iUserIndex returns the new row's position, which the accessors take; after a
                ' delete it is below the Index just set.
                iUserIndex = moUserData.Rows.Count - 1
            End If
        Catch ex As Exception
            bFound = False
            msErrorMessage = GetLangString(24)
            moException.HandleException(ex)
        Finally
            oUserRow = Nothing
            aUserFound = Nothing
            AddUser = bFound
        End Try
    End Function
  ''' <summary>
        ''' Save user infomation into db replcing returning true
    ''' </summary>
    Public Function SaveUsers() As Boolean
        Dim bSaveUser As Boolean = False
        Dim sSQL As String = ""
        Dim oSaveTable As DataTable = Nothing
        Dim sWHere As String = ""
        Dim oUserTable As DataTable = Nothing
        Dim oRow As DataRow = Nothing


        Try
            sSQL = " SELECT * FROM Users"
            ' GetChanges returns Nothing when nothing was added or edited; the function then
            ' returns False without setting an error text.
            oSaveTable = moUserData.GetChanges
            If Not (oSaveTable Is Nothing) Then
                If oSaveTable.Rows.Count > 0 Then
                    If cInit.Database.OpenConnection Then


                        bSaveUser = cInit.Database.Save_To_Database(oSaveTable, sSQL)
                        If bSaveUser Then

                            ' AcceptChanges after a successful write stops the same rows from
                            ' being sent again by the next save.
                            moUserData.AcceptChanges()
                            cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)

                        Else
                            msErrorMessage = GetLangString(25)
                        End If
                        cInit.Database.CloseConnection()
                    Else
                        ' A failed connection passes the database's own error text to
                        ' ErrorMessage.
                        msErrorMessage = cInit.Database.ErrorMsg
                    End If
                End If
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(25)
            bSaveUser = False
            moException.HandleException(ex)
        Finally
            oSaveTable = Nothing

            SaveUsers = bSaveUser
        End Try
    End Function
    Public Function DeleteUser(ByVal sUserNameToDelete As String) As Boolean
        Dim bDeleteUser As Boolean = False
        Dim sSQL As String = ""
        Dim sFilter As String = ""
        Dim adelteRow As DataRow() = Nothing

        Try
            ' Names found in Feeds are refused with their own error text, and nothing is deleted.
            If Not IsUserNamelnUse(sUserNameToDelete) Then
                sSQL = "DELETE FROM Users WHERE UserID  = " & moGlobalGen.QuotedString(sUserNameToDelete, False)
                ' When the connection cannot be opened, nothing is deleted and the result stays
                ' False without an error text.
                With cInit.Database
                    If .OpenConnection Then
                        ' The row is deleted from the database immediately, unlike AddUser and the
                        ' setters, which wait for SaveUsers.
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                        sFilter = "UserID=" & moGlobalGen.QuotedString(sUserNameToDelete, False)
                        If .ErrorMsg.Trim = "" Then
                            ' The in-memory removal happens only when the database reported no
                            ' error. Remove shifts every later row up one position while their
                            ' Index values stay the same: with rows 0, 1 and 2, removing row 1
                            ' puts the former row 2 at position 1, still with Index 2.
                            adelteRow = moUserData.Select(sFilter)
                            If Not (adelteRow Is Nothing) Then
                                If adelteRow.Length > 0 Then

                                    ' Removing the row alone keeps the other unsaved edits pending
                                    ' for SaveUsers, which does not issue this delete again.
                                    moUserData.Rows.Remove(adelteRow(0))
                                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                                End If
                            End If
                            ' True once the database delete succeeded, even when no loaded row
                            ' matched the name.
                            bDeleteUser = True
                        Else
                            bDeleteUser = False
                            msErrorMessage = GetLangString(26)
                        End If
                        .CloseConnection()
                    End If
                End With


            Else
                msErrorMessage = GetLangString(27)
                bDeleteUser = False
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(26)
            bDeleteUser = False
            moException.HandleException(ex)
        Finally
            DeleteUser = bDeleteUser

        End Try
    End Function
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Fields are set by their declarations, so nothing more is done here; GetUsers must be called
    ''' before the accessors return data.
    ''' </summary>
    Public Sub New()

    End Sub
#End Region

End Class
