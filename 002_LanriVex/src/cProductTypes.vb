' Keeps an in-memory DataTable of ProductTypes rows and exposes each row's ID, name and default
' flag by row position. GetProductTypes loads the rows ordered by ProductTypeID, adds an Index
' column that numbers them from 0, and accepts changes so only later edits are pending.
' AddProductType and the indexed properties edit the table in memory, and SaveProductTypes sends
' the pending changes through cInit.Database. DeleteProductType instead deletes in the database at
' once, after checking that no Composite_Feeds row refers to the ID. The methods catch exceptions,
' pass them to moException and return False, mostly with ErrorMessage set from GetLangString.
Imports PriroZo.mCommonGlobals

Public Class cProductTypes

    Private moException As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    ''' <summary>
    ''' Stays Nothing until a load opens a connection; each such load replaces it, dropping any
    ''' unsaved edits.
    ''' </summary>
    Private moProductTypes As DataTable = Nothing
    Private msProductTypeIDToGet As String = ""
    Private msProductTypeToGet As String = ""
    Private miNoOfProductTypes As Integer = 0
    Private msErrorMessage As String = ""
    Private Const msProductTypeID As String = "ProductTypeID"
    Private Const msProductType As String = "ProductType"
    Private Const msIsDefault As String = "IsDefault"
    Private Const msTableName As String = "ProductTypes"
    ''' <summary>
    ''' Names the column added in memory after each load; it holds each row's position at load time
    ''' and is not read from the database.
    ''' </summary>
    Private Const msIndex As String = "Index"

    ''' <summary>
    ''' Returns the same table the class edits, not a copy, so edits made through it are also picked
    ''' up by SaveProductTypes. It is Nothing until loaded.
    ''' </summary>
    Public ReadOnly Property ProductTypesData() As DataTable
        Get
            Return moProductTypes
        End Get
    End Property
    'Get or set the product type ID of the object within the collection
    Default Public Property ProductTypeID(ByVal iProductTypeIndex As Integer) As String
        Get
            Dim sProdTypeId As String = ""
            ' An invalid position or an unloaded table reads as an empty string, and the setter
            ' ignores it; a database null also reads as an empty string.
            If ValidateIndex(iProductTypeIndex) Then
                sProdTypeId = moProductTypes.Rows(iProductTypeIndex)(msProductTypeID).ToString() & ""
            End If
            Return sProdTypeId
        End Get
        Set(ByVal value As String)
            If ValidateIndex(iProductTypeIndex) Then
               moProductTypes.Rows(iProductTypeIndex)(msProductTypeID) = value
            End If
        End Set
    End Property

    Public Property ProductType(ByVal iProductTypeIndex As Integer) As String
        Get
            Dim sProdType As String = ""
            If ValidateIndex(iProductTypeIndex) Then
                sProdType = moProductTypes.Rows(iProductTypeIndex)(msProductType).ToString() & ""
            End If
            Return sProdType
        End Get
        Set(ByVal value As String)
            If ValidateIndex(iProductTypeIndex) Then
                moProductTypes.Rows(iProductTypeIndex)(msProductType) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter converts the stored value through its string form with cBool1, and the setter
    ''' stores the Boolean directly. Nothing here clears the flag on other rows, so more than one
    ''' row can hold it.
    ''' </summary>
    Public Property IsProductTypeSetAsDefault(ByVal iProductTypeIndex As Integer) As Boolean
        Get
            Dim isDefault As Boolean = False
            If ValidateIndex(iProductTypeIndex) Then
                isDefault = moGlobalGen.cBool1("" & moProductTypes.Rows(iProductTypeIndex)(msIsDefault))
            End If
            Return isDefault
        End Get
        Set(ByVal value As Boolean)
            If ValidateIndex(iProductTypeIndex) Then
                moProductTypes.Rows(iProductTypeIndex)(msIsDefault) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when nothing is loaded, because a property that ends without a Return yields its
    ''' type's default. Rows marked deleted but not yet accepted are still counted.
    ''' </summary>
    Public ReadOnly Property NoOfProductTypes() As Integer
        Get
            If moProductTypes IsNot Nothing Then
                Return moProductTypes.Rows.Count
            End If
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property
    'The Product Type ID to retrieve
    Public WriteOnly Property ProductTypeIDToGet() As String
        Set(ByVal value As String)
            msProductTypeIDToGet = value
        End Set
    End Property
    'The Product Type to retrieve
    Public WriteOnly Property ProductTypeToGet() As String
        Set(ByVal value As String)
            msProductTypeToGet = value
        End Set
    End Property

    ''' <summary>
    ''' With bAll True every row is loaded. With False, both filter properties must be non-blank and
    ''' become exact-match conditions. If a check fails, no query runs and False is returned with
    ''' that check's message (284 both blank, 285 ID blank, 286 name blank).
    ''' </summary>
    Public Function GetProductTypes(ByVal bAll As Boolean) As Boolean


        ''------------------------------------------------------------------------------
        '//
        '// Description: By default, all Products are retrieved.
        '// Parameters : bAll:Boolean - Retrieve all the Product  
        '//
        '//----------------------------------------------------------------------
        Dim bResult As Boolean = False
        Dim sSQL As String = ""
        Dim sWhere As String = ""
        Dim iProductTypeRec As Integer = 0

        Try
            sSQL = "SELECT * FROM ProductTypes"
            ' The always-true condition lets each filter be appended with AND without testing
            ' whether a WHERE clause already exists.
            sWhere = " WHERE 1=1" 'Always evaluate to True

            If bAll Then
                sSQL &= sWhere
            Else
                If msProductTypeToGet.ToString.Trim = "" And msProductTypeIDToGet.ToString.Trim = "" Then
                    msErrorMessage = GetLangString(284)
                Else
                    bResult = True
                End If

                If bResult Then
                    If msProductTypeIDToGet.ToString.Trim = "" Then
                        msErrorMessage = GetLangString(285)
                        bResult = False
                    End If
                End If

                If bResult Then
                    If msProductTypeToGet.ToString.Trim = "" Then
                        msErrorMessage = GetLangString(286)
                        bResult = False
                    End If
                End If


                If bResult Then
                    ' Both values are known to be non-blank here, so both conditions are always
                    ' appended.
                    If msProductTypeIDToGet <> "" Then
                        sWhere &= " AND ProductTypeID =" & moGlobalGen.QuotedString(msProductTypeIDToGet, False)
                    End If
                    If msProductTypeToGet <> "" Then
                        sWhere &= " AND ProductType =" & moGlobalGen.QuotedString(msProductTypeToGet, False)
                    End If
                    sSQL &= sWhere
                Else
                    sSQL = ""
                End If
            End If

            If sSQL.Trim <> "" Then
                ' Appended only when a query was built. Sorting fixes the order, so row positions
                ' and Index values follow ascending ProductTypeID at load time.
                sSQL &= " ORDER BY ProductTypeID"
                With cInit.Database
                    If .OpenConnection Then
                        ' Assigned before the error check, so a read that reports an error still
                        ' replaces the earlier table.
                        moProductTypes = .GetDataTableUsingDataReader(sSQL, msTableName)

                        If .ErrorMsg = "" Then
                            'add the new column to the newly retrieved datatable
                            moProductTypes.Columns.Add(New DataColumn(msIndex, System.Type.GetType("System.Int32")))
                            'Set the value of the field to the index value of the table.
                            For iProductTypeRec = 0 To moProductTypes.Rows.Count - 1
                                moProductTypes.Rows(iProductTypeRec)(msIndex) = iProductTypeRec
                            Next
                            ' Marks the filled Index values and the loaded rows as unchanged, so
                            ' SaveProductTypes later sends only edits made after this point.
                            moProductTypes.AcceptChanges()
                            bResult = True
                        Else
                            bResult = False
                        End If
                        .CloseConnection()
                    End If '  /If Database.OpenConnection Then
                End With
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(287)
            bResult = False
            moException.HandleException(ex)
        Finally
            GetProductTypes = bResult
        End Try
    End Function

    ''' <summary>
    ''' The result is what Save_To_Database returns. AcceptChanges runs only when ErrorMsg is empty,
    ''' so edits stay pending after a reported error and a later call sends them again. With nothing
    ''' pending, it returns False without a message.
    ''' </summary>
    Public Function SaveProductTypes() As Boolean
        'This function saves the changed product types to the database

        Dim bResult As Boolean = False
        Dim sSQL As String = ""
        Dim oDataView As System.Data.DataTable = Nothing
        Try
            sSQL = "SELECT * FROM ProductTypes"

            ' GetChanges returns Nothing when no row was added, changed or deleted since the last
            ' AcceptChanges.
            oDataView = moProductTypes.GetChanges
            If Not (oDataView Is Nothing) Then
                If oDataView.Rows.Count > 0 Then
                    If cInit.Database.OpenConnection = True Then
                        bResult = cInit.Database.Save_To_Database(oDataView, sSQL)
                        If cInit.Database.ErrorMsg = "" Then
                            moProductTypes.AcceptChanges()
                            'add the file to the log 
                            cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                        Else
                            msErrorMessage = GetLangString(288)
                        End If
                        cInit.Database.CloseConnection()
                    Else
                        msErrorMessage = cInit.Database.ErrorMsg
                    End If

                End If
            End If
        Catch ex As Exception
            msErrorMessage = GetLangString(288)
            bResult = False
            moException.HandleException(ex)
        Finally
            oDataView = Nothing
            SaveProductTypes = bResult
        End Try
    End Function

    ''' <summary>
    ''' For an existing ID, returns False and sets iProductTypeIndex to that row's Index. For a new
    ''' ID, adds a row with an empty name and IsDefault False, returns True, and sets
    ''' iProductTypeIndex to the new row's position.
    ''' </summary>
    Public Function AddProductType(ByRef iProductTypeIndex As Integer, ByVal sProductTypeID As String) As Boolean
        Dim oFoundRows() As DataRow = Nothing
        Dim sFilter As String = ""
        Dim oNewRow As DataRow = Nothing
        Dim bResult As Boolean = False

        'Check for the product type ID to prevent duplicate entry. If not found then create new entry
        Try
            ' If this load fails, the table can stay Nothing; the Rows access below then throws,
            ' and the call returns False with message 289.
            If moProductTypes Is Nothing Then
                GetProductTypes(True)
            End If

            sFilter = "ProductTypeID=" & moGlobalGen.QuotedString(sProductTypeID, False)

            If moProductTypes.Rows.Count > 0 Then
                oFoundRows = moProductTypes.Select(sFilter)
                If oFoundRows IsNot Nothing Then
                    If oFoundRows.Length > 0 Then
                        iProductTypeIndex = moGlobalGen.CInt1("" & oFoundRows(0).Item(msIndex))
                        bResult = False
                    Else
                        bResult = True
                    End If
                End If
            Else
                bResult = True
            End If

            If bResult Then
                oNewRow = moProductTypes.NewRow
                oNewRow.Item(msProductTypeID) = sProductTypeID
                oNewRow.Item(msProductType) = ""
                oNewRow.Item(msIsDefault) = False
                ' The aggregate runs over the rows already present; the new row is not yet in the
                ' table.
                sFilter = "Index= MAX(Index)"
                oFoundRows = moProductTypes.Select(sFilter)
                If oFoundRows IsNot Nothing Then
                    If oFoundRows.Length > 0 Then
                        iProductTypeIndex = moGlobalGen.CInt1("" & oFoundRows(0).Item(msIndex))
                    Else
                    End If
                End If
                ' One above the highest Index, so rows indexed 0 to 4 give 5. With an empty table,
                ' no row matches, so the value the caller passed in plus one is used.
                oNewRow.Item(msIndex) = iProductTypeIndex + 1
                'Add the new row to the table
                moProductTypes.Rows.Add(oNewRow)
                ' The position is returned, not the Index, because the indexed properties take
                ' positions.
                iProductTypeIndex = moProductTypes.Rows.Count - 1
            End If
        Catch ex As Exception
            bResult = False
            msErrorMessage = GetLangString(289)
            moException.HandleException(ex)
        Finally
            oNewRow = Nothing
            oFoundRows = Nothing
            AddProductType = bResult
        End Try
    End Function

    ''' <summary>
    ''' Deletes in the database at once, only when IsProductTypeUsedInAnotherTable finds no
    ''' Composite_Feeds row with this ID. Returns True even when no loaded row matched.
    ''' </summary>
    Public Function DeleteProductType(ByVal sProductTypeIDtoDelete As String) As Boolean
        'Delete a product type from the collection of Product Types by its product type ID
        Dim bResult As Boolean = False
        Dim sSQL As String = ""
        Dim sFindRow As String = ""
        Dim oFoundRows() As DataRow = Nothing


        Try
            If Not IsProductTypeUsedInAnotherTable(sProductTypeIDtoDelete) Then
                sSQL = "DELETE FROM ProductTypes WHERE ProductTypeID =" & moGlobalGen.QuotedString(sProductTypeIDtoDelete, False)

                With cInit.Database
                    If .OpenConnection Then


                        .ExecuteQuery(CommandType.ExecuteNonQuery, sSQL)
                        sFindRow = "ProductTypeID=" & moGlobalGen.QuotedString(sProductTypeIDtoDelete, False)
                        If .ErrorMsg.Trim = "" Then
                            ' Memory is searched only when a table is loaded; otherwise only the
                            ' database row is removed.
                            If moProductTypes IsNot Nothing Then oFoundRows = moProductTypes.Select(sFindRow)
                            If oFoundRows IsNot Nothing Then
                                If oFoundRows.Length > 0 Then
                                    ' Delete only marks the row: it stays in Rows and in
                                    ' NoOfProductTypes, and GetChanges returns it, so the next
                                    ' SaveProductTypes passes it on as a deleted row. Reading its
                                    ' fields through the indexed properties raises
                                    ' DeletedRowInaccessibleException.
                                    oFoundRows(0).Delete()
                                    'add the file to the log 
                                    cInit.UserLog.AddChangedFileToLog(gsMasterFeedbank)
                                End If
                            End If
                            bResult = True
                        Else
                            bResult = False
                            msErrorMessage = GetLangString(290)
                        End If
                        .CloseConnection()
                    End If
                End With
            Else
                ' The message is prefixed with the blocked ID and a space.
                msErrorMessage = sProductTypeIDtoDelete & Space(1) & GetLangString(291)
                bResult = False
            End If

        Catch ex As Exception
            msErrorMessage = GetLangString(290)
            bResult = False
            moException.HandleException(ex)
        Finally
            oFoundRows = Nothing
            DeleteProductType = bResult
        End Try
    End Function

    ''' <summary>
    ''' True only for a loaded table and a position from 0 to Rows.Count - 1. With 3 rows, positions
    ''' 0 to 2 pass and 3 fails.
    ''' </summary>
    Private Function ValidateIndex(ByVal iProductTypeIndex As Integer) As Boolean
        Dim bResult As Boolean = False

        Try

            If moProductTypes IsNot Nothing Then
                bResult = True
                If iProductTypeIndex < 0 Or iProductTypeIndex >= moProductTypes.Rows.Count Then bResult = False
            End If

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            ValidateIndex = bResult
        End Try
    End Function

    ''' <summary>
    ''' Any Composite_Feeds row whose Product_Type equals the ID makes this True, which blocks
    ''' DeleteProductType.
    ''' </summary>
    Private Function IsProductTypeUsedInAnotherTable(ByVal sProductTypeIDToCheck As String) As Boolean
        Dim bResult As Boolean = False
        Dim sSql As String = ""
        Dim iRecCount As Integer = 0

        Try
            sSql = "SELECT COUNT(*) FROM Composite_Feeds WHERE Product_Type= " & moGlobalGen.QuotedString(sProductTypeIDToCheck, False)
            With cInit.Database
                If .OpenConnection Then
                    iRecCount = moGlobalGen.CInt1("" & .ExecuteQuery(CommandType.ExecuteScalar, sSql))
                    .CloseConnection()
                End If
            End With

            ' If the connection could not open, the count stays 0, and the type is reported
            ' unused. An exception also gives False.
            If iRecCount > 0 Then bResult = True

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            IsProductTypeUsedInAnotherTable = bResult
        End Try
    End Function

    ''' <summary>
    ''' Creates the helpers that every method relies on; the data table stays Nothing until
    ''' GetProductTypes or AddProductType loads it.
    ''' </summary>
    Public Sub New()
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
    End Sub

End Class
