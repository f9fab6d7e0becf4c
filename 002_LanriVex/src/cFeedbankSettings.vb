' Keeps the single DefaultSettings record in a shared in-memory DataTable and exposes its columns
' as shared properties. GetDefaultSettings loads the table from cInit.Database. AddDefaultSettings
' creates one default row when the table is missing or empty. SaveDefaultSettings writes only the
' pending row changes back and then accepts them. Every property reads and writes row 0, and only
' when the table exists and has a row; otherwise getters return fixed fallback values and setters
' do nothing. So a load or an add must come before property writes can take effect, and a save
' must follow to persist them. Failures are reported by a False return plus the shared
' ErrorMessage.
Option Explicit On

Imports PriroZo.mCommonGlobals

Public Class cFeedbankSettings
    'Constants for fields in the DefaultSettings table
    Private Const msConst_DefaultSetting_Id As String = "DefaultSetting_Id"
    Private Const msConst_Read_Only As String = "Read_Only"
    Private Const msConst_Company_Specific As String = "Company_Specific"
    Private Const msConst_NoOfDaysToExpire As String = "NoOfDaysToExpire"
    Private Const msConst_LockedFor_Editing As String = "LockedFor_Editing"
    Private Const msConst_Display_Nutrient_Specs As String = "Display_Nutrient_Specs"
    Private Const msConst_Use_Sugar_WSC As String = "Use_Sugar_WSC"

    'Constants for table names
    Private Const msTable_DefaultSettings As String = "DefaultSettings"

    'Local variables
    Private Shared msErrorMessage As String = ""
    Private Shared moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private Shared moException As New PriroZo.cException
    ''' <summary>
    ''' Shared copy of the DefaultSettings table. Every member treats row 0 as the settings record
    ''' and ignores any further rows.
    ''' </summary>
    Private Shared moSettings As DataTable = Nothing

   
    ''' <summary>
    ''' Set by GetDefaultSettings and exposed through IsDefaultFeedbankSettingsFetched. No member
    ''' here resets it to False.
    ''' </summary>
    Private Shared mbGetDefaultSettings As Boolean = False
#Region "Methods/Functions"

    ''' <summary>
    ''' Validates the local table variable for all function and Properties
    ''' </summary>
    ''' <returns>Boolean flag indicating success or failure</returns>
    Private Shared Function ValidateData() As Boolean
        ValidateData = False

        Try

            ' Returns True only for a loaded table with at least one row. A Nothing table and an
            ' empty table both make the properties fall back to their defaults.
            If Not moSettings Is Nothing Then
                If moSettings.Rows.Count > 0 Then
                    ValidateData = True
                End If

            End If

        Catch ex As Exception
            ValidateData = False
            msErrorMessage = GetLangString(Numbers.InvalidData)
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Get Feedbank Default Settings from database
    ''' </summary>
    ''' <returns>Boolean flag indicating success or failure</returns>
    Public Shared Function GetDefaultSettings() As Boolean
        GetDefaultSettings = False
        Dim sSQL As String = ""
        Dim bConnectionOpened As Boolean = False
        Try

            sSQL = " SELECT * FROM DefaultSettings "

            With cInit.Database
                If .OpenConnection() = True Then
                    bConnectionOpened = True
                    ' Replaces the shared table with the query result, so any unsaved edits in the
                    ' previous table are dropped. Success is judged by the database object's
                    ' ErrorMsg, not by the returned table.
                    moSettings = .GetDataTableUsingDataReader(sSQL, msTable_DefaultSettings)
                    If .ErrorMsg = "" Then
                        GetDefaultSettings = True
                    Else
                        GetDefaultSettings = False
                    End If
                    .CloseConnection()
                    bConnectionOpened = False
                    ' This is reached whenever the connection opened and the query ran, including
                    ' when ErrorMsg was not empty.
                    mbGetDefaultSettings = True
                Else
                    msErrorMessage = .ErrorMsg
                End If
            End With
        Catch ex As Exception
            GetDefaultSettings = False
            moException.HandleException(ex)
            msErrorMessage = GetLangString(Numbers.GetDefaultSettingsFailed)
        Finally
            ' The flag was cleared right after the normal close. So this closes the connection
            ' only when an exception interrupted the path between open and close.
            If bConnectionOpened Then
                cInit.Database.CloseConnection()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Add Default Settings to database initially
    ''' </summary>
    ''' <returns>Boolean flag indicating success or failure</returns>
    Public Shared Function AddDefaultSettings(ByVal sSettingId As String) As Boolean
        AddDefaultSettings = False
        Dim oRow As DataRow = Nothing

        Dim bRow_Found As Boolean = False

        Try
            ' With no loaded table, an empty table with the DefaultSettings schema is requested
            ' from cInit. This lets the method run before or without GetDefaultSettings.
            If moSettings Is Nothing Then
                moSettings = cInit.GetBlankDataTable(msTable_DefaultSettings, cInit.Database, "")
            End If
            ' An existing row counts as success and is left unchanged, so repeated calls never add
            ' a second settings row.
            If moSettings.Rows.Count > 0 Then
                bRow_Found = True
            Else
                oRow = moSettings.NewRow()
                With oRow
                    .Item(msConst_DefaultSetting_Id) = 1
                    ' Flag columns get Boolean values for Access and 0/1 numbers for SQL Server.
                    ' For any other database type the flags are not assigned here, while the id
                    ' and NoOfDaysToExpire still are.
                    If cInit.Database.DatabaseType = DataSourceType.Access Then
                        .Item(msConst_Company_Specific) = False
                        .Item(msConst_LockedFor_Editing) = True
                        .Item(msConst_Display_Nutrient_Specs) = False
                        .Item(msConst_Read_Only) = False
                        .Item(msConst_Use_Sugar_WSC) = False
                    ElseIf cInit.Database.DatabaseType = DataSourceType.SQLServer Then
                        .Item(msConst_Company_Specific) = 0
                        .Item(msConst_LockedFor_Editing) = 1
                        .Item(msConst_Display_Nutrient_Specs) = 0
                        .Item(msConst_Read_Only) = 0
                        .Item(msConst_Use_Sugar_WSC) = 0
                    End If
                    .Item(msConst_NoOfDaysToExpire) = 0
                End With

                ' The row is only added in memory, in the Added state. It reaches the database
                ' only when SaveDefaultSettings picks it up through GetChanges.
                moSettings.Rows.Add(oRow)
                bRow_Found = True
            End If
        Catch ex As Exception
            bRow_Found = False
            msErrorMessage = GetLangString(Numbers.AddDefaultSettingsFailed)
            'pass error up to calling procedure
            moException.HandleException(ex)
        Finally
            ' Assigning the result in Finally makes the return value equal bRow_Found on both the
            ' normal path and the exception path.
            AddDefaultSettings = bRow_Found
        End Try
    End Function

    ''' <summary>
    ''' Save Default Settings
    ''' </summary>
    ''' <returns>Boolean flag indicating success or failure</returns>
    Public Shared Function SaveDefaultSettings() As Boolean

        ' Starts as True so that a table with no pending changes returns success without opening a
        ' connection.
        Dim bSuccess As Boolean = True
        Dim sSQL As String = ""
        Dim oChangedDt As DataTable = Nothing
        Dim bConnectionOpened As Boolean = False

        Try

            sSQL = " SELECT * FROM DefaultSettings"

            ' GetChanges returns only added, modified or deleted rows, or Nothing when there are
            ' none. If moSettings was never loaded, this call throws and the Catch returns False.
            oChangedDt = moSettings.GetChanges()
            If Not oChangedDt Is Nothing Then
                If oChangedDt.Rows.Count > 0 Then
                    With cInit.Database
                        If .OpenConnection() Then
                            bConnectionOpened = True
                            ' The Boolean returned by Save_To_Database is overwritten by the
                            ' ErrorMsg check below, so ErrorMsg alone decides success.
                            bSuccess = .Save_To_Database(oChangedDt, sSQL)
                            If .ErrorMsg = "" Then
                                bSuccess = True
                                ' AcceptChanges runs only after a save without error, so after a
                                ' failed save the edited values stay pending and a later
                                ' SaveDefaultSettings sends them again.
                                moSettings.AcceptChanges()
                                'log the commit of data
                                cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                            Else
                                bSuccess = False
                                msErrorMessage = GetLangString(Numbers.SaveDefaultSettingsFailed)
                            End If
                            .CloseConnection()
                            bConnectionOpened = False
                        Else
                            bSuccess = False
                            msErrorMessage = .ErrorMsg
                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(Numbers.SaveDefaultSettingsFailed)
            bSuccess = False
            'Send this error up the stream
            moException.HandleException(ex)
        Finally
            If bConnectionOpened Then
                cInit.Database.CloseConnection()
            End If
            oChangedDt = Nothing
            ' The result is assigned in Finally, so the exception path returns False and the
            ' no-changes path returns the initial True.
            SaveDefaultSettings = bSuccess
        End Try
    End Function

#End Region

#Region "Properties"
    ''' <summary>
    ''' DefaultSetting_Id
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    Public Shared Property DefaultSetting_Id() As String
        Get
            'Initialize so if function is unsuccessful we return empty string 
            DefaultSetting_Id = ""
            If ValidateData() Then
                ' Concatenating with an empty string turns a DBNull id into "" and a numeric id
                ' such as 1 into "1".
                DefaultSetting_Id = "" & moSettings.Rows(0).Item(cFeedbankSettings.msConst_DefaultSetting_Id)
            End If
        End Get
        Set(ByVal Value As String)
            ' Setters change only the in-memory row and leave it marked Modified.
            ' SaveDefaultSettings must be called to write the change to the database.
            If ValidateData() Then
                moSettings.Rows(0).Item(cFeedbankSettings.msConst_DefaultSetting_Id) = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read_Only
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Shared Property Read_Only() As Boolean
        Get
            'Set error condition as default
            Read_Only = False

            If ValidateData() AndAlso Not IsDBNull(moSettings.Rows(0).Item(cFeedbankSettings.msConst_Read_Only)) Then
                ' The value is made a string and then implicitly converted to Boolean, which
                ' accepts both stored forms. For example, an Access True gives "True" and then
                ' True, and a SQL Server 0 gives "0" and then False.
                Read_Only = "" & moSettings.Rows(0).Item(cFeedbankSettings.msConst_Read_Only)
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateData() Then
                moSettings.Rows(0).Item(cFeedbankSettings.msConst_Read_Only) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property Company_Specific
    ''' </summary>
    ''' <value>boolean</value>
    ''' <returns>boolean</returns>
    Public Shared Property Company_Specific() As Boolean
        Get
            'Set value to be returned when property is not successfully set
            Company_Specific = False
            If ValidateData() AndAlso Not IsDBNull(moSettings.Rows(0).Item(cFeedbankSettings.msConst_Company_Specific)) Then
                ' Uses the same string-to-Boolean conversion as Read_Only, so a stored 1 or True
                ' reads as True.
                Company_Specific = "" & moSettings.Rows(0).Item(cFeedbankSettings.msConst_Company_Specific)
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateData() Then
                moSettings.Rows(0).Item(cFeedbankSettings.msConst_Company_Specific) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property NoOfDaysToExpire
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    Public Shared Property NoOfDaysToExpire() As Integer
        Get
            'Set value to be returned when property is not successfully set
            NoOfDaysToExpire = 0
            If ValidateData() AndAlso Not IsDBNull(moSettings.Rows(0).Item(cFeedbankSettings.msConst_NoOfDaysToExpire)) Then
                ' The stored number goes through a string: 30 becomes "30" and then the Integer
                ' 30. A value that does not parse as a number throws from this getter, since
                ' nothing here catches it.
                NoOfDaysToExpire = "" & moSettings.Rows(0).Item(cFeedbankSettings.msConst_NoOfDaysToExpire)
            End If
        End Get
        Set(ByVal Value As Integer)
            If ValidateData() Then
                moSettings.Rows(0).Item(cFeedbankSettings.msConst_NoOfDaysToExpire) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property LockedFor_Editing
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Shared Property LockedFor_Editing() As Boolean
        Get
            'Set value to be returned when property is not successfully set
            LockedFor_Editing = False
            If ValidateData() Then
                ' AndAlso skips the conversion for DBNull, so a null column reads as False, while
                ' a stored 1 or True reads as True.
                LockedFor_Editing = Not IsDBNull(moSettings.Rows(0).Item(cFeedbankSettings.msConst_LockedFor_Editing)) AndAlso CBool("" & moSettings.Rows(0).Item(cFeedbankSettings.msConst_LockedFor_Editing))
            Else
                ' Unlike the other flags, a missing or empty table reports True here, so the
                ' settings count as locked until a row is loaded.
                LockedFor_Editing = True
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateData() Then
                moSettings.Rows(0).Item(cFeedbankSettings.msConst_LockedFor_Editing) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property DisplayNutrientSpec
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    Public Shared Property DisplayNutrientSpec() As Boolean
        Get
            'Set value to be returned when property is not successfully set
            DisplayNutrientSpec = False

            If ValidateData() Then
                If IsDBNull(moSettings.Rows(0).Item(cFeedbankSettings.msConst_Display_Nutrient_Specs)) Then
                    DisplayNutrientSpec = False
                Else
                    ' The column value is converted straight to Boolean, so SQL Server 0/1 and
                    ' Access False/True both map to the matching Boolean.
                    DisplayNutrientSpec = moSettings.Rows(0).Item(cFeedbankSettings.msConst_Display_Nutrient_Specs)
                End If
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateData() Then
                moSettings.Rows(0).Item(cFeedbankSettings.msConst_Display_Nutrient_Specs) = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property Use_Sugar_WSC
    ''' </summary>
    ''' <value>boolean</value>
    ''' <returns>boolean</returns>
    Public Shared Property Use_Sugar_WSC() As Boolean
        Get
            'Initialize default return value to False (Error encountered value)
            Use_Sugar_WSC = False

            If ValidateData() Then
                If IsDBNull(moSettings.Rows(0).Item(cFeedbankSettings.msConst_Use_Sugar_WSC)) Then
                    Use_Sugar_WSC = False
                Else
                    ' Uses the same direct Boolean conversion as DisplayNutrientSpec, with DBNull
                    ' handled above as False.
                    Use_Sugar_WSC = moSettings.Rows(0).Item(cFeedbankSettings.msConst_Use_Sugar_WSC)
                End If
            End If
        End Get
        Set(ByVal Value As Boolean)
            If ValidateData() Then
                moSettings.Rows(0).Item(cFeedbankSettings.msConst_Use_Sugar_WSC) = Value
            End If
        End Set
    End Property


    Public Shared ReadOnly Property ErrorMessage() As String
        Get
            ' msErrorMessage is assigned only on failure paths, so after a later success it still
            ' holds the earlier message.
            ErrorMessage = msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Property IsDefaultFeedbankSettingsFetched
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Shared ReadOnly Property IsDefaultFeedbankSettingsFetched() As Boolean
        Get
            ' True after any GetDefaultSettings call that opened the connection and ran the query,
            ' even if that call returned False.
            Return mbGetDefaultSettings

        End Get

    End Property
#End Region

End Class
