' Keeps the program settings in a shared DataTable loaded from the ProgramSettings table, and each
' property reads or writes its setting by fixed row position rather than by key.
' GetProgramSettings must run before any property is used, because the properties index
' moProgramSetting directly and it starts as Nothing. When the table is empty, loading seeds four
' default rows and saves them through SaveProgramSettings. Property setters change only the
' in-memory table, so edits reach the database only when SaveProgramSettings sends the changed
' rows.
Imports PriroZo.cDatabase
Imports PriroZo

Public Class cProgramSettings
    'Unit
    'Currency
    'Pathname
    'Lab Worked With

    Private Const msTableName As String = "ProgramSettings"
    Private Const msField_ProgramSettingId As String = "SettingID"
    Private Const msField_SettingKey As String = "SettingKey"
    Private Const msField_SettingValue As String = "SettingValue"

    Private Const msConst_Unit As String = "Unit"
    Private Const msConst_Currency As String = "Currency"
    Private Const msConst_PathName As String = "PathName"
    Private Const msConst_LabWorkedWith As String = "LabWorkedWith"

    ''' <summary>
    ''' These row positions rely on the load query returning rows ordered by SettingID 1 to 4, so
    ''' row index 0 holds SettingID 1, index 3 holds SettingID 4, and so on.
    ''' </summary>
    Private Const miMetricUnit_RowIndex As Integer = 0
    Private Const miCurrency_RowIndex As Integer = 1
    Private Const miDefaultLocation_RowIndex As Integer = 2
    Private Const miLabWorkedWith_RowIndex As Integer = 3

    Private Const msLabType_Other As String = "Other"

    Private Shared moException As New cException
    Private Shared moGlobalGen As New cGlobalGen

    Private Shared moProgramSetting As DataTable = Nothing

    Private Shared msErrorMessage As String = ""

    Private Shared mnTotalBatchWeight As Single = 0

    Public Shared Property CurrentUnit As Units
        Get
            ' A stored 1 maps to Metric_Label and a stored 2 maps to English_Label. Any other
            ' value reaches End Get with no Return, so the getter yields the default value of
            ' Units.
            If moGlobalGen.CInt1("" & moProgramSetting.Rows(miMetricUnit_RowIndex).Item(msField_SettingValue)) = "1" Then
                Return mGlobal.Units.Metric_Label
            ElseIf moGlobalGen.CInt1("" & moProgramSetting.Rows(miMetricUnit_RowIndex).Item(msField_SettingValue)) = "2" Then
                Return mGlobal.Units.English_Label
            End If
        End Get
        Set(value As Units)
            ' The enum is stored as its converted integer, and the getter recognises only 1 and 2
            ' when reading it back.
            moProgramSetting.Rows(miMetricUnit_RowIndex).Item(msField_SettingValue) = moGlobalGen.CInt1(value)
        End Set
    End Property
    Public Shared Property Currency As String
        Get
            ' Concatenating with an empty string turns a DBNull cell into an empty string, so a
            ' null value does not raise an error here.
            Return "" & moProgramSetting.Rows(miCurrency_RowIndex).Item(msField_SettingValue)
        End Get
        Set(value As String)
            moProgramSetting.Rows(miCurrency_RowIndex).Item(msField_SettingValue) = value
        End Set
    End Property
    Public Shared Property DefaultFolderLocation As String
        Get
            Return "" & moProgramSetting.Rows(miDefaultLocation_RowIndex).Item(msField_SettingValue)
        End Get
        Set(value As String)
            moProgramSetting.Rows(miDefaultLocation_RowIndex).Item(msField_SettingValue) = value
        End Set
    End Property

    'Total batch weight should be persists.
    Public Shared Property DefaultBatchWeight As Single
        Get
            ' The batch weight lives only in this shared field, so it starts at 0 in each run and
            ' SaveProgramSettings never writes it.
            Return mnTotalBatchWeight
        End Get
        Set(value As Single)
            mnTotalBatchWeight = value
        End Set
    End Property

    Public Shared Property LabWorkedWith As String
        Get
            Return "" & moProgramSetting.Rows(miLabWorkedWith_RowIndex).Item(msField_SettingValue)
        End Get
        Set(value As String)
            moProgramSetting.Rows(miLabWorkedWith_RowIndex).Item(msField_SettingValue) = value
        End Set
    End Property

    Public Shared Function GetProgramSettings() As Boolean
        ' The function returns True only from the row-count branches. A failed open, or a
        ' non-empty ErrorMsg after the read, leaves it False.
        GetProgramSettings = False

        Dim lsSQL As String = ""
        Dim lbConnectionOpen As Boolean = False

        Dim loDataRow As DataRow

        Try


            With cInit.Database
                If .OpenConnection() Then
                    lbConnectionOpen = True

                    lsSQL = "SELECT * " &
                           "FROM ProgramSettings ORDER BY " & msField_ProgramSettingId
                    moProgramSetting = .GetDataTableUsingDataReader(lsSQL, msTableName)

                    If .ErrorMsg = "" Then
                        If moProgramSetting IsNot Nothing Then
                            If moProgramSetting.Rows.Count > 0 Then
                                ' Any table with 1 to 3 rows gets a single row appended, with
                                ' SettingID 4 and value "Other". For example, 3 loaded rows make
                                ' this the row at index 3, which LabWorkedWith reads. The appended
                                ' row is not saved here, so it stays a pending change until the
                                ' next SaveProgramSettings call.
                                If moProgramSetting.Rows.Count < 4 Then
                                    loDataRow = moProgramSetting.NewRow
                                    loDataRow(msField_ProgramSettingId) = 4
                                    loDataRow(msField_SettingKey) = ""
                                    loDataRow(msField_SettingValue) = msLabType_Other
                                    moProgramSetting.Rows.Add(loDataRow)
                                    loDataRow = Nothing
                                End If
                                ' Returning from inside Try still runs Finally, and because
                                ' lbConnectionOpen is still True, Finally closes the connection.
                                Return True
                            Else
                                ' An empty table is seeded in the same order as the row index
                                ' constants: an empty unit, "$" as the currency, an empty folder
                                ' and "Other" as the lab type.
                                loDataRow = moProgramSetting.NewRow
                                loDataRow(msField_ProgramSettingId) = 1
                                loDataRow(msField_SettingKey) = ""
                                loDataRow(msField_SettingValue) = ""
                                moProgramSetting.Rows.Add(loDataRow)
                                loDataRow = Nothing

                                loDataRow = moProgramSetting.NewRow
                                loDataRow(msField_ProgramSettingId) = 2
                                loDataRow(msField_SettingKey) = ""
                                loDataRow(msField_SettingValue) = "$"
                                moProgramSetting.Rows.Add(loDataRow)
                                loDataRow = Nothing

                                loDataRow = moProgramSetting.NewRow
                                loDataRow(msField_ProgramSettingId) = 3
                                loDataRow(msField_SettingKey) = ""
                                loDataRow(msField_SettingValue) = ""
                                moProgramSetting.Rows.Add(loDataRow)
                                loDataRow = Nothing

                                loDataRow = moProgramSetting.NewRow
                                loDataRow(msField_ProgramSettingId) = 4
                                loDataRow(msField_SettingKey) = ""
                                loDataRow(msField_SettingValue) = msLabType_Other
                                moProgramSetting.Rows.Add(loDataRow)
                                loDataRow = Nothing


                                ' The save runs while lbConnectionOpen is still True, so Finally
                                ' closes this connection afterwards, and the save's result becomes
                                ' this function's result.
                                Return SaveProgramSettings()
                            End If
                        Else
                            ' This branch is reached only when the reader reports no error but
                            ' still returns no table.
                            msErrorMessage = GetLangString(80) 'Getting program settings from database failed.
                        End If
                    End If
                    .CloseConnection()
                    lbConnectionOpen = False

                Else
                    msErrorMessage = .ErrorMsg
                End If
            End With

        Catch ex As Exception
            GetProgramSettings = False
            moException.HandleException(ex)
        Finally
            ' Closes the connection when an exception or an early Return skipped the normal close.
            If lbConnectionOpen Then cInit.Database.CloseConnection()
        End Try

    End Function

    Public Shared Function SaveProgramSettings() As Boolean
        SaveProgramSettings = False

        Dim lsSQL As String = ""
        Dim lbConnectionOpen As Boolean = False

        Dim loTableChange As DataTable = Nothing

        Try

            With cInit.Database
                If .OpenConnection Then
                    lbConnectionOpen = True

                    lsSQL = "SELECT * " &
                           "FROM ProgramSettings"

                    ' GetChanges returns only added, modified or deleted rows, or Nothing when
                    ' there are none, so an unchanged table skips the database write.
                    loTableChange = moProgramSetting.GetChanges()
                    If loTableChange IsNot Nothing Then
                        If loTableChange.Rows.Count > 0 Then
                            SaveProgramSettings = .Save_To_Database(loTableChange, lsSQL)
                            ' AcceptChanges marks the rows unchanged, so the same edits are not
                            ' sent again on the next save.
                            If SaveProgramSettings Then moProgramSetting.AcceptChanges()
                        End If
                    End If

                    ' Success is judged by ErrorMsg alone. When nothing changed, or when
                    ' Save_To_Database returned False without setting ErrorMsg, the result is
                    ' still set to True.
                    If .ErrorMsg = "" Then
                        SaveProgramSettings = True
                        ' gsMasterFeedbank is added to the user's changed-file log on every call
                        ' that ends with an empty ErrorMsg, including calls that wrote nothing.
                        cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                    Else
                        msErrorMessage = GetLangString(79) 'Saving program settings to database failed.
                    End If
                    .CloseConnection()
                    lbConnectionOpen = False

                Else
                    msErrorMessage = .ErrorMsg
                End If
            End With

        Catch ex As Exception
            SaveProgramSettings = False
            moException.HandleException(ex)
        Finally
            If lbConnectionOpen Then cInit.Database.CloseConnection()
        End Try
    End Function

    ''' <summary>
    ''' Every member is Shared, so creating an instance only replaces the shared exception and
    ''' helper objects that all callers use.
    ''' </summary>
    Public Sub New()
        'initializes all object, 
        moException = New cException
        moGlobalGen = New cGlobalGen
    End Sub

End Class
