' Applies schema changes to an Access or SQL Server database through cInit.Database, covering
' tables, columns, indexes, primary keys, foreign keys and constraints, with type names and syntax
' chosen by the database type. Most operations first probe the schema with IsTableExists,
' IsFieldExists, IsIndexExists or IsRelationExists. They then run one composed statement, read a
' non-empty cInit.Database.ErrorMsg as failure and log a localized message. Shared flags link the
' calls: mbDBInfo and mbDeleteTempFld mute log lines, mbUnique passes a result from SetProperty to
' its caller, and the cascade flags shape foreign keys. New tables start with a placeholder column
' that AddNewField drops after a real column is added.
Option Strict Off
Option Explicit On

Imports PriroZo
Imports ZenroMex


Public Class cDBCommands

#Region " Private Variables "

    ''' <summary>
    ''' Name of the placeholder column that AddNewTable writes into most new tables as the literal
    ''' DropTempFld, so the two have to match. AddNewField and CheckDBInfoExists pass this constant
    ''' to DeleteField to remove the placeholder once a real column exists.
    ''' </summary>
    Private Const msTempFld As String = "DropTempFld"

    ''' <summary>
    ''' Shared by all instances and by the shared methods. The constructor sets WriteToLog and
    ''' ShowMessage on every New, so constructing an instance changes the handling for every later
    ''' shared call. Shared methods called before any instance exists use whatever settings the
    ''' handler starts with.
    ''' </summary>
    Private Shared moException As New PriroZo.cException


    ''' <summary>
    ''' One column attribute as a name/value pair. sPropertyValue is read only for the IDENTITY
    ''' SEED, IDENTITY INCREMENT and DEFAULT entries; the other recognized names carry no value.
    ''' </summary>
    Friend Structure PropertiesOfFld
        Dim sPropertyName As String
        Dim sPropertyValue As String
    End Structure

    ''' <summary>
    ''' Appended to FOREIGN KEY statements by both AddRelation overloads as ON DELETE CASCADE and ON
    ''' UPDATE CASCADE. Because the flags are shared, a value set through DeleteCascade or
    ''' UpdateCascade stays in force for every later relation until it is set again.
    ''' </summary>
    Private Shared mbDeleteCascade As Boolean = False
    Private Shared mbUpdateCascade As Boolean = False

    ''' <summary>
    ''' Shared property list that CheckDBInfoExists hands to AddNewField for the DBINFO columns.
    ''' When it is Nothing, fGetSqlQry leaves the statement empty and AddNewField runs nothing. When
    ''' it holds one element, the columns get no attributes, since fGetSqlQry skips SetProperty for
    ''' UBound 0.
    ''' </summary>
    Friend Shared muPropertyFldArray() As PropertiesOfFld

    Private Shared msErrMsg As String
    ''' <summary>
    ''' Holds the last log text composed by any method. It is shared and not cleared at the start of
    ''' a call, so the AddRelation test for an empty value depends on what earlier calls wrote.
    ''' </summary>
    Private Shared msLogMsg As String

    ''' <summary>
    ''' Set through the DatabaseType property. It decides the DROP INDEX syntax in DeleteIndex and
    ''' the Lineno bracketing in ModifyField, AddNewField and DeleteField. The other branches read
    ''' cModifyDatabase.DatabaseType, so both have to hold the same value for the generated
    ''' statements to agree.
    ''' </summary>
    Private Shared muDatabaseType As mGlobal.EnumDatabaseType
    ''' <summary>
    ''' Set True by CheckDBInfoExists around its DBINFO work. It mutes the table-exists log in
    ''' AddNewTable and the field-exists and table-missing logs in AddNewField. It also keeps
    ''' AddNewField from reporting success for a field that already exists, which CheckDBInfoExists
    ''' relies on to add the DBKey primary key only once.
    ''' </summary>
    Private Shared mbDBInfo As Boolean
    ''' <summary>
    ''' Set True only around the DeleteField calls that remove the placeholder column. In that mode
    ''' DeleteField writes no log lines and returns False even when the drop succeeds, because its
    ''' result flag is set only inside the logging branch.
    ''' </summary>
    Private Shared mbDeleteTempFld As Boolean

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Instance property over the shared msErrMsg, so every instance reports the same value.
    ''' </summary>
    Friend ReadOnly Property ErrMessage() As String
        Get
            Return msErrMsg
        End Get
    End Property

    ''' <summary>
    ''' Feeds muDatabaseType only; branches keyed on cModifyDatabase.DatabaseType are unaffected by
    ''' this setter.
    ''' </summary>
    Friend Shared WriteOnly Property DatabaseType() As mGlobal.EnumDatabaseType
        Set(ByVal Value As mGlobal.EnumDatabaseType)
            muDatabaseType = Value
        End Set
    End Property

    Friend Shared WriteOnly Property DeleteCascade() As Boolean
        Set(ByVal Value As Boolean)
            mbDeleteCascade = Value
        End Set
    End Property

    Friend Shared WriteOnly Property UpdateCascade() As Boolean
        Set(ByVal Value As Boolean)
            mbUpdateCascade = Value
        End Set
    End Property
#End Region

#Region " Constructor "

    ''' <summary>
    ''' Configures the shared exception handler. Log writing is forced on, and message display
    ''' follows mGlobal.gbShowExceptionMessage as it stands at construction time, so a later change
    ''' to that global takes effect only with a new instance.
    ''' </summary>
    Public Sub New()
        moException.WriteToLog = True
        moException.ShowMessage = mGlobal.gbShowExceptionMessage
    End Sub

#Region " Constants "

    ''' <summary>
    ''' Type codes for SQL Server columns: fGetDataType turns them into type names and fGetSqlQry
    ''' uses them to decide whether a size is written. The numbers overlap the FldOleDb codes: 0 is
    ''' FldSql_BigInt here but FldOleDb_Empty below, and 3 is Char here but Integer below. A code
    ''' therefore means nothing without the database type in force.
    ''' </summary>
    Friend Const FldSql_BigInt As Int32 = 0
    Friend Const FldSql_Binary As Int32 = 1
    Friend Const FldSql_Bit As Int32 = 2
    Friend Const FldSql_Char As Int32 = 3
    Friend Const FldSql_DateTime As Int32 = 4
    Friend Const FldSql_Decimal As Int32 = 5
    Friend Const FldSql_Float As Int32 = 6
    Friend Const FldSql_Image As Int32 = 7
    Friend Const FldSql_Int As Int32 = 8
    Friend Const FldSql_Money As Int32 = 9
    Friend Const FldSql_NChar As Int32 = 10
    Friend Const FldSql_NText As Int32 = 11
    Friend Const FldSql_NVarChar As Int32 = 12
    Friend Const FldSql_Real As Int32 = 13
    Friend Const FldSql_SmallDateTime As Int32 = 15
    Friend Const FldSql_SmallInt As Int32 = 16
    Friend Const FldSql_SmallMoney As Int32 = 17
    Friend Const FldSql_Text As Int32 = 18
    Friend Const FldSql_Timestamp As Int32 = 19
    Friend Const FldSql_TinyInt As Int32 = 20
    Friend Const FldSql_Udt As Int32 = 29
    Friend Const FldSql_UniqueIdentifier As Int32 = 14
    Friend Const FldSql_VarBinary As Int32 = 21
    Friend Const FldSql_VarChar As Int32 = 22
    Friend Const FldSql_Variant As Int32 = 23
    Friend Const FldSql_Xml As Int32 = 25

    ''' <summary>
    ''' Type code for an Access counter column, mapped to AutoIncrement by fGetDataType and written
    ''' without a size. CheckDBInfoExists also passes this constant as the size argument, where its
    ''' value 50 becomes the column length.
    ''' </summary>
    Friend Const FldOleDb_Autoincrement As Int32 = 50

    '******

    Friend Const FldOleDb_BigInt As Int32 = 20
    ''' <summary>
    ''' Type codes for Access columns. fGetDataType maps only some of them; for the rest it returns
    ''' True with an empty name, and fGetSqlQry then logs instead of building a statement.
    ''' </summary>
    Friend Const FldOleDb_Binary As Int32 = 128
    Friend Const FldOleDb_Boolean As Int32 = 11
    Friend Const FldOleDb_BSTR As Int32 = 8
    Friend Const FldOleDb_Char As Int32 = 129
    Friend Const FldOleDb_Currency As Int32 = 6
    Friend Const FldOleDb_Date As Int32 = 7
    Friend Const FldOleDb_DBDate As Int32 = 133
    Friend Const FldOleDb_DBTime As Int32 = 134
    Friend Const FldOleDb_DBTimeStamp As Int32 = 135
    Friend Const FldOleDb_Decimal As Int32 = 14
    Friend Const FldOleDb_Double As Int32 = 5
    Friend Const FldOleDb_Empty As Int32 = 0
    Friend Const FldOleDb_Error As Int32 = 10
    Friend Const FldOleDb_FileTime As Int32 = 64
    Friend Const FldOleDb_Guid As Int32 = 72
    Friend Const FldOleDb_IDispatch As Int32 = 9
    Friend Const FldOleDb_Integer As Int32 = 3
    Friend Const FldOleDb_IUnknown As Int32 = 13
    Friend Const FldOleDb_LongVarBinary As Int32 = 205
    Friend Const FldOleDb_LongVarChar As Int32 = 201
    Friend Const FldOleDb_LongVarWChar As Int32 = 203
    Friend Const FldOleDb_Numeric As Int32 = 131
    Friend Const FldOleDb_PropVariant As Int32 = 138
    Friend Const FldOleDb_Single As Int32 = 4
    Friend Const FldOleDb_SmallInt As Int32 = 2
    Friend Const FldOleDb_TinyInt As Int32 = 16
    Friend Const FldOleDb_UnsignedBigInt As Int32 = 21
    Friend Const FldOleDb_UnsignedInt As Int32 = 19
    Friend Const FldOleDb_UnsignedSmallInt As Int32 = 18
    Friend Const FldOleDb_UnsignedTinyInt As Int32 = 17
    Friend Const FldOleDb_VarBinary As Int32 = 204
    Friend Const FldOleDb_VarChar As Int32 = 200
    Friend Const FldOleDb_Variant As Int32 = 12
    Friend Const FldOleDb_VarNumeric As Int32 = 139
    Friend Const FldOleDb_VarWChar As Int32 = 202
    Friend Const FldOleDb_WChar As Int32 = 130

    '==================== SQL Server Const. Strings ======================
    Friend Const msConst_AutoIncrement As String = "AutoIncrement"
    ''' <summary>
    ''' Type names written into the SQL. Names with an Access or Sql suffix split one logical type
    ''' between the two engines, for example Integer4 versus Int. Unsuffixed names are used by both
    ''' mappings in fGetDataType, such as Bit for FldOleDb_Boolean on Access and for FldSql_Bit on
    ''' SQL Server.
    ''' </summary>
    Friend Const msConst_BigInt As String = "BigInt"
    Friend Const msConst_Binary As String = "Binary"
    Friend Const msConst_Boolean As String = "Bit"
    Friend Const msConst_Char As String = "Char"
    Friend Const msConst_Date As String = "Date"
    Friend Const msConst_DbTimeStamp As String = "DateTime"
    Friend Const msConst_Numeric As String = "Decimal"
    Friend Const msConst_DoubleAccess As String = "Double"
    Friend Const msConst_DoubleSql As String = "Float"
    Friend Const msConst_LongVarBinaryAccess As String = "OleObject"
    Friend Const msConst_LongVarBinarySql As String = "Image"
    Friend Const msConst_IntegerAccess As String = "Integer4"
    Friend Const msConst_IntegerSql As String = "Int"
    Friend Const msConst_CurrencyAccess As String = "Currency"
    Friend Const msConst_CurrencySql As String = "Money"
    Friend Const msConst_WChar As String = "NChar"
    Friend Const msConst_LongVarWCharSql As String = "NText"
    Friend Const msConst_LongVarWCharAccess As String = "Memo"
    Friend Const msConst_VarWChar As String = "NVarChar"
    Friend Const msConst_SingleAccess As String = "Single"
    Friend Const msConst_SingleSql As String = "Real"
    Friend Const msConst_SmallIntAccess As String = "Integer2"
    Friend Const msConst_SmallIntSql As String = "SmallInt"
    Friend Const msConst_Variant As String = "Sql_Variant"
    Friend Const msConst_LongVarChar As String = "Text"
    Friend Const msConst_UnsignedTinyIntAccess As String = "Byte"
    Friend Const msConst_UnsignedTinyIntSql As String = "TinyInt"
    Friend Const msConst_GuidAccess As String = "ReplicationId"
    Friend Const msConst_GuidSql As String = "UniqueIdentifier"
    Friend Const msConst_VarBinary As String = "VarBinary"
    Friend Const msConst_VarChar As String = "VarChar"
    Friend Const msConst_LongIntegerAccess As String = "Long Integer"
    Friend Const msConst_Integer As String = "Integer"
    ''' <summary>
    ''' Compared in AddPrimaryKey with DataColumn.DataType.Name, the .NET type name. Only columns
    ''' whose type name equals String pass their MaxLength on as a size.
    ''' </summary>
    Friend Const msConst_String As String = "String"

    ''' <summary>
    ''' Set by SetProperty when a UNIQUE entry is seen on Access. ModifyField and AddNewField clear
    ''' it before building their statement and, after a successful run, call SettingUniqueProperty
    ''' to add a unique index. On SQL Server it stays False, and UNIQUE is left to the inline
    ''' keyword alone.
    ''' </summary>
    Friend Shared mbUnique As Boolean

#End Region

#End Region

#Region "DBINFO table"
    Friend Shared msDBNameInFile As String
    ''' <summary>
    ''' Filled by GetDBVersion with the DBValue of the DBVersion row, or an empty string when DBINFO
    ''' has no rows. It keeps its previous value when the dataset comes back as Nothing or the query
    ''' throws.
    ''' </summary>
    Friend Shared msDBVersion As String
    Private Const msDBINFO_TableName As String = "DBINFO"

    ''' <summary>
    ''' Makes sure the DBINFO table exists with a DBKey key column and a DBValue column, creating
    ''' what is missing. It sets mbDBInfo so existing parts are passed over without log lines, reads
    ''' any stored version into msDBVersion before touching columns, and finally drops the
    ''' placeholder column quietly. Returns True once one of the two database-type branches has run.
    ''' Returns False when the table cannot be found afterwards, when the type is neither, or when
    ''' an exception occurs before the branch ends.
    ''' </summary>
    Friend Shared Function CheckDBInfoExists() As Boolean

        Dim bReturnValue As Boolean
        Dim bResetValue As Boolean
        Dim sSqlQuery As String = ""

        Try

            bResetValue = False
            mbDBInfo = True
            ' The result of AddNewTable is ignored and IsTableExists below decides, so an existing
            ' DBINFO and a newly created one take the same path.
            AddNewTable(msDBINFO_TableName)
            If IsTableExists(msDBINFO_TableName) Then

                If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then

                    ' The version is read only when DBKey already exists, because GetDBVersion
                    ' filters on DBKey and a table created moments ago has only the placeholder
                    ' column.
                    If IsFieldExists(msDBINFO_TableName, "DBKey") Then
                        'save DBVersion if any
                        GetDBVersion()
                    End If
                    ' Under mbDBInfo, AddNewField returns False for a DBKey that already exists,
                    ' so the primary key is added only when the column was created in this call.
                    ' With FldOleDb_VarWChar, size 50 and a non-Nothing property array, the column
                    ' becomes Text(50) WITH COMPRESSION followed by the attributes.
                    If AddNewField(msDBINFO_TableName, "DBKey", cDBCommands.FldOleDb_VarWChar, cDBCommands.FldOleDb_Autoincrement, muPropertyFldArray) Then
                        AddPrimaryKey(msDBINFO_TableName, "PK_DBKey", "DBKey")
                    End If

                    ' Access maps FldOleDb_VarWChar to Text, so DBValue becomes Text(30) WITH
                    ' COMPRESSION.
                    AddNewField(msDBINFO_TableName, "DBValue", cDBCommands.FldOleDb_VarWChar, 30, muPropertyFldArray)

                    bResetValue = True

                ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then

                    If IsFieldExists(msDBINFO_TableName, "DBKey") Then
                        'save DBVersion if any
                        GetDBVersion()
                    End If
                    ' SQL Server counterpart: FldSql_VarChar with size 50 gives VarChar(50), and
                    ' again the primary key follows only a freshly created DBKey.
                    If AddNewField(msDBINFO_TableName, "DBKey", cDBCommands.FldSql_VarChar, cDBCommands.FldOleDb_Autoincrement, muPropertyFldArray) Then
                        AddPrimaryKey(msDBINFO_TableName, "PK_DBKey", "DBKey")
                    End If

                    ' FldSql_Text falls in the group of types that fGetSqlQry writes without a
                    ' size, so the 30 is not used and DBValue becomes Text.
                    AddNewField(msDBINFO_TableName, "DBValue", cDBCommands.FldSql_Text, 30, muPropertyFldArray)

                    bResetValue = True
                End If
                ' AddNewField already drops the placeholder after a successful add; this call
                ' covers the run where neither column had to be added. With mbDeleteTempFld set, a
                ' placeholder that is already gone produces no log line.
                mbDeleteTempFld = True
                DeleteField(msDBINFO_TableName, msTempFld)
                mbDeleteTempFld = False
            End If

            mbDBInfo = False
        Catch exc As Exception
            ' The Finally block assigns bResetValue again, so the value returned after an
            ' exception is whatever bResetValue held when the exception was thrown.
            bReturnValue = bResetValue
            msLogMsg = mGlobal.GetLangString(61)
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bResetValue
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Reads the stored version in two steps. A full SELECT tells whether DBINFO has any rows, and
    ''' only then is the DBValue of the DBVersion row fetched as a scalar. Option Strict Off lets
    ''' the scalar result be assigned straight to the String field.
    ''' </summary>
    Private Shared Sub GetDBVersion()

        Dim sSqlQuery As String = ""
        Dim dsDBInfo As DataSet

        Try

            sSqlQuery = "SELECT * FROM DBINFO"
            dsDBInfo = New DataSet
            dsDBInfo = cInit.Database.GetDataSet(sSqlQuery, msDBINFO_TableName)

            If Not dsDBInfo Is Nothing Then
                If dsDBInfo.Tables(0).Rows.Count > 0 Then

                    sSqlQuery = "SELECT DBValue FROM DBINFO WHERE DBKey = 'DBVersion'"
                    msDBVersion = cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteScalar, sSqlQuery)

                Else
                    msDBVersion = ""
                End If
            End If

        Catch exc As Exception
            Call moException.HandleException(exc)
        End Try

    End Sub

#End Region

#Region "PUBLIC "

    ''' <summary>
    ''' Reports whether a constraint name carries sTableName as its middle part. The table part
    ''' starts two characters after the first underscore, skipping that underscore and one more
    ''' character, and runs up to the next underscore. For FK_xOrders_Cust the first underscore is
    ''' at 3, so the part starts at 5; the next underscore is at 11, giving length 6 and the text
    ''' Orders. A name with no second underscore makes the length negative, Mid throws, and the
    ''' result stays False.
    ''' </summary>
    Private Function IsValidConstraintName(ByVal sConstraintName As String, ByVal sTableName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim sTblName As String = ""
        Dim iStartPos As Integer

        bFlagCheck = False

        Try
            iStartPos = InStr(sConstraintName, "_") + 2
            sTblName = Mid(sConstraintName, iStartPos, InStr(iStartPos, sConstraintName, "_") - iStartPos)

            If sTblName = sTableName Then
                bFlagCheck = True
            End If

        Catch exc As Exception
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Probes for a table by selecting its columns with WHERE 1=0, which returns the schema but no
    ''' rows. The table counts as existing when GetDataSet returns a dataset holding at least one
    ''' table; a query that throws is logged and returns False. The name is concatenated into the
    ''' SQL as given, so a name that needs brackets must already carry them.
    ''' </summary>
    Private Shared Function IsTableExists(ByVal sDBTableName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean

        bFlagCheck = False
        Dim bResetValue As Boolean = False
        Dim objDataSet As DataSet


        Dim sSqlQuery As String = ""

        Try

            sSqlQuery = "SELECT * FROM " & sDBTableName & " WHERE 1=0"

            objDataSet = New DataSet
            objDataSet = cInit.Database.GetDataSet(sSqlQuery, sDBTableName)

            If Not objDataSet Is Nothing Then
                If objDataSet.Tables.Count <> 0 Then
                    bFlagCheck = True
                End If
            End If
        Catch exc As Exception
            If Not bResetValue Then
                msLogMsg = mGlobal.GetLangString(62)
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            End If
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Looks a column up in the schema that a WHERE 1=0 select returns. Brackets around the name
    ''' are removed first, and column names are compared in upper case, so the match ignores case.
    ''' Returns False if the table query fails or no column matches.
    ''' </summary>
    Friend Shared Function IsFieldExists(ByVal sDBTableName As String, ByVal sField As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sSqlQuery As String
        Dim objDataSet As DataSet
        Dim bFlagCheck As Boolean

        bFlagCheck = False

        Dim ipos As New Int32
        Dim sColumnName As String = ""

        Try
            sSqlQuery = "SELECT * FROM " & sDBTableName & " WHERE 1=0"
            objDataSet = New DataSet
            objDataSet = cInit.Database.GetDataSet(sSqlQuery, sDBTableName)

            sColumnName = sField
            ' Strips brackets. For [Order Date] the opening bracket is at 1, which leaves Order
            ' Date]; its closing bracket at 11 then cuts it to Order Date. Any text before an
            ' opening bracket is dropped too.
            ipos = InStr(sField, "[")
            If ipos > 0 Then
                sColumnName = Mid(sField, ipos + 1)
            End If
            ipos = InStr(sColumnName, "]")
            If ipos > 0 Then
                sColumnName = Left(sColumnName, ipos - 1)
            End If

            If Not objDataSet Is Nothing Then
                If objDataSet.Tables.Count <> 0 Then
                    If objDataSet.Tables(0).Columns.Count <> 0 Then
                        For iFieldCount As Int32 = 0 To objDataSet.Tables(0).Columns.Count - 1 Step 1
                            If String.Compare(UCase$(objDataSet.Tables(0).Columns(iFieldCount).ColumnName), UCase$(sColumnName)) = 0 Then
                                bFlagCheck = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(63) & " " & sDBTableName
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function

#End Region

#Region " Table Defination "

    ''' <summary>
    ''' Finds an index by name in the provider schema. Access returns every index in the file from
    ''' the Indexes collection, and the name is read from INDEX_NAME. SQL Server returns the
    ''' IndexColumns collection for the table, one row per indexed column, and the name is read from
    ''' constraint_name. A first pass confirms that some row belongs to the table; a second pass
    ''' compares names in upper case and stops at the first match.
    ''' </summary>
    Private Shared Function IsIndexExists(ByVal sDBTableName As String, ByVal sIndexToCheck As String) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim bFlagCheck1 As Boolean
        bFlagCheck = False
        Dim bFlagColumnDone As Boolean = False
        Dim bFlagCheck2 As Boolean

        Dim rowColumn As DataColumn
        Dim rowRow As DataRow

        Dim dt As New DataTable
        Dim sIndexName As String = ""

        Try
            dt = New DataTable

            If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                ' New String(2) {} supplies three empty restriction values, so no filter is
                ' applied and rows for all tables come back.
                dt = cInit.Database.AccessConnection.GetSchema("Indexes", New String(2) {})
            ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                ' The restriction array puts sDBTableName in the table position, so SQL Server
                ' returns only that table's index columns.
                dt = cInit.Database.SqlConnection.GetSchema("IndexColumns", New String() {Nothing, Nothing, sDBTableName, Nothing})
            End If

            ' The TABLE_NAME column is found by scanning the column list. If no row belongs to the
            ' table, the name search below is skipped and the result stays False.
            For Each rowColumn In dt.Columns
                If Not bFlagColumnDone Then
                    If UCase$(rowColumn.ColumnName) = "TABLE_NAME" Then
                        For Each rowRow In dt.Rows
                            If UCase$("" & rowRow(rowColumn)) = UCase$(sDBTableName) Then
                                bFlagColumnDone = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                If bFlagColumnDone Then
                    Exit For
                End If
            Next

            If bFlagColumnDone Then
                For Each rowRow In dt.Rows
                    sIndexName = ""
                    If UCase$("" & rowRow("TABLE_NAME")) = UCase$(sDBTableName) Then
                        If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                            sIndexName = CStr("" & rowRow("INDEX_NAME"))
                        ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                            sIndexName = CStr("" & rowRow("constraint_name"))
                        End If
                        If UCase$(sIndexName) = UCase$(sIndexToCheck) Then
                            bFlagCheck = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' The parameterless GetSchema call returns a separate DataTable, which is emptied
            ' here; dt itself is released by setting it to Nothing.
            If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                With cInit.Database.AccessConnection.GetSchema
                    .Rows.Clear()
                    .Columns.Clear()
                    .Clear()
                End With
            ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                With cInit.Database.SqlConnection.GetSchema
                    .Rows.Clear()
                    .Columns.Clear()
                    .Clear()
                End With
            End If
            dt = Nothing
            rowColumn = Nothing
            rowRow = Nothing


        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(129) & Space(1) & sIndexToCheck & " " & mGlobal.GetLangString(66) & Space(1) & sDBTableName
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Searches for a relation by name. Access relations are looked up in the Indexes collection by
    ''' INDEX_NAME, and SQL Server ones in the ForeignKeys collection by constraint_name. A
    ''' non-empty sDBTableNameToCheck also requires TABLE_NAME to match; with the default empty
    ''' name, a match on any table counts. AddRelation calls it without a table, so a relation name
    ''' already used on any table blocks a new one.
    ''' </summary>
    Private Shared Function IsRelationExists(ByVal sRelationToCheck As String, Optional ByVal sDBTableNameToCheck As String = "") As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        bFlagCheck = False

        Dim rowColumn As DataColumn
        Dim rowRow As DataRow

        Dim dt As New DataTable
        Dim sIndexName As String = ""

        Try
            dt = New DataTable

            If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                dt = cInit.Database.AccessConnection.GetSchema("Indexes", New String(2) {})
            ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                ' The ForeignKeys collection has no INDEX_NAME column, so on SQL Server only the
                ' constraint_name branch below applies.
                dt = cInit.Database.SqlConnection.GetSchema("ForeignKeys")
            End If

            For Each rowColumn In dt.Columns
                If UCase$(rowColumn.ColumnName) = UCase$("constraint_name") Then
                    For Each rowRow In dt.Rows
                        If UCase$("" & rowRow(rowColumn)) = UCase$(sRelationToCheck) Then
                            If sDBTableNameToCheck <> "" Then
                                If UCase$("" & rowRow("TABLE_NAME")) = UCase$(sDBTableNameToCheck) Then
                                    bFlagCheck = True
                                    Exit For
                                End If
                            Else
                                bFlagCheck = True
                                Exit For
                            End If
                        End If
                    Next

                ElseIf UCase$(rowColumn.ColumnName) = UCase$("INDEX_NAME") Then
                    For Each rowRow In dt.Rows
                        If UCase$("" & rowRow(rowColumn)) = UCase$(sRelationToCheck) Then
                            If sDBTableNameToCheck <> "" Then
                                If UCase$("" & rowRow("TABLE_NAME")) = UCase$(sDBTableNameToCheck) Then
                                    bFlagCheck = True
                                    Exit For
                                End If
                            Else
                                bFlagCheck = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                If bFlagCheck Then
                    Exit For
                End If
            Next

            If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                With cInit.Database
                    .AccessConnection.GetSchema.Rows.Clear()
                    .AccessConnection.GetSchema.Columns.Clear()
                    .AccessConnection.GetSchema.Clear()
                End With
            ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                With cInit.Database
                    .SqlConnection.GetSchema.Rows.Clear()
                    .SqlConnection.GetSchema.Columns.Clear()
                    .SqlConnection.GetSchema.Clear()
                End With
            End If
            dt = Nothing
            rowColumn = Nothing
            rowRow = Nothing


        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(130) & " " & sRelationToCheck & " " & mGlobal.GetLangString(65) & sDBTableNameToCheck & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Redeclares a column as NOT NULL with the type name from fGetDataType, adding the size in
    ''' parentheses only when it is non-zero. On SQL Server, column Code of table Orders with
    ''' FldSql_VarChar and size 20 gives ALTER TABLE Orders ALTER COLUMN  Code VarChar (20) NOT
    ''' NULL. AddPrimaryKey calls it before the key is added.
    ''' </summary>
    Private Shared Sub SettingNotNullProperty(ByVal sDBTableName As String, ByVal sFldName As String, ByVal iFldDataType As Integer, ByVal iFldSize As Integer)
        Dim sSqlQuery As String = ""
        Dim sNewFldType As String = ""

        Try
            Call fGetDataType(iFldDataType, sNewFldType)
            If iFldSize = 0 Then
                sSqlQuery = "ALTER TABLE " & sDBTableName
                sSqlQuery = sSqlQuery & " ALTER COLUMN "
                sSqlQuery = sSqlQuery & " " & sFldName
                sSqlQuery = sSqlQuery & " " & sNewFldType
                sSqlQuery = sSqlQuery & " NOT NULL"
            Else
                sSqlQuery = "ALTER TABLE " & sDBTableName
                sSqlQuery = sSqlQuery & " ALTER COLUMN "
                sSqlQuery = sSqlQuery & " " & sFldName
                sSqlQuery = sSqlQuery & " " & sNewFldType
                sSqlQuery = sSqlQuery & " ("
                sSqlQuery = sSqlQuery & iFldSize
                sSqlQuery = sSqlQuery & ")"
                sSqlQuery = sSqlQuery & " NOT NULL"
            End If
            Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)

        Catch exc As Exception
            Call moException.HandleException(exc)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a type code to the SQL type name for the current database type. The return value is
    ''' inverted compared with most methods here: True means no mapping was found and sDataType is
    ''' empty, while False means sDataType holds a trimmed name. On Access, 202 gives Text and
    ''' False; on SQL Server, 14 gives UniqueIdentifier. When the database type is neither,
    ''' sDataType keeps the caller's value, so an empty incoming string still returns True.
    ''' </summary>
    Friend Shared Function fGetDataType(ByVal iConstId As Int32, ByRef sDataType As String) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean

        Try
            bFlagCheck = False
            If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                Select Case iConstId
                    Case cDBCommands.FldOleDb_Boolean
                        sDataType = msConst_Boolean
                    Case cDBCommands.FldOleDb_Currency
                        sDataType = msConst_CurrencyAccess
                    Case cDBCommands.FldOleDb_Date
                        sDataType = msConst_Date
                    Case cDBCommands.FldOleDb_Double
                        sDataType = msConst_DoubleAccess
                    Case cDBCommands.FldOleDb_Guid
                        sDataType = msConst_GuidAccess
                    Case cDBCommands.FldOleDb_Integer
                        sDataType = msConst_IntegerAccess
                    Case cDBCommands.FldOleDb_LongVarBinary
                        sDataType = msConst_LongVarBinaryAccess
                    Case cDBCommands.FldOleDb_LongVarChar
                        sDataType = msConst_LongVarChar
                    Case cDBCommands.FldOleDb_LongVarWChar
                        sDataType = cDBCommands.msConst_LongVarWCharAccess
                    Case cDBCommands.FldOleDb_Decimal
                        sDataType = msConst_Numeric
                    Case cDBCommands.FldOleDb_Single
                        sDataType = msConst_SingleAccess
                    Case cDBCommands.FldOleDb_SmallInt
                        sDataType = msConst_SmallIntAccess
                    Case cDBCommands.FldOleDb_UnsignedTinyInt
                        sDataType = msConst_UnsignedTinyIntAccess
                    ' Access writes both variable-length text codes as Text; fGetSqlQry appends
                    ' the size later.
                    Case cDBCommands.FldOleDb_VarWChar
                        sDataType = msConst_LongVarChar
                    Case cDBCommands.FldOleDb_Autoincrement
                        sDataType = msConst_AutoIncrement

                    Case Else
                        sDataType = ""
                End Select
            ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                Select Case iConstId
                    Case cDBCommands.FldSql_BigInt
                        sDataType = cDBCommands.msConst_BigInt
                    Case cDBCommands.FldSql_Binary
                        sDataType = msConst_Binary
                    Case cDBCommands.FldSql_Bit
                        sDataType = cDBCommands.msConst_Boolean
                    Case cDBCommands.FldSql_Char
                        sDataType = cDBCommands.msConst_Char
                    Case cDBCommands.FldSql_Money
                        sDataType = cDBCommands.msConst_CurrencySql
                    Case cDBCommands.FldSql_Timestamp
                        sDataType = cDBCommands.msConst_DbTimeStamp
                    Case cDBCommands.FldSql_Float
                        sDataType = cDBCommands.msConst_DoubleSql
                    Case cDBCommands.FldSql_UniqueIdentifier
                        sDataType = cDBCommands.msConst_GuidSql
                    Case cDBCommands.FldSql_Int
                        sDataType = cDBCommands.msConst_IntegerSql
                    Case cDBCommands.FldSql_Image
                        sDataType = cDBCommands.msConst_LongVarBinarySql
                    Case cDBCommands.FldSql_Text
                        sDataType = cDBCommands.msConst_LongVarChar
                    Case cDBCommands.FldSql_NText
                        sDataType = cDBCommands.msConst_LongVarWCharSql
                    Case cDBCommands.FldSql_Decimal
                        sDataType = cDBCommands.msConst_Numeric
                    Case cDBCommands.FldSql_Real
                        sDataType = cDBCommands.msConst_SingleSql
                    Case cDBCommands.FldSql_SmallInt
                        sDataType = cDBCommands.msConst_SmallIntSql
                    Case cDBCommands.FldSql_TinyInt
                        sDataType = cDBCommands.msConst_UnsignedTinyIntSql
                    Case cDBCommands.FldSql_VarBinary
                        sDataType = cDBCommands.msConst_VarBinary
                    Case cDBCommands.FldSql_VarChar
                        sDataType = cDBCommands.msConst_VarChar
                    Case cDBCommands.FldSql_Variant
                        sDataType = cDBCommands.msConst_Variant
                    Case cDBCommands.FldSql_NVarChar
                        sDataType = cDBCommands.msConst_VarWChar
                    Case cDBCommands.FldSql_NChar
                        sDataType = cDBCommands.msConst_WChar
                    Case Else
                        sDataType = ""
                End Select
            End If
            If sDataType = "" Then
                bFlagCheck = True
            Else
                sDataType = Trim(sDataType)
            End If
        Catch exc As Exception
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Builds the ADD or ALTER COLUMN statement for one column into sSql and returns True when it
    ''' did so; an unknown type code is logged and returns False. The type comes from fGetDataType,
    ''' a size in parentheses is appended only for each engine's variable-length types, and the
    ''' SetProperty text follows. On SQL Server, table Customers, field Name, FldSql_NVarChar and
    ''' size 100 give ALTER TABLE Customers ADD Name NVarChar(100), followed by any attributes.
    ''' </summary>
    Friend Shared Function fGetSqlQry(ByVal sDBTableName As String, ByVal sField As String, ByVal iFType As Int32, ByVal iFSize As Int32, ByRef sSql As String, ByVal bModifyField As Boolean, ByVal PropertyArray() As PropertiesOfFld) As Boolean

        Dim bReturnValue As Boolean
        Dim sDataType As String = ""
        Dim sAlterSql As String = ""
        Dim sPropertySql As String = ""
        Dim sLogMsg As String = ""
        Dim bFlagCheck As Boolean

        bFlagCheck = False

        Try

            bFlagCheck = False

            ' fGetDataType returns True on failure, so this branch handles an unmapped type code.
            If fGetDataType(iFType, sDataType) Then
                sLogMsg = mGlobal.GetLangString(66) & " " & sDBTableName & mGlobal.GetLangString(67)

                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & sLogMsg)

            Else
                sAlterSql = ""
                If bModifyField Then
                    sAlterSql = "ALTER TABLE " & sDBTableName & " ALTER COLUMN " & sField
                Else
                    sAlterSql = "ALTER TABLE " & sDBTableName & " ADD " & sField
                End If
                If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then

                    ' On Access, the two variable-length text codes take the size, the listed
                    ' fixed types are written bare, and the remaining listed codes add nothing
                    ' after the field name.
                    Select Case iFType
                        Case cDBCommands.FldOleDb_VarWChar, cDBCommands.FldOleDb_LongVarChar
                            sAlterSql = sAlterSql & " " & sDataType
                            sAlterSql = sAlterSql & "(" & iFSize & ")"

                        Case _
                            cDBCommands.FldOleDb_SmallInt, _
                            cDBCommands.FldOleDb_Integer, _
                            cDBCommands.FldOleDb_Single, _
                            cDBCommands.FldOleDb_Double, _
                            cDBCommands.FldOleDb_Currency, _
                            cDBCommands.FldOleDb_Date, _
                            cDBCommands.FldOleDb_Boolean, _
                            cDBCommands.FldOleDb_Decimal, _
                            cDBCommands.FldOleDb_UnsignedTinyInt, _
                            cDBCommands.FldOleDb_Autoincrement, _
                            cDBCommands.FldOleDb_LongVarWChar, _
                            cDBCommands.FldOleDb_LongVarBinary
                            sAlterSql = sAlterSql & " " & sDataType

                        Case cDBCommands.FldOleDb_BSTR

                        Case cDBCommands.FldOleDb_IDispatch

                        Case cDBCommands.FldOleDb_Error

                        Case cDBCommands.FldOleDb_Variant

                        Case cDBCommands.FldOleDb_IUnknown

                        Case 15

                        Case cDBCommands.FldOleDb_TinyInt

                        Case cDBCommands.FldOleDb_VarBinary

                    End Select

                    ' Only the two sized text types get WITH COMPRESSION, placed after the size,
                    ' so a size 50 text field reads ADD DBKey Text(50) WITH COMPRESSION.
                    If sAlterSql <> "" And (iFType = FldOleDb_VarWChar Or iFType = FldOleDb_LongVarChar) Then
                        sAlterSql = sAlterSql & " WITH COMPRESSION "
                    End If

                ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                    ' On SQL Server, fixed types are written bare, while Binary, NChar, NVarChar,
                    ' VarBinary and VarChar take the size. A code in neither list leaves only the
                    ' field name.
                    Select Case iFType

                        Case _
                            cDBCommands.FldSql_Char, _
                            cDBCommands.FldSql_UniqueIdentifier, _
                            cDBCommands.FldSql_SmallInt, _
                            cDBCommands.FldSql_Int, _
                            cDBCommands.FldSql_Bit, _
                            cDBCommands.FldSql_Decimal, _
                            cDBCommands.FldSql_Money, _
                            cDBCommands.FldSql_Float, _
                            cDBCommands.FldSql_Real, _
                            cDBCommands.FldSql_BigInt, _
                            cDBCommands.FldSql_TinyInt, _
                            cDBCommands.FldSql_Image, _
                            cDBCommands.FldSql_Text, _
                            cDBCommands.FldSql_NText, _
                            FldSql_Timestamp, _
                            cDBCommands.FldSql_Variant

                            sAlterSql = sAlterSql & " " & sDataType
                        Case _
                            cDBCommands.FldSql_Binary, _
                            cDBCommands.FldSql_NChar, _
                            cDBCommands.FldSql_NVarChar, _
                            cDBCommands.FldSql_VarBinary, _
                            cDBCommands.FldSql_VarChar

                            sAlterSql = sAlterSql & " " & sDataType
                            sAlterSql = sAlterSql & "(" & iFSize & ")"

                    End Select

                End If

                ' A Nothing property array leaves sSql untouched while the function still returns
                ' True; AddNewField checks for an empty statement before running it. A one-element
                ' array (UBound 0) means no attributes.
                If Not PropertyArray Is Nothing Then
                    If UBound(PropertyArray) <> 0 Then
                        ' Trim removes the leading space of the attribute text, which is then
                        ' joined with one space, for example ALTER TABLE T ADD Id Int IDENTITY
                        ' (1,1).
                        sPropertySql = Trim(SetProperty(PropertyArray))
                        sSql = sAlterSql & " " & sPropertySql
                    Else
                        sSql = sAlterSql
                    End If
                End If

                bFlagCheck = True
            End If

        Catch exc As Exception
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Turns the property entries into the text that follows the column type. Names are trimmed and
    ''' matched ignoring case, and unknown names are skipped. The output is concatenated in array
    ''' order, each keyword after a space.
    ''' </summary>
    Private Shared Function SetProperty(ByVal PropertiesOfFldArray() As PropertiesOfFld) As String

        Dim sReturn As String
        Dim iCount As Int32
        Dim sReturnProperty As String = ""
        Dim bIdentityFld As Boolean = False
        Dim bIdentityIncrement As Boolean = False

        ' Cleared on every call so that a UNIQUE from an earlier column does not carry over; the
        ' callers read it after this function returns.
        mbUnique = False

        Try
            ' The loop stops one short of UBound, so the last element is never read. An array with
            ' UBound 2 contributes entries 0 and 1 only, and a one-element array contributes
            ' nothing.
            For iCount = 0 To UBound(PropertiesOfFldArray) - 1

                ' Matching uses the trimmed upper-case name, but IDENTITY, NULL and NOT NULL are
                ' written with the name exactly as supplied, spacing and case included.
                Select Case Trim(UCase(PropertiesOfFldArray(iCount).sPropertyName))

                    Case "IDENTITY"
                        bIdentityFld = True
                        sReturnProperty &= " " & PropertiesOfFldArray(iCount).sPropertyName

                    ' The seed case writes the opening parenthesis and the increment case writes
                    ' the comma and the closing one, so the entries must come in the order
                    ' IDENTITY, IDENTITY SEED, IDENTITY INCREMENT.
                    Case "IDENTITY SEED"
                        sReturnProperty &= " (" & PropertiesOfFldArray(iCount).sPropertyValue

                    Case "IDENTITY INCREMENT"
                        bIdentityIncrement = True
                        ' With IDENTITY, IDENTITY SEED 1 and IDENTITY INCREMENT 1 in that order,
                        ' the text builds up as IDENTITY, then IDENTITY (1, then IDENTITY (1,1).
                        sReturnProperty &= "," & PropertiesOfFldArray(iCount).sPropertyValue & ")"

                    Case "NULL", "NOT NULL"
                        sReturnProperty &= " " & PropertiesOfFldArray(iCount).sPropertyName

                    Case "DEFAULT"
                        ' The value is written as given, so a text default has to carry its own
                        ' quotes. The trailing space is removed by the Trim in fGetSqlQry only
                        ' when DEFAULT is the last attribute.
                        sReturnProperty &= " DEFAULT " & PropertiesOfFldArray(iCount).sPropertyValue & " "

                    Case "UNIQUE"
                        sReturnProperty &= " UNIQUE"
                        ' UNIQUE is written inline on both engines. On Access the flag also makes
                        ' the caller build a unique index once the column exists.
                        If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                            mbUnique = True
                        End If
                End Select
            Next

        Catch exc As Exception
            Call moException.HandleException(exc)
        Finally
            sReturn = sReturnProperty
        End Try

        Return sReturn

    End Function
    ''' <summary>
    ''' Creates a table that does not exist yet and returns True only when the CREATE ran without an
    ''' error message. A table needs at least one column, so it is created with the placeholder
    ''' column DropTempFld, as Text(1) on Access or VARCHAR(2) on SQL Server, which AddNewField
    ''' removes after adding a real column. An existing table or an unknown database type returns
    ''' False. Provider logging is switched off for the duration and restored in Finally.
    ''' </summary>
    Friend Shared Function AddNewTable(ByVal sDBTableName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sSqlQuery As String = ""
        Dim bFlagCheck As Boolean
        Dim bFlagExecute As Boolean

        Try
            bFlagCheck = False
            bFlagExecute = False
            sSqlQuery = ""

            cInit.Database.DoNotWriteLogToLogFile = True

            If Not IsTableExists(sDBTableName) Then
                bFlagCheck = True
            Else
                bFlagCheck = False
            End If

            If bFlagCheck Then


                If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then

                    ' The table named xxxxx gets a nullable DateMod date column instead of the
                    ' placeholder, so no placeholder drop later applies to it.
                    If sDBTableName = "xxxxx" Then
                        sSqlQuery = "CREATE TABLE " & sDBTableName & "(DateMod DATE NULL)"
                    Else
                        sSqlQuery = "CREATE TABLE " & sDBTableName & "(DropTempFld " & "Text" & "(1))"
                    End If
                    bFlagExecute = True
                ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                    If sDBTableName = "xxxxx" Then
                        sSqlQuery = "CREATE TABLE " & sDBTableName & "(DateMod DATETIME NULL)"
                    Else
                        sSqlQuery = "CREATE TABLE " & sDBTableName & "(DropTempFld " & "VARCHAR" & "(2))"
                    End If
                    bFlagExecute = True
                Else
                    bFlagExecute = False
                End If

            Else
                ' Under mbDBInfo an existing table is passed over without a log line, and
                ' bFlagExecute keeps its False start value.
                If Not mbDBInfo Then
                    msLogMsg = mGlobal.GetLangString(68) & " " & sDBTableName & " " & mGlobal.GetLangString(69)
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagExecute = False
                End If
            End If

            If bFlagExecute Then
                cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)
                ' Failure is read from the provider's ErrorMsg after the call rather than from an
                ' exception; an empty message counts as success.
                If Not cInit.Database.ErrorMsg = "" Then
                    msLogMsg = mGlobal.GetLangString(70) & " " & sDBTableName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagExecute = False
                Else
                    msLogMsg = mGlobal.GetLangString(68) & " " & sDBTableName & " " & mGlobal.GetLangString(71)
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                End If

            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(72) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            cInit.Database.DoNotWriteLogToLogFile = False
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Changes the type and attributes of an existing column with ALTER COLUMN. It requires both
    ''' the table and the column to exist, brackets the name when needed, builds the statement with
    ''' fGetSqlQry in modify mode and runs it. After a successful run on Access, a UNIQUE attribute
    ''' is turned into a unique index. Returns True only when the statement ran without an error
    ''' message.
    ''' </summary>
    Friend Shared Function ModifyField(ByVal sDBTableName As String, ByVal sField As String, ByVal iFType As Int32, ByVal iFSize As Int32, ByVal PropertyArray() As PropertiesOfFld) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim bFlagExecute As Boolean
        Dim sAlterSql As String = ""

        bFlagCheck = False
        bFlagExecute = False

        Try

            If IsTableExists(sDBTableName) Then
                If IsFieldExists(sDBTableName, sField) Then
                    bFlagCheck = True
                Else
                    msLogMsg = mGlobal.GetLangString(73) & " " & sField & mGlobal.GetLangString(74) & " " & sDBTableName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagCheck = False
                End If
            Else
                msLogMsg = mGlobal.GetLangString(73) & " " & sField & mGlobal.GetLangString(75) & " " & sDBTableName & " " & mGlobal.GetLangString(38)
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                bFlagCheck = False
            End If

            If bFlagCheck Then

                mbUnique = False

                ' A name containing a space is wrapped in brackets unless it already contains an
                ' opening bracket, so [Line No] is kept as it is and Line No becomes [Line No].
                If InStr(sField, " ") <> 0 Then 'If "Name" has space in it
                    If InStr(sField, "[") = 0 Then
                        sField = "[" & sField & "]"
                    End If
                ElseIf UCase(sField) = UCase("Lineno") And muDatabaseType = mGlobal.EnumDatabaseType.Access Then
                    'If field name is Lineno then field name has to be in [] for Access, otherwise error occurs while modifing field
                    sField = "[" & sField & "]"
                End If

                ' Passing True makes fGetSqlQry write ALTER COLUMN instead of ADD.
                If fGetSqlQry(sDBTableName, sField, iFType, iFSize, sAlterSql, True, PropertyArray) Then

                    Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sAlterSql)
                    If Not cInit.Database.ErrorMsg = "" Then
                        msLogMsg = mGlobal.GetLangString(76) & " " & sField & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagExecute = False
                    Else
                        msLogMsg = mGlobal.GetLangString(78) & " " & sField & " " & mGlobal.GetLangString(79) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        If mbUnique Then
                            Call SettingUniqueProperty(sDBTableName, sField)
                        End If
                        bFlagExecute = True
                    End If
                Else
                    bFlagExecute = False
                End If
            Else
                bFlagExecute = False
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(80) & " " & sField & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Adds a column with ALTER TABLE ADD and, on success, quietly drops the placeholder column
    ''' that a new table was created with. Returns True when the column was added, and also when it
    ''' already existed outside DBINFO mode, so callers cannot tell the two apart. In DBINFO mode an
    ''' existing column returns False, as does a missing table or a failed statement.
    ''' </summary>
    Friend Shared Function AddNewField(ByVal sDBTableName As String, ByVal sField As String, ByVal iFType As Int32, ByVal iFSize As Int32, ByVal PropertyArray() As PropertiesOfFld) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim bFlagExecute As Boolean
        Dim sAlterSql As String = ""
        Dim bReturnValueTrue As Boolean = False

        bFlagCheck = False
        bFlagExecute = False

        Try
            If IsTableExists(sDBTableName) Then
                If Not IsFieldExists(sDBTableName, sField) Then
                    bFlagCheck = True
                Else
                    If Not mbDBInfo Then
                        msLogMsg = mGlobal.GetLangString(81) & " " & sField & ", " & mGlobal.GetLangString(82) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagCheck = False
                        ' Recorded separately because bFlagExecute is forced to False below;
                        ' Finally turns this flag into a True result.
                        bReturnValueTrue = True
                    End If
                End If
            Else
                If Not mbDBInfo Then
                    msLogMsg = mGlobal.GetLangString(81) & " " & sField & mGlobal.GetLangString(75) & " " & sDBTableName & " " & mGlobal.GetLangString(38)
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagCheck = False
                End If
            End If

            If bFlagCheck Then

                mbUnique = False
                ' Every name containing a space is wrapped here, and Lineno is wrapped on Access
                ' as in ModifyField.
                If InStr(sField, " ") <> 0 Then 'If "Name" has space in it
                    sField = "[" & sField & "]"
                ElseIf LCase(sField) = LCase("Lineno") And muDatabaseType = mGlobal.EnumDatabaseType.Access Then
                    'If field name is Lineno then field name has to be in [] for Access, otherwise error occurs while modifing field
                    sField = "[" & sField & "]"
                End If

                If fGetSqlQry(sDBTableName, sField, iFType, iFSize, sAlterSql, False, PropertyArray) Then
                    ' The statement is empty when the property array is Nothing. In that case
                    ' nothing runs and the result stays False.
                    If sAlterSql <> "" Then
                        Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sAlterSql)
                        If Not cInit.Database.ErrorMsg = "" Then
                            msLogMsg = mGlobal.GetLangString(81) & " " & sField & " " & mGlobal.GetLangString(84) & " " & sDBTableName & "."
                            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                            bFlagExecute = False
                        Else
                            msLogMsg = mGlobal.GetLangString(78) & " " & sField & " " & mGlobal.GetLangString(83) & " " & sDBTableName & "."
                            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                            'MODIFYING TABLE ATTRIBUTE
                            If mbUnique Then
                                Call SettingUniqueProperty(sDBTableName, sField)
                            End If
                            bFlagExecute = True
                        End If
                    End If
                Else
                    bFlagExecute = False
                End If
            Else
                bFlagExecute = False
            End If

            ' Each successful add tries the drop. Once the placeholder is gone, DeleteField finds
            ' no such column and, with mbDeleteTempFld set, neither logs nor runs SQL.
            If bFlagExecute Then
                mbDeleteTempFld = True
                DeleteField(sDBTableName, msTempFld)
                mbDeleteTempFld = False
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(85) & " " & sField & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            ' Applied in Finally, so a column that already existed reports True even if a later
            ' step threw.
            If bReturnValueTrue Then
                bFlagExecute = True
            End If
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function
    ''' <summary>
    ''' Drops a column after removing the indexes and constraints that use it. Table and column must
    ''' exist; otherwise a log line is written unless the placeholder is being dropped. Returns True
    ''' only outside placeholder mode and when DROP COLUMN produced no error message.
    ''' </summary>
    Friend Shared Function DeleteField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim bFlagExecute As Boolean
        Dim sDeleteSql As String = ""
        Dim LineNo As String = "Lineno"

        bFlagCheck = False
        bFlagExecute = False

        Try
            If IsTableExists(sTableName) Then
                If IsFieldExists(sTableName, sFieldName) Then
                    bFlagCheck = True
                Else
                    If Not mbDeleteTempFld Then
                        msLogMsg = mGlobal.GetLangString(87) & " " & sFieldName & mGlobal.GetLangString(74) & " " & sTableName
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagCheck = False
                    End If
                End If
            Else
                If Not mbDeleteTempFld Then
                    msLogMsg = mGlobal.GetLangString(87) & " " & sFieldName & mGlobal.GetLangString(75) & " " & sTableName & " " & mGlobal.GetLangString(38)
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagCheck = False
                End If
            End If

            If bFlagCheck Then

                bFlagCheck = False

                ' Runs before the name is bracketed, because the schema rows hold the bare column
                ' name. Its result is not used; it removes the indexes and constraints that would
                ' otherwise keep the engine from dropping the column.
                If CheckIndexForField(sTableName, sFieldName) Then
                    'none
                End If

                If InStr(sFieldName, " ") <> 0 Then 'If "Name" has space in it
                    sFieldName = "[" & sFieldName & "]"
                ElseIf LCase(sFieldName) = LCase(LineNo) And muDatabaseType = mGlobal.EnumDatabaseType.Access Then
                    'If field name is Lineno then field name has to be in [] for Access, otherwise error occurs while modifing field
                    sFieldName = "[" & sFieldName & "]"
                End If

                ' For example, on Access the column Lineno in table Items gives ALTER TABLE Items
                ' DROP COLUMN [Lineno].
                sDeleteSql = "ALTER TABLE " & sTableName & " DROP COLUMN " & sFieldName & ""
                Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sDeleteSql)

                ' The result flag and the log lines sit inside this test, so a placeholder drop
                ' returns False whatever the outcome.
                If Not mbDeleteTempFld Then

                    If Not cInit.Database.ErrorMsg = "" Then
                        msLogMsg = mGlobal.GetLangString(87) & " " & sFieldName & " " & mGlobal.GetLangString(88) & " " & sTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagExecute = False
                    Else
                        msLogMsg = mGlobal.GetLangString(89) & " " & sFieldName & " " & mGlobal.GetLangString(90) & " "
                        msLogMsg = msLogMsg & mGlobal.GetLangString(88) & " " & sTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagExecute = True
                    End If

                End If

            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(91) & " " & sFieldName & " " & mGlobal.GetLangString(77) & " " & sTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function

#End Region

#Region " INDEX "
    ''' <summary>
    ''' Creates a single named index after checking that the table and field exist and that no index
    ''' of that name is on the table. The name INDEX is refused with a log line, and the name
    ''' PrimaryKey is routed to AddPrimaryKey, which uses it as the constraint name. Surrounding
    ''' double quotes are removed from the field before CREATE INDEX name ON table (field) runs.
    ''' True means the statement ran without an error message.
    ''' </summary>
    Friend Shared Function AddNewIndex(ByVal sDBTableName As String, ByVal sIndexName As String, ByVal sIndexField As String) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim bFlagExecute As Boolean
        bFlagCheck = False
        bFlagExecute = False

        Try
            If IsTableExists(sDBTableName) Then
                If IsFieldExists(sDBTableName, sIndexField) Then
                    If IsIndexExists(sDBTableName, sIndexName) Then
                        bFlagCheck = False
                        msLogMsg = mGlobal.GetLangString(92) & " " & sIndexName & mGlobal.GetLangString(93) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagCheck = False
                    Else
                        bFlagCheck = True
                    End If
                Else
                    msLogMsg = mGlobal.GetLangString(92) & " " & sIndexName & mGlobal.GetLangString(94) & " " & sIndexField & " " & mGlobal.GetLangString(95) & " " & sDBTableName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagCheck = False
                End If
            Else
                msLogMsg = mGlobal.GetLangString(92) & " " & sIndexName
                msLogMsg = msLogMsg & " " & mGlobal.GetLangString(68) & " " & sDBTableName & " " & mGlobal.GetLangString(38)
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                bFlagCheck = False
            End If

            If bFlagCheck Then
                If Trim(UCase(sIndexName)) = Trim(UCase("INDEX")) Then
                    bFlagCheck = False
                    msLogMsg = mGlobal.GetLangString(128) & " " & sIndexName & " " & mGlobal.GetLangString(131) & " " & sDBTableName & " " & mGlobal.GetLangString(98) & " " & sIndexField
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                End If
            End If

            If bFlagCheck Then
                If UCase(sIndexName) = UCase("PrimaryKey") Then
                    If AddPrimaryKey(sDBTableName, sIndexName, sIndexField) Then
                        bFlagExecute = True
                    End If
                Else
                    ' Quote stripping: "Code" loses its first quote to give Code" of length 5, and
                    ' because its quote sits at position 5 the last character is dropped too,
                    ' giving Code. A field with only an opening quote keeps the rest unchanged.
                    If InStr(sIndexField, Chr(34)) = 1 Then
                        sIndexField = Mid(sIndexField, 2)
                        If InStr(sIndexField, Chr(34)) = Len(sIndexField) Then
                            sIndexField = Left(sIndexField, Len(sIndexField) - 1)
                        End If
                    End If

                    Dim sSqlQuery As String
                    sSqlQuery = "CREATE INDEX " & sIndexName

                    sSqlQuery = sSqlQuery & " ON " & sDBTableName & " (" & sIndexField & ")"

                    Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)

                    If Not cInit.Database.ErrorMsg = "" Then
                        bFlagExecute = False
                        msLogMsg = mGlobal.GetLangString(92) & " " & sIndexName & mGlobal.GetLangString(93) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    Else
                        bFlagExecute = True
                        msLogMsg = mGlobal.GetLangString(95) & " " & sIndexName & " " & mGlobal.GetLangString(96) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    End If
                End If
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(97) & " " & sIndexName & " " & mGlobal.GetLangString(98) & " " & sIndexField & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Drops an index that IsIndexExists finds on the table, using DROP INDEX name ON table on
    ''' Access and DROP INDEX table.name on SQL Server, chosen by muDatabaseType. A failed drop is
    ''' logged on Access only; on SQL Server it just returns False. CheckIndexForField then tries
    ''' DeleteConstraint, which covers indexes that belong to a primary key or unique constraint.
    ''' </summary>
    Friend Shared Function DeleteIndex(ByVal sTableName As String, ByVal sIndexName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim sDeleteSql As String = ""
        bFlagCheck = False

        Try
            If IsTableExists(sTableName) Then
                If IsIndexExists(sTableName, sIndexName) Then
                    bFlagCheck = True
                End If

                If bFlagCheck Then
                    If muDatabaseType = mGlobal.EnumDatabaseType.Access Then
                        sDeleteSql = "DROP INDEX " & sIndexName & " ON " & sTableName
                    ElseIf muDatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                        sDeleteSql = "DROP INDEX " & sTableName & "." & sIndexName
                    End If

                    Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sDeleteSql)
                    If Not cInit.Database.ErrorMsg = "" Then
                        If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                            msLogMsg = mGlobal.GetLangString(100) & " " & sIndexName & " " & mGlobal.GetLangString(77) & " " & sTableName & "."
                            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        End If
                        bFlagCheck = False
                    Else
                        msLogMsg = mGlobal.GetLangString(95) & " " & sIndexName & " " & mGlobal.GetLangString(90) & " "
                        msLogMsg = msLogMsg & mGlobal.GetLangString(88) & " " & sTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagCheck = True
                    End If
                Else
                    msLogMsg = mGlobal.GetLangString(95) & " " & sIndexName & " " & mGlobal.GetLangString(99) & " " & sTableName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagCheck = False
                End If
            Else
                msLogMsg = mGlobal.GetLangString(100) & " " & sIndexName & " " & mGlobal.GetLangString(77) & " " & sTableName
                msLogMsg = msLogMsg & " " & mGlobal.GetLangString(101) & " " & sTableName & " " & mGlobal.GetLangString(38)
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                bFlagCheck = False
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(102) & " " & sIndexName & " " & mGlobal.GetLangString(77) & " " & sTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function

#End Region

#Region " PRIMARY KEY "
    ''' <summary>
    ''' Adds a primary key constraint on one column or on a comma-separated list. It reads the
    ''' table's columns with a WHERE 1=0 select and makes each listed column it finds NOT NULL
    ''' through SettingNotNullProperty. It then wraps each name in brackets and runs ALTER TABLE ...
    ''' ADD CONSTRAINT name PRIMARY KEY(...). A single column must be found in the table or no key
    ''' is attempted, while a list is attempted even if some names do not match. Returns True only
    ''' when the final statement produced no error message.
    ''' </summary>
    Friend Shared Function AddPrimaryKey(ByVal sDBTableName As String, ByVal sPKName As String, ByVal sPKField As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sSqlQuery As String = ""
        Dim bFlagCheck As Boolean = False
        Dim rsTemp As New DataSet
        Dim sDataType As String = ""
        Dim iFieldDataType As Int32
        Dim iFieldSize As Int32
        Dim bFoundField As Boolean = False

        Dim sSplitValue() As String = Nothing

        ' Names are stored from index 1 and element 0 stays empty, so Length 1 means a single
        ' column and Length 3 means two.
        ReDim sSplitValue(0)

        Try

            bFlagCheck = False
            cInit.Database.DoNotWriteLogToLogFile = True

            'used GetDataSet instead of OpenRecordSet
            If IsTableExists(sDBTableName) Then
                Dim tmpParameter As String

                sSqlQuery = "SELECT * FROM " & sDBTableName & " WHERE 1=0"
                rsTemp = New DataSet
                rsTemp = cInit.Database.GetDataSet(sSqlQuery, sDBTableName)

                If Not (rsTemp Is Nothing) Then
                    Dim iTmpPos As Integer
                    iTmpPos = InStr(sPKField, ",")
                    If iTmpPos > 0 Then

                        Dim sPrimarySplit As String
                        Dim lp As Integer
                        sPrimarySplit = sPKField
                        lp = 0

                        Dim iPos As Integer
                        ' Splits on commas without trimming: A,B stores A and then B, while A, B
                        ' stores A and " B", which later becomes [ B] in the key. A trailing comma
                        ' adds no empty entry.
                        Do While sPrimarySplit <> ""
                            iPos = 0
                            iPos = InStr(sPrimarySplit, ",")
                            If iPos > 0 Then
                                lp = lp + 1
                                ReDim Preserve sSplitValue(lp)
                                sSplitValue(lp) = Mid$(sPrimarySplit, 1, iPos - 1)
                                tmpParameter = Mid$(sPrimarySplit, iPos + 1)
                                sPrimarySplit = tmpParameter
                            Else
                                If sPrimarySplit <> "" Then
                                    lp = lp + 1
                                    ReDim Preserve sSplitValue(lp)
                                    sSplitValue(lp) = Mid$(sPrimarySplit, 1)
                                    sPrimarySplit = ""
                                End If
                            End If
                        Loop
                        If sSplitValue.Length > 1 Then
                            bFoundField = True
                        End If
                        ' SQL Server refuses a primary key on a column that allows nulls, so each
                        ' key column is made NOT NULL on its own, as a single-column key is below.
                        For lp = 1 To sSplitValue.Length - 1
                            For Each oColumn As DataColumn In rsTemp.Tables(0).Columns
                                If UCase$(oColumn.ColumnName) = UCase(sSplitValue(lp)) Then
                                    ' The type code comes from cModifyDatabase.GetDataType applied
                                    ' to the .NET type name. Only String columns pass their
                                    ' MaxLength as the size; other columns pass 0, so no size is
                                    ' written.
                                    Call SettingNotNullProperty(sDBTableName, sSplitValue(lp), cModifyDatabase.GetDataType(oColumn.DataType.Name), If(oColumn.DataType.Name.Equals(msConst_String), oColumn.MaxLength, 0))
                                    Exit For
                                End If
                            Next
                        Next
                    Else
                        Dim iSearch As Int16

                        ' bFoundField is reset on every non-matching column and set on the match,
                        ' after which the loop exits, so it ends True only when the column is in
                        ' the table.
                        For iSearch = 0 To rsTemp.Tables(0).Columns.Count - 1
                            If UCase$(rsTemp.Tables(0).Columns(iSearch).ColumnName) = UCase(sPKField) Then
                                sDataType = rsTemp.Tables(0).Columns(iSearch).DataType.Name
                                iFieldDataType = cModifyDatabase.GetDataType(sDataType)
                                If sDataType.Equals(msConst_String) Then
                                    iFieldSize = rsTemp.Tables(0).Columns(iSearch).MaxLength
                                End If
                                bFoundField = True
                                Exit For
                            Else
                                bFoundField = False
                            End If
                        Next
                    End If

                End If
                rsTemp = Nothing
                If bFoundField Then

                    'PROBLEM IN SQL SERVER IF Primary key FIELD ALLOWS NULL VALUE
                    If sSplitValue.Length = 1 Then
                        Call SettingNotNullProperty(sDBTableName, sPKField, iFieldDataType, iFieldSize)
                    End If

                    If InStr(sPKField, Chr(34)) = 1 Then
                        sPKField = Mid(sPKField, 2)
                        If InStr(sPKField, Chr(34)) = Len(sPKField) Then
                            sPKField = Left(sPKField, Len(sPKField) - 1)
                        End If
                    End If

                    ' Builds the bracketed column list, so A,B gives [A], [B] and the statement
                    ' reads ALTER TABLE T ADD CONSTRAINT PK_T PRIMARY KEY([A], [B]).
                    If sSplitValue.Length > 1 Then
                        Dim sTempParameter As String
                        Dim lp As Integer
                        sTempParameter = ""
                        For lp = 1 To sSplitValue.Length - 1
                            If sTempParameter = "" Then
                                sTempParameter = "[" & sSplitValue(lp) & "]"
                            Else
                                sTempParameter = sTempParameter & ", [" & sSplitValue(lp) & "]"
                            End If
                        Next lp
                        sPKField = sTempParameter
                    Else
                        sPKField = "[" & sPKField & "]"
                    End If

                    sSqlQuery = "ALTER TABLE " & sDBTableName
                    sSqlQuery = sSqlQuery & " ADD CONSTRAINT "
                    sSqlQuery = sSqlQuery & sPKName
                    sSqlQuery = sSqlQuery & " PRIMARY KEY("
                    sSqlQuery = sSqlQuery & sPKField
                    sSqlQuery = sSqlQuery & ")"

                    Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)
                    If Not cInit.Database.ErrorMsg = "" Then
                        bFlagCheck = False
                        msLogMsg = mGlobal.GetLangString(103) & " " & sPKName & " " & mGlobal.GetLangString(98) & " "
                        msLogMsg = msLogMsg & sPKField & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    Else
                        bFlagCheck = True
                        msLogMsg = mGlobal.GetLangString(104) & " " & sPKName & " " & mGlobal.GetLangString(105) & " "
                        msLogMsg = msLogMsg & sPKField & " " & mGlobal.GetLangString(66) & " " & sDBTableName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    End If
                Else
                    msLogMsg = mGlobal.GetLangString(106) & " " & sPKField & " " & mGlobal.GetLangString(107) & " "
                    msLogMsg = msLogMsg & sDBTableName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                End If

            Else
                msLogMsg = mGlobal.GetLangString(106) & " " & sPKField & " " & mGlobal.GetLangString(75)
                msLogMsg = msLogMsg & " " & sDBTableName & " " & mGlobal.GetLangString(38)
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(108) & " " & sPKName & " " & mGlobal.GetLangString(98) & " " & sPKField & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            cInit.Database.DoNotWriteLogToLogFile = False
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function

#End Region

    ''' <summary>
    ''' Tries to drop each index and constraint that the schema lists for the column, and returns
    ''' True if any drop succeeded. It reads the same schema collections as IsIndexExists and
    ''' confirms that some row belongs to the table. For each row whose COLUMN_NAME and TABLE_NAME
    ''' match, it takes INDEX_NAME on Access or constraint_name on SQL Server and tries DeleteIndex,
    ''' falling back to DeleteConstraint on SQL Server.
    ''' </summary>
    Private Shared Function CheckIndexForField(ByVal sDBTableName As String, ByVal sFieldName As String) As Boolean
        'Check if any index with given field name, if yes then delete the index
        Dim bReturnValue As Boolean
        Dim bFlagCheck As Boolean
        Dim sDeleteSql As String = ""
        bFlagCheck = False

        Dim dt As New DataTable
        Dim bFlagColumnDone As Boolean
        Dim rowColumn As DataColumn
        Dim rowRow As DataRow = Nothing

        Try

            bFlagCheck = False
            sDeleteSql = ""

            If IsTableExists(sDBTableName) Then
                If IsFieldExists(sDBTableName, sFieldName) Then

                    dt = New DataTable
                    If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                        dt = cInit.Database.AccessConnection.GetSchema("Indexes", New String(2) {})
                    ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                        dt = cInit.Database.SqlConnection.GetSchema("IndexColumns", New String() {Nothing, Nothing, sDBTableName, Nothing})
                    End If
                    bFlagColumnDone = False

                    For Each rowColumn In dt.Columns
                        If Not bFlagColumnDone Then
                            If UCase$(rowColumn.ColumnName) = "TABLE_NAME" Then
                                For Each rowRow In dt.Rows
                                    If Not bFlagColumnDone Then
                                        If UCase$("" & rowRow(rowColumn)) = UCase$(sDBTableName) Then
                                            bFlagColumnDone = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                        If bFlagColumnDone Then
                            Exit For
                        End If
                    Next

                    If bFlagColumnDone Then

                        ' Columns are visited in schema order. The COLUMN_NAME branch scans all
                        ' rows, while the constraint_name branch looks at the row left in rowRow
                        ' by the previous loops.
                        For Each rowColumn In dt.Columns
                            If UCase$(rowColumn.ColumnName) = UCase$("COLUMN_NAME") Then
                                For Each rowRow In dt.Rows
                                    sDeleteSql = ""
                                    ' Matching on both table and column matters for Access, whose
                                    ' Indexes collection covers the whole file.
                                    If UCase$("" & rowRow(rowColumn)) = UCase$(sFieldName) And UCase$("" & rowRow("TABLE_NAME")) = UCase$(sDBTableName) Then
                                        If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.Access Then
                                            sDeleteSql = CStr("" & rowRow("INDEX_NAME"))
                                        ElseIf cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                                            sDeleteSql = CStr("" & rowRow("constraint_name"))
                                        End If
                                        If sDeleteSql <> "" Then
                                            If DeleteIndex(sDBTableName, sDeleteSql) Then
                                                bFlagCheck = True
                                            Else
                                                'OTHER SERVERS, EXCEPT MSSql7.0/QSA
                                                If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                                                    If DeleteConstraint(sDBTableName, sDeleteSql) Then
                                                        bFlagCheck = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                        sDeleteSql = ""
                                    End If
                                Next

                            ElseIf UCase$(rowColumn.ColumnName) = UCase$("constraint_name") Then

                                If UCase$("" & rowRow("TABLE_NAME")) = UCase$(sDBTableName) Then
                                    If UCase$("" & rowRow("COLUMN_NAME")) = UCase$(sFieldName) Then
                                        sDeleteSql = CStr("" & rowRow("constraint_name"))
                                        If sDeleteSql <> "" Then
                                            If DeleteIndex(sDBTableName, sDeleteSql) Then
                                                bFlagCheck = True
                                            Else
                                                'OTHER SERVERS, EXCEPT MSSql7.0/QSA
                                                If cModifyDatabase.DatabaseType = mGlobal.EnumDatabaseType.SqlServer Then
                                                    If DeleteConstraint(sDBTableName, sDeleteSql) Then
                                                        bFlagCheck = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(109) & " " & sFieldName & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Adds a unique index named after the column itself, for example CREATE UNIQUE INDEX Code ON
    ''' Orders (Code); a bracketed name such as [Line No] appears bracketed in both places. It is
    ''' called after ModifyField or AddNewField succeeded with a UNIQUE attribute on Access.
    ''' </summary>
    Friend Shared Sub SettingUniqueProperty(ByVal sTbName As String, ByVal sFldName As String)
        Dim sSql As String
        Try
            sSql = "CREATE UNIQUE INDEX " & sFldName
            sSql = sSql & " ON "
            sSql = sSql & sTbName
            sSql = sSql & " ("
            sSql = sSql & sFldName
            sSql = sSql & ")"
            Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSql)

        Catch exc As Exception
            Call moException.HandleException(exc)
        End Try
    End Sub


#Region " TABLE "
    ''' <summary>
    ''' Drops a table that IsTableExists finds and returns True only when DROP TABLE produced no
    ''' error message; a missing table is logged and returns False.
    ''' </summary>
    Friend Shared Function DropTable(ByVal sDBTableName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sSqlQuery As String
        Dim bFlagExecute As Boolean
        bFlagExecute = False

        Try

            If IsTableExists(sDBTableName) Then

                sSqlQuery = "DROP TABLE " & sDBTableName

                Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)
                If Not cInit.Database.ErrorMsg = "" Then
                    bFlagExecute = False
                    msLogMsg = mGlobal.GetLangString(110) & " " & sDBTableName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                Else
                    bFlagExecute = True
                    msLogMsg = mGlobal.GetLangString(68) & " " & sDBTableName & " " & mGlobal.GetLangString(90)
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                End If

            Else
                bFlagExecute = False
                msLogMsg = mGlobal.GetLangString(68) & " " & sDBTableName & " " & mGlobal.GetLangString(111)
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(112) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function

#End Region

#Region " RELATION "

    ''' <summary>
    ''' Drops a named relation with ALTER TABLE ... DROP CONSTRAINT. The name is accepted if
    ''' IsIndexExists finds it on the table, or else if IsRelationExists finds it for that table; a
    ''' name found by neither is logged and nothing runs. Returns True only when the drop produced
    ''' no error message.
    ''' </summary>
    Friend Shared Function DeleteRelation(ByVal sRelName As String, ByVal sTblName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sDltRelSql As String
        Dim bFlagCheck As Boolean
        bFlagCheck = False

        Try
            sDltRelSql = ""

            If IsTableExists(sTblName) Then
                If IsIndexExists(sTblName, sRelName) Then
                    bFlagCheck = True
                Else
                    If IsRelationExists(sRelName, sTblName) Then
                        bFlagCheck = True
                    End If
                End If

                If bFlagCheck Then

                    bFlagCheck = False

                    sDltRelSql = "ALTER TABLE " & sTblName
                    sDltRelSql = sDltRelSql + " DROP CONSTRAINT " & sRelName

                    Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sDltRelSql)
                    If Not cInit.Database.ErrorMsg = "" Then
                        bFlagCheck = False
                        msLogMsg = mGlobal.GetLangString(113) & " " & sRelName
                        msLogMsg = msLogMsg & " " & mGlobal.GetLangString(66) & " " & sTblName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    Else
                        bFlagCheck = True
                        msLogMsg = mGlobal.GetLangString(114) & " " & sRelName & " " & mGlobal.GetLangString(90) & " "
                        msLogMsg = msLogMsg & mGlobal.GetLangString(66) & " " & sTblName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    End If
                Else
                    msLogMsg = mGlobal.GetLangString(115) & " " & sRelName & mGlobal.GetLangString(116)
                    msLogMsg = msLogMsg & " " & mGlobal.GetLangString(66) & " " & sTblName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                End If

            Else
                bFlagCheck = False
                msLogMsg = mGlobal.GetLangString(113) & " " & sRelName & mGlobal.GetLangString(75) & " " & sTblName & " " & mGlobal.GetLangString(51)
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(117) & " " & sRelName & " " & mGlobal.GetLangString(77) & " " & sTblName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagCheck
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Adds a multi-column foreign key from sTblName to sPrimaryTblName. The two field arrays must
    ''' have the same length and are paired by position, each pair needs existing tables and fields,
    ''' and the relation name must not exist on any table. The names are joined with commas, so
    ''' Id,Ver on Orders and OrdId,OrdVer on Lines give ALTER TABLE Lines Add CONSTRAINT name
    ''' FOREIGN KEY (OrdId,OrdVer) REFERENCES Orders (Id,Ver), plus cascade clauses from the shared
    ''' flags.
    ''' </summary>
    Friend Shared Function AddRelation(ByVal sRelationName As String, ByVal sPrimaryTblName As String, ByVal sTblName As String, ByVal sPrimaryTblField() As String, ByVal sTblField() As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sSqlQuery As String
        Dim bFlagExecute As Boolean
        Dim bReturnValue2 As Boolean
        Dim iCount As Integer
        Dim iCount2 As Integer
        Dim sField As String = ""
        Dim sPrimaryField As String = ""

        Try
            ' iCount2 is set only when the lengths match. Otherwise the loop and the statement are
            ' skipped, and the result is False.
            If sPrimaryTblField.Length = sTblField.Length Then
                iCount2 = sPrimaryTblField.Length
                bReturnValue2 = True
            Else
                bReturnValue2 = False
            End If

            If bReturnValue2 Then
                For iCount = 0 To iCount2 - 1
                    If IsTableExists(sPrimaryTblName) Then
                        If IsFieldExists(sPrimaryTblName, sPrimaryTblField(iCount)) Then
                            bReturnValue2 = True
                        Else
                            bReturnValue2 = False
                            Exit For
                        End If
                    Else
                        bReturnValue2 = False
                        Exit For
                    End If

                    If bReturnValue2 Then
                        If IsTableExists(sTblName) Then
                            If IsFieldExists(sTblName, sTblField(iCount)) Then
                                bReturnValue2 = True
                            Else
                                bReturnValue2 = False
                                Exit For
                            End If
                        Else
                            bReturnValue2 = False
                            Exit For
                        End If
                    End If

                    If bReturnValue2 Then
                        ' IsRelationExists runs without a table filter on every pass of the loop.
                        ' A name found anywhere stops the loop, and no statement is built.
                        If IsRelationExists(sRelationName) Then
                            bReturnValue2 = False
                            msLogMsg = mGlobal.GetLangString(132) & Space(1) & sRelationName & Space(1) & mGlobal.GetLangString(133)
                            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                            Exit For
                        Else
                            bReturnValue2 = True
                        End If
                    End If

                    If iCount <> 0 Then
                        sPrimaryField = sPrimaryField & "," & sPrimaryTblField(iCount)
                        sField = sField & "," & sTblField(iCount)
                    Else
                        sPrimaryField = sPrimaryTblField(iCount)
                        sField = sTblField(iCount)
                    End If
                Next iCount

                If bReturnValue2 Then
                    sSqlQuery = ""

                    sSqlQuery = "ALTER TABLE " & sTblName
                    sSqlQuery = sSqlQuery + " Add CONSTRAINT " & sRelationName
                    sSqlQuery = sSqlQuery & " FOREIGN KEY ("
                    sSqlQuery = sSqlQuery & sField
                    sSqlQuery = sSqlQuery & ") REFERENCES " & sPrimaryTblName & " (" & sPrimaryField & ")"
                    If mbDeleteCascade Then
                        sSqlQuery = sSqlQuery & " ON DELETE CASCADE"
                    End If
                    If mbUpdateCascade Then
                        sSqlQuery = sSqlQuery & " ON UPDATE CASCADE "
                    End If

                    Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)
                    If Not cInit.Database.ErrorMsg = "" Then
                        msLogMsg = mGlobal.GetLangString(118) & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName & "."
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                        bFlagExecute = False
                    Else
                        bFlagExecute = True
                        msLogMsg = mGlobal.GetLangString(120) & " " & sRelationName & " " & mGlobal.GetLangString(96)
                        msLogMsg = msLogMsg & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName
                        Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    End If
                End If
            End If

            ' The generic failure line is written only while msLogMsg is empty, that is, only if
            ' nothing has been composed into the shared buffer since the class was first used.
            If Not bFlagExecute And msLogMsg = "" Then
                msLogMsg = mGlobal.GetLangString(121) & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                bFlagExecute = False
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(122) & " " & sRelationName & " " & mGlobal.GetLangString(123) & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function

    ''' <summary>
    ''' Single-column form of AddRelation. It runs the same existence checks on both tables and
    ''' fields, refuses a relation name that exists on any table, and builds the same statement with
    ''' one column on each side, for example FOREIGN KEY (CustId) REFERENCES Customers (Id).
    ''' </summary>
    Friend Shared Function AddRelation(ByVal sRelationName As String, ByVal sPrimaryTblName As String, ByVal sTblName As String, ByVal sPrimaryTblField As String, ByVal sTblField As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sSqlQuery As String
        Dim bFlagCheck As Boolean
        bFlagCheck = False
        Dim bFlagExecute As Boolean
        bFlagExecute = False

        Try
            If IsTableExists(sPrimaryTblName) Then
                If IsFieldExists(sPrimaryTblName, sPrimaryTblField) Then
                    bFlagCheck = True
                Else
                    bFlagCheck = False
                End If
            Else
                bFlagCheck = False
            End If

            If bFlagCheck Then
                If IsTableExists(sTblName) Then
                    If IsFieldExists(sTblName, sTblField) Then
                        bFlagCheck = True
                    Else
                        bFlagCheck = False
                    End If
                Else
                    bFlagCheck = False
                End If
            End If

            If bFlagCheck Then
                If IsRelationExists(sRelationName) Then
                    bFlagCheck = False
                    msLogMsg = mGlobal.GetLangString(132) & Space(1) & sRelationName & Space(1) & mGlobal.GetLangString(133)
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                Else
                    bFlagCheck = True
                End If
            End If

            If bFlagCheck Then
                sSqlQuery = ""

                sSqlQuery = "ALTER TABLE " & sTblName
                sSqlQuery = sSqlQuery + " Add CONSTRAINT " & sRelationName
                sSqlQuery = sSqlQuery & " FOREIGN KEY ("
                sSqlQuery = sSqlQuery & sTblField
                sSqlQuery = sSqlQuery & ") REFERENCES " & sPrimaryTblName & " (" & sPrimaryTblField & ")"
                If mbDeleteCascade Then
                    sSqlQuery = sSqlQuery & " ON DELETE CASCADE"
                End If
                If mbUpdateCascade Then
                    sSqlQuery = sSqlQuery & " ON UPDATE CASCADE "
                End If

                Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)
                If Not cInit.Database.ErrorMsg = "" Then
                    msLogMsg = mGlobal.GetLangString(118) & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName & "."
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                    bFlagExecute = False
                Else
                    bFlagExecute = True
                    msLogMsg = mGlobal.GetLangString(120) & " " & sRelationName & " " & mGlobal.GetLangString(96)
                    msLogMsg = msLogMsg & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName
                    Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                End If
            End If

            If Not bFlagExecute And msLogMsg = "" Then
                msLogMsg = mGlobal.GetLangString(121) & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                bFlagExecute = False
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(122) & " " & sRelationName & " " & mGlobal.GetLangString(123) & " " & sPrimaryTblName & " " & mGlobal.GetLangString(119) & " " & sTblName
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function

#End Region

#Region "Constraint"

    ''' <summary>
    ''' Drops a constraint by name with no existence check. The second argument is used as the
    ''' constraint name, which is how CheckIndexForField passes it. Returns True when the statement
    ''' produced no error message.
    ''' </summary>
    Friend Shared Function DeleteConstraint(ByVal sDBTableName As String, ByVal sFieldName As String) As Boolean

        Dim bReturnValue As Boolean
        Dim sSqlQuery As String = ""
        Dim bFlagExecute As Boolean
        bFlagExecute = False

        Try

            sSqlQuery = "ALTER TABLE " & sDBTableName
            sSqlQuery = sSqlQuery & " DROP CONSTRAINT " & sFieldName
            Call cInit.Database.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSqlQuery)
            If Not cInit.Database.ErrorMsg = "" Then
                msLogMsg = mGlobal.GetLangString(124) & " " & sFieldName & " " & mGlobal.GetLangString(77) & " " & sDBTableName & "."
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                bFlagExecute = False
            Else
                msLogMsg = mGlobal.GetLangString(125) & " " & sFieldName & " " & mGlobal.GetLangString(90) & " "
                msLogMsg = msLogMsg & mGlobal.GetLangString(66) & " " & sDBTableName
                Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & vbTab & msLogMsg)
                bFlagExecute = True
            End If

        Catch exc As Exception
            msLogMsg = mGlobal.GetLangString(126) & " " & sFieldName & " " & mGlobal.GetLangString(66) & " " & sDBTableName & "."
            Call mGlobal.WriteToLog(cModifyDatabase.mihFile, vbTab & msLogMsg)
            Call moException.HandleException(exc)
        Finally
            bReturnValue = bFlagExecute
        End Try

        Return bReturnValue

    End Function


#End Region

End Class
