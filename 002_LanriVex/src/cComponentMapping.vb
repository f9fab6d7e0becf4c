' Imports and exports component mapping lists as pipe-delimited text files. Each line pairs a
' JALNENEX component with an imported component, its unit, a conversion equation and a group name.
' ImportMappingFile checks that FileNameToImport exists and parses it into moLoadTable, which
' callers read through GetComponentsToImportFromList. SaveMappingFile writes the rows of the
' DataTable given through SelectedComponentsToSaveInList to FileNameToSave in the same field
' order. Separately, indexed properties read and edit entries of the muaComponentMappings
' collection.
Option Explicit On

Imports System.IO
Imports System.Collections.ObjectModel

Imports PriroZo

Public Class cComponentMapping


    Inherits LanriVex.cChemicalComponent

    ''' <summary>
    ''' One mapping entry. Because it is a Structure, it is copied whenever it is taken out of the
    ''' collection, which is why the setters below edit a local copy and then store it back.
    ''' </summary>
    Private Structure ComponentMappingDtls
        Dim uChemicalCompDetails As cChemicalComponent.ChemicalComponentDetails
        Public iIndex As Integer
        Dim msComponentName_JALNENEX As String
        Dim msComponentUnit_JALNENEX As String
        Dim msComponentUnit_Imported As String
        Dim msComponentName_Imported As String
        Dim msComponentConversionEquation As String
        Dim mbIsMatchWith_JALNENEX As Boolean
    End Structure

    Dim moException As New cException
    Dim moGlobalGen As cGlobalGen
    ''' <summary>
    ''' Indexing of Collection(Of T) is zero-based, which matches the 0 to Count - 1 range that
    ''' ValidateIndex accepts.
    ''' </summary>
    Private muaComponentMappings As New Collection(Of ComponentMappingDtls)

    Private moSelectedComponentsToSaveInList As DataTable

    Private msFileToImport As String = ""
    Private msFileToSave As String = ""

    Private msErrorMsg As String = ""


    Private Const Const_miJALNENEXComponent As Integer = 1
    Private Const Const_miImportedComponent As Integer = 2
    Private Const Const_miImportedUnits As Integer = 3
    Private Const Const_miConversionEquation As Integer = 4

    Private Const Const_PipeSeparator As String = "|"

    Private Const Const_DTableCol_JALNENEXComponent As String = "JALNENEXComponent"

    Private Const Const_DTableCol_ImportedComponent As String = "ImportedComponent"

    Private Const Const_DTableCol_ImportedUnits As String = "ImportedUnits"

    Private Const Const_DTableCol_conversionEqn As String = "conversionEqn"

    Private Const Const_DTableCol_Index As String = "Index"
    Private Const Const_DTableCol_GrpName As String = "GrpName"

    ''' <summary>
    ''' Filled by ExtractDataFromFile and Nothing until the first non-empty import. Later imports
    ''' clear and refill this same table object, so a reference handed out earlier shows the new
    ''' rows.
    ''' </summary>
    Private moLoadTable As DataTable = Nothing



    Public WriteOnly Property FileNameToImport() As String
        Set(ByVal value As String)

            msFileToImport = value
        End Set
    End Property

    Public WriteOnly Property FileNameToSave() As String
        Set(ByVal value As String)
            msFileToSave = value

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' A Default property, so an instance can be indexed directly as obj(i). Unlike the other
    ''' indexed properties, it checks the index: when the index is out of range, the getter returns
    ''' "" and the setter does nothing.
    ''' </summary>
    Default Public Property JALNENEXComponent(ByVal iIndex As Integer) As String
        Get
            Dim sComponent As String = ""
            If ValidateIndex(iIndex) = True Then
                sComponent = muaComponentMappings.Item(iIndex).msComponentName_JALNENEX
            End If
            Return sComponent
        End Get
        Set(ByVal value As String)
            If ValidateIndex(iIndex) = True Then
                ' Assigning to a field of Item(iIndex) directly would change only a temporary copy
                ' of the structure. So the copy is edited here and then written back to its slot.
                Dim tComponent As ComponentMappingDtls = muaComponentMappings.Item(iIndex)
                tComponent.msComponentName_JALNENEX = value
                muaComponentMappings.Item(iIndex) = tComponent
            End If
        End Set
    End Property

    ReadOnly Property JALNENEXComponentUnit(ByVal iIndex As Integer)
        Get
            ' This property and those below do not check the index. An index outside 0 to Count -
            ' 1 raises the collection's ArgumentOutOfRangeException to the caller.
            Return muaComponentMappings.Item(iIndex).msComponentUnit_JALNENEX
        End Get

    End Property

    Public Property ConversionFactor(ByVal iIndex As Integer) As String
        Get
            Return muaComponentMappings.Item(iIndex).msComponentConversionEquation
        End Get
        Set(ByVal value As String)
            Dim tComponent As ComponentMappingDtls = muaComponentMappings.Item(iIndex)
            tComponent.msComponentConversionEquation = value
            muaComponentMappings.Item(iIndex) = tComponent
        End Set
    End Property

    Public Property ImportedUnit(ByVal iIndex As Integer) As String
        Get
            Return muaComponentMappings.Item(iIndex).msComponentUnit_Imported
        End Get
        Set(ByVal value As String)
            Dim tComponent As ComponentMappingDtls = muaComponentMappings.Item(iIndex)
            tComponent.msComponentUnit_Imported = value
            muaComponentMappings.Item(iIndex) = tComponent
        End Set
    End Property

    Public Property ImportedComponent(ByVal iIndex As Integer) As String
        Get
            Return muaComponentMappings.Item(iIndex).msComponentName_Imported
        End Get
        Set(ByVal value As String)
            Dim tComponent As ComponentMappingDtls = muaComponentMappings.Item(iIndex)
            tComponent.msComponentName_Imported = value
            muaComponentMappings.Item(iIndex) = tComponent
        End Set
    End Property

    ReadOnly Property IsMatchWithJALNENEX(ByVal iIndex As Integer) As String
        Get
            ' CStr of a Boolean yields the text "True" or "False".
            Return CStr(muaComponentMappings.Item(iIndex).mbIsMatchWith_JALNENEX)
        End Get

    End Property

    Public WriteOnly Property SelectedComponentsToSaveInList() As DataTable
        Set(ByVal value As DataTable)
            moSelectedComponentsToSaveInList = value
        End Set
    End Property

    Public ReadOnly Property GetComponentsToImportFromList() As DataTable
        Get
            Return moLoadTable
        End Get
    End Property

    ''' <summary>
    ''' An index is valid when 0 &lt;= iIndex &lt; Count. For example, with 3 entries, indexes 0, 1
    ''' and 2 pass, while -1 and 3 fail.
    ''' </summary>
    Private Function ValidateIndex(ByVal iIndex As Integer) As Boolean
        Dim bDataIsValid As Boolean = False

        Try

            If Not muaComponentMappings Is Nothing Then
                bDataIsValid = True
                If iIndex < 0 Or iIndex >= muaComponentMappings.Count Then
                    bDataIsValid = False
                End If
            End If


        Catch ex As Exception
            bDataIsValid = False
            moException.HandleException(ex)
        Finally
            ValidateIndex = bDataIsValid
        End Try
    End Function

    ''' <summary>
    ''' Builds the six untyped columns on the first call only. Later calls just clear the rows, so
    ''' the table object and its columns stay the same between imports. AcceptChanges then leaves
    ''' the emptied table with no pending changes.
    ''' </summary>
    Private Function CreateComponentTable()

        Try
            If moLoadTable Is Nothing Then
                moLoadTable = New DataTable


                moLoadTable.Columns.Add(New DataColumn(Const_DTableCol_JALNENEXComponent))
                moLoadTable.Columns.Add(New DataColumn(Const_DTableCol_ImportedComponent))

                moLoadTable.Columns.Add(New DataColumn(Const_DTableCol_ImportedUnits))
                moLoadTable.Columns.Add(New DataColumn(Const_DTableCol_conversionEqn))
                moLoadTable.Columns.Add(New DataColumn(Const_DTableCol_Index))

                moLoadTable.Columns.Add(New DataColumn(Const_DTableCol_GrpName))
            Else
                moLoadTable.Rows.Clear()
            End If
            moLoadTable.AcceptChanges()
        Catch ex As Exception
            moLoadTable.Clear()
            moException.HandleException(ex)
        Finally
            CreateComponentTable = moLoadTable
        End Try
    End Function


    ''' <summary>
    ''' Each line is expected as JALNENEX component|imported component|imported unit|conversion
    ''' equation|group name, the order SaveMappingFile writes.
    ''' </summary>
    Private Function ExtractDataFromFile() As Boolean
        Dim bSuccess As Boolean = False
        Dim sLineRead As String
        Dim oStreamReader As StreamReader = Nothing
        Dim aComponentInfo As String() = Nothing

        Dim iRowindex As Integer = 0

        Try
            oStreamReader = File.OpenText(msFileToImport)
            ' An empty file is not parsed: moLoadTable is left untouched and the method returns
            ' False.
            If Not oStreamReader.Peek() = -1 Then
                CreateComponentTable()
                Do While Not oStreamReader.Peek() = -1

                    sLineRead = oStreamReader.ReadLine()
                    ' Split always returns at least one element, so the Nothing check never skips
                    ' a line. A line with no pipe yields a single element and is dropped by the
                    ' length test below.
                    aComponentInfo = sLineRead.Split(CChar("|"))

                    If Not aComponentInfo Is Nothing Then


                        If aComponentInfo.Length > 1 Then
                            ' Lines with two to four fields are padded to five. The new slots are
                            ' Nothing, and "" & Nothing gives "", so missing fields become empty
                            ' strings. For example, "Na|Sodium|mg/L" gives units "mg/L" with an
                            ' empty equation and group name. Any fields beyond the fifth are
                            ' ignored.
                            If aComponentInfo.Length < 5 Then
                                ReDim Preserve aComponentInfo(4)
                            End If

                            moLoadTable.Rows.Add()
                            ' Fields 0 and 1 always exist here because the length is at least 2.
                            ' That is why they are trimmed without the "" guard used for fields 2
                            ' to 4.
                            moLoadTable.Rows.Item(iRowindex).Item(Const_DTableCol_JALNENEXComponent) = aComponentInfo(0).Trim()
                            moLoadTable.Rows.Item(iRowindex).Item(Const_DTableCol_ImportedComponent) = aComponentInfo(1).Trim()
                            moLoadTable.Rows.Item(iRowindex).Item(Const_DTableCol_ImportedUnits) = ("" & aComponentInfo(2)).Trim()
                            moLoadTable.Rows.Item(iRowindex).Item(Const_DTableCol_conversionEqn) = ("" & aComponentInfo(3)).Trim()
                            moLoadTable.Rows.Item(iRowindex).Item(Const_DTableCol_GrpName) = ("" & aComponentInfo(4)).Trim()
                            ' The Index value is not read from the file; it is the row's position,
                            ' starting at 0. Skipped lines therefore leave no gaps in the
                            ' numbering.
                            moLoadTable.Rows.Item(iRowindex).Item(Const_DTableCol_Index) = moLoadTable.Rows.Count() - 1
                            iRowindex = iRowindex + 1
                        End If

                    End If
                    ' This is set as soon as any line is read, even if every line is then skipped.
                    ' So True does not guarantee that the table has rows.
                    bSuccess = True


                Loop

            End If

            ' The Finally block closes the reader again. Closing an already closed StreamReader
            ' has no effect, and that block also releases the file when parsing throws.
            oStreamReader.Close()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            If Not oStreamReader Is Nothing Then
                oStreamReader.Close()
            End If
            oStreamReader = Nothing
            ExtractDataFromFile = bSuccess
        End Try

    End Function

    ''' <summary>
    ''' With bCreateFileForWrite True, a missing file is created empty and the result is True; an
    ''' existing file also gives True unless it has the read-only attribute. With False, the result
    ''' is simply whether the file exists. Any exception, such as an invalid path, returns False.
    ''' </summary>
    Public Function ValidateFile(ByVal bCreateFileForWrite As Boolean, ByVal sFilePath As String) As Boolean
        Dim bSuccess As Boolean = False
        Dim bIsFileCreated As Boolean = False
        Dim oFileStream As FileStream = Nothing
        Try
            oFileStream = Nothing
            If Not File.Exists(sFilePath) Then
                If bCreateFileForWrite = True Then
                    oFileStream = File.Open(sFilePath, FileMode.Create, FileAccess.ReadWrite)
                    bIsFileCreated = True
                    msErrorMsg = ""
                    bSuccess = True
                Else
                    bSuccess = False
                End If

            Else
                If bCreateFileForWrite = True Then

                    If (File.GetAttributes(sFilePath) And FileAttributes.ReadOnly) <> 0 Then
                        bSuccess = False
                    Else
                        bSuccess = True
                    End If
                Else
                    bSuccess = True
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The stream exists only when this call created the file. Closing it here releases the
            ' handle so that SaveMappingFile can reopen the same path.
            If bIsFileCreated = True Then
                oFileStream.Close()
            End If
            oFileStream = Nothing
            ValidateFile = bSuccess
        End Try
    End Function

    Public Function ImportMappingFile() As Boolean
        Dim bSuccess As Boolean = False
        Try

            If ValidateFile(False, msFileToImport) = True Then
                bSuccess = ExtractDataFromFile()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ImportMappingFile = bSuccess
        End Try
    End Function

    Public Function SaveMappingFile() As Boolean
        Dim bSuccess As Boolean = False
        Dim nRowIndex As Integer = 0
        Dim oFileStream As FileStream = Nothing
        Dim oStreamWriter As StreamWriter = Nothing
        Dim oStringBuffer As Text.StringBuilder = Nothing


        Try
            ' When FileNameToSave is blank, nothing is written and False is returned.
            If Not msFileToSave.Trim() = "" Then
                If ValidateFile(True, msFileToSave) = True Then
                    ' File.Create truncates an existing file before OpenWrite reopens it.
                    ' OpenWrite alone would leave the trailing bytes of a longer old file after
                    ' the new content.
                    oFileStream = File.Create(msFileToSave)
                    oFileStream.Close()
                    oFileStream = File.OpenWrite(msFileToSave)


                Else
                    ' Only on this path does a failed validation set a message. oFileStream stays
                    ' Nothing, so nothing is written.
                    msErrorMsg = GetLangString(48) & msFileToSave
                End If

                If Not oFileStream Is Nothing Then
                    If Not moSelectedComponentsToSaveInList Is Nothing Then

                        ' The target file has already been emptied by this point. An empty or
                        ' missing list therefore leaves an empty file and returns False.
                        If moSelectedComponentsToSaveInList.Rows.Count > 0 Then
                            oStreamWriter = New StreamWriter(oFileStream)
                            For nRowIndex = 0 To moSelectedComponentsToSaveInList.Rows.Count - 1
                                oStringBuffer = New Text.StringBuilder
                                ' The field order must match what ExtractDataFromFile reads back.
                                ' The Index column is not written, because import recomputes it
                                ' from line position. Each named column must exist in the supplied
                                ' table; otherwise Item throws and the method returns False with
                                ' the GetLangString(56) text.
                                oStringBuffer.Append("" & moSelectedComponentsToSaveInList.Rows.Item(nRowIndex).Item(Const_DTableCol_JALNENEXComponent))
                                oStringBuffer.Append("|" & moSelectedComponentsToSaveInList.Rows.Item(nRowIndex).Item(Const_DTableCol_ImportedComponent))

                                oStringBuffer.Append("|" & moSelectedComponentsToSaveInList.Rows.Item(nRowIndex).Item(Const_DTableCol_ImportedUnits))
                                oStringBuffer.Append("|" & moSelectedComponentsToSaveInList.Rows.Item(nRowIndex).Item(Const_DTableCol_conversionEqn))
                                oStringBuffer.Append("|" & moSelectedComponentsToSaveInList.Rows.Item(nRowIndex).Item(Const_DTableCol_GrpName))

                                oStreamWriter.WriteLine(oStringBuffer.ToString())

                                oStringBuffer = Nothing

                            Next

                            bSuccess = True
                        End If
                    End If
                End If

            End If
        Catch ex As Exception
            bSuccess = False
            msErrorMsg = GetLangString(56)
            moException.HandleException(ex)
        Finally
            If Not oStreamWriter Is Nothing Then
                ' Closing the StreamWriter flushes its buffered lines to the file. Without this
                ' close, the last rows might never be written.
                oStreamWriter.Close()
                oStreamWriter = Nothing
            End If
            If Not oFileStream Is Nothing Then
                oFileStream.Close()
                oFileStream = Nothing
            End If
            SaveMappingFile = bSuccess
        End Try
    End Function
End Class
