' Holds one company-details record in a shared DataTable and moves it between the CompanyDetails
' database table and callers. GetCompanyDetails loads the table, or AddCompany starts a new row.
' The properties then read and write fields of row 0, and SaveCompanyDetails sends only the
' pending row changes back. Every property calls ValidateData first, so before a load or add the
' getters return empty strings and the setters do nothing. Failures are caught, passed to the
' shared cException handler and reported through ErrorMessage rather than thrown.
Option Explicit On

Imports PriroZo

Public Class cCompany

    ''' <summary>
    ''' Column names of the CompanyDetails table. Each property and AddCompany index row fields by
    ''' these strings, so they must match the database columns exactly.
    ''' </summary>
    Private Const msField_CompanyId As String = "CompanyID"
    Private Const msField_CompanyName As String = "CompanyName"
    Private Const msField_CompanyAddress As String = "CompanyAddress"
    Private Const msField_CompanyAddress2 As String = "CompanyAddress2"
    Private Const msField_CompanyCity As String = "CompanyCity"
    Private Const msField_CompanyState As String = "CompanyState"
    Private Const msField_CompanyZip As String = "CompanyZip"
    Private Const msField_CompanyCountry As String = "CompanyCountry"
    Private Const msField_CompanyPhone As String = "CompanyPhone"
    Private Const msField_CompanyFax As String = "CompanyFax"
    Private Const msField_CompanyEMail As String = "CompanyeMail"
    Private Const msTable_CompanyDetails As String = "CompanyDetails"
    ''' <summary>
    ''' Shared by every method and set only on failure. A caller should read it right after a method
    ''' returns False, because nothing in this class resets it, so a later success leaves the old
    ''' text in place.
    ''' </summary>
    Private Shared msErrorMessage As String = ""
    Private Shared moGlobalGen As cGlobalGen = Nothing
    Private Shared moException As New cException
    ''' <summary>
    ''' The loaded company table, which is Nothing until GetCompanyDetails or AddCompany runs. The
    ''' properties read and write only Rows(0), so any further rows are kept but cannot be reached
    ''' through them.
    ''' </summary>
    Private Shared moCompany As DataTable = Nothing

    Public Shared Property CompanyId() As String
        Set(ByVal value As String)

            If ValidateData() Then
                If value.Trim() <> "" Then
                    value = value
                End If
                ' This changes the row in memory only and marks it Modified. Nothing reaches the
                ' database until SaveCompanyDetails runs.
                moCompany.Rows(0)(msField_CompanyId) = value
            End If
        End Set
        Get
            Dim sCompId As String = ""
            If ValidateData() = True Then
                ' Concatenating with "" turns a DBNull column into "", so a null ID in the
                ' database reads as an empty string instead of raising an error.
                If ("" & moCompany.Rows(0)(msField_CompanyId)) <> "" Then
                    sCompId = "" & moCompany.Rows(0)(msField_CompanyId)
                End If
            End If
            Return sCompId
        End Get
    End Property

    Public Shared Property CompanyName() As String
        Set(ByVal value As String)
            If ValidateData() Then
                If value.Trim() <> "" Then
                    value = value
                End If
                moCompany.Rows(0)(msField_CompanyName) = value
            End If
        End Set
        Get
            Dim sCompName As String = ""
            If ValidateData() = True Then
                ' CStr runs only after the null-safe check above, so it never receives DBNull
                ' here.
                If ("" & moCompany.Rows(0)(msField_CompanyName)) <> "" Then
                    sCompName = CStr(moCompany.Rows(0)(msField_CompanyName))
                End If
            End If
            Return sCompName
        End Get
    End Property

    ''' <summary>
    ''' The remaining address and contact properties share one pattern. The getter returns the row-0
    ''' column text, reading DBNull as "". The setter writes the row in memory only when
    ''' ValidateData passes and otherwise drops the value without any message.
    ''' </summary>
    Public Shared Property Address1() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyAddress) = value
            End If
        End Set
        Get
            Dim sAddress1 As String = ""
            If ValidateData() Then
                sAddress1 = "" & moCompany.Rows(0)(msField_CompanyAddress)
            End If
            Return sAddress1
        End Get
    End Property

    Public Shared Property Address2() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyAddress2) = value
            End If
        End Set
        Get
            Dim sAddress2 As String = ""
            If ValidateData() Then
                sAddress2 = "" & moCompany.Rows(0)(msField_CompanyAddress2)
            End If
            Return sAddress2
        End Get
    End Property

    Public Shared Property City() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyCity) = value
            End If
        End Set
        Get
            Dim sCity As String = ""
            If ValidateData() Then
                sCity = "" & moCompany.Rows(0)(msField_CompanyCity)
            End If
            Return sCity
        End Get
    End Property

    Public Shared Property State() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyState) = value
            End If
        End Set
        Get
            Dim sState As String = ""
            If ValidateData() Then
                sState = "" & moCompany.Rows(0)(msField_CompanyState)
            End If
            Return sState
        End Get
    End Property

    Public Shared Property ZipCode() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyZip) = value
            End If
        End Set
        Get
            Dim sZipCode As String = ""
            If ValidateData() Then
                sZipCode = "" & moCompany.Rows(0)(msField_CompanyZip)
            Else

            End If
            Return sZipCode
        End Get
    End Property

    Public Shared Property Country() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyCountry) = value
            End If
        End Set
        Get
            Dim sCountry As String = ""
            If ValidateData() Then
                sCountry = "" & moCompany.Rows(0)(msField_CompanyCountry)
            End If
            Return sCountry
        End Get
    End Property

    Public Shared Property Phone() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyPhone) = value
            End If
        End Set
        Get
            Dim sPhone As String = ""
            If ValidateData() Then
                sPhone = "" & moCompany.Rows(0)(msField_CompanyPhone)
            End If
            Return sPhone
        End Get
    End Property

    Public Shared Property Fax() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyFax) = value
            End If
        End Set
        Get
            Dim sFax As String = ""
            If ValidateData() Then
                sFax = "" & moCompany.Rows(0)(msField_CompanyFax)
            End If
            Return sFax
        End Get
    End Property

    Public Shared Property Email() As String
        Set(ByVal value As String)
            If ValidateData() Then
                moCompany.Rows(0)(msField_CompanyEMail) = value
            End If
        End Set
        Get
            Dim sEmail As String = ""
            If ValidateData() Then
                sEmail = "" & moCompany.Rows(0)(msField_CompanyEMail)
            End If
            Return sEmail
        End Get
    End Property

    Public Shared ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when the table exists and holds at least one row, which every Rows(0)
    ''' access above depends on. For example, if a load found CompanyDetails empty, this returns
    ''' False, so getters yield "" instead of failing on Rows(0).
    ''' </summary>
    Private Shared Function ValidateData() As Boolean
        Dim bDataIsValid As Boolean = False
        Try
            If Not moCompany Is Nothing Then
                If moCompany.Rows.Count > 0 Then
                    bDataIsValid = True
                End If
            End If
        Catch ex As Exception
            bDataIsValid = False
            msErrorMessage = GetLangString(10)
            moException.HandleException(ex)
        Finally
            ValidateData = bDataIsValid
        End Try
    End Function

    ''' <summary>
    ''' Replaces the shared table with a fresh read of the whole CompanyDetails table, so any
    ''' unsaved edits in the previous table are discarded.
    ''' </summary>
    Public Shared Function GetCompanyDetails() As Boolean
        Dim bSuccess As Boolean = False
        Dim sSQLQuery As String = ""
        Dim bConnectionOpen As Boolean = False

        Try
            sSQLQuery = " SELECT * FROM CompanyDetails "
            With cInit.Database
                If .OpenConnection() = True Then
                    bConnectionOpen = True
                    moCompany = .GetDataTableUsingDataReader(sSQLQuery, msTable_CompanyDetails)
                    If .ErrorMsg = "" Then
                        bSuccess = True
                    Else
                        bSuccess = False
                    End If
                    .CloseConnection()
                    bConnectionOpen = False
                    ' The returned value comes from this check, so True means at least one row was
                    ' loaded. An empty table returns False even when the read itself reported no
                    ' error.
                    bSuccess = ValidateData()
                Else
                    msErrorMessage = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(11)
        Finally
            ' Closes the connection only when an exception left it open. The normal path has
            ' already closed it and cleared the flag.
            If bConnectionOpen Then cInit.Database.CloseConnection()
            GetCompanyDetails = bSuccess
        End Try
    End Function

    Public Shared Function SaveCompanyDetails() As Boolean
        ' Starts as True so that having no pending changes counts as success, and in that case no
        ' connection is opened.
        Dim bSuccess As Boolean = True
        Dim sSQLQuery As String = ""
        Dim tblChanges As DataTable = Nothing
        Dim bConnectionOpen As Boolean = False
        Try
            sSQLQuery = " SELECT * FROM CompanyDetails"
            ' GetChanges returns only added, modified or deleted rows, or Nothing when there are
            ' none. If no table was ever loaded or added, this call throws and the method returns
            ' False with the GetLangString(12) text.
            tblChanges = moCompany.GetChanges()
            If Not tblChanges Is Nothing Then
                If tblChanges.Rows.Count > 0 Then
                    With cInit.Database
                        If .OpenConnection = True Then
                            bConnectionOpen = True
                            bSuccess = .Save_To_Database(tblChanges, sSQLQuery)
                            If bSuccess Then
                                ' AcceptChanges marks the rows as unchanged so the same edits are
                                ' not sent again on the next save. On failure, RejectChanges
                                ' instead rolls the rows back to their last accepted values.
                                moCompany.AcceptChanges()
                                cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                            Else
                                moCompany.RejectChanges()
                                msErrorMessage = GetLangString(12)
                            End If
                            .CloseConnection()
                            bConnectionOpen = False
                        Else
                            bSuccess = False
                            msErrorMessage = .ErrorMsg
                        End If
                    End With

                End If
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(12)
            bSuccess = False
            moException.HandleException(ex)
        Finally
            If bConnectionOpen Then cInit.Database.CloseConnection()
            SaveCompanyDetails = bSuccess
        End Try
    End Function

    Public Shared Function AddCompany(ByVal sCompanyId As String, ByVal sCompanyName As String) As Boolean
        Dim bSuccess As Boolean = False
        Dim oNewRow As DataRow = Nothing
        Try
            ' When no table is loaded, an empty table with the CompanyDetails columns is fetched
            ' so the new row has the right fields.
            If moCompany Is Nothing Then moCompany = cInit.GetBlankDataTable(msTable_CompanyDetails, cInit.Database, "")
            ' All text columns other than ID and name are set to "" rather than left DBNull. The
            ' row stays in Added state until SaveCompanyDetails sends it. If a row already exists,
            ' the new row is appended after it, and the properties keep addressing the first row.
            oNewRow = moCompany.NewRow()
            With oNewRow
                .Item(msField_CompanyId) = sCompanyId
                .Item(msField_CompanyName) = sCompanyName
                .Item(msField_CompanyAddress) = ""
                .Item(msField_CompanyAddress2) = ""
                .Item(msField_CompanyCity) = ""
                .Item(msField_CompanyState) = ""
                .Item(msField_CompanyZip) = ""
                .Item(msField_CompanyCountry) = ""
                .Item(msField_CompanyPhone) = ""
                .Item(msField_CompanyFax) = ""
                .Item(msField_CompanyEMail) = ""
            End With
            moCompany.Rows.Add(oNewRow)
            bSuccess = True
        Catch ex As Exception
            bSuccess = False
            msErrorMessage = GetLangString(13)
            moException.HandleException(ex)
        Finally
            AddCompany = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Deletes every row of CompanyDetails directly in the database. The shared in-memory table is
    ''' not touched and still holds the old data until GetCompanyDetails runs again.
    ''' </summary>
    Public Shared Function DeleteCompanyDetails() As Boolean
        Dim bSuccess As Boolean = False
        Dim sSQLQuery As String = ""
        Dim bConnectionOpen As Boolean = False

        Try
            sSQLQuery = " DELETE  FROM CompanyDetails"
            With cInit.Database
                If .OpenConnection() = True Then
                    bConnectionOpen = True
                    .ExecuteQuery(mCommonGlobals.CommandType.ExecuteNonQuery, sSQLQuery)
                    ' A failure reported by the database layer returns False without setting
                    ' msErrorMessage. Only a failed connection or an exception sets that message.
                    If .ErrorMsg = "" Then
                        bSuccess = True
                    Else
                        bSuccess = False
                    End If
                    .CloseConnection()
                    bConnectionOpen = False
                Else
                    msErrorMessage = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(41)
        Finally
            If bConnectionOpen Then cInit.Database.CloseConnection()
            DeleteCompanyDetails = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Passes the argument unchanged to cInit.Get_Company_ID_From_Company_ID_Key and returns its
    ''' result, or "" if that call throws.
    ''' </summary>
    Public Shared Function GetCompoanyID(ByVal sEncCompanyID As String) As String
        Dim sResult As String = ""
        Try
            sResult = cInit.Get_Company_ID_From_Company_ID_Key(sEncCompanyID)
        Catch ex As Exception
            sResult = ""
            moException.HandleException(ex)
        Finally
            GetCompoanyID = sResult
        End Try
    End Function
End Class
