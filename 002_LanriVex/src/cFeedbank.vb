' Loads the feedbank list from the UserFeedbankDetails table of the main database. Each row points
' to a separate Access feedbank file that has its own Feedbank_Properties table. The load methods
' fill three stores that share row positions: moFeedbanksTable, moFeedbank_Property, and
' moFeedbankConnections, a 1-based collection of file connections. The indexed properties edit
' these stores in memory, and SaveFeedbanks writes the edits back. CreateFeedbank and
' CreateFeedbankEntry copy the template file and save a new row, and DeleteUserFeedbank moves the
' file to a backup folder. A load must run before the indexed properties return data.
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports System.IO

Public Class cFeedbank

    ''' <summary>
    ''' Holds the localized text of the latest failure, exposed through ErrorMessage; the public
    ''' methods report only True/False, so callers read this for the reason.
    ''' </summary>
    Private msErrorMessage As String = ""

    ''' <summary>
    ''' Name filter used by GetFeedBanksDetails(False) when no FeedbanksToGet table is set;
    ''' DeleteUserFeedbank fills it before loading and empties it again in its Finally block.
    ''' </summary>
    Private msFeedbankNameToget As String = ""
    Private mlNoOfFeedbanks As Long = 0
    Private muIncludeFeedbanks As IncludeFeedBank = IncludeFeedBank.InCludeAll
    Private moException As cException = Nothing
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' Master rows as loaded from UserFeedbankDetails; the indexed properties address a row by its
    ''' 0-based position in Rows, not by Feedbank_Id.
    ''' </summary>
    Private moFeedbanksTable As DataTable = Nothing
    ''' <summary>
    ''' One properties table per master row, at the same 0-based position; the properties read and
    ''' write only Rows(0), so each file is treated as holding a single properties row.
    ''' </summary>
    Private moFeedbank_Property() As DataTable = Nothing
    ''' <summary>
    ''' VB Collection, so it is 1-based: the connection for master row i is item i + 1, which is why
    ''' every lookup in this class adds one to the index.
    ''' </summary>
    Private moFeedbankConnections As Collection
    ''' <summary>
    ''' Optional table of names; when set, GetFeedBanksDetails(False) builds an IN list from its
    ''' Feedbank_Name column and ignores msFeedbankNameToget.
    ''' </summary>
    Private moFeedbanksToGet As DataTable = Nothing

#Region "Table Constants"
    ''' <summary>
    ''' Master table in the main database reached through cInit.Database.
    ''' </summary>
    Private Const msFeedbank_TableInFBM As String = "UserFeedbankDetails"
    ''' <summary>
    ''' Table stored inside each individual feedbank file, read and written through that file's own
    ''' connection.
    ''' </summary>
    Private Const msFeedbank_TableInUserFB As String = "Feedbank_Properties"
    Private Const msFeedbank_Id As String = "Feedbank_Id"
    Private Const msFeedbank_Name As String = "Feedbank_Name"
    Private Const msFeedbank_Path As String = "Feedbank_Path"
    ''' <summary>
    ''' Column added in memory by the load methods when the database table lacks it; it receives
    ''' each row's 1-based position (first row 1, second row 2).
    ''' </summary>
    Private Const msFeedbank_Index As String = "Index"


    'Variables for feedbank properties
    Private Const msFeedbank_Version As String = "Feedbank_Version"
    Private Const msFeedbank_CreatedBy As String = "Created_By"
    Private Const msFeedbank_CreationDate As String = "Creation_Date"
    Private Const msCompany As String = "Company"
    Private Const msFeedbank_CompanySpecific As String = "Company_Specific"
    Private Const msFeedbank_ExpirationDate As String = "Expiration_Date"
    Private Const msFeedbank_ReadOnly As String = "Read_Only"
    Private Const msFeedbank_FeedList As String = "Feedbank_FeedList"
#End Region

    ''' <summary>
    ''' Expiration date written into a new feedbank's properties when the default settings give zero
    ''' days to expire.
    ''' </summary>
    Private mdtDefaultDate As New Date(3000, 1, 1)
    ''' <summary>
    ''' Version written by SaveFeedbanks for ordinary saves; the constructor overwrites this initial
    ''' value with gnFeedbankVersion.
    ''' </summary>
    Private miUserFeedbankVersion As Integer = 16
    Public WriteOnly Property FeedbanksToGet() As DataTable
        Set(ByVal value As DataTable)
            moFeedbanksToGet = value
        End Set
    End Property
    ''' <summary>
    ''' Default property, so callers can write oFeedbank(i) to read or rename the feedbank at row
    ''' position i; an index failing ValidateIndex returns an empty string.
    ''' </summary>
    Default Public Property FeedbankName(ByVal iFeedbankIndex As Integer) As String
        Get
            Dim sFeedbankName As String = ""
            Try
                If ValidateIndex(iFeedbankIndex) Then sFeedbankName = moFeedbanksTable.Rows(iFeedbankIndex).Item(msFeedbank_Name).ToString
            Catch ex As Exception
                moException.HandleException(ex)
            Finally
                ' Assigning in Finally makes the getter return the collected name, or the empty
                ' default, even after HandleException has dealt with an error.
                FeedbankName = sFeedbankName
            End Try
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iFeedbankIndex) Then moFeedbanksTable.Rows(iFeedbankIndex).Item(msFeedbank_Name) = value
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    Public ReadOnly Property FeedbankCreatedDate(ByVal iFeedbankIndex As Integer) As Date

        Get
            Try
                Dim dtDate As Date = Nothing
                If ValidateIndex(iFeedbankIndex) Then
                    ' When the index is rejected, the return variable is never assigned and the
                    ' getter yields the default Date value.
                    dtDate = CDate(moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_CreationDate))
                    FeedbankCreatedDate = dtDate
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Get
    End Property

    Public ReadOnly Property FeedbankLastEditeddDate(ByVal iFeedbankIndex As Integer) As Date

        Get
            Try
                Dim dtDate As Date = Nothing
                ' GetLastUpdatedDate queries the feedbank file itself, so every read of this
                ' property opens that file's connection.
                If ValidateIndex(iFeedbankIndex) Then dtDate = GetLastUpdatedDate(iFeedbankIndex)
                FeedbankLastEditeddDate = dtDate
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Get
    End Property


    Public Property IsFeedbankExpiries(ByVal iFeedbankIndex As Integer) As Boolean

        Get
            Try
                Dim bExpire As Boolean = False
                If ValidateIndex(iFeedbankIndex) Then bExpire = CBool(moFeedbank_Property(iFeedbankIndex).Rows(0).Item(""))
                IsFeedbankExpiries = bExpire
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Get
        Set(ByVal value As Boolean)
            Try
                If ValidateIndex(iFeedbankIndex) Then moFeedbank_Property(iFeedbankIndex).Rows(0).Item("") = value
            Catch ex As Exception
                moException.HandleException(ex)

            End Try
        End Set
    End Property

    Public Property FeedbankExpirationDate(ByVal iFeedbankIndex As Integer) As Date

        Get
            Try
                Dim dtDate As Date = Nothing
                If ValidateIndex(iFeedbankIndex) Then
                    ' An empty expiration value is routed through cDate1 instead of CDate, which
                    ' would throw on an empty string.
                    If Not moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_ExpirationDate).ToString = "" Then
                        dtDate = CDate(moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_ExpirationDate))
                    Else
                        dtDate = moGlobalGen.cDate1("")
                    End If
                End If
                FeedbankExpirationDate = dtDate
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Get

        Set(ByVal value As Date)
            Try
                ' Unlike the other setters, this one writes without calling ValidateIndex; an
                ' out-of-range index raises an exception that HandleException receives.
                moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_ExpirationDate) = value

            Catch ex As Exception
                moException.HandleException(ex)

            End Try
        End Set
    End Property

    Public ReadOnly Property FeedbankValidDays(ByVal iFeedbankIndex As Integer) As Integer
        Get
            Dim iValidDays As Integer
            Dim dtExpDate As Date
            Try
                If ValidateIndex(iFeedbankIndex) Then
                    ' Prefixing "" turns a DBNull cell into an empty string before cDate1 converts
                    ' it.
                    Dim dtExpireDate As Date = moGlobalGen.cDate1("" & moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_ExpirationDate))
                    ' dtExpDate is never assigned, so it holds the default Date; comparing against
                    ' it skips feedbanks whose expiry converted to that default.
                    If dtExpireDate <> dtExpDate Then
                        ' The day count is computed only for expiries after today; otherwise
                        ' iValidDays stays at 0.
                        If dtExpireDate.Date > Now.Date Then
                            iValidDays = DateAndTime.Now.Subtract(dtExpireDate).Days
                        End If
                    End If
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return iValidDays
        End Get
    End Property
    Public Property IsFeedbankCompanySpecific(ByVal iFeedbankIndex As Integer) As Boolean
        Get
            Dim bCompanySpecific As Boolean
            Try
                ' CBool is applied directly to the cell here, with no "" prefix as in
                ' IsFeedbankReadOnly.
                If ValidateIndex(iFeedbankIndex) Then bCompanySpecific = CBool(moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_CompanySpecific))
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return bCompanySpecific
        End Get
        Set(ByVal value As Boolean)
            Try
                If ValidateIndex(iFeedbankIndex) Then moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_CompanySpecific) = value
            Catch ex As Exception
                moException.HandleException(ex)

            End Try
        End Set
    End Property

    Public Property FeedbankCompanyName(ByVal iFeedbankIndex As Integer) As String
        Get
            Dim sCompanyName As String = ""
            Try
                ' Concatenating with "" turns a DBNull company cell into an empty string instead
                ' of throwing.
                If ValidateIndex(iFeedbankIndex) Then sCompanyName = "" & moFeedbanksTable.Rows(iFeedbankIndex).Item(msCompany)
            Catch ex As Exception
                moException.HandleException(ex)

            End Try
            Return sCompanyName
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iFeedbankIndex) Then moFeedbanksTable.Rows(iFeedbankIndex).Item(msCompany) = value
            Catch ex As Exception
                moException.HandleException(ex)

            End Try
        End Set
    End Property

    Public Property IsFeedbankReadOnly(ByVal iFeedbankIndex As Integer) As Boolean
        Get
            Dim bReadOnly As Boolean
            Try

                ' The "" prefix converts DBNull to an empty string, which cBool1 then turns into a
                ' Boolean.
                If ValidateIndex(iFeedbankIndex) Then bReadOnly = moGlobalGen.cBool1("" & moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_ReadOnly))
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return bReadOnly
        End Get
        Set(ByVal value As Boolean)
            Try
                If ValidateIndex(iFeedbankIndex) Then moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_ReadOnly) = value
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
        End Set
    End Property

    Public Property FeedbankPath(ByVal iFeedbankIndex As Integer) As String

        Get
            Dim sPath As String = ""
            Try
                ' The path read here may already have been rewritten by GetFeedbankProperties to
                ' the copy found in the default folder location.
                If ValidateIndex(iFeedbankIndex) Then sPath = "" & moFeedbanksTable.Rows(iFeedbankIndex).Item(msFeedbank_Path)
            Catch ex As Exception
                moException.HandleException(ex)

            End Try
            Return sPath
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iFeedbankIndex) Then moFeedbanksTable.Rows(iFeedbankIndex).Item(msFeedbank_Path) = value
            Catch ex As Exception
                moException.HandleException(ex)

            End Try
        End Set
    End Property
    Public Property FeedListAssociatedWithFeedbank(ByVal iFeedbankIndex As Integer) As String

        Get
            Dim sFeedListAssociated As String = ""
            Try
                ' Reads the master row, not the properties table, even though the column constant
                ' sits with the property constants.
                If ValidateIndex(iFeedbankIndex) Then sFeedListAssociated = "" & moFeedbanksTable.Rows(iFeedbankIndex).Item(msFeedbank_FeedList)
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return sFeedListAssociated
        End Get
        Set(ByVal value As String)
            Try
                If ValidateIndex(iFeedbankIndex) Then moFeedbanksTable.Rows(iFeedbankIndex).Item(msFeedbank_FeedList) = value
            Catch ex As Exception
                moException.HandleException(ex)
            End Try

        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property

    Public ReadOnly Property NoOfFeedbanks() As Integer
        Get
            Dim lNoOfFeedbanks As Integer
            Try
                ' Returns 0 before any load. Rows.Count still counts rows marked deleted until
                ' AcceptChanges removes them.
                If Not moFeedbanksTable Is Nothing Then lNoOfFeedbanks = moFeedbanksTable.Rows.Count
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return lNoOfFeedbanks
        End Get
    End Property

    Public WriteOnly Property IncludeFeedbanks() As IncludeFeedBank
        Set(ByVal value As IncludeFeedBank)
            muIncludeFeedbanks = value
        End Set
    End Property

    Public WriteOnly Property FeedbankNamtToGet() As String

        Set(ByVal value As String)
            msFeedbankNameToget = value
        End Set
    End Property

    Public ReadOnly Property UserFeedbankConnectionObject(ByVal iFeedbankIndex As Integer) As Object
        Get
            Dim oDatabase As Object = Nothing
            Try
                If ValidateIndex(iFeedbankIndex) Then
                    ' The collection is 1-based, so row position 0 maps to item 1.
                    oDatabase = moFeedbankConnections(iFeedbankIndex + 1)
                End If
            Catch ex As Exception
                moException.HandleException(ex)
            End Try
            Return oDatabase
        End Get
    End Property

    ''' <summary>
    ''' Loads master rows (all of them, or only those selected by name), fetches each file's
    ''' properties, and saves back any edits the lookup made.
    ''' </summary>
    Public Function GetFeedBanksDetails( _
    ByVal bAll As Boolean) As Boolean
        Dim sSQL As String = ""
        Dim bOK As Boolean = False
        Dim sWhere As String = ""
        Dim sFeedbankPath As String = ""
        Dim iRowCount As Integer = 0
        Dim sFeedbankNames As String = ""
        Try
            sSQL = "SELECT * FROM " & msFeedbank_TableInFBM & " "
            ' "1=1" lets each optional filter be appended as " AND ..." without checking whether
            ' it is the first condition.
            sWhere = " WHERE 1=1 "
            If Not bAll Then
                If moFeedbanksToGet Is Nothing Then
                    If msFeedbankNameToget.Trim <> "" Then
                        ' Single-name filter, for example Feedbank_Name = QuotedString("Sales");
                        ' it is used only when no FeedbanksToGet table is set.
                        sWhere &= " AND " & msFeedbank_Name & "=" & moGlobalGen.QuotedString(msFeedbankNameToget, False)
                    Else
                        msErrorMessage = GetLangString(BelvaTecDllLabels.Feedbank_Should_Be_Provided_A20)
                        ' Clearing sSQL stops the query below from running; without a name or a
                        ' name table, no rows are fetched.
                        sSQL = ""
                        bOK = False
                    End If
                Else
                    ' GetInQueryString builds the comma-separated list placed inside IN ( ... )
                    ' from the Feedbank_Name column of moFeedbanksToGet.
                    sFeedbankNames = GetInQueryString(moFeedbanksToGet, msFeedbank_Name)
                    sWhere &= " AND " & msFeedbank_Name & " IN ( " & sFeedbankNames & ")"
                End If
            End If
            If sSQL.Trim <> "" Then
                sSQL &= sWhere
                With cInit.Database
                    If .OpenConnection() Then
                        ' The connection is opened only for the read and closed at once; each
                        ' later step opens its own connection.
                        moFeedbanksTable = .GetDataTableUsingDataReader(sSQL, msFeedbank_TableInFBM)
                        .CloseConnection()
                    End If
                End With
            End If

            If Not moFeedbanksTable Is Nothing Then
                If Not moFeedbanksTable.Columns.Contains(msFeedbank_Index) Then
                    ' Added as Int32 so CreateFeedbank can read it back through CInt1 and compare
                    ' positions.
                    moFeedbanksTable.Columns.Add(New DataColumn(msFeedbank_Index, Type.GetType("System.Int32")))
                End If
                ' The collection starts empty on each load, so connections from an earlier load
                ' are dropped and re-added by GetFeedbankProperties in row order.
                moFeedbankConnections = New Collection
                bOK = True
                For Each drRow As DataRow In moFeedbanksTable.Rows
                    ' Writing Index changes every row, so GetChanges below also returns these rows
                    ' along with any path rewrites.
                    drRow.Item(msFeedbank_Index) = iRowCount + 1
                    sFeedbankPath = "" & drRow(msFeedbank_Path)
                    ' Besides reading properties, GetFeedbankProperties may rewrite this row's
                    ' Feedbank_Path to the copy found in the default folder.
                    bOK = GetFeedbankProperties(sFeedbankPath, iRowCount)
                    ' Delete marks a row whose file or properties could not be read; the deletion
                    ' reaches the database through the save below.
                    If Not bOK Then drRow.Delete()
                    iRowCount += 1
                Next
                Dim oDatabase As cDatabase = cInit.Database
                ' GetChanges collects the new Index values, rewritten paths and deletions in one
                ' table so a single Save_To_Database call applies them.
                Dim dtTable As DataTable = moFeedbanksTable.GetChanges
                If Not dtTable Is Nothing Then
                    If oDatabase.OpenConnection Then
                        bOK = oDatabase.Save_To_Database(dtTable, sSQL)
                        ' AcceptChanges runs only after a successful save, so rows marked deleted
                        ' leave memory only once the database agrees.
                        If bOK Then moFeedbanksTable.AcceptChanges()
                        oDatabase.CloseConnection()
                    End If
                End If
                oDatabase = Nothing

            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Getting_Details_o22)
            bOK = False
            moException.HandleException(ex)
        Finally
            GetFeedBanksDetails = bOK
        End Try

    End Function

    ''' <summary>
    ''' Loads every master row regardless of bAll, and checks each row's file using the sPath passed
    ''' in rather than the row's stored path.
    ''' </summary>
    Public Function GetFeedBanksDetailsPathWise( _
    ByVal bAll As Boolean, ByVal sPath As String) As Boolean
        Dim sSQL As String = ""
        Dim bOK As Boolean = False
        Dim sWhere As String = ""
        Dim sFeedbankPath As String = ""
        Dim iRowCount As Integer = 0
        Dim sFeedbankNames As String = ""
        Try
            sSQL = "SELECT * FROM " & msFeedbank_TableInFBM & " "
            ' No name filter is added, so the query returns every master row.
            sWhere = " WHERE 1=1 "

            If sSQL.Trim <> "" Then
                sSQL &= sWhere
                With cInit.Database
                    If .OpenConnection() Then
                        moFeedbanksTable = .GetDataTableUsingDataReader(sSQL, msFeedbank_TableInFBM)
                        .CloseConnection()
                    End If
                End With
            End If

            If Not moFeedbanksTable Is Nothing Then
                If Not moFeedbanksTable.Columns.Contains(msFeedbank_Index) Then
                    moFeedbanksTable.Columns.Add(New DataColumn(msFeedbank_Index, Type.GetType("System.Int32")))
                End If
                ' Connections are rebuilt from scratch for this load, in the same order as the
                ' rows.
                moFeedbankConnections = New Collection

                bOK = True
                For Each drRow As DataRow In moFeedbanksTable.Rows
                    drRow.Item(msFeedbank_Index) = iRowCount + 1
                    ' Every row is checked against the same sPath. When that is a folder, or any
                    ' path that is not a file, GetFeedbankProperties falls back to
                    ' DefaultFolderLocation\<name>.jalnenex_feedbank for each row.
                    sFeedbankPath = sPath
                    bOK = GetFeedbankProperties(sFeedbankPath, iRowCount)
                    If Not bOK Then drRow.Delete()
                    iRowCount += 1
                Next
                Dim oDatabase As cDatabase = cInit.Database
                Dim dtTable As DataTable = moFeedbanksTable.GetChanges
                If Not dtTable Is Nothing Then
                    If oDatabase.OpenConnection Then
                        bOK = oDatabase.Save_To_Database(dtTable, sSQL)
                        If bOK Then moFeedbanksTable.AcceptChanges()
                        oDatabase.CloseConnection()
                    End If
                End If
                oDatabase = Nothing

            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Getting_Details_o22)
            bOK = False
            moException.HandleException(ex)
        Finally
            GetFeedBanksDetailsPathWise = bOK
        End Try

    End Function

    ''' <summary>
    ''' Writes master-table changes inside a transaction on the main database, then writes each
    ''' changed properties table through its own file connection. The commit or rollback depends on
    ''' bOK as it stands after the last row.
    ''' </summary>
    Public Function SaveFeedbanks() As Boolean
        Dim bOK As Boolean = False
        Dim sSQL As String = ""
        Dim dtTable As DataTable = Nothing
        Dim iRowCount As Integer = 0
        Dim sFeedbankPath As String = ""
        Dim oDatabase As cDatabase = Nothing
        Dim drFeedbank_Property As DataRow = Nothing
        Dim iFeedbank_Property As Integer = 0
        Dim bExists As Boolean = False
        Dim bDbOpen As Boolean = False
        Dim bTransBegin As Boolean = False
        Dim dtExpireDate As Date
        Dim iVersion As Integer = 0
        Try
            ' Nothing is saved when the main connection cannot be opened; bDbOpen then stays False
            ' and the Finally block has nothing to undo.
            If cInit.Database.OpenConnection Then
                bDbOpen = True
                cInit.Database.BeginTrans()
                bTransBegin = True
                ' CreateFeedbankEntry raises mbSaveFeedbankFromFeedbankEntry so that its saves
                ' write version 0; every other save writes miUserFeedbankVersion.
                If Not mbSaveFeedbankFromFeedbankEntry Then
                    iVersion = miUserFeedbankVersion
                Else
                    iVersion = 0
                End If
                For iRowCount = 0 To moFeedbanksTable.Rows.Count - 1
                    sSQL = "SELECT * FROM UserFeedbankDetails"
                    bOK = False
                    ' Unchanged rows skip the master save; other states (Added, Modified, Deleted)
                    ' send the table's pending changes through Save_To_Database.
                    If moFeedbanksTable.Rows(iRowCount).RowState = DataRowState.Unchanged Then
                        bOK = True
                    Else
                        ' GetChanges covers the whole table, not just this row.
                        dtTable = moFeedbanksTable.GetChanges
                        If Not dtTable Is Nothing Then
                            If dtTable.Rows.Count > 0 Then bOK = cInit.Database.Save_To_Database(dtTable, sSQL) Else bOK = True
                        Else : bOK = True
                        End If
                    End If
                    If bOK Then
                        sSQL = "SELECT * FROM Feedbank_Properties"
                        ' Both variables take the same 1-based collection item; oDatabase is the
                        ' one the property save uses.
                        Dim oDb As Object = moFeedbankConnections(iRowCount + 1)
                        oDatabase = moFeedbankConnections(iRowCount + 1)
                        If Not moFeedbank_Property(iRowCount) Is Nothing Then
                            dtTable = moFeedbank_Property(iRowCount).GetChanges
                            If Not dtTable Is Nothing Then
                                If dtTable.Rows.Count > 0 Then
                                    If oDatabase.OpenConnection Then
                                        ' The "" prefix lets a DBNull expiry pass through cDate1.
                                        dtExpireDate = moGlobalGen.cDate1("" & dtTable.Rows(0).Item(msFeedbank_ExpirationDate))
                                        ' A properties row that is still Added, as after
                                        ' CreateFeedbank, is inserted; any other state is written
                                        ' as an update.
                                        If dtTable.Rows(0).RowState = DataRowState.Added Then
                                            ' The INSERT lists values without column names, so
                                            ' their order must match the column order of
                                            ' Feedbank_Properties in the file: version, creator,
                                            ' creation date, company, company flag, expiry,
                                            ' read-only.
                                            sSQL = "INSERT INTO Feedbank_Properties VALUES(" & iVersion & "," & _
                                            moGlobalGen.QuotedString(cInit.CurrentLoggedInUser, False) & "," & _
                                            "#" & Now.Month & "/" & Now.Day & "/" & Now.Year & "#," & _
                                            moGlobalGen.QuotedString("" & dtTable.Rows(0).Item(msCompany), False) & "," & _
                                            moGlobalGen.cBool1("" & dtTable.Rows(0).Item(msFeedbank_CompanySpecific)) & "," & _
                                            "#" & dtExpireDate.Month & "/" & dtExpireDate.Day & "/" & dtExpireDate.Year & "#," & _
                                            moGlobalGen.cBool1("" & dtTable.Rows(0).Item(msFeedbank_ReadOnly)) & ")"
                                        Else
                                            ' The UPDATE has no WHERE clause, so it sets every row
                                            ' of Feedbank_Properties in that one file. The class
                                            ' treats that file as holding a single properties row.
                                            sSQL = "UPDATE Feedbank_Properties SET " & _
                                            "Company_Specific=" & moGlobalGen.cBool1("" & dtTable.Rows(0).Item(msFeedbank_CompanySpecific)) & "," & _
                                            "Read_Only=" & moGlobalGen.cBool1("" & dtTable.Rows(0).Item(msFeedbank_ReadOnly)) & "," & _
                                            "Expiration_Date=#" & dtExpireDate.Month & "/" & dtExpireDate.Day & "/" & dtExpireDate.Year & "#," & _
                                            "Feedbank_Version=" & iVersion
                                        End If
                                        ' ExecuteQuery reports problems through ErrorMsg rather
                                        ' than an exception, so the result is checked right after
                                        ' the call.
                                        oDatabase.ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                                        If oDatabase.ErrorMsg = "" Then
                                            'Adding file changed to the log file
                                            cInit.UserLog.AddChangedFileToLog(moFeedbanksTable.Rows(iRowCount).Item(msFeedbank_Name))
                                            bOK = True
                                        Else
                                            bOK = False
                                        End If
                                        oDatabase.CloseConnection()
                                        ' AcceptChanges runs even when the query failed, so a
                                        ' later save does not resend those property values.
                                        moFeedbank_Property(iRowCount).AcceptChanges()
                                    End If
                                End If
                            End If
                        End If
                        oDb = Nothing
                    End If
                Next
                ' bOK is overwritten on every row, so the commit depends on the last row
                ' processed.
                If bOK Then
                    cInit.Database.CommitTrans()
                    ' After a commit, the master feedbank is logged as changed too, since its
                    ' UserFeedbankDetails rows were written.
                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                    moFeedbanksTable.AcceptChanges()
                Else
                    cInit.Database.RollbackTrans()
                End If
                cInit.Database.CloseConnection()
                ' Clearing the flag after a normal close keeps the Finally block from rolling back
                ' a transaction that has already ended.
                bDbOpen = False
            End If
        Catch ex As Exception
            bOK = False
            msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Saving_Feedank_Det_e24)
            moException.HandleException(ex)
        Finally
            ' This branch is reached only when an exception interrupted the work while the main
            ' connection was open; the open transaction is rolled back.
            If bDbOpen Then
                If bTransBegin Then cInit.Database.RollbackTrans()
                cInit.Database.CloseConnection()
            End If
            dtTable = Nothing
            oDatabase = Nothing
            SaveFeedbanks = True
        End Try
    End Function
    ''' <summary>
    ''' Creates New feedbank using the master feedbank given the Feedbank name 
    ''' </summary>
    ''' <param name="iFeedBankIndex">Returns the feedbank index</param>
    ''' <param name="sFeedBankName">Feedbank Name that is to be created</param>
    ''' <returns>Returns True/False indicating success/failure</returns>
    ''' <remarks></remarks>
    Public Function CreateFeedbank(ByRef iFeedBankIndex As Integer, ByVal sFeedBankName As String) As Boolean
        Dim bOK As Boolean = False
        Dim sFilter As String = ""
        Dim drFeedbanks() As DataRow = Nothing
        Dim drFeedbank As DataRow = Nothing
        Dim bAddFeedbank As Boolean = False
        Dim oDatabase As cDatabase = Nothing
        Dim sUserFeedbankPath As String = ""
        Dim iFeedbankPropertiesIndex As Integer = 0
        Try
            ' Filter string for DataTable.Select, matching the trimmed name exactly.
            sFilter = msFeedbank_Name & "=" & moGlobalGen.QuotedString(sFeedBankName.Trim, False)
            If Not moFeedbanksTable Is Nothing Then
            Else
                ' Loads every feedbank when nothing is loaded yet, so the duplicate check below
                ' sees the whole master table.
                GetFeedBanksDetails(True)
            End If
            If moFeedbanksTable.Rows.Count > 0 Then
                drFeedbanks = moFeedbanksTable.Select(sFilter)
                If Not drFeedbanks Is Nothing Then
                    If drFeedbanks.Length > 0 Then
                        ' A matching row whose file still exists counts as already created: its
                        ' stored 1-based Index is returned, and no new file is made.
                        If System.IO.File.Exists("" & drFeedbanks(0).Item(msFeedbank_Path)) Then
                            iFeedBankIndex = CInt(moGlobalGen.CInt1("" & drFeedbanks(0).Item(msFeedbank_Index)))
                        Else
                            ' A matching row whose file is gone is reused instead of getting a new
                            ' row.
                            drFeedbank = drFeedbanks(0)
                            bAddFeedbank = True
                        End If
                    Else
                        bAddFeedbank = True
                        drFeedbank = moFeedbanksTable.NewRow()
                        ' A new row gets the next 1-based position. For example, with 4 rows
                        ' loaded it gets 5, matching Rows.Count after it is added.
                        drFeedbank.Item(msFeedbank_Index) = moFeedbanksTable.Rows.Count + 1
                    End If
                Else
                    bAddFeedbank = True
                    drFeedbank = moFeedbanksTable.NewRow()
                    drFeedbank.Item(msFeedbank_Index) = moFeedbanksTable.Rows.Count + 1
                End If
            Else
                bAddFeedbank = True
                drFeedbank = moFeedbanksTable.NewRow()
                drFeedbank.Item(msFeedbank_Index) = moFeedbanksTable.Rows.Count + 1
            End If
            If bAddFeedbank Then
                drFeedbank.Item(msFeedbank_Name) = sFeedBankName
                ' GetMaxID returns MAX(Feedbank_Id) + 1 from the database, so ids of rows added in
                ' memory but not yet saved are not counted.
                drFeedbank.Item(msFeedbank_Id) = GetMaxID() 'maximum+1 feedbank id set here
                drFeedbank.Item(msFeedbank_Path) = ""
                drFeedbank.Item(msFeedbank_FeedList) = ""
                moFeedbanksTable.Rows.Add(drFeedbank)
                ' The 0-based position of the row just added also becomes its slot in
                ' moFeedbank_Property, so the array is grown with Preserve to keep earlier tables.
                iFeedbankPropertiesIndex = moFeedbanksTable.Rows.Count - 1
                ReDim Preserve moFeedbank_Property(iFeedbankPropertiesIndex)

                oDatabase = New cDatabase
                oDatabase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
                oDatabase.MDBPath = cInit.DefaultUserFeedbankPath
                oDatabase.ProviderString = ""
                oDatabase.DatabasePassword = gsUserFeedbankPassword
                ' Opens and closes a connection to the template file; the result does not gate
                ' anything that follows.
                If oDatabase.OpenConnection Then oDatabase.CloseConnection()
                'First generate the new user feedbank path and generate the user feedbank database
                If GenerateUserFeedbankDatabase(sFeedBankName, sUserFeedbankPath) Then
                    ' When the template is missing, GenerateUserFeedbankDatabase still returns
                    ' True but hands back an empty path. This existence check then fails and the
                    ' method returns False.
                    If System.IO.File.Exists(Convert.ToString(sUserFeedbankPath)) Then
                        ' The id is fetched again after the copy, replacing the value set when the
                        ' row was built.
                        moFeedbanksTable.Rows(iFeedbankPropertiesIndex).Item(msFeedbank_Id) = GetMaxID()
                        moFeedbanksTable.Rows(iFeedbankPropertiesIndex).Item(msFeedbank_Path) = sUserFeedbankPath
                        'Get the user feedbank properties for the new added feedbank
                        oDatabase = New cDatabase

                        oDatabase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
                        oDatabase.MDBPath = sUserFeedbankPath
                        oDatabase.DatabaseName = System.IO.Path.GetFileName(sUserFeedbankPath)
                        oDatabase.OpenConnectionToReadData = True
                        oDatabase.DatabasePassword = gsUserFeedbankPassword
                        If oDatabase.OpenConnection Then
                            ' The new connection is appended at the end of the collection, in line
                            ' with the row added at the end of the master table.
                            moFeedbankConnections.Add(oDatabase)
                            ' GetBlankDataTable gives an empty table with the file's
                            ' Feedbank_Properties schema, so the new row below keeps Added state
                            ' and SaveFeedbanks issues an INSERT.
                            moFeedbank_Property(iFeedbankPropertiesIndex) = cInit.GetBlankDataTable(msFeedbank_TableInUserFB, oDatabase, "")
                            oDatabase.CloseConnection()
                        End If
                        ' drFeedbank is reused here for the properties row; the master row is
                        ' already in moFeedbanksTable.
                        drFeedbank = moFeedbank_Property(iFeedbankPropertiesIndex).NewRow()
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows.Add(drFeedbank)
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_CreationDate) = Today.Date
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_CreatedBy) = cInit.CurrentLoggedInUser
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_Version) = miUserFeedbankVersion
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msCompany) = cCompany.CompanyId
                        ' Default settings are fetched once and then reused; they supply the
                        ' expiry days and the read-only and company-specific flags.
                        If Not cFeedbankSettings.IsDefaultFeedbankSettingsFetched Then cFeedbankSettings.GetDefaultSettings() 'Default settings fetched here
                        If Not cFeedbankSettings.NoOfDaysToExpire = 0 Then
                            ' A non-zero setting counts from today. For example, 30 gives an
                            ' expiry 30 days after the creation date.
                            moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_ExpirationDate) = Now.Date.AddDays(cFeedbankSettings.NoOfDaysToExpire)
                        Else
                            moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_ExpirationDate) = mdtDefaultDate
                        End If
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_ReadOnly) = cFeedbankSettings.Read_Only
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_CompanySpecific) = cFeedbankSettings.Company_Specific

                        ' Returned as the 1-based count, the same numbering as the Index column,
                        ' not the 0-based position used by the indexed properties.
                        iFeedBankIndex = moFeedbanksTable.Rows.Count
                        oDatabase = Nothing
                        bOK = SaveFeedbanks()
                        If bOK = False Then
                            ' The copied file is removed when saving fails, so no file is left
                            ' behind for a feedbank that was never recorded.
                            System.IO.File.Delete(sUserFeedbankPath)
                        End If
                    Else
                        bOK = False
                    End If

                End If
            Else
                ' Reached only when the name matched a row whose file exists; bOK stays False, and
                ' iFeedBankIndex already holds that row's Index.
                msErrorMessage = GetLangString(BelvaTecDllLabels.The_Feedbank_Already_Exists50)

            End If
        Catch ex As Exception
            bOK = False
            msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Creating_the_Feedba52)
            moException.HandleException(ex)
        Finally
            drFeedbank = Nothing
            drFeedbanks = Nothing
            oDatabase = Nothing
            CreateFeedbank = bOK
        End Try
    End Function

    ''' <summary>
    ''' Creates New feedbank using the master feedbank given the Feedbank name 
    ''' </summary>
    ''' <param name="iFeedBankIndex">Returns the feedbank index</param>
    ''' <param name="sFeedBankName">Feedbank Name that is to be created</param>
    ''' <returns>Returns True/False indicating success/failure</returns>
    ''' <remarks></remarks>
    Public Function CreateFeedbankEntry(ByRef iFeedBankIndex As Integer, ByVal sFeedBankName As String) As Boolean
        Dim bOK As Boolean = False
        Dim sFilter As String = ""
        Dim drFeedbanks() As DataRow = Nothing
        Dim drFeedbank As DataRow = Nothing
        Dim bAddFeedbank As Boolean = False
        Dim oDatabase As cDatabase = Nothing
        Dim sUserFeedbankPath As String = ""
        Dim iFeedbankPropertiesIndex As Integer = 0
        Dim bEntryBankExists As Boolean = False

        Try

            'cProgramSettings.GetProgramSettings - Quotes removed from DefaultFolderLocation and added at MDBPath property so no need to give Dbl.quotes
            cProgramSettings.GetProgramSettings()
            sFilter = msFeedbank_Name & "=" & moGlobalGen.QuotedString(sFeedBankName.Trim, False)
            If Not moFeedbanksTable Is Nothing Then
            Else
                ' Loads with the default folder as the path, so each master row is matched against
                ' <folder>\<name>.jalnenex_feedbank rather than its stored path.
                GetFeedBanksDetailsPathWise(True, cProgramSettings.DefaultFolderLocation)
            End If
            If moFeedbanksTable.Rows.Count > 0 Then
                drFeedbanks = moFeedbanksTable.Select(sFilter)
                If Not drFeedbanks Is Nothing Then
                    If drFeedbanks.Length > 0 Then
                        If System.IO.File.Exists("" & drFeedbanks(0).Item(msFeedbank_Path)) Then
                            iFeedBankIndex = CInt(moGlobalGen.CInt1("" & drFeedbanks(0).Item(msFeedbank_Index)))
                        Else
                            drFeedbank = drFeedbanks(0)
                            bAddFeedbank = True
                        End If
                    Else
                        bAddFeedbank = True
                        drFeedbank = moFeedbanksTable.NewRow()
                        drFeedbank.Item(msFeedbank_Index) = moFeedbanksTable.Rows.Count + 1
                    End If
                Else
                    bAddFeedbank = True
                    drFeedbank = moFeedbanksTable.NewRow()
                    drFeedbank.Item(msFeedbank_Index) = moFeedbanksTable.Rows.Count + 1
                End If
            Else
                bAddFeedbank = True
                drFeedbank = moFeedbanksTable.NewRow()
                drFeedbank.Item(msFeedbank_Index) = moFeedbanksTable.Rows.Count + 1
            End If
            If bAddFeedbank Then
                drFeedbank.Item(msFeedbank_Name) = sFeedBankName
                drFeedbank.Item(msFeedbank_Id) = GetMaxID() 'maximum+1 feedbank id set here
                drFeedbank.Item(msFeedbank_Path) = ""
                drFeedbank.Item(msFeedbank_FeedList) = ""
                moFeedbanksTable.Rows.Add(drFeedbank)
                iFeedbankPropertiesIndex = moFeedbanksTable.Rows.Count - 1
                ReDim Preserve moFeedbank_Property(iFeedbankPropertiesIndex)

                'First check whether feedbank with the given name is already present in the default folder location.
                If System.IO.File.Exists(cProgramSettings.DefaultFolderLocation & "\" & sFeedBankName & ".jalnenex_feedbank") Then
                    bEntryBankExists = True
                    sUserFeedbankPath = cProgramSettings.DefaultFolderLocation & "\" & sFeedBankName & ".jalnenex_feedbank"
                End If

                'If feedbank is not present in the default location, create the new user feedbank.
                If Not bEntryBankExists Then
                    oDatabase = New cDatabase
                    oDatabase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
                    oDatabase.MDBPath = cInit.DefaultUserFeedbankPath
                    oDatabase.ProviderString = ""
                    oDatabase.DatabasePassword = gsUserFeedbankPassword
                    If oDatabase.OpenConnection Then oDatabase.CloseConnection()
                    'First generate the new user feedbank path and generate the user feedbank database
                    If GenerateUserFeedbankDatabase(sFeedBankName, sUserFeedbankPath) Then
                    End If
                End If

                ' The path is empty when the template copy failed, so this check also covers a
                ' missing template.
                If System.IO.File.Exists(Convert.ToString(sUserFeedbankPath)) Then
                    moFeedbanksTable.Rows(iFeedbankPropertiesIndex).Item(msFeedbank_Id) = GetMaxID()
                    moFeedbanksTable.Rows(iFeedbankPropertiesIndex).Item(msFeedbank_Path) = sUserFeedbankPath
                    If bEntryBankExists Then
                        ' AcceptChanges and then SetAdded leave the row in the Added state with
                        ' its current values, so SaveFeedbanks inserts it as a new master row.
                        moFeedbanksTable.Rows(iFeedbankPropertiesIndex).AcceptChanges()
                        moFeedbanksTable.Rows(iFeedbankPropertiesIndex).SetAdded()
                    End If
                    'Get the user feedbank properties for the new added feedbank
                    oDatabase = New cDatabase

                    oDatabase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
                    oDatabase.MDBPath = sUserFeedbankPath
                    oDatabase.DatabaseName = System.IO.Path.GetFileName(sUserFeedbankPath)
                    oDatabase.OpenConnectionToReadData = True
                    oDatabase.DatabasePassword = gsUserFeedbankPassword
                    If oDatabase.OpenConnection Then
                        moFeedbankConnections.Add(oDatabase)
                        moFeedbank_Property(iFeedbankPropertiesIndex) = cInit.GetBlankDataTable(msFeedbank_TableInUserFB, oDatabase, "")
                        oDatabase.CloseConnection()
                    End If
                    drFeedbank = moFeedbank_Property(iFeedbankPropertiesIndex).NewRow()
                    moFeedbank_Property(iFeedbankPropertiesIndex).Rows.Add(drFeedbank)
                    moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_CreationDate) = Today.Date
                    moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_CreatedBy) = cInit.CurrentLoggedInUser
                    ' Properties made through this route carry version 0, the same value
                    ' SaveFeedbanks writes while the entry flag is raised.
                    moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_Version) = 0
                    moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msCompany) = cCompany.CompanyId
                    If Not cFeedbankSettings.IsDefaultFeedbankSettingsFetched Then cFeedbankSettings.GetDefaultSettings() 'Default settings fetched here
                    If Not cFeedbankSettings.NoOfDaysToExpire = 0 Then
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_ExpirationDate) = Now.Date.AddDays(cFeedbankSettings.NoOfDaysToExpire)
                    Else
                        moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_ExpirationDate) = mdtDefaultDate
                    End If
                    moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_ReadOnly) = cFeedbankSettings.Read_Only
                    moFeedbank_Property(iFeedbankPropertiesIndex).Rows(0).Item(msFeedbank_CompanySpecific) = cFeedbankSettings.Company_Specific

                    iFeedBankIndex = moFeedbanksTable.Rows.Count
                    oDatabase = Nothing
                    ' Raising the flag makes SaveFeedbanks write version 0; the Finally block
                    ' lowers it so later saves use miUserFeedbankVersion.
                    mbSaveFeedbankFromFeedbankEntry = True
                    bOK = SaveFeedbanks()
                    If bOK = False Then
                        System.IO.File.Delete(sUserFeedbankPath)
                    End If
                Else
                    bOK = False
                End If

            Else
                ' A name that already has a row and an existing file is treated as success here,
                ' while CreateFeedbank reports it as an error.
                bOK = True
            End If

        Catch ex As Exception
            bOK = False
            msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Creating_the_Feedba52)
            moException.HandleException(ex)
        Finally
            drFeedbank = Nothing
            drFeedbanks = Nothing
            oDatabase = Nothing
            mbSaveFeedbankFromFeedbankEntry = False
            CreateFeedbankEntry = bOK
        End Try
    End Function

    ''' <summary>
    ''' Deletes the master row for one name inside a transaction. The delete is committed only after
    ''' the feedbank file has been moved into the backup folder.
    ''' </summary>
    Public Function DeleteUserFeedbank( _
    ByVal sUserFeedbankToDelete As String) As Boolean
        Dim bOK As Boolean = False
        Dim sSQL As String = ""
        Dim sFeedbankPath As String = ""
        Dim sDeleteCopyUserFeedbankPath As String = ""
        Dim bDbBeginTrans As Boolean = False
        Try
            If sUserFeedbankToDelete.Trim <> "" Then
                ' Restricts the load to the named feedbank, so moFeedbanksTable.Rows(0) below is
                ' that feedbank's row.
                msFeedbankNameToget = sUserFeedbankToDelete
                If GetFeedBanksDetails(False) Then
                    sSQL = " DELETE " & _
                    " FROM UserFeedbankDetails " & _
                    "WHERE Feedbank_Name = " & moGlobalGen.QuotedString(sUserFeedbankToDelete, False)
                    With cInit.Database
                        If .OpenConnection Then
                            .BeginTrans()
                            bDbBeginTrans = True
                            ' The master delete runs before the file move, but it stays
                            ' uncommitted until the move succeeds.
                            .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                            If .ErrorMsg = "" Then
                                sFeedbankPath = "" & moFeedbanksTable.Rows(0).Item(msFeedbank_Path)
                                ' With an empty path or a missing file, bOK stays False and the
                                ' transaction is rolled back, so the master row survives.
                                If sFeedbankPath <> "" Then
                                    If System.IO.File.Exists(sFeedbankPath) Then
                                        If Not System.IO.Directory.Exists(cInit.ApplicationPath & "\backup") Then
                                            System.IO.Directory.CreateDirectory(cInit.ApplicationPath & "\backup")
                                        End If
                                        ' The backup name joins the feedbank name, "_deleted", and
                                        ' the day, month and year with no separators, under
                                        ' ApplicationPath\backup.
                                        sDeleteCopyUserFeedbankPath = cInit.ApplicationPath & "\backup\" & sUserFeedbankToDelete & "_deleted" & Today.Day & Today.Month & Today.Year & ".jalnenex_mfb"
                                        If File.Exists(sDeleteCopyUserFeedbankPath) = True Then
                                            ' File.Move throws when the destination exists, so a
                                            ' backup left by an earlier deletion on the same day
                                            ' is removed first.
                                            File.Delete(sDeleteCopyUserFeedbankPath)
                                        End If
                                        File.Move(sFeedbankPath, sDeleteCopyUserFeedbankPath)
                                        bOK = True
                                        cInit.UserLog.AddChangedFileToLog("" & moFeedbanksTable.Rows(0).Item(msFeedbank_Name))
                                    End If
                                End If
                            Else
                                bOK = False
                                msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Deleting_the_Feedb27)
                            End If
                            'Roll back the action if errors found
                            If bOK Then
                                .CommitTrans()
                            Else
                                .RollbackTrans()
                            End If
                            ' Clearing the flag after the commit or rollback stops the Finally
                            ' block from acting on a transaction that has already ended.
                            bDbBeginTrans = False
                            .CloseConnection()
                        Else
                            msErrorMessage = .ErrorMsg
                        End If
                    End With
                End If
            Else
                msErrorMessage = GetLangString(BelvaTecDllLabels.FeedBank_Name_Needs_to_be_Provided_fo28)
            End If
        Catch ex As Exception
            bOK = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Deleting_the_Feedb29)
        Finally
            ' Reached with the flag still set only when an exception interrupted the work; the
            ' transaction ends according to bOK.
            If bDbBeginTrans Then
                If bOK Then
                    cInit.Database.CommitTrans()
                Else
                    cInit.Database.RollbackTrans()
                End If
                bDbBeginTrans = False
                cInit.Database.CloseConnection()
            End If
            ' Cleared so that a later GetFeedBanksDetails(False) does not reuse this name as its
            ' filter.
            msFeedbankNameToget = ""
            DeleteUserFeedbank = bOK
        End Try
    End Function

    ''' <summary>
    ''' Gets the latest LastUpdateDate from the feedbank file's Feeds table and falls back to the
    ''' creation date from its properties row when no date comes back.
    ''' </summary>
    Private Function GetLastUpdatedDate(ByVal iFeedbankIndex As Integer) As Date
        Dim sSQL As String = ""
        Dim dtLastUpdateDate As Date
        Dim dtTemp As Date
        Dim oDatabase As cDatabase
        Try
            sSQL = "SELECT MAX(LastUpdateDate) FROM Feeds"

            ' The connection for position i is collection item i + 1.
            oDatabase = moFeedbankConnections(iFeedbankIndex + 1)
            If oDatabase.OpenConnection Then
                ' The scalar result is concatenated with "" so that a NULL from an empty Feeds
                ' table reaches cDate1 as an empty string.
                dtLastUpdateDate = moGlobalGen.cDate1("" & oDatabase.ExecuteQuery(CommandType.ExecuteScalar, sSQL))
                oDatabase.CloseConnection()
            End If
            ' dtTemp is never assigned, so it holds the default Date; a result equal to it means
            ' no usable date was found.
            If dtLastUpdateDate = dtTemp Then
                dtLastUpdateDate = CDate(moFeedbank_Property(iFeedbankIndex).Rows(0).Item(msFeedbank_CreationDate))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oDatabase = Nothing
            GetLastUpdatedDate = dtLastUpdateDate
        End Try
    End Function

    ''' <summary>
    ''' Range check shared by the indexed properties.
    ''' </summary>
    Private Function ValidateIndex(ByVal iFeedbankIndex As Integer) As Boolean
        Dim bValid As Boolean = False
        Try
            bValid = True
            ' While moFeedbanksTable is Nothing, any index passes; the property code that follows
            ' then raises an exception, which is caught and handled.
            If Not moFeedbanksTable Is Nothing Then
                If iFeedbankIndex < 0 Or iFeedbankIndex > moFeedbanksTable.Rows.Count Then bValid = False
            End If
        Catch ex As Exception
            bValid = False
        Finally
            ValidateIndex = bValid
        End Try
    End Function
    ''' <summary>
    ''' Finds the feedbank file for row iIndex, opens it, and stores its Feedbank_Properties table
    ''' at slot iIndex. It also adds the connection to moFeedbankConnections.
    ''' </summary>
    Private Function GetFeedbankProperties( _
    ByVal sUserFeedbankPath As String, _
    ByVal iIndex As Integer) As Boolean
        Dim bOK As Boolean = False
        Dim oDatabase As cDatabase = Nothing
        Dim sSQL As String = ""
        Dim bFileOK As Boolean = False
        Try
            ' An empty path leaves bFileOK False, so the row is reported as having no file.
            If sUserFeedbankPath.Trim <> "" Then
                If Not System.IO.File.Exists(sUserFeedbankPath) Then
                    'Check the file in current default folder location
                    sUserFeedbankPath = cProgramSettings.DefaultFolderLocation
                    'Modify the feedbank path and try to get the user feedbank details
                    sUserFeedbankPath = sUserFeedbankPath & "\" & moFeedbanksTable.Rows(iIndex).Item(msFeedbank_Name) & ".jalnenex_feedbank"
                    If System.IO.File.Exists(sUserFeedbankPath) Then
                        bFileOK = True
                        ' Rewriting the row's path marks it changed, so the load methods save the
                        ' new location back to the master table.
                        moFeedbanksTable.Rows(iIndex).Item(msFeedbank_Path) = sUserFeedbankPath
                    Else
                        bFileOK = False
                    End If
                Else
                    bFileOK = True
                End If
            Else


            End If
            If bFileOK Then
                oDatabase = New cDatabase
                With oDatabase
                    .DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access
                    .MDBPath = sUserFeedbankPath
                    .OpenConnectionToReadData = True
                    .DatabasePassword = gsUserFeedbankPassword
                    If .OpenConnection Then
                        ' The array is resized to the current index, so slots are filled in row
                        ' order as the load loops advance.
                        ReDim Preserve moFeedbank_Property(iIndex)
                        ' The connection is added only after it opened, so a file that fails to
                        ' open gets no collection entry.
                        moFeedbankConnections.Add(oDatabase)
                        sSQL = "SELECT * FROM Feedbank_Properties"
                        moFeedbank_Property(iIndex) = .GetDataTableUsingDataReader(sSQL, msFeedbank_TableInUserFB)
                        .CloseConnection()
                        ' A Nothing result means the read failed even though the file opened; bOK
                        ' stays False and the caller deletes the row.
                        If moFeedbank_Property(iIndex) Is Nothing Then
                            msErrorMessage = GetLangString(BelvaTecDllLabels.Error_getting_User_Feedbank_Properti30)
                        Else
                            bOK = True

                        End If
                    End If
                    oDatabase = Nothing
                End With
            Else
                msErrorMessage = GetLangString(BelvaTecDllLabels.User_Feedbank_File_Does_not_Exists31)

                bOK = False
            End If
        Catch ex As Exception
            bOK = False
            msErrorMessage = GetLangString(BelvaTecDllLabels.Error_getting_User_Feedbank_Properti30)
            moException.HandleException(ex)
        Finally
            GetFeedbankProperties = bOK
        End Try
    End Function

    ''' <summary>
    ''' Copies the master template to &lt;folder&gt;\&lt;name&gt;.jalnenex_feedbank, replacing any file
    ''' already there, and returns that path through sFeedbankPath.
    ''' </summary>
    Private Function GenerateUserFeedbankDatabase(ByVal sUserFeedbankName As String, ByRef sFeedbankPath As String) As Boolean
        Dim bOK As Boolean = False
        Dim sToLoadUserFeedBankName As String = ""
        Dim sUserFeedbankToCopyPath As String = ""

        Try
            sUserFeedbankToCopyPath = cInit.DefaultUserFeedbankPath
            If System.IO.File.Exists(sUserFeedbankToCopyPath) Then
                ' The target path comes from GetUserFeedbankPath, so a new file lands in the
                ' configured default folder when one is set.
                sToLoadUserFeedBankName = GetUserFeedbankPath() & "\" & sUserFeedbankName & ".jalnenex_feedbank"
                If File.Exists(sToLoadUserFeedBankName) Then
                    ' The Normal attribute is set before Delete because File.Delete throws on a
                    ' read-only file.
                    System.IO.File.SetAttributes(sToLoadUserFeedBankName, FileAttributes.Normal)
                    System.IO.File.Delete(sToLoadUserFeedBankName)
                End If
                System.IO.File.Copy(sUserFeedbankToCopyPath, sToLoadUserFeedBankName)
                ' The copy takes the template's attributes, so Normal is set again to keep the new
                ' feedbank writable.
                System.IO.File.SetAttributes(sToLoadUserFeedBankName, FileAttributes.Normal)
            Else
                msErrorMessage = GetLangString(BelvaTecDllLabels.Master_FeedbankStr) & Space(1) & GetLangString(BelvaTecDllLabels.Master_Feedbank_Not_Exists_s133)
            End If
            ' When the template is missing, this hands back the empty path while bOK still becomes
            ' True. Callers detect the failure by checking that the returned file exists.
            sFeedbankPath = sToLoadUserFeedBankName
            bOK = True
        Catch ex As Exception
            bOK = False
            msErrorMessage = GetLangString(BelvaTecDllLabels.There_Was_Error_While_Creating_the_Feedba52)
            moException.HandleException(ex)
        Finally
            GenerateUserFeedbankDatabase = bOK
        End Try
    End Function

    ''' <summary>
    ''' Folder choice in order: the configured default folder, then ApplicationPath\Feedbanks if it
    ''' exists, then Documents\JALNENEX\JALNENEX_FBM, which is created when missing. An empty string is
    ''' returned on any exception.
    ''' </summary>
    Private Function GetUserFeedbankPath() As String
        Dim sUserFeedbankPath As String = ""
        Try
            'Do not add subfolders in application data user. Set default location to user input location.
            If cProgramSettings.GetProgramSettings() Then sUserFeedbankPath = cProgramSettings.DefaultFolderLocation
            If sUserFeedbankPath.Trim <> "" Then
            Else
                ' Fallback used only when no default folder is configured; it is kept only if the
                ' directory already exists.
                sUserFeedbankPath = cInit.ApplicationPath & "\Feedbanks"
                If Directory.Exists(sUserFeedbankPath) Then
                Else
                    'Paths for privileged folders changed for Win 7 compatibility
                    sUserFeedbankPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    sUserFeedbankPath = sUserFeedbankPath & "\JALNENEX\JALNENEX_FBM"
                    If Not Directory.Exists(sUserFeedbankPath) Then
                        MkDir(sUserFeedbankPath)
                    Else
                    End If
                End If
            End If
        Catch ex As Exception
            sUserFeedbankPath = ""
            moException.HandleException(ex)
        Finally
            GetUserFeedbankPath = sUserFeedbankPath
        End Try
    End Function
    ''' <summary>
    ''' Used to get the max id from UserFeedbankDetails
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMaxID() As Long
        Dim lId As Long = 0
        Dim sQuery As String = ""
        Try
            ' New ids are one above the highest id stored in UserFeedbankDetails, and rows only
            ' held in memory are not counted.
            sQuery = "SELECT MAX(Feedbank_Id) FROM UserFeedbankDetails"

            With cInit.Database
                ' If the connection does not open, lId stays 0 and the method returns 1.
                If .OpenConnection Then lId = moGlobalGen.CLng1("" & .ExecuteQuery(CommandType.ExecuteScalar, sQuery))
            End With
            ' For example, a stored maximum of 7 gives 8. When CLng1 turns an empty result into 0,
            ' the first id is 1.
            lId = lId + 1
        Catch ex As Exception
            ' An exception yields 0, which the create methods then write as the feedbank id.
            lId = 0
            moException.HandleException(ex)
        Finally
            GetMaxID = lId
        End Try
    End Function

    Public Sub New()
        moException = New cException
        moGlobalGen = New cGlobalGen
        ' Replaces the field's initial value with the global feedbank version, so SaveFeedbanks
        ' and CreateFeedbank write the global version.
        miUserFeedbankVersion = gnFeedbankVersion

    End Sub

    ''' <summary>
    ''' Set only by CreateFeedbankEntry around its call to SaveFeedbanks, which then writes version
    ''' 0 instead of miUserFeedbankVersion.
    ''' </summary>
    Private mbSaveFeedbankFromFeedbankEntry As Boolean = False

End Class
