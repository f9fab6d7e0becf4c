' Stand-in for ADOX (Microsoft ADO Ext. for DDL and Security): a catalog of the tables and
' columns of an open ADODB.Connection, read through the provider's GetSchema. The column
' properties the callers set (Jet OLEDB:Allow Zero Length) have no counterpart in SQLite, so
' their values are kept on the column object.
Namespace ADOX
    Public Enum DataTypeEnum
        adWChar = 130
        adVarChar = 200
        adVarWChar = 202
    End Enum

    Public Enum ColumnAttributesEnum
        adColNullable = 2
    End Enum

    Public Class Catalog
        Public ReadOnly Property Tables As New List(Of Table)
        Private moConnection As ADODB.Connection

        Public Property ActiveConnection As ADODB.Connection
            Get
                Return moConnection
            End Get
            Set(ByVal Value As ADODB.Connection)
                Dim oColumns As DataTable = Value.moConnection.GetSchema("Columns")
                moConnection = Value
                Tables.Clear()
                For Each oRow As DataRow In Value.moConnection.GetSchema("Tables").Rows
                    Tables.Add(New Table(oRow, oColumns))
                Next
            End Set
        End Property
    End Class

    Public Class Table
        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As String
        Public ReadOnly Property Columns As New List(Of Column)

        Friend Sub New(ByVal oRow As DataRow, ByVal oColumns As DataTable)
            Name = CStr(oRow("TABLE_NAME"))
            ' SQLite says table/SYSTEM_TABLE, SQL Server BASE TABLE/VIEW; ADOX says TABLE, SYSTEM TABLE, VIEW.
            Type = UCase(CStr(oRow("TABLE_TYPE"))).Replace("BASE ", "").Replace("_", " ")
            For Each oColumn As DataRow In oColumns.Rows
                If CStr(oColumn("TABLE_NAME")) = Name Then Columns.Add(New Column(oColumn))
            Next
        End Sub
    End Class

    Public Class Column
        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As DataTypeEnum
        Public ReadOnly Property DefinedSize As Integer
        Public ReadOnly Property Attributes As ColumnAttributesEnum
        Public ReadOnly Property Properties As New Properties

        Friend Sub New(ByVal oRow As DataRow)
            Name = CStr(oRow("COLUMN_NAME"))
            ' Types the callers do not name stay 0.
            Select Case LCase(oRow("DATA_TYPE").ToString)
                Case "varchar" : Type = DataTypeEnum.adVarChar
                Case "nchar" : Type = DataTypeEnum.adWChar
                Case "nvarchar" : Type = DataTypeEnum.adVarWChar
            End Select
            If Not IsDBNull(oRow("CHARACTER_MAXIMUM_LENGTH")) Then DefinedSize = CInt(oRow("CHARACTER_MAXIMUM_LENGTH"))
            Select Case UCase(oRow("IS_NULLABLE").ToString)
                Case "TRUE", "YES" : Attributes = ColumnAttributesEnum.adColNullable
            End Select
        End Sub
    End Class

    Public Class Properties
        Private moProperties As New Dictionary(Of String, [Property])(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal sName As String) As [Property]
            Get
                If Not moProperties.ContainsKey(sName) Then moProperties.Add(sName, New [Property])
                Return moProperties(sName)
            End Get
        End Property
    End Class

    Public Class [Property]
        Public Property Value As Object
    End Class
End Namespace
