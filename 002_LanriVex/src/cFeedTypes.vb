Option Strict Off
Option Explicit On

Imports PriroZo

''' <summary>
''' Holds the feed type list in one DataTable that is loaded by GetFeedTypes. Every other member
''' expects that table to be loaded first.
''' </summary>
Public Class cFeedTypes

#Region " Class Local Variables & Objects"
    '---------------------------------------

    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    Private moFeedTypeData As DataTable = Nothing
    Private msErrorMessage As String = ""

#End Region

#Region " Class Constants"
    '----------------------
    Private Const msFeedType_Name As String = "FeedType"
    Private Const msTableName As String = "FeedType"
    Private Const msIndex As String = "Index"
#End Region
#Region " Class Properties"

#End Region
#Region "Constructor"
    '----------------------

    Public Sub New()
        '-----------------
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen

    End Sub


#End Region
#Region " Class Properties"

    '----------------------
    Default Public Property FeedType(ByVal iFeedTypeIndex As Integer) As String
    '--------------------------------------------------------
        Get
            Dim sFeedType As String = ""

            ' check if the index is valid . if yes return value.
            If Me.ValidateIndex(iFeedTypeIndex) = True Then
                ' An index that is out of range, or a call before loading, returns an empty
                ' string.
                sFeedType = moFeedTypeData.Rows(iFeedTypeIndex)(msFeedType_Name).ToString & ""
            End If
            Return sFeedType
        End Get
        Set(ByVal Value As String)
            '---------------------------
            '  check if the index is valid , if yes , set the value.
            If Me.ValidateIndex(iFeedTypeIndex) = True Then
                ' An invalid index is ignored without any error. A valid change stays in the
                ' DataTable until SaveFeedTypes.
                moFeedTypeData.Rows(iFeedTypeIndex)(msFeedType_Name) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 before GetFeedTypes has loaded anything.
    ''' </summary>
    Public ReadOnly Property NoOfFeedTypes() As Integer
        '---------------------------
        Get
            Dim iNoOfFeedTypes As Integer

            If moFeedTypeData IsNot Nothing Then
                iNoOfFeedTypes = moFeedTypeData.Rows.Count
            End If

            Return iNoOfFeedTypes
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        '---------------------------------------------
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Returns the live table, not a copy. Edits made through it are saved by SaveFeedTypes.
    ''' </summary>
    Public ReadOnly Property FeedTypeDataTable() As DataTable
        '------------------------------------
        Get
            Return moFeedTypeData
        End Get
    End Property

#End Region
#Region " Class Methods"

    '------------------------------------------
    Public Function GetFeedTypes(ByVal bAll As Boolean) As Boolean
        '----------------------------------------------------------
        Dim bOK As Boolean = False
        Dim sSQL As String = ""
        Dim sWhere As String = ""
        Dim iCount As Integer = 0

        Try

            sSQL = "SELECT * FROM FeedType ORDER BY FeedType"

            If sSQL.Trim <> "" Then
                Dim oDatabase As PriroZo.cDatabase = LanriVex.cInit.Database
                If oDatabase.OpenConnection Then
                    moFeedTypeData = oDatabase.GetDataTableUsingDataReader(sSQL, msTableName)
                    If oDatabase.ErrorMsg = "" Then
                        ' Index records each row's position in the sorted load. For example, the
                        ' third row by name gets 2. It is set only here, so it matches the row
                        ' position only while no rows are removed or reordered.
                        moFeedTypeData.Columns.Add(New DataColumn(msIndex, Type.GetType("System.Int32")))

                        For iCount = 0 To moFeedTypeData.Rows.Count - 1
                            moFeedTypeData.Rows(iCount)(msIndex) = iCount
                        Next
                        bOK = True
                    Else
                        bOK = False
                    End If
                    ' The connection is closed only when it was opened. Each call opens its own
                    ' connection.
                    oDatabase.CloseConnection()
                End If
                oDatabase = Nothing
            End If

        Catch ex As Exception
            bOK = False
            moException.HandleException(ex)

        Finally
            ' The result is assigned in Finally so that an exception returns False.
            GetFeedTypes = bOK
        End Try

    End Function

    Public Function SaveFeedTypes() As Boolean
        '-------------------------------
        Dim bOK As Boolean = False
        Dim sSQL As String = ""
        Dim oTableChanges As Data.DataTable = Nothing

        Try
            sSQL = "SELECT * FROM FeedType"

            ' GetChanges returns Nothing when nothing has changed, so only added, edited or
            ' deleted rows are sent. With no changes the function returns False and does not set
            ' ErrorMessage.
            oTableChanges = moFeedTypeData.GetChanges
            If oTableChanges IsNot Nothing Then
                If oTableChanges.Rows.Count > 0 Then
                    If LanriVex.cInit.Database.OpenConnection = True Then
                        ' The return value is overwritten below. Success is decided by the
                        ' database ErrorMsg being empty.
                        bOK = LanriVex.cInit.Database.Save_To_Database(oTableChanges, sSQL)
                        If LanriVex.cInit.Database.ErrorMsg = "" Then
                            bOK = True
                            ' Changes are accepted and the master feedbank file logged as
                            ' changed only after a save without errors.
                            moFeedTypeData.AcceptChanges()
                            LanriVex.cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                        Else
                            bOK = False
                            msErrorMessage = GetLangString(51)
                        End If
                        LanriVex.cInit.Database.CloseConnection()
                    Else
                        msErrorMessage = LanriVex.cInit.Database.ErrorMsg
                    End If
                End If
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(51)
            bOK = False
            moException.HandleException(ex)

        Finally
            oTableChanges = Nothing
            SaveFeedTypes = bOK
        End Try

    End Function

    ''' <summary>
    ''' On return, iFeedTypeIndex holds either the stored Index of an existing row with this name or
    ''' the position of the newly appended row. The new row gets no Index value and is not in the
    ''' database until SaveFeedTypes.
    ''' </summary>
    Public Function AddFeedType(ByRef iFeedTypeIndex As Integer, ByVal sFeedType As String) As Boolean
        '-----------------------------------------------------------------------------------------
        Dim bOK As Boolean = False
        Dim oSelectedRows() As DataRow = Nothing
        Dim sFind As String = ""
        Dim oDataRow As DataRow = Nothing
        Dim bFeedTypeNotExists As Boolean = False

        Try

        Catch
        Finally

        End Try

        Try
            ' The name goes through QuotedString so it forms a string literal in the Select
            ' filter.
            sFind = "FeedType=" & moGlobalGen.QuotedString(sFeedType, False)

            ' On an empty table the lookup is skipped and the name is always added.
            If moFeedTypeData.Rows.Count > 0 Then
                oSelectedRows = moFeedTypeData.Select(sFind)
                If oSelectedRows IsNot Nothing Then
                    If oSelectedRows.Length > 0 Then
                        iFeedTypeIndex = moGlobalGen.CInt1("" & oSelectedRows(0)(msIndex))
                    Else
                        bFeedTypeNotExists = True
                    End If
                End If
            Else
                bFeedTypeNotExists = True
            End If

            If bFeedTypeNotExists Then
                oDataRow = moFeedTypeData.NewRow()
                oDataRow(msFeedType_Name) = sFeedType
                moFeedTypeData.Rows.Add(oDataRow)
                iFeedTypeIndex = moFeedTypeData.Rows.Count() - 1
            End If
            bOK = True

        Catch ex As Exception
            bOK = False
            moException.HandleException(ex)

        Finally
            oDataRow = Nothing
            oSelectedRows = Nothing
            AddFeedType = bOK
        End Try

    End Function

    Public Function DeleteFeedType(ByVal sFeedTypeIDtoDelete As String) As Boolean
        '-----------------------------------------------------------------
        Dim bOK As Boolean = False
        Dim sSQL As String = ""

        Try

        Catch
        Finally

        End Try

        Try
            If Me.IsFeedTypeUsedInAnothetTable(sFeedTypeIDtoDelete) = False Then
                ' Deletes in the database directly rather than through the DataTable.
                ' moFeedTypeData keeps the row until GetFeedTypes reloads it.
                sSQL = "DELETE * FROM FeedType WHERE FeedType=" & moGlobalGen.QuotedString(sFeedTypeIDtoDelete, False)
                Dim oDatabase As PriroZo.cDatabase = LanriVex.cInit.Database
                If oDatabase.OpenConnection Then
                    ' Failures here are reported through ErrorMsg, which is checked below, rather
                    ' than by an exception.
                    oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                    If oDatabase.ErrorMsg.Trim = "" Then
                        bOK = True
                        LanriVex.cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                    Else
                        bOK = False
                        msErrorMessage = oDatabase.ErrorMsg
                    End If
                    oDatabase.CloseConnection()
                End If
                oDatabase = Nothing
            Else
                ' An entry still referenced is not deleted, and ErrorMessage explains why.
                msErrorMessage = GetLangString(49)
                bOK = False
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(50)
            bOK = False
            moException.HandleException(ex)

        Finally
            DeleteFeedType = bOK
        End Try

    End Function

    ''' <summary>
    ''' A table with 5 rows accepts indexes 0 to 4. Nothing is valid until the data is loaded.
    ''' </summary>
    Private Function ValidateIndex(ByVal iFeedTypeIndex As Integer) As Boolean
        '--------------------------------------------------------------------
        ' Checks if the feed type index is valid.
        Dim bIsValid As Boolean = False

        Try
            ' First check if the feed type data is loaded.
            If moFeedTypeData IsNot Nothing Then
                bIsValid = True
                ' now check that the index is not negative and within the number of feed types.
                If iFeedTypeIndex < 0 Or iFeedTypeIndex >= moFeedTypeData.Rows.Count Then
                    bIsValid = False
                End If
            End If

        Catch ex As Exception
            bIsValid = False
            moException.HandleException(ex)

        Finally
            ValidateIndex = bIsValid
        End Try

    End Function

    Private Function IsFeedTypeUsedInAnothetTable(ByVal sFeedTypeIDToCheck As String) As Boolean
        '----------------------------------------------------------------------------------
        Dim bFeedTypeUsed As Boolean = False
        Dim sSQL As String = ""
        Dim iCount As Integer = 0

        Try
            ' Check it is used in FeedType field of Feeds table.
            sSQL = "SELECT COUNT(*) FROM Feeds WHERE FeedType= " & moGlobalGen.QuotedString(sFeedTypeIDToCheck, False)
            Dim oDatabase As PriroZo.cDatabase = LanriVex.cInit.Database
            If oDatabase.OpenConnection Then
                iCount = moGlobalGen.CInt1("" & oDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL))
                oDatabase.CloseConnection()
            End If
            oDatabase = Nothing
            If iCount > 0 Then
                bFeedTypeUsed = True
            End If

        Catch ex As Exception
            bFeedTypeUsed = False
            moException.HandleException(ex)
        Finally
            IsFeedTypeUsedInAnothetTable = bFeedTypeUsed
        End Try
    End Function

#End Region
End Class
