' Keeps the report header and footer in one shared DataTable loaded from the ReportSettings table,
' so every caller in the program sees the same cached row. GetReportSettings must run first: it
' fills the table, or adds a default row when the table is empty. The HeaderSettings and
' FooterSettings properties then read and write row 0 in memory only. SaveReportSettings sends the
' pending row changes back to the database and records the change in the user log.
Imports System.Data

Public Class cReportSettings

    Private Shared moException As New PriroZo.cException
    Private Shared msErrorMsg As String = ""

    Private Const msTableName As String = "ReportSettings"
    Private Const msField_ReportId As String = "reportID"
    Private Const msField_Header As String = "reportHeader"
    Private Const msField_Footer As String = "reportfooter"
    Private Const miReportSettings_RowIndex As Integer = 0

    ''' <summary>
    ''' Nothing until GetReportSettings runs, so touching either property before that raises a
    ''' NullReferenceException.
    ''' </summary>
    Private Shared moReportSettings As DataTable
    Private Shared msHeader, msFooter As String
    Private Shared miZoomPercent As Integer

#Region "Get "

    Public Shared Function GetReportSettings() As Boolean
        Dim bOK As Boolean = False
        Dim sSQL As String = ""
        Dim bConnected As Boolean = False
        Dim oNewSetting As DataRow

        Try
            Dim oDb As PriroZo.cDatabase = cInit.Database
            If oDb.OpenConnection Then
                bConnected = True

                sSQL = "SELECT * FROM ReportSettings"

                ' Each call replaces the cached table, so header or footer edits that were not yet
                ' saved are discarded.
                moReportSettings = oDb.GetDataTableUsingDataReader(sSQL, msTableName)

                ' The result is True only when the database returned a row; after the default row
                ' is added below, the function still returns False, although the properties can
                ' then be used.
                If moReportSettings.Rows.Count > 0 Then
                    bOK = True
                Else  'no report settings exist in the database so add dummy settings
                    ' The default row is left in the Added state, so GetChanges in
                    ' SaveReportSettings picks it up and it is written on the next save.
                    oNewSetting = moReportSettings.NewRow()
                    oNewSetting.Item(msField_ReportId) = 1
                    oNewSetting.Item(msField_Header) = ""
                    oNewSetting.Item(msField_Footer) = ""
                    moReportSettings.Rows.Add(oNewSetting)
                End If

                oDb.CloseConnection()
                bConnected = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
            bOK = False
        Finally
            'ensure connection is closed
            cInit.Database.CloseConnection()
        End Try
        Return bOK
    End Function
#End Region

#Region "Properties"
    Public Shared Property HeaderSettings() As String
        Get
            Return moReportSettings.Rows(0).Item(msField_Header)
        End Get
        Set(ByVal value As String)
            moReportSettings.Rows(0).Item(msField_Header) = value
        End Set
    End Property
    Public Shared Property FooterSettings() As String
        Get
            Return moReportSettings.Rows(0).Item(msField_Footer)
        End Get
        Set(ByVal value As String)
            moReportSettings.Rows(0).Item(msField_Footer) = value
        End Set
    End Property
#End Region

#Region "Save"
    Public Shared Function SaveReportSettings() As Boolean
        Dim bOK As Boolean = False
        Dim sSQL As String = ""
        Dim bConnected As Boolean = False
        Dim oSaveTable As DataTable = Nothing

        Try
            Dim oDb As PriroZo.cDatabase = cInit.Database
            If oDb.OpenConnection Then
                bConnected = True
                sSQL = "SELECT * FROM ReportSettings "

                ' GetChanges returns only added, modified or deleted rows, and Nothing when there
                ' are none; in that case no write is attempted.
                oSaveTable = moReportSettings.GetChanges
                If Not oSaveTable Is Nothing Then
                    If oSaveTable.Rows.Count > 0 Then
                        bOK = oDb.Save_To_Database(oSaveTable, sSQL)
                        ' Accepting marks the rows unchanged so that a later save does not send
                        ' them again.
                        If bOK Then moReportSettings.AcceptChanges()
                    End If
                End If

                ' Success is judged from ErrorMsg, so the function also returns True and writes a
                ' log entry when there was nothing to save.
                If oDb.ErrorMsg = "" Then
                    bOK = True
                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                Else
                    msErrorMsg = GetLangString(79)
                End If

                oDb.CloseConnection()
                bConnected = False
            Else
                msErrorMsg = oDb.ErrorMsg
            End If
        Catch ex As Exception
            moException.HandleException(ex)
            bOK = False
        Finally
            'ensure connection is closed
            cInit.Database.CloseConnection()
        End Try
        Return bOK

    End Function
#End Region

End Class
