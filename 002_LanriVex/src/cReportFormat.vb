' Keeps the report formats in FeedbankReportFormat for the current language in a DataTable. Beside
' it is a collection of component-name and display-column pairs, read from the pipe-delimited file
' named by each row's Report_path. Row i of the table and entry i of the collection are kept
' describing the same format, and the in-memory ReportIndex column and iReportID both hold that
' position. GetReportFormats builds both and must run first; the indexed properties then read and
' edit them by position. AddReportFormat and AddReportFormatDetails stage changes,
' SaveReportFormat writes the database row and rewrites the file, and DeleteReportFormat removes
' both.
Imports System.IO
Imports System.Collections.ObjectModel

Public Class cReportFormat
    'mod Global objects
    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing

    'to hold report format details from DB in temp
    Private moRptFormatDataTable As DataTable = Nothing
    'to hold report format details for reports 
    Private muColReportFormatDetail As Collection(Of ReportDetails)

    'ID of Report format to get
    Private miReportFormatIdToGet As Int32 = 0  '*Not currently used*
    'Name of Report format
    Private msReportFormatNameToGet As String = ""

    'For Error Handling
    Private msErrorMessage As String = ""

    ''' <summary>
    ''' While False, the next AddReportFormatDetails call clears the target format's component list
    ''' before adding, so a caller re-sends the whole list; that call then sets it True. It is one
    ''' flag for the class, not one per format, and FillReportFormatDetails and a successful
    ''' SaveReportFormat set it back to False.
    ''' </summary>
    Private mbClearReportDetails As Boolean = False

    'columns name for Report Format Table
    Private Const msConst_Report_Id As String = "Report_Id"
    Private Const msConst_Report_Name As String = "Report_Name"
    Private Const msConst_Report_Path As String = "Report_path"
    Private Const msConst_LANG_ID As String = "LANG_ID"
    Private Const msConst_Report_Index As String = "ReportIndex"

    ''' <summary>
    ''' One line of a format's detail file: the component name and the column it shows in. Lists are
    ''' sorted by iColumnNoToDisplay on load and after a successful save.
    ''' </summary>
    Private Structure ColumnsDetails
        Public sComponentName As String
        Public iColumnNoToDisplay As Int32
    End Structure

    ''' <summary>
    ''' iReportID holds the entry's position in muColReportFormatDetail. DeleteReportFormat finds an
    ''' entry by matching it to the row's ReportIndex and renumbers all entries afterwards.
    ''' </summary>
    Private Structure ReportDetails
        Public iReportID As Int32
        Public uColColumnDetail As Collection(Of ColumnsDetails)
    End Structure

    ''' <summary>
    ''' For an index outside 0 to Rows.Count - 1 the getter returns 0 and the setter does nothing.
    ''' The stored Report_Id is passed to CInt1 as text.
    ''' </summary>
    Default Public Property ReportFormatID(ByVal iRptIndex As Integer) As Integer
        Get
            If ValidateFormatIndex(iRptIndex) = True Then
                ReportFormatID = moGlobalGen.CInt1("" & moRptFormatDataTable.Rows(iRptIndex).Item(msConst_Report_Id))
            End If
        End Get
        Set(ByVal value As Integer)
            If ValidateFormatIndex(iRptIndex) = True Then
                moRptFormatDataTable.Rows(iRptIndex).Item(msConst_Report_Id) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' An out-of-range index reads as an empty string and ignores writes. Prefixing with an empty
    ''' string turns a DBNull field into an empty string. ReportLangId and ReportFormatPath follow
    ''' the same pattern.
    ''' </summary>
    Public Property ReportFormatName(ByVal iRptIndex As Integer) As String
        Get
            ReportFormatName = ""
            If ValidateFormatIndex(iRptIndex) = True Then
                ReportFormatName = "" & moRptFormatDataTable.Rows(iRptIndex).Item(msConst_Report_Name)
            End If
        End Get
        Set(ByVal value As String)
            If ValidateFormatIndex(iRptIndex) = True Then
                moRptFormatDataTable.Rows(iRptIndex).Item(msConst_Report_Name) = value
            End If
        End Set
    End Property
    Public Property ReportLangId(ByVal iRptIndex As Integer) As String
        Get
            ReportLangId = ""
            If ValidateFormatIndex(iRptIndex) = True Then
                ReportLangId = "" & moRptFormatDataTable.Rows(iRptIndex).Item(msConst_LANG_ID)
            End If
        End Get
        Set(ByVal value As String)
            If ValidateFormatIndex(iRptIndex) = True Then
                moRptFormatDataTable.Rows(iRptIndex).Item(msConst_LANG_ID) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' For a format added by AddReportFormat, set this before calling SaveReportFormat. Its path
    ''' starts empty, SaveReportDetails writes no file for an empty path, and the save then reports
    ''' False.
    ''' </summary>
    Public Property ReportFormatPath(ByVal iRptIndex As Integer) As String
        Get
            ReportFormatPath = ""
            If ValidateFormatIndex(iRptIndex) = True Then
                ReportFormatPath = "" & moRptFormatDataTable.Rows(iRptIndex).Item(msConst_Report_Path)
            End If
        End Get
        Set(ByVal value As String)
            If ValidateFormatIndex(iRptIndex) = True Then
                moRptFormatDataTable.Rows(iRptIndex).Item(msConst_Report_Path) = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds the last failure text set by any method. It is never cleared after New, so it can be
    ''' stale after a later success, and FillReportFormatDetails can set it while still returning
    ''' True.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property

    Public WriteOnly Property ReportFormatIDToGet() As Integer
        Set(ByVal value As Integer)
            miReportFormatIdToGet = value
        End Set
    End Property

    Public WriteOnly Property ReportFormatNameToGet() As String
        Set(ByVal value As String)
            msReportFormatNameToGet = value
        End Set
    End Property


    ''' <summary>
    ''' Works on entry iRptIndex of the collection, not on the table. It reads as an empty string
    ''' when either index is out of range.
    ''' </summary>
    Public Property FeedDetailsToShowInReport(ByVal iRptIndex As Integer, ByVal iFeedDtlsIndex As Integer) As String
        Get
            FeedDetailsToShowInReport = ""
            If ValidateRptFromatDetailsIndex(iRptIndex, iFeedDtlsIndex) = True Then
                FeedDetailsToShowInReport = muColReportFormatDetail(iRptIndex).uColColumnDetail(iFeedDtlsIndex).sComponentName
            End If

        End Get
        Set(ByVal value As String)
            If ValidateRptFromatDetailsIndex(iRptIndex, iFeedDtlsIndex) = True Then
                ' ColumnsDetails is a Structure, so the indexer hands back a copy; the copy is
                ' changed and written back into the same slot. The write reaches the stored list
                ' because uColColumnDetail is a shared Collection reference, even though
                ' ReportDetails is copied too.
                Dim uColumnDetails As ColumnsDetails
                uColumnDetails = muColReportFormatDetail(iRptIndex).uColColumnDetail(iFeedDtlsIndex)
                uColumnDetails.sComponentName = value
                muColReportFormatDetail(iRptIndex).uColColumnDetail(iFeedDtlsIndex) = uColumnDetails
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 for an out-of-range pair. Setting a new number does not re-sort the list; order by
    ''' column number is restored only by loading or by a successful SaveReportFormat.
    ''' </summary>
    Public Property ColumnNoToDisplayFeedDtls(ByVal iRptIndex As Integer, ByVal iFeedDtlsIndex As Integer) As Integer
        Get
            If ValidateRptFromatDetailsIndex(iRptIndex, iFeedDtlsIndex) = True Then
                ColumnNoToDisplayFeedDtls = muColReportFormatDetail(iRptIndex).uColColumnDetail(iFeedDtlsIndex).iColumnNoToDisplay
            End If
        End Get
        Set(ByVal value As Integer)
            If ValidateRptFromatDetailsIndex(iRptIndex, iFeedDtlsIndex) = True Then
                Dim uColumnDetails As ColumnsDetails
                uColumnDetails = muColReportFormatDetail(iRptIndex).uColColumnDetail(iFeedDtlsIndex)
                uColumnDetails.iColumnNoToDisplay = value
                muColReportFormatDetail(iRptIndex).uColColumnDetail(iFeedDtlsIndex) = uColumnDetails
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 for an out-of-range index.
    ''' </summary>
    Public ReadOnly Property NoOfDetailsInFormat(ByVal iRptIndex As Integer) As Integer
        Get
            If ValidateFormatIndex(iRptIndex) = True Then
                NoOfDetailsInFormat = muColReportFormatDetail(iRptIndex).uColColumnDetail.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 before GetReportFormats has loaded a table. It also counts rows marked Deleted
    ''' that are not yet accepted.
    ''' </summary>
    Public ReadOnly Property NoOfReportFormats() As Integer
        Get
            If Not moRptFormatDataTable Is Nothing Then
                NoOfReportFormats = moRptFormatDataTable.Rows.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Adds a format only if no row has that name. A duplicate returns False with iRptIndex set to
    ''' the existing row's position. A new name returns True with iRptIndex set to its position; for
    ''' example, with 3 formats loaded the new one gets index 3. The row is only added to the table,
    ''' and SaveReportFormat writes it.
    ''' </summary>
    Public Function AddReportFormat(ByRef iRptIndex As Integer, ByVal sReportFormatName As String) As Boolean
        Dim bAddReportFormat As Boolean = False
        Dim oDataRow As DataRow = Nothing
        Dim uReportDetail As ReportDetails

        Try
            If Not IsReportFormatExits(sReportFormatName, iRptIndex) Then
                oDataRow = moRptFormatDataTable.NewRow
                ' The ID is one more than the largest Report_Id in the database at this moment, so
                ' 7 gives 8. GetMaxID returns 0 if it cannot read it.
                oDataRow(msConst_Report_Id) = GetMaxID()
                oDataRow(msConst_Report_Name) = sReportFormatName
                ' ReportIndex, iReportID and iRptIndex all take the count before adding, which
                ' keeps row i and entry i aligned.
                oDataRow(msConst_Report_Index) = moRptFormatDataTable.Rows.Count
                oDataRow(msConst_LANG_ID) = ""
                ' Empty, not null (a SQL Server master allows none), until the form sets the .RFT path.
                oDataRow(msConst_Report_Path) = ""
                moRptFormatDataTable.Rows.Add(oDataRow)
                uReportDetail = New ReportDetails
                uReportDetail.iReportID = muColReportFormatDetail.Count
                uReportDetail.uColColumnDetail = New Collection(Of ColumnsDetails)
                iRptIndex = muColReportFormatDetail.Count
                muColReportFormatDetail.Add(uReportDetail)
                bAddReportFormat = True
            End If
        Catch ex As Exception
            ' Also reached when no table was loaded, since NewRow is then called on Nothing.
            bAddReportFormat = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(154)
        Finally
            AddReportFormat = bAddReportFormat
        End Try
    End Function

    ''' <summary>
    ''' Reloads the table for the current language: all formats when bAll is True, otherwise only
    ''' the one named by ReportFormatNameToGet. The detail files are then read by
    ''' FillReportFormatDetails, and the result is True only if both steps succeed.
    ''' </summary>
    Public Function GetReportFormats(ByVal bAll As Boolean) As Boolean

        Dim bReportData As Boolean = False
        Dim sSQL As String = ""
        Dim bDbOpen As Boolean = False

        Try

            ' WHERE 1= 1 lets the name filter be appended with AND whether or not it is used.
            sSQL = "SELECT * FROM FeedbankReportFormat WHERE 1= 1 and LANG_ID = " & moGlobalGen.QuotedString(cLangInitialize.LanguageId)
            If bAll = False Then
                ' A blank name empties sSQL, which skips the database and leaves the previous
                ' table and collection in place.
                If msReportFormatNameToGet.Trim() = "" Then
                    msErrorMessage = GetLangString(157)
                    sSQL = ""
                Else

                    sSQL = sSQL & " AND Report_Name = " & moGlobalGen.QuotedString(msReportFormatNameToGet)
                End If
            End If
            If sSQL.Trim() <> "" Then
                With cInit.Database
                    If .OpenConnection = True Then
                        bDbOpen = True
                        moRptFormatDataTable = .GetDataTableUsingDataReader(sSQL, "ReportFormat")
                        ' The added column starts as DBNull in every row; FillReportFormatDetails
                        ' fills it with positions.
                        moRptFormatDataTable.Columns.Add(msConst_Report_Index, Type.GetType("System.Int32"))
                        .CloseConnection()
                        bReportData = True
                        bDbOpen = False
                    Else
                        msErrorMessage = .ErrorMsg
                    End If
                End With
            End If
            If bReportData = True Then
                bReportData = FillReportFormatDetails()
            End If
        Catch ex As Exception
            bReportData = False
            msErrorMessage = GetLangString(156)
            moException.HandleException(ex)
        Finally
            ' bDbOpen is still True here only if an exception came between opening and closing, so
            ' the connection is closed here.
            If bDbOpen = True Then
                cInit.Database.CloseConnection()
                bDbOpen = False
            End If

            GetReportFormats = bReportData
        End Try
    End Function

    ''' <summary>
    ''' Writes the pending table changes to the database, then rewrites the detail file of the first
    ''' changed row. With no pending changes, GetChanges returns Nothing and the method returns
    ''' False without opening a connection.
    ''' </summary>
    Public Function SaveReportFormat() As Boolean

        Dim bSaveReportFormat As Boolean = False
        Dim bDbOpen As Boolean = False
        Dim bDbUpdate As Boolean = False

        Dim oTempTable As DataTable = Nothing
        Dim sReportFormatPath As String = ""
        Dim iRptFormatIdx As Int32 = 0

        Try
            oTempTable = moRptFormatDataTable.GetChanges()
            If oTempTable IsNot Nothing Then
                With cInit.Database
                    If .OpenConnection = True Then
                        bDbOpen = True
                        ' Only the first changed row's ReportIndex and path are read, so each call
                        ' writes one format's file.
                        iRptFormatIdx = oTempTable.Rows(0).Item(msConst_Report_Index)
                        sReportFormatPath = oTempTable.Rows(0).Item(msConst_Report_Path)
                        bSaveReportFormat = .Save_To_Database(oTempTable, "SELECT * FROM FeedbankReportFormat")
                        If bSaveReportFormat = True Then
                            ' The file is written only after the database save succeeds. If the
                            ' file write fails, the database row is already saved but
                            ' AcceptChanges is skipped, so the row stays pending and the method
                            ' returns False.
                            bSaveReportFormat = SaveReportDetails(iRptFormatIdx, sReportFormatPath)
                            ' Logged after any successful database save, whether or not the file
                            ' was written.
                            cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                            If bSaveReportFormat = True Then
                                mbClearReportDetails = False
                                ' Accepting clears the pending state, so the next GetChanges sees
                                ' only new edits. The sort then reorders the saved list by column
                                ' number, so detail indexes handed out before the save may now
                                ' point to other components.
                                moRptFormatDataTable.AcceptChanges()
                                QuickSortAsPerColumnNo(muColReportFormatDetail(iRptFormatIdx).uColColumnDetail, 0, muColReportFormatDetail(iRptFormatIdx).uColColumnDetail.Count - 1)
                            End If
                        End If
                        .CloseConnection()
                        bDbOpen = False
                    End If
                End With
            End If

        Catch ex As Exception
            bSaveReportFormat = False
            msErrorMessage = GetLangString(158)
            moException.HandleException(ex)
        Finally
            If bDbOpen = True Then
                cInit.Database.CloseConnection()
                bDbOpen = False
            End If
            oTempTable = Nothing
            SaveReportFormat = bSaveReportFormat
        End Try
    End Function

    ''' <summary>
    ''' Deletes the named format from the database inside a transaction, then from the table, the
    ''' collection and the disk. The transaction is committed only when the detail file existed and
    ''' was deleted. A missing file, a failed query or an exception rolls it back, and RejectChanges
    ''' is called on the table.
    ''' </summary>
    Public Function DeleteReportFormat(ByVal sFormatName As String) As Boolean

        Dim bDeleteReportFormat As Boolean = False
        Dim sSQL As String = ""
        Dim bDbOpen As Boolean = False
        Dim bTransBegin As Boolean
        Dim oRightsDataRow() As DataRow = Nothing
        Dim sFilter As String = ""
        Dim sReportFormatPath As String = ""
        Dim iArrayIndex As Int32 = 0
        Dim iReportIndex As Int32 = 0
        Dim uReportDetail As ReportDetails
        uReportDetail = New ReportDetails

        Try

            sSQL = "DELETE FROM FeedbankReportFormat WHERE Report_Name = " & moGlobalGen.QuotedString(sFormatName)
            With cInit.Database
                If .OpenConnection = True Then
                    .BeginTrans()
                    bDbOpen = True
                    bTransBegin = True
                    ' An empty ErrorMsg afterwards is taken as success of the DELETE.
                    .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    If .ErrorMsg = "" Then
                        bDeleteReportFormat = True
                        cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                    End If

                    If bDeleteReportFormat = True Then
                        bDeleteReportFormat = False
                        sFilter = "Report_Name = " & moGlobalGen.QuotedString(sFormatName)
                        ' Only the first row with that name is used.
                        oRightsDataRow = moRptFormatDataTable.Select(sFilter)
                        If Not oRightsDataRow Is Nothing Then
                            If oRightsDataRow.Length > 0 Then
                                sReportFormatPath = "" & oRightsDataRow(0).Item(msConst_Report_Path)
                                iReportIndex = oRightsDataRow(0).Item(msConst_Report_Index)
                                ' Delete marks a loaded row Deleted but keeps it in Rows until
                                ' AcceptChanges, which is why its path and index are read first.
                                oRightsDataRow(0).Delete()
                                ' File.Exists is False for an empty path, so a format with no file
                                ' is never committed as deleted.
                                If File.Exists(sReportFormatPath) = True Then
                                    File.Delete(sReportFormatPath)
                                    bDeleteReportFormat = True
                                Else
                                End If

                                ' A new, unsaved row is gone at Delete and does not come back on
                                ' RejectChanges, so its entry goes too.
                                If bDeleteReportFormat = True Or oRightsDataRow(0).RowState = DataRowState.Detached Then
                                    ' Entries are found by iReportID rather than by position,
                                    ' although the two are kept equal.
                                    For iArrayIndex = 0 To muColReportFormatDetail.Count - 1
                                        If muColReportFormatDetail(iArrayIndex).iReportID = iReportIndex Then
                                            muColReportFormatDetail.RemoveAt(iArrayIndex)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                    If bDeleteReportFormat = True Then
                        If bTransBegin = True Then
                            ' After the commit, AcceptChanges removes the deleted row and the loop
                            ' renumbers both sides to match positions. For example, deleting
                            ' position 1 of 0, 1, 2 leaves the old 0 and 2, renumbered 0 and 1 in
                            ' both iReportID and ReportIndex. The loop bound is the collection
                            ' count, so the table must have the same number of rows.
                            .CommitTrans()
                            moRptFormatDataTable.AcceptChanges()
                            For iArrayIndex = 0 To muColReportFormatDetail.Count - 1
                                uReportDetail = muColReportFormatDetail(iArrayIndex)
                                uReportDetail.iReportID = iArrayIndex
                                muColReportFormatDetail(iArrayIndex) = uReportDetail
                                moRptFormatDataTable.Rows(iArrayIndex).Item(msConst_Report_Index) = iArrayIndex
                            Next
                            moRptFormatDataTable.AcceptChanges()
                        Else
                            .RollbackTrans()
                            moRptFormatDataTable.RejectChanges()
                        End If
                        ' Clearing bTransBegin stops the Finally block from committing a second
                        ' time.
                        bTransBegin = False
                        .CloseConnection()
                        bDbOpen = False
                    End If
                End If
            End With
        Catch ex As Exception
            bDeleteReportFormat = False
            msErrorMessage = GetLangString(159)
            moException.HandleException(ex)
        Finally
            ' bTransBegin is still True here only after a failure, so this rolls back and
            ' RejectChanges undoes the table edits.
            If bTransBegin = True Then
                If bDeleteReportFormat = True Then
                    cInit.Database.CommitTrans()
                    moRptFormatDataTable.AcceptChanges()
                Else
                    cInit.Database.RollbackTrans()
                    moRptFormatDataTable.RejectChanges()
                End If
                cInit.Database.CloseConnection()
            End If
            DeleteReportFormat = bDeleteReportFormat
        End Try
    End Function

    ''' <summary>
    ''' Adds sCompName to format iRptIndex, or finds it if already present. Either way
    ''' iRptFromatDtlsIndex receives its position and the result is True. A new component starts in
    ''' column 0, to be set through ColumnNoToDisplayFeedDtls. An invalid format index returns False
    ''' and leaves iRptFromatDtlsIndex unchanged.
    ''' </summary>
    Public Function AddReportFormatDetails(ByVal iRptIndex As Int32, ByRef iRptFromatDtlsIndex As Int32, ByVal sCompName As String) As Boolean

        Dim bAddRptFormatDetails As Boolean = False
        Dim bComponentExist As Boolean = False
        Dim iArrayIndex As Integer = 0
        Dim uColumnDetails As ColumnsDetails

        uColumnDetails = New ColumnsDetails

        Try
            If ValidateFormatIndex(iRptIndex) = True Then
                ' The first call after a load or save wipes this format's saved list, so the
                ' caller must add every component it wants kept, not only new ones.
                If mbClearReportDetails = False Then
                    muColReportFormatDetail(iRptIndex).uColColumnDetail.Clear()
                    mbClearReportDetails = True
                End If
                For iArrayIndex = 0 To muColReportFormatDetail(iRptIndex).uColColumnDetail.Count - 1
                    If muColReportFormatDetail(iRptIndex).uColColumnDetail(iArrayIndex).sComponentName = sCompName Then
                        iRptFromatDtlsIndex = iArrayIndex
                        bComponentExist = True
                        Exit For
                    End If
                Next

                If bComponentExist = False Then
                    uColumnDetails = New ColumnsDetails
                    uColumnDetails.sComponentName = sCompName
                    iRptFromatDtlsIndex = muColReportFormatDetail(iRptIndex).uColColumnDetail.Count
                    muColReportFormatDetail(iRptIndex).uColColumnDetail.Add(uColumnDetails)
                End If
                bAddRptFormatDetails = True
            End If

        Catch ex As Exception

            bAddRptFormatDetails = False
            moException.HandleException(ex)
        Finally
            AddReportFormatDetails = bAddRptFormatDetails
        End Try
    End Function

    ''' <summary>
    ''' Looks the component up in cChemicalComponent.ChemicalComponents. A found row is accepted
    ''' only if IsVisible is "Y", an unknown name is accepted, and a missing table rejects it.
    ''' FillReportFormatDetails drops rejected lines, so a hidden component is absent from the list
    ''' and from the file once it is saved again.
    ''' </summary>
    Private Function ValidateChemicalComponent(ByVal sChemicalComp As String) As Boolean

        Dim bValidateChemicalComp As Boolean = False
        Dim sFilter As String = ""
        Dim oDataRows() As DataRow = Nothing
        Dim oChemicalName As DataTable = Nothing
        Try

            sFilter = "ChemicalComponent=" & moGlobalGen.QuotedString(sChemicalComp)

            oChemicalName = cChemicalComponent.ChemicalComponents
            If Not oChemicalName Is Nothing Then
                oDataRows = oChemicalName.Select(sFilter)
                If Not oDataRows Is Nothing Then
                    If oDataRows.Length > 0 Then
                        If oDataRows(0).Item("IsVisible") = "Y" Then
                            bValidateChemicalComp = True
                        Else
                            bValidateChemicalComp = False
                        End If
                    Else
                        bValidateChemicalComp = True
                    End If
                End If
            End If

        Catch ex As Exception

            bValidateChemicalComp = False
            moException.HandleException(ex)
        Finally
            ValidateChemicalComponent = bValidateChemicalComp
        End Try

    End Function

    ''' <summary>
    ''' Returns one more than MAX(Report_Id), or 0 if the connection does not open or the query
    ''' throws. The scalar is prefixed with an empty string, so a NULL from an empty table reaches
    ''' CInt1 as an empty string.
    ''' </summary>
    Private Function GetMaxID() As Int32

        Dim iMaxRptFormatId As Int32 = 0
        Dim sSQL As String = ""
        Dim bDbOpen As Boolean = False
        Try
            sSQL = "SELECT MAX(Report_Id) FROM FeedbankReportFormat "
            If cInit.Database.OpenConnection = True Then
                bDbOpen = True
                iMaxRptFormatId = moGlobalGen.CInt1("" & cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSQL))
                iMaxRptFormatId = iMaxRptFormatId + 1
            End If
        Catch ex As Exception

            iMaxRptFormatId = 0
            moException.HandleException(ex)
        Finally
            If bDbOpen = True Then
                cInit.Database.CloseConnection()
                bDbOpen = False
            End If
            GetMaxID = iMaxRptFormatId
        End Try
    End Function

    Private Sub InitializeCommonObjects()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

    ''' <summary>
    ''' Accepts 0 to Rows.Count - 1. Rows.Count includes rows marked Deleted and not yet accepted.
    ''' The function returns True when no table has been loaded.
    ''' </summary>
    Private Function ValidateFormatIndex(ByVal iRptFormatIndex As Integer) As Boolean

        ValidateFormatIndex = True
        Try

            If Not (moRptFormatDataTable Is Nothing) Then

                If iRptFormatIndex < 0 Or iRptFormatIndex >= moRptFormatDataTable.Rows.Count Then
                    ValidateFormatIndex = False
                End If
            End If
        Catch ex As Exception
            ValidateFormatIndex = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(153)
        End Try
    End Function

    ''' <summary>
    ''' When the table exists and iRptFormatIndex passes ValidateFormatIndex, the detail index must
    ''' fall in 0 to Count - 1 of that format's component list.
    ''' </summary>
    Private Function ValidateRptFromatDetailsIndex(ByVal iRptFormatIndex As Integer, ByVal iRptFormatDtlIndex As Integer) As Boolean

        ValidateRptFromatDetailsIndex = True
        Try
            Dim iColNoInReportFormatDetail As Int32 = 0
            If Not moRptFormatDataTable Is Nothing Then
                If ValidateFormatIndex(iRptFormatIndex) = True Then
                    iColNoInReportFormatDetail = muColReportFormatDetail(iRptFormatIndex).uColColumnDetail.Count
                    If iRptFormatDtlIndex < 0 Or iRptFormatDtlIndex >= iColNoInReportFormatDetail Then
                        ValidateRptFromatDetailsIndex = False
                    End If
                End If
            End If
        Catch ex As Exception
            ValidateRptFromatDetailsIndex = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(153)
        End Try
    End Function

    ''' <summary>
    ''' On a name match, iRptFormatIndex gets that row's ReportIndex. With no table, an empty table
    ''' or no match, it returns False and leaves iRptFormatIndex as passed. An exception returns
    ''' True with -1, so AddReportFormat treats the name as existing and adds nothing.
    ''' </summary>
    Private Function IsReportFormatExits(ByVal sReportFormatName As String, ByRef iRptFormatIndex As Int32) As Boolean

        IsReportFormatExits = False
        Dim oRightsDataRow() As DataRow = Nothing
        Dim sFilter As String = ""

        Try
            If Not moRptFormatDataTable Is Nothing Then
                If moRptFormatDataTable.Rows.Count > 0 Then
                    sFilter = "Report_Name=" & moGlobalGen.QuotedString(sReportFormatName)
                    oRightsDataRow = moRptFormatDataTable.Select(sFilter)
                    If Not (oRightsDataRow Is Nothing) Then
                        If oRightsDataRow.Length > 0 Then
                            iRptFormatIndex = moGlobalGen.CInt1("" & oRightsDataRow(0).Item(msConst_Report_Index))
                            IsReportFormatExits = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            iRptFormatIndex = -1
            IsReportFormatExits = True
            moException.HandleException(ex)
        Finally
            oRightsDataRow = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the collection from scratch. For each table row it stores the row's position in
    ''' ReportIndex and appends one entry, read from the file at Report_path when it exists and left
    ''' empty otherwise. Each non-blank line "name|column" becomes a component; for example,
    ''' "Protein|3" gives Protein shown in column 3. Each list is then sorted by column, and a
    ''' missing file sets ErrorMessage but still returns True.
    ''' </summary>
    Private Function FillReportFormatDetails() As Boolean

        Dim bFillReportFormtDetails As Boolean = False
        Dim sReportPath As String = ""
        Dim oReportInfoFileStream As FileStream = Nothing
        Dim oReportInfoStreamReader As StreamReader = Nothing
        Dim sLine As String = ""
        Dim asFeedGrainDetails() As String
        Dim uReportDetail As ReportDetails
        Dim uColumnDetail As ColumnsDetails
        Dim iRowIndex As Integer

        uReportDetail = New ReportDetails

        Try

            muColReportFormatDetail = New Collection(Of ReportDetails)
            ' The flag is True during the fill and reset to False at the end, so the first
            ' AddReportFormatDetails call afterwards clears the loaded list.
            mbClearReportDetails = True

            For Each oRow As DataRow In moRptFormatDataTable.Rows
                oRow.Item(msConst_Report_Index) = muColReportFormatDetail.Count
                sReportPath = "" & oRow.Item(msConst_Report_Path)

                If File.Exists(sReportPath) = True Then
                    uReportDetail = New ReportDetails
                    uReportDetail.iReportID = iRowIndex
                    uReportDetail.uColColumnDetail = New Collection(Of ColumnsDetails)

                    oReportInfoFileStream = File.OpenRead(sReportPath)
                    If Not oReportInfoFileStream Is Nothing Then
                        oReportInfoStreamReader = New StreamReader(oReportInfoFileStream)
                        If Not oReportInfoStreamReader Is Nothing Then

                            Do Until oReportInfoStreamReader.EndOfStream 'read till end of file
                                sLine = oReportInfoStreamReader.ReadLine()
                                If sLine.Trim() <> "" Then
                                    asFeedGrainDetails = Split(sLine, "|")
                                    If Not asFeedGrainDetails Is Nothing Then
                                        If ValidateChemicalComponent("" & asFeedGrainDetails(0)) = True Then
                                            uColumnDetail = New ColumnsDetails
                                            uColumnDetail.sComponentName = "" & asFeedGrainDetails(0)
                                            ' A non-blank line with no "|" has no second field, so
                                            ' this read throws and the whole load returns False
                                            ' with message 161.
                                            uColumnDetail.iColumnNoToDisplay = moGlobalGen.CInt1("" & asFeedGrainDetails(1))
                                            uReportDetail.uColColumnDetail.Add(uColumnDetail)
                                            uColumnDetail = New ColumnsDetails
                                        End If
                                    End If
                                End If
                            Loop
                        End If
                    End If
                    muColReportFormatDetail.Add(uReportDetail)
                    ' iRowIndex equals the position of the entry just added, since one entry is
                    ' added per row.
                    QuickSortAsPerColumnNo(muColReportFormatDetail(iRowIndex).uColColumnDetail, 0, muColReportFormatDetail(iRowIndex).uColColumnDetail.Count - 1)
                    ' Streams are closed per file here so the next row can open its own; the
                    ' Finally block covers a throw mid-read.
                    If oReportInfoStreamReader IsNot Nothing Then
                        oReportInfoStreamReader.Close()
                        oReportInfoStreamReader.Dispose()
                        oReportInfoStreamReader = Nothing
                    End If
                    If oReportInfoFileStream IsNot Nothing Then
                        oReportInfoFileStream.Close()
                        oReportInfoFileStream.Dispose()
                        oReportInfoFileStream = Nothing
                    End If
                Else
                    uReportDetail = New ReportDetails
                    uReportDetail.iReportID = iRowIndex
                    uReportDetail.uColColumnDetail = New Collection(Of ColumnsDetails)
                    muColReportFormatDetail.Add(uReportDetail)
                    msErrorMessage = GetLangString(160) & sReportPath
                End If
                iRowIndex = iRowIndex + 1
            Next
            ' Accepting makes the ReportIndex assignments above count as unchanged, so
            ' SaveReportFormat's GetChanges does not pick up every loaded row.
            moRptFormatDataTable.AcceptChanges()
            mbClearReportDetails = False
            bFillReportFormtDetails = True
        Catch ex As Exception

            bFillReportFormtDetails = False
            msErrorMessage = GetLangString(161)
            moException.HandleException(ex)
        Finally
            If oReportInfoStreamReader IsNot Nothing Then
                oReportInfoStreamReader.Close()
                oReportInfoStreamReader.Dispose()
                oReportInfoStreamReader = Nothing
            End If

            If oReportInfoFileStream IsNot Nothing Then
                oReportInfoFileStream.Close()
                oReportInfoFileStream.Dispose()
                oReportInfoFileStream = Nothing
            End If
            FillReportFormatDetails = bFillReportFormtDetails
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the detail file of entry iReportIndex as one "name|column" line per component, in
    ''' list order; Protein with column 3 gives "Protein|3". An empty path writes nothing, and a
    ''' read-only file sets message 48; both return False.
    ''' </summary>
    Private Function SaveReportDetails(ByVal iReportIndex As Integer, ByVal sReportFormatPath As String) As Boolean
        Dim oReportDetailStream As FileStream = Nothing
        Dim oReportDetailStreamWriter As StreamWriter = Nothing
        Dim iArrayIndex As Integer
        Dim bSaveReportDetails As Boolean = False
        Dim sLine As String = ""
        Dim oReportDetail As ReportDetails
        Try
            If sReportFormatPath.Trim() <> "" Then
                If File.Exists(sReportFormatPath) = True Then
                    If (FileAttributes.ReadOnly And File.GetAttributes(sReportFormatPath)) = FileAttributes.ReadOnly Then
                        bSaveReportDetails = False
                        msErrorMessage = GetLangString(48) & " : " & Chr(13) & Chr(10) & sReportFormatPath
                    Else
                        bSaveReportDetails = True
                        ' The old file is deleted first because FileMode.CreateNew below throws if
                        ' the file exists. A failure while writing then leaves none of the
                        ' previous content.
                        File.Delete(sReportFormatPath)
                    End If
                Else
                    bSaveReportDetails = True
                End If
            Else
            End If

            If bSaveReportDetails = True Then
                oReportDetailStream = New FileStream(sReportFormatPath, FileMode.CreateNew)
                If Not oReportDetailStream Is Nothing Then
                    oReportDetailStreamWriter = New StreamWriter(oReportDetailStream)
                End If
                oReportDetail = muColReportFormatDetail(iReportIndex)
                For iArrayIndex = 0 To oReportDetail.uColColumnDetail.Count - 1
                    sLine = oReportDetail.uColColumnDetail(iArrayIndex).sComponentName & "|" & oReportDetail.uColColumnDetail(iArrayIndex).iColumnNoToDisplay
                    oReportDetailStreamWriter.WriteLine(sLine)
                Next
                oReportDetail = Nothing
            End If
        Catch ex As Exception
            moException.HandleException(ex)
            bSaveReportDetails = False
        Finally
            ' Closing the writer flushes the lines to the file.
            If oReportDetailStreamWriter IsNot Nothing Then
                oReportDetailStreamWriter.Close()
                oReportDetailStreamWriter = Nothing
            End If
            If oReportDetailStream IsNot Nothing Then
                oReportDetailStream.Close()
                oReportDetailStream = Nothing
            End If
            SaveReportDetails = bSaveReportDetails
        End Try
    End Function

    ''' <summary>
    ''' Sorts the list in place by iColumnNoToDisplay, ascending, between iLowBound and iHighBound,
    ''' using the middle element as pivot. For columns 3, 1, 2 the pivot is 1: the 3 and 1 swap to
    ''' give 1, 3, 2, then the sub-range 3, 2 swaps to give 1, 2, 3. Equal column numbers may change
    ''' order, and an empty list passes -1 as the high bound, so nothing happens.
    ''' </summary>
    Private Sub QuickSortAsPerColumnNo(ByRef uColumnDetails As Collection(Of ColumnsDetails), ByVal iLowBound As Integer, ByVal iHighBound As Integer)
        Dim iLowPtr As Integer = 0
        Dim iHighPtr As Integer = 0
        Dim iSortNum As Integer
        Dim uSwapDetail As ColumnsDetails
        Dim iPivotPt As Integer
        Try
            If iHighBound > iLowBound Then  '----- Make sure there are at least two values
                '     in the list to avoid problems.
                iPivotPt = (iHighBound + iLowBound) \ 2 '--- Choose pivot value from middle
                iSortNum = uColumnDetails(iPivotPt).iColumnNoToDisplay  '--- Temp storage for pivot value
                iLowPtr = iLowBound '--- Establish lower index
                iHighPtr = iHighBound   '--- Establish upper index
                Do Until iLowPtr > iHighPtr
                    ' When both sides hold values on the wrong side of the pivot they are swapped;
                    ' otherwise each pointer moves past values already on its correct side.
                    If uColumnDetails(iLowPtr).iColumnNoToDisplay >= iSortNum And uColumnDetails(iHighPtr).iColumnNoToDisplay <= iSortNum Then
                        uSwapDetail = uColumnDetails(iLowPtr)
                        uColumnDetails(iLowPtr) = uColumnDetails(iHighPtr)
                        uColumnDetails(iHighPtr) = uSwapDetail
                        iLowPtr = iLowPtr + 1
                        iHighPtr = iHighPtr - 1
                    Else
                        If uColumnDetails(iLowPtr).iColumnNoToDisplay < iSortNum Then iLowPtr = iLowPtr + 1
                        If uColumnDetails(iHighPtr).iColumnNoToDisplay > iSortNum Then iHighPtr = iHighPtr - 1
                    End If
                Loop
                Call QuickSortAsPerColumnNo(uColumnDetails, iLowBound, iHighPtr)
                Call QuickSortAsPerColumnNo(uColumnDetails, iLowPtr, iHighBound)
            End If
        Catch ex As Exception
            ' An exception is only logged, leaving the list partly sorted.
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the helper objects only; the table and the collection stay Nothing until
    ''' GetReportFormats runs.
    ''' </summary>
    Public Sub New()
        moException = Nothing
        moGlobalGen = Nothing
        moRptFormatDataTable = Nothing

        miReportFormatIdToGet = 0
        msReportFormatNameToGet = ""
        msErrorMessage = ""

        mbClearReportDetails = False

        InitializeCommonObjects()
    End Sub

End Class
