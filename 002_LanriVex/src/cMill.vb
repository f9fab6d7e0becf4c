' Holds the mill master list in one DataTable loaded from the Mills table and lets callers read
' and edit each column by row position. GetMills fills that shared table, adds an in-memory Index
' column numbered from 0 and accepts changes, and the indexed properties, AddMill and SaveMills
' then all work on it. Edits and new rows stay in memory until SaveMills sends back only the
' pending rows. DeleteMill instead removes the mill from the database at once and then marks the
' cached row deleted. Methods report failure through their Boolean results and the ErrorMessage
' text, and pass caught exceptions to moException.
Option Strict Off
Option Explicit On
Public Class cMill

    ''' <summary>
    ''' Receives the exceptions caught in this class; it is created in New, so it exists before any
    ''' method can reach a catch block.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

    ''' <summary>
    ''' The cache every member shares; it stays Nothing until GetMills reads data, and its row
    ''' positions are the iMillIndex values the indexed properties take.
    ''' </summary>
    Private moMillData As DataTable = Nothing
    ''' <summary>
    ''' Filters read by GetMills when bAll is False; they keep their values between calls, so a
    ''' later filtered load reuses them unless they are set again.
    ''' </summary>
    Private msMillIDToGet As String = ""
    Private msMillNameToGet As String = ""
    Private miNoOfMills As Integer = 0
    ''' <summary>
    ''' Last failure text; it is only ever assigned on error paths and never reset on success, so
    ''' read it after a False result.
    ''' </summary>
    Private msErrorMessage As String = ""

    ''' <summary>
    ''' Column names of the Mills table; Index is the extra column GetMills creates in memory after
    ''' the SELECT.
    ''' </summary>
    Const msMill_ID As String = "Mill_ID"
    Const msMill_Name As String = "Mill"
    Const msPlantCode As String = "PlantCode"
    Const msIsCentral As String = "IsCentral"
    Const msIsDefault As String = "IsDefault"
    Const msTableName As String = "Mills"
    Const msIndex As String = "Index"

    ''' <summary>
    ''' Default indexed property, so cMill(i) reads the Mill_ID of row position i. Out-of-range
    ''' positions, including any position before data is loaded, read as an empty string and ignore
    ''' writes.
    ''' </summary>
    Default Public Property MillID(ByVal iMillIndex As Integer) As String
        Get
            MillID = ""
            If ValidateIndex(iMillIndex) = True Then
                ' ToString turns a DBNull cell into an empty string, so a missing ID reads as
                ' blank.
                MillID = moMillData.Rows(iMillIndex)(msMill_ID).ToString
                If MillID Is Nothing Then MillID = ""
            End If
        End Get
        Set(ByVal Value As String)
            If ValidateIndex(iMillIndex) = True Then
                moMillData.Rows(iMillIndex)(msMill_ID) = Value
            End If
        End Set
    End Property

    Public Property MillName(ByVal iMillIndex As Integer) As String
        Get
            MillName = ""
            If ValidateIndex(iMillIndex) = True Then
                MillName = moMillData.Rows(iMillIndex)(msMill_Name).ToString
                If MillName Is Nothing Then MillName = ""
            End If
        End Get
        Set(ByVal Value As String)
            If ValidateIndex(iMillIndex) = True Then
                moMillData.Rows(iMillIndex)(msMill_Name) = Value
            End If
        End Set
    End Property

    Public Property PlantCode(ByVal iMillIndex As Integer) As String
        Get
            PlantCode = ""
            If ValidateIndex(iMillIndex) = True Then
                PlantCode = moMillData.Rows(iMillIndex)(msPlantCode).ToString
                If PlantCode Is Nothing Then PlantCode = ""
            End If
        End Get
        Set(ByVal Value As String)
            If ValidateIndex(iMillIndex) = True Then
                moMillData.Rows(iMillIndex)(msPlantCode) = Value
            End If
        End Set
    End Property

    Public Property IsMillCentral(ByVal iMillIndex As Integer) As Boolean
        Get
            IsMillCentral = False
            If ValidateIndex(iMillIndex) = True Then
                ' Concatenating onto an empty string turns the cell, including DBNull, into text
                ' before cBool1 converts it; the setter stores a real Boolean.
                IsMillCentral = moGlobalGen.cBool1("" & moMillData.Rows(iMillIndex)(msIsCentral))
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateIndex(iMillIndex) = True Then
                moMillData.Rows(iMillIndex)(msIsCentral) = Value
            End If
        End Set
    End Property

    Public Property IsMillSetAsDefault(ByVal iMillIndex As Integer) As Boolean
        Get
            IsMillSetAsDefault = False
            If ValidateIndex(iMillIndex) = True Then
                IsMillSetAsDefault = moGlobalGen.cBool1("" & moMillData.Rows(iMillIndex)(msIsDefault))
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateIndex(iMillIndex) = True Then
                moMillData.Rows(iMillIndex)(msIsDefault) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the Index column, not the row position. The two can differ: after SaveMills accepts a
    ''' deletion the row leaves Rows and later positions shift, while their Index values stay.
    ''' </summary>
    Public Property MillIndex(ByVal iMillIndex As Integer) As Integer
        Get
            MillIndex = 0
            If ValidateIndex(iMillIndex) = True Then
                MillIndex = CInt(moMillData.Rows(iMillIndex)(msIndex).ToString())
            End If
        End Get
        Set(ByVal Value As Integer)
            If ValidateIndex(iMillIndex) = True Then
                moMillData.Rows(iMillIndex)(msIndex) = Value
            End If
        End Set
    End Property


    '-------------------------------------------------------------
    Public ReadOnly Property NoOfMills() As Integer
        '-------------------------------------------------------------
        Get
            ' Nothing assigned to an Integer is 0, so the count is 0 until data is loaded.
            NoOfMills = Nothing
            If Not moMillData Is Nothing Then NoOfMills = moMillData.Rows.Count()
        End Get
    End Property

    '-------------------------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        '-------------------------------------------------------------
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property

    '-------------------------------------------------------------
    Public WriteOnly Property MillIDToGet() As String
        '-------------------------------------------------------------
        Set(ByVal Value As String)
            ' Only stored here; GetMills uses it when called with bAll False.
            msMillIDToGet = Value
        End Set
    End Property

    Public WriteOnly Property MillNameToGet() As String
        '-------------------------------------------------------------
        Set(ByVal Value As String)
            msMillNameToGet = Value
        End Set
    End Property

    ' --------------------------------------------------------------------------
    Public ReadOnly Property MillData() As DataTable
        ' --------------------------------------------------------------------------
        Get
            ' Returns the cached table itself, so changes a caller makes through it are the
            ' pending rows SaveMills will send.
            MillData = moMillData
        End Get
    End Property

    '--------------------------------------------------------------------------
    Public Function GetMills(ByVal bAll As Boolean) As Boolean
        '--------------------------------------------------------------------------
        Dim bFound As Boolean = False
        ' GetMills either loads every mill or loads rows matching both filters, replacing the
        ' cached table. When bAll is False and a filter is blank, it runs no query, sets
        ' ErrorMessage and returns False.
        Dim sSQLCols As String = ""
        Dim sWhereClause As String = ""
        Dim i As Integer = 0

        ' Gets all mills or given  mill anme or given millID

        Try

            ' WHERE 1=1 lets the optional filters below be appended as AND clauses without
            ' tracking whether a condition already exists.
            sSQLCols = "SELECT * FROM Mills"
            sWhereClause = " WHERE 1=1"

            If bAll = True Then
                sSQLCols = sSQLCols & sWhereClause
            Else
                ' Taken together the three checks require both ID and name. Blank ID and name
                ' gives message 2, a blank ID alone gives message 3, and a blank name alone gives
                ' message 4; for example ID "M1" with a blank name passes the first two checks and
                ' fails the third.
                If msMillNameToGet.ToString.Trim() = "" And msMillIDToGet.ToString.Trim() = "" Then
                    msErrorMessage = GetLangString(2)
                Else
                    bFound = True
                End If
                If bFound = True Then
                    If msMillIDToGet.ToString.Trim() = "" Then
                        msErrorMessage = GetLangString(3)
                        bFound = False
                    End If
                End If

                If bFound = True Then
                    If msMillNameToGet.ToString.Trim() = "" Then
                        msErrorMessage = GetLangString(4)
                        bFound = False
                    End If
                End If

                If bFound = True Then
                    If msMillIDToGet <> "" Then sWhereClause = sWhereClause & " AND Mill_ID =" & moGlobalGen.QuotedString(msMillIDToGet, False)
                    If msMillNameToGet <> "" Then sWhereClause = sWhereClause & " AND Mill =" & moGlobalGen.QuotedString(msMillNameToGet, False)
                    sSQLCols = sSQLCols & sWhereClause
                Else
                    ' An empty statement tells the block below to skip the database entirely.
                    sSQLCols = ""
                End If
            End If

            If sSQLCols.Trim() <> "" Then
                ' Ordering by Mill_ID fixes row positions, so right after a load both position and
                ' Index follow Mill_ID order.
                sSQLCols = sSQLCols & " ORDER BY Mill_ID"
                With cInit.Database
                    If .OpenConnection Then
                        moMillData = .GetDataTableUsingDataReader(sSQLCols, msTableName)
                        If .ErrorMsg = "" Then
                            ' Index exists only in memory; with three rows read, the loop writes
                            ' 0, 1 and 2.
                            moMillData.Columns.Add(New DataColumn(msIndex, System.Type.GetType("System.Int32")))
                            Dim iNoOfRows As Integer = moMillData.Rows.Count - 1
                            i = 0
                            For i = 0 To iNoOfRows
                                moMillData.Rows(i)(msIndex) = i
                            Next
                            ' Accepting changes marks the freshly numbered rows unchanged, so
                            ' filling Index does not make SaveMills send every row.
                            moMillData.AcceptChanges()
                            bFound = True
                        Else
                            bFound = False
                        End If
                        .CloseConnection()
                    End If
                End With
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(9)
            bFound = False
            moException.HandleException(ex)
        Finally
            GetMills = bFound
        End Try
    End Function

    ' --------------------------------------------------------------------------
    Public Function SaveMills() As Boolean
        ' --------------------------------------------------------------------------
        Dim bSaved As Boolean = False
        ' SaveMills sends only the rows added, changed or deleted since the last accept, passing
        ' the Mills SELECT alongside them. With nothing pending, it opens no connection and
        ' returns False.
        Dim sSQLCols As String = ""
        Dim moDT As DataTable = Nothing

        ' Save all Mills to database

        Try

            sSQLCols = "SELECT * FROM Mills"

            ' GetChanges gives Nothing when nothing is pending. If no data was ever loaded, this
            ' line raises and the catch sets message 5.
            moDT = moMillData.GetChanges

            If Not moDT Is Nothing Then
                If moDT.Rows.Count > 0 Then
                    If cInit.Database.OpenConnection Then
                        bSaved = cInit.Database.Save_To_Database(moDT, sSQLCols)
                        If cInit.Database.ErrorMsg = "" Then
                            ' Changes are accepted only after a save without an error, so failed
                            ' rows stay pending for a later SaveMills. Accepting also drops rows
                            ' marked deleted from the cache, which shifts the positions of later
                            ' rows.
                            moMillData.AcceptChanges()
                            ' Records the change under gsMasterFeedbank, the same log entry
                            ' DeleteMill writes.
                            cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                        Else
                            msErrorMessage = GetLangString(5)
                        End If
                        cInit.Database.CloseConnection()
                    Else
                        msErrorMessage = cInit.Database.ErrorMsg
                    End If
                End If
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(5)
            bSaved = False
            moException.HandleException(ex)
        Finally
            moDT = Nothing
            SaveMills = bSaved
        End Try

    End Function

    ''' <summary>
    ''' Returns False and sets iMillIndex to the existing row's position when sMillID is already
    ''' present. Otherwise adds a row with blank name and plant code, both flags False, and Index
    ''' equal to the current maximum plus one. On that path iMillIndex returns the new row's
    ''' position, which the indexed properties take.
    ''' </summary>
    Public Function AddMill(ByRef iMillIndex As Integer, ByVal sMillID As String) As Boolean

        Dim myRows() As DataRow = Nothing
        Dim sRowFilter As String = ""
        Dim myNewMillRow As DataRow = Nothing

        Dim bAdded As Boolean = False

        ' Sets MilIndex of next row to be added
        ' Search whether MillID already exists if it does the MillIndex of MillID is supplied
        ' Otherwise adds a new row and sets the MillIndex of that row and sets MillID to given MillID
        ' Sets the Mill Name, IsSetAsDefault to empty or false and PlantID to empty
        Try
            ' Loads every mill first so the duplicate check sees the full list. If that load
            ' fails, moMillData can still be Nothing, and the next line that uses it raises into
            ' the catch with message 8.
            If moMillData Is Nothing Then
                GetMills(True)
            End If

            sRowFilter = "Mill_ID=" & moGlobalGen.QuotedString(sMillID, False)

            If moMillData.Rows.Count > 0 Then
                ' Select skips rows marked deleted, so re-adding an ID removed by DeleteMill
                ' creates a new row.
                myRows = moMillData.Select(sRowFilter)

                If Not myRows Is Nothing Then
                    If myRows.Length > 0 Then
                        ' IndexOf gives the row position, which the indexed properties expect, not
                        ' the Index column value.
                        iMillIndex = moMillData.Rows.IndexOf(myRows(0))
                        bAdded = False
                    Else
                        bAdded = True
                    End If
                End If
            Else
                bAdded = True
            End If

            If bAdded = True Then
                myNewMillRow = moMillData.NewRow()
                myNewMillRow(msMill_ID) = sMillID
                myNewMillRow(msMill_Name) = ""
                myNewMillRow(msPlantCode) = ""
                myNewMillRow(msIsCentral) = False
                myNewMillRow(msIsDefault) = False

                ' The filter finds the row holding the largest Index; for example, Index values 0,
                ' 1 and 2 match the row with 2, and the new row gets 3.
                sRowFilter = "Index= MAX(Index)"
                myRows = moMillData.Select(sRowFilter)

                If Not myRows Is Nothing Then
                    If myRows.Length > 0 Then
                        iMillIndex = moGlobalGen.CInt1("" & myRows(0)(msIndex))
                    Else
                        '' First Mill ID
                    End If
                End If

                ' When the table is empty no row matches, so the new Index is the caller's
                ' incoming iMillIndex plus one.
                myNewMillRow(msIndex) = iMillIndex + 1

                moMillData.Rows.Add(myNewMillRow)
                ' The row is appended last, so its position is Rows.Count - 1; with three existing
                ' rows that is 3. It stays in the Added state, so SaveMills will send it.
                iMillIndex = moMillData.Rows.Count - 1

            End If

        Catch ex As Exception
            bAdded = False
            msErrorMessage = GetLangString(8)
            moException.HandleException(ex)
        Finally
            myNewMillRow = Nothing
            myRows = Nothing
            AddMill = bAdded
        End Try

    End Function

    ''' <summary>
    ''' Refuses when Feeds still refers to the mill, setting ErrorMessage to the ID followed by
    ''' message 7. Otherwise it deletes from the Mills table at once and marks the first cached row
    ''' with that ID deleted. It returns True when the DELETE reports no error, even if no cached
    ''' row matched; if the connection does not open, the result is False and ErrorMessage is left
    ''' as it was.
    ''' </summary>
    Public Function DeleteMill(ByVal sMillIDtoDelete As String) As Boolean
        Dim bFound As Boolean = False
        Dim sSQLCols As String = ""
        Dim sDelRowFilter As String = ""
        Dim myRows() As DataRow = Nothing
        Try
            If IsMillUsedInAnothetTable(sMillIDtoDelete) = False Then
                sSQLCols = "DELETE FROM Mills WHERE Mill_ID =" & moGlobalGen.QuotedString(sMillIDtoDelete, False)
                With cInit.Database
                    If .OpenConnection Then
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQLCols)
                        sDelRowFilter = "Mill_ID=" & moGlobalGen.QuotedString(sMillIDtoDelete, False)
                        If .ErrorMsg.Trim() = "" Then
                            myRows = moMillData.Select(sDelRowFilter)
                            If Not myRows Is Nothing Then
                                If myRows.Length > 0 Then
                                    ' Delete only marks a loaded row, so the row stays in Rows
                                    ' until an AcceptChanges, as in SaveMills, removes it.
                                    myRows(0).Delete()
                                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                                End If
                            End If
                            bFound = True
                        Else
                            bFound = False
                            msErrorMessage = GetLangString(6)
                        End If
                        .CloseConnection()
                    End If
                End With
            Else
                msErrorMessage = sMillIDtoDelete & " " & GetLangString(7)
                bFound = False
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(6)
            bFound = False
            moException.HandleException(ex)
        Finally
            myRows = Nothing
            DeleteMill = bFound
        End Try

    End Function

    ' --------------------------------------------------------------------------
    Private Function ValidateIndex(ByVal iMillIndex As Integer) As Boolean
        ' --------------------------------------------------------------------------
        Dim bValid As Boolean = False

        ' Validates the given index
        Try
            ' Valid positions run from 0 to Rows.Count - 1. With three rows, 0 to 2 pass while -1
            ' and 3 fail, and with no table nothing is valid.
            If Not moMillData Is Nothing Then
                bValid = True
                If iMillIndex < 0 Or iMillIndex >= moMillData.Rows.Count Then bValid = False
            End If

        Catch ex As Exception
            bValid = False
            moException.HandleException(ex)
        Finally
            ValidateIndex = bValid
        End Try

    End Function

    '--------------------------------------------------------------------------
    Private Function IsMillUsedInAnothetTable(ByVal sMillIDToCheck As String) As Boolean
        '--------------------------------------------------------------------------
        Dim bUsed As Boolean = False
        Dim sSQLCols As String = ""
        Dim iNoOfMillRecords As Integer = 0

        ' Indicates whether a given mill exists in the Feeds table

        Try
            ' Counts the Feeds rows pointing at the mill; any count above zero makes DeleteMill
            ' refuse.
            sSQLCols = "SELECT COUNT(*) FROM Feeds WHERE Mill_ID= " & moGlobalGen.QuotedString(sMillIDToCheck, False)

            With cInit.Database
                If .OpenConnection Then
                    ' The scalar result is concatenated onto an empty string before CInt1, so a
                    ' DBNull result becomes text first.
                    iNoOfMillRecords = moGlobalGen.CInt1("" & .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQLCols))
                    .CloseConnection()
                End If
            End With

            If iNoOfMillRecords > 0 Then bUsed = True

        Catch ex As Exception
            bUsed = False
            moException.HandleException(ex)
        Finally
            IsMillUsedInAnothetTable = bUsed
        End Try
    End Function

    ' --------------------------------------------------------------------------
    Public Sub New()
        ' --------------------------------------------------------------------------

        MyBase.New()
        ' Both helpers are created here because the quoting, conversion and error paths of the
        ' methods call them.
        moException = New PriroZo.cException()
        moGlobalGen = New PriroZo.cGlobalGen()
    End Sub

End Class
