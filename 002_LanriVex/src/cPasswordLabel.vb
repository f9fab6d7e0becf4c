' Keeps an in-memory DataTable of FeedPasswordLabel rows and lets callers read and edit each row's
' label and password by row position. GetPasswordLabels must run first: it fills moPasswdData,
' adds an Index column that numbers rows from 0, and accepts changes so only later edits are
' pending. AddPasswordLabel and the indexed properties then change the table in memory, and
' SavePassowrdLabel sends the pending changes back through cInit.Database. DeletePassword works
' differently: it deletes straight in the database, after checking that no Feeds row uses the
' label's password, and then drops the row from the table. The methods catch exceptions, pass them
' to moException and return False, mostly with ErrorMessage set from GetLangString.
Imports PriroZo.mCommonGlobals
Imports System.Security
Imports System.Security.Cryptography
Imports System.IO

Public Class cPasswordLabel

    ''' <summary>
    ''' Created in New together with moGlobalGen; every Catch block in the class passes its
    ''' exception to HandleException on this object.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    ''' <summary>
    ''' Holds the rows read by GetPasswordLabels plus the added Index column. It stays Nothing until
    ''' a load opens a connection, and each such load replaces it with a new table, so any unsaved
    ''' edits are dropped.
    ''' </summary>
    Private moPasswdData As DataTable = Nothing
    ''' <summary>
    ''' Filter values read only by GetPasswordLabels(False), which requires both to be non-blank and
    ''' matches them exactly against the PasswordLabel and Password columns. They stay in effect for
    ''' later calls until set again.
    ''' </summary>
    Private msPasswdLabelToGet As String = ""
    Private msPasswdToGetLabel As String = ""
    Private msErrorMessage As String = ""
    Private Const msPsswdLbl As String = "PasswordLabel"
    Private Const msPassword As String = "Password"
    Private Const msTable_FeedPasswordLabel As String = "FeedPasswordLabel"
    ''' <summary>
    ''' Names the column added in memory after each load; it is not read from the database and holds
    ''' each row's position at load time.
    ''' </summary>
    Private Const msIndex As String = "Index"

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Takes a row position from 0 to row count minus 1. An invalid position or an unloaded table
    ''' reads as an empty string and makes the setter do nothing; a database null also reads as an
    ''' empty string.
    ''' </summary>
    Default Public Property PasswordLabel(ByVal iPasswdIndex As Integer) As String
        Get
            Dim sPsswdLbl As String = ""
            If VerifyIndex(iPasswdIndex) Then
                sPsswdLbl = moPasswdData.Rows(iPasswdIndex)(msPsswdLbl).ToString() & ""
            End If
            Return sPsswdLbl
        End Get

        Set(ByVal value As String)
            If VerifyIndex(iPasswdIndex) Then
                moPasswdData.Rows(iPasswdIndex)(msPsswdLbl) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored column value as it is, with nothing reversed, so callers see
    ''' the form that the setter wrote or the load read.
    ''' </summary>
    Public Property Password(ByVal iPasswdIndex As Integer) As String
        Get
            Dim psswd As String = ""
            If VerifyIndex(iPasswdIndex) Then
                psswd = "" & moPasswdData.Rows(iPasswdIndex)(msPassword)
            End If
            Return psswd
        End Get
        Set(ByVal value As String)
            If VerifyIndex(iPasswdIndex) Then
                ' Non-blank input is replaced by its cInit.GetFeedPasswordHash result before
                ' storing; blank or whitespace-only input is stored unchanged.
                If value.Trim <> "" Then value = cInit.GetFeedPasswordHash(value)
                moPasswdData.Rows(iPasswdIndex)(msPassword) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when nothing is loaded, because a VB property that reaches End Get without a
    ''' Return yields the default of its type.
    ''' </summary>
    Public ReadOnly Property NoOfPasswordLabels() As Integer
        Get
            If moPasswdData IsNot Nothing Then
                Return moPasswdData.Rows.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Set this and PasswordToGetLabel before calling GetPasswordLabels(False); neither is read
    ''' anywhere else.
    ''' </summary>
    Public WriteOnly Property PasswordLabelToGet() As String
        Set(ByVal value As String)
            msPasswdLabelToGet = value
        End Set
    End Property

    Public WriteOnly Property PasswordToGetLabel() As String
        Set(ByVal value As String)
            msPasswdToGetLabel = value
        End Set
    End Property

    ''' <summary>
    ''' True only when the table is loaded and the position lies from 0 to Rows.Count - 1. With 3
    ''' rows, positions 0 to 2 pass and -1 or 3 fail.
    ''' </summary>
    Private Function VerifyIndex(ByVal iPasswdIndex As Integer) As Boolean
        Dim bResult As Boolean = False

        Try

            If moPasswdData IsNot Nothing Then
                bResult = True
                If iPasswdIndex < 0 Or iPasswdIndex >= moPasswdData.Rows.Count Then bResult = False
            End If

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            VerifyIndex = bResult
        End Try
    End Function

    ''' <summary>
    ''' Reports whether any Feeds row still uses the password stored for this label, which
    ''' DeletePassword needs before it removes the label.
    ''' </summary>
    Private Function IsPasswordLabelnUse(ByVal sLabel As String) As Boolean
        Dim bResult As Boolean = False
        Dim sSql As String = ""
        Dim iRecCount As Integer = 0
        Dim oResults() As DataRow
        Dim sPassword As String = ""

        Try

            ' Only the first matching row's password is used in the count below.
            oResults = moPasswdData.Select("PasswordLabel=" & moGlobalGen.QuotedString(sLabel, False))
            If oResults.Length > 0 Then
                sPassword = oResults(0).Item(msPassword)
            End If
            sSql = "SELECT COUNT(*) FROM Feeds WHERE PWD= " & moGlobalGen.QuotedString(sPassword, False)
            With cInit.Database
                If .OpenConnection Then
                    ' If the connection cannot open, the count stays 0. Any exception, such as the
                    ' table not being loaded, also makes the function report not in use.
                    iRecCount = moGlobalGen.CInt1("" & .ExecuteQuery(CommandType.ExecuteScalar, sSql))
                    .CloseConnection()
                End If
            End With

            If iRecCount > 0 Then bResult = True

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            oResults = Nothing
            IsPasswordLabelnUse = bResult
        End Try
    End Function

    ''' <summary>
    ''' Public wrapper around cInit.GetFeedPasswordHash. Any exception is logged and an empty string is
    ''' returned.
    ''' </summary>
    Public Function GetHashPassword(ByVal sPassword As String) As String
        Dim sHasPassword As String = ""
        Try
            sHasPassword = cInit.GetFeedPasswordHash(sPassword)
        Catch ex As Exception
            moException.HandleException(ex)
            sHasPassword = ""
        Finally
            GetHashPassword = sHasPassword
        End Try
    End Function

    ''' <summary>
    ''' With bAll True every row is loaded. With False, both filter properties are required and they
    ''' become exact-match conditions. If a check fails, no query runs and False is returned with
    ''' that check's message.
    ''' </summary>
    Public Function GetPasswordLabels(ByVal bAll As Boolean) As Boolean
        ''------------------------------------------------------------------------------
        '//Get Password Label
        '//
        '// Description: By default, all password label records are retrieved.
        '// Parameters : bAll(boolean) - Retrieve all the password labels
        '// 
        '//------------------------------------------------------------------------------
        Dim bResult As Boolean = False
        Dim sSQL As String = ""
        Dim sWhere As String = ""
        Dim iPssRec As Integer = 0

        Try
            'Form the SQL SELECT string.
            sSQL = " SELECT * FROM " & msTable_FeedPasswordLabel
            ' The always-true condition lets each filter be appended with AND without testing
            ' whether a WHERE clause already exists.
            sWhere = " WHERE 1=1" 'Always evaluate to True

            If bAll Then
                sSQL &= sWhere
            Else
                ' The checks run in order (both blank, label blank, password blank), and only the
                ' first that fails sets ErrorMessage, each with its own text.
                If msPasswdLabelToGet.ToString.Trim = "" And msPasswdToGetLabel.ToString.Trim = "" Then
                    msErrorMessage = GetLangString(14)
                    bResult = False
                Else
                    bResult = True
                End If

                If bResult Then
                    If msPasswdLabelToGet.ToString.Trim = "" Then
                        msErrorMessage = GetLangString(15)
                        bResult = False
                    End If
                End If

                If bResult Then
                    If msPasswdToGetLabel.ToString.Trim = "" Then
                        msErrorMessage = GetLangString(16)
                        bResult = False
                    End If
                End If

                If bResult Then
                    ' Both values are known to be non-blank here, so both conditions are always
                    ' appended.
                    If msPasswdLabelToGet <> "" Then
                        sWhere &= " AND PasswordLabel= " & moGlobalGen.QuotedString(msPasswdLabelToGet, False)
                    End If
                    If msPasswdToGetLabel <> "" Then
                        ' The value is compared as given, with no hashing here; GetHashPassword
                        ' produces the same form that the Password setter stores.
                        sWhere &= " AND Password  = " & moGlobalGen.QuotedString(msPasswdToGetLabel, False)
                    End If

                    sSQL &= sWhere
                Else
                    sSQL = ""
                End If
            End If

            If sSQL.Trim <> "" Then
                With cInit.Database
                    If .OpenConnection Then
                        ' The table is assigned before the error check, so a read that reports an
                        ' error still replaces the earlier table.
                        moPasswdData = .GetDataTableUsingDataReader(sSQL, msTable_FeedPasswordLabel)

                        If .ErrorMsg = "" Then
                            'add the new column to the newly retrieved datatable
                            moPasswdData.Columns.Add(New DataColumn(msIndex, System.Type.GetType("System.Int32")))
                            'Set the value of the field to the index value of the table.
                            For iPssRec = 0 To moPasswdData.Rows.Count - 1
                                moPasswdData.Rows(iPssRec)(msIndex) = iPssRec
                            Next
                            ' Accepting here marks the filled Index values and all rows as
                            ' unchanged, so GetChanges in SavePassowrdLabel returns only edits
                            ' made after the load.
                            moPasswdData.AcceptChanges()
                            bResult = True
                        Else
                            bResult = False
                        End If
                        .CloseConnection()
                    End If '  /If Database.OpenConnection Then
                End With
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(17)
            bResult = False
            moException.HandleException(ex)
        Finally
            GetPasswordLabels = bResult
        End Try
    End Function

    ''' <summary>
    ''' GetPasswordLabels must have run first, because a table that is not loaded raises an
    ''' exception and returns False. A label that already exists returns False and sets iPwdIndex to
    ''' that row's Index; a new label returns True and sets iPwdIndex to the new row's position.
    ''' </summary>
    Public Function AddPasswordLabel(ByRef iPwdIndex As Integer, ByVal sPwdLabel As String) As Boolean
        Dim oFoundRows() As DataRow = Nothing
        Dim sFilter As String = ""
        Dim oNewRow As DataRow = Nothing
        Dim bResult As Boolean = False

        Try

            sFilter = "PasswordLabel=" & moGlobalGen.QuotedString(sPwdLabel, False)

            If moPasswdData.Rows.Count > 0 Then
                ' The match is on the exact label. For an existing label, the caller gets that
                ' row's Index value rather than its current position.
                oFoundRows = moPasswdData.Select(sFilter)
                If oFoundRows IsNot Nothing Then
                    If oFoundRows.Length > 0 Then
                        iPwdIndex = moGlobalGen.CInt1("" & oFoundRows(0).Item(msIndex))
                        bResult = False
                    Else
                        bResult = True
                    End If
                End If
            Else
                bResult = True
            End If

            If bResult Then
                oNewRow = moPasswdData.NewRow
                oNewRow.Item(msPsswdLbl) = sPwdLabel
                ' DataTable.Select evaluates the aggregate over the rows already in the table, so
                ' the new row, which is not yet added, is not counted.
                sFilter = "Index= MAX(Index)"
                oFoundRows = moPasswdData.Select(sFilter)

                If oFoundRows IsNot Nothing Then
                    If oFoundRows.Length > 0 Then
                        iPwdIndex = moGlobalGen.CInt1("" & oFoundRows(0).Item(msIndex))
                        ' The new row gets one above the highest Index. With rows indexed 0 to 2,
                        ' it becomes 3.
                        iPwdIndex = iPwdIndex + 1
                    End If
                End If

                ' When the table is empty, no row matches MAX, so Index takes whatever value the
                ' caller passed in iPwdIndex.
                oNewRow.Item(msIndex) = iPwdIndex
                ' Sets the column at ordinal 1, whichever column SELECT * placed there, to an
                ' empty string.
                oNewRow.Item(1) = ""

                'Add the new row to the table
                moPasswdData.Rows.Add(oNewRow)
                ' iPwdIndex returns the new row's position, which the accessors take; after a
                ' delete it is below the Index just set.
                iPwdIndex = moPasswdData.Rows.Count - 1
            End If

        Catch ex As Exception
            bResult = False
            msErrorMessage = GetLangString(18)
            moException.HandleException(ex)
        Finally
            oNewRow = Nothing
            oFoundRows = Nothing
            AddPasswordLabel = bResult
        End Try
    End Function

    ''' <summary>
    ''' Sends only the rows added, changed or deleted since the last AcceptChanges to
    ''' Save_To_Database, together with the SELECT * text for the table. With nothing pending, it
    ''' returns False and leaves ErrorMessage unchanged.
    ''' </summary>
    Public Function SavePassowrdLabel() As Boolean
        Dim bResult As Boolean = False
        Dim sSQL As String = ""
        Dim oGetChanges As DataTable = Nothing
        Dim sErrorMsg As String = ""
        Dim oNewRow As DataRow = Nothing

        Try

            sSQL = " SELECT * FROM " & msTable_FeedPasswordLabel

            ' GetChanges returns Nothing when the table has no pending changes.
            oGetChanges = moPasswdData.GetChanges
            If oGetChanges IsNot Nothing Then
                If oGetChanges.Rows.Count > 0 Then
                    If cInit.Database.OpenConnection = True Then
                        bResult = cInit.Database.Save_To_Database(oGetChanges, sSQL)
                        ' The result of Save_To_Database is replaced here; success is judged only
                        ' by whether the database's ErrorMsg is empty.
                        If cInit.Database.ErrorMsg = "" Then
                            bResult = True
                            cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                        Else
                            bResult = False
                            msErrorMessage = GetLangString(19)
                        End If
                        ' Runs after both outcomes, so afterwards GetChanges finds none of these
                        ' edits pending.
                        moPasswdData.AcceptChanges()
                        cInit.Database.CloseConnection()
                    Else
                        ' On a failed connection the message text comes from the database object,
                        ' not from GetLangString.
                        msErrorMessage = cInit.Database.ErrorMsg
                    End If
                End If
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(19)
            bResult = False
            moException.HandleException(ex)
        Finally
            oNewRow = Nothing
            oGetChanges = Nothing
            SavePassowrdLabel = bResult
        End Try
    End Function

    ''' <summary>
    ''' Works outside the pending-change flow of SavePassowrdLabel. It deletes in the database at
    ''' once, and only when IsPasswordLabelnUse finds no Feeds row using the label's password.
    ''' </summary>
    Public Function DeletePassword(ByVal sPwdLabelToDelete As String) As Boolean
        'Delete a Password label from the collection by its LabelPassword value
        Dim bResult As Boolean = False
        Dim sSQL As String = ""
        Dim sFindRow As String = ""
        Dim oFoundRows() As DataRow = Nothing

        Try
            If Not IsPasswordLabelnUse(sPwdLabelToDelete) Then
                sSQL = "DELETE FROM FeedPasswordLabel WHERE PasswordLabel =" & moGlobalGen.QuotedString(sPwdLabelToDelete, False)

                With cInit.Database
                    If .OpenConnection Then


                        ' The statement's own result is not checked; ErrorMsg below decides
                        ' success. True is returned even when the label was not in the loaded
                        ' table.
                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                        sFindRow = "PasswordLabel=" + moGlobalGen.QuotedString(sPwdLabelToDelete, False)
                        If .ErrorMsg.Trim = "" Then
                            oFoundRows = moPasswdData.Select(sFindRow)
                            If oFoundRows IsNot Nothing Then
                                If oFoundRows.Length > 0 Then
                                    ' Only the first matching row is removed from memory, while
                                    ' the DELETE above removed every database row with that label.
                                    oFoundRows(0).Delete()
                                    ' AcceptChanges drops the deleted row so that it is not sent
                                    ' again, but it also commits every other pending edit in the
                                    ' table, which SavePassowrdLabel then no longer sends. Rows
                                    ' after the removed one shift down a position while their
                                    ' Index values stay as loaded.
                                    moPasswdData.AcceptChanges()
                                    'add the file to the log 
                                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                                End If
                            End If
                            bResult = True
                        Else
                            bResult = False
                            msErrorMessage = GetLangString(20)
                        End If
                        .CloseConnection()
                    End If
                End With
            Else
                ' This message is for a label whose password is still used by a Feeds row.
                msErrorMessage = GetLangString(21)
                bResult = False
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(20)
            bResult = False
            moException.HandleException(ex)
        Finally
            oFoundRows = Nothing
            DeletePassword = bResult
        End Try
    End Function

    ''' <summary>
    ''' Creates the helpers that every method relies on; the data table stays Nothing until
    ''' GetPasswordLabels loads it.
    ''' </summary>
    Public Sub New()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub
End Class
