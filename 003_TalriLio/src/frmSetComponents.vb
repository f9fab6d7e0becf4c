''' <summary>
''' Edits a mapping from each grid row's component to an imported code, unit and conversion
''' equation, and loads and saves these mappings as .FBM files through mocComponentMapping. Load
''' builds the seven grid columns, fills the rows and reloads the file path remembered in config for
''' the current mapping target (XF1 or XML), so MappingFileFor must be set before the form is shown.
''' Key handlers on the cell editor mark rows in the hidden Select column and set mbChangesMade.
''' Every save path (toolbar, Clear and closing) runs ValidateControls, then ValidateEquation, then
''' SaveMapping, which writes only the marked rows. All methods address cells by fixed column
''' position, so LoadGrid's column order is shared state for the whole form.
''' </summary>
Public Class frmSetComponents

#Region "Declarations"
#Region "Common_Objects"

    ''' <summary>
    ''' Created by InitializeCommonObjects at the start of Load and used by the Catch blocks to
    ''' report exceptions. DestroyCommonObjects sets it back to Nothing when the form closes after a
    ''' save prompt.
    ''' </summary>
    Private moexception As PriroZo.cException = Nothing
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private mocComponentMapping As LanriVex.cComponentMapping = Nothing
    Private moExpSolver As TORTANO.C_ExpressionSolving = Nothing
    ''' <summary>
    ''' Set True by MapKeyDown and MapKeyPress. Set False after a successful toolbar save, by
    ''' ClearMapping, and by MapKeyUp when the grid has become empty. FormClosing and
    ''' tsbClearMapping_Click offer to save only while it is True.
    ''' </summary>
    Private mbChangesMade As Boolean = False
    ''' <summary>
    ''' Path of the current mapping file. Callers assign it before calling ReadDataFromFile, which
    ''' imports from this field rather than from its parameter. SelectAndLoadSetup uses its folder
    ''' as the dialog's start folder.
    ''' </summary>
    Private msFilePath As String = ""
    ''' <summary>
    ''' Holds the message from the last failed validation, equation check or file operation. The
    ''' methods that set it return False, and their callers display it.
    ''' </summary>
    Private msErrorMessage As String = ""
    Private mbClickHeader As Boolean = False

#End Region

#Region "TabPagesDetails"

    Private Structure TabPageDetails
        Dim StartRowIndex As Integer
        Dim EndRowIndex As Integer
    End Structure


#End Region

#Region "dataGridView_TabPages"

    Private muGroupPageDetails As System.Collections.ObjectModel.Collection(Of TabPageDetails)

    Private miGeneral_TabIndex As Integer = 0
    Private miPRT_TabIndex As Integer = 0
    Private miCHO_TabIndex As Integer = 0
    Private miFAT_TabIndex As Integer = 0
    Private miAA_TabIndex As Integer = 0
    Private miIDS_PRT_TabIndex As Integer = 0
    Private miIDS_FA_TabIndex As Integer = 0
    Private miRATES_TabIndex As Integer = 0
    Private miAdditives_TabIndex As Integer = 0
    Private miBioAvails_TabIndex As Integer = 0
    Private miMinerals_TabIndex As Integer = 0
    Private miVitamines_TabIndex As Integer = 0
    Private miOprtimzes_TabIndex As Integer = 0
    Private miIDigest_TabIndex As Integer = 0
    Private miMisc_TabIndex As Integer = 0

    Private miGenenral_GrpRow As Integer
    Private miMineral_GrpRow As Integer
    Private miVitamin_GrpRow As Integer
    Private miAA_GrpRow As Integer
    Private miFAT_GrpRow As Integer
    Private miRates_GrpRow As Integer
    Private miBioAvails_GrpRow As Integer
    Private miIDS_PRT_GrpRow As Integer
    Private miIDS_FA_GrpRow As Integer
    Private miIDigest_GrpRow As Integer
    Private miMisc_GrpRow As Integer


#End Region

#Region "Mapping_For"
    ''' <summary>
    ''' Chooses between the XF1 and XML behaviour. It decides which config key holds the last file,
    ''' whether imported codes must be numeric and at most four characters, and how
    ''' IsMappingComponentExists matches equation variables.
    ''' </summary>
    Private muMappingFileFor As mGlobal.MappingFor

    ''' <summary>
    ''' Can only be set from outside the form. Load, the validation methods and the key handlers
    ''' read the backing field, so it has to be assigned before the form loads.
    ''' </summary>
    Friend WriteOnly Property MappingFileFor() As mGlobal.MappingFor
        Set(ByVal value As mGlobal.MappingFor)
            muMappingFileFor = value
        End Set
    End Property

#End Region

#Region "Constants"
    ''' <summary>
    ''' Cell indexes used across this form. They must match the order in which LoadGrid adds its
    ''' columns: 0 is the hidden "match" column, 1 the JALNENEX component, 2 its unit, 3 the
    ''' imported component, 4 the imported unit, 5 the conversion equation and 6 the hidden "Select"
    ''' flag.
    ''' </summary>
    Private Const Const_miJALNENEXComponent As Integer = 1
    Private Const Const_miJALNENEXUnits As Integer = 2
    Private Const Const_miImportedComponent As Integer = 3
    Private Const Const_miImportedUnits As Integer = 4
    Private Const Const_miConversionEquation As Integer = 5
    Private Const Const_miSelectChanged As Integer = 6

    'Data Table Custom Colums
    Private Const Const_DTableCol_JALNENEXComponent As String = "JALNENEXComponent"
    Private Const Const_DTableCol_ImportedComponent As String = "ImportedComponent"
    Private Const Const_DTableCol_ImportedUnits As String = "ImportedUnits"
    Private Const Const_DTableCol_conversionEqn As String = "conversionEqn"
    ''' <summary>
    ''' Index and GrpName exist only in the table SaveMapping builds. Index keeps the grid row
    ''' position so that row's Select flag can be reset after a successful save, and GrpName carries
    ''' the row's Tag.
    ''' </summary>
    Private Const Const_DTableCol_Index As String = "Index"
    Private Const Const_DTableCol_GrpName As String = "GrpName"

#End Region

#Region "Report_Constants"

    ''' <summary>
    ''' A new instance is assigned on every GenerateReport call.
    ''' </summary>
    Private WithEvents moReport As ElsaNix.cReport
    ''' <summary>
    ''' GenerateReport matches these against the names in moReport.Sections, so they must equal the
    ''' section names the report returns. A section with any other name is started and ended without
    ''' content.
    ''' </summary>
    Private Const msSection_MappingFile As String = "MappingFile"
    Private Const msSection_MappingDetailsDetails As String = "MappingDetails"
    Private Const msSection_MappingRptHeader As String = "PageHeader"
    Private Const msSection_RptHeader As String = "ReportHeader"
    Private Const msSection_RptFooter As String = "ReportFooter"

    ''' <summary>
    ''' Config keys holding the last saved or loaded mapping file, one per mapping target.
    ''' GetLastMappingFile reads them, and SaveMapping and ReadDataFromFile write them.
    ''' </summary>
    Private Const msLastXF1MappingFile As String = "LastXF1MappingFile"
    Private Const msLastXMLMappingFile As String = "LastXMLMappingFile"

#End Region

#End Region

#Region " Set Forms Properties "

    ''' <summary>
    ''' Called from Load before any grid work. The window reuses the main screen's icon and has no
    ''' minimise box.
    ''' </summary>
    Private Sub SetFormProperties()
        Try
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Icon = frmMainScreen.Icon
            MinimizeBox = False
            MaximizeBox = True
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

#Region "InitSubs"
    ''' <summary>
    ''' Called outside Load's Try block, because the Catch blocks throughout the form need
    ''' moexception to exist.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moexception = New PriroZo.cException()
        moGlobalGen = New PriroZo.cGlobalGen
        mocComponentMapping = New LanriVex.cComponentMapping
        ' The solver is created with an empty expression; SolveEquation assigns the expression to
        ' check on each call.
        moExpSolver = New TORTANO.C_ExpressionSolving("")
        moExpSolver.AllowBlankSpaces = True
    End Sub

    ''' <summary>
    ''' Called only from FormClosing when there were unsaved changes and the user either declined to
    ''' save or saved successfully.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
        mocComponentMapping = Nothing
        moExpSolver = Nothing
    End Sub
#End Region

#Region "Display Grid"

    ''' <summary>this procedure loads the grid</summary>
    ''' <remarks></remarks>
    Private Sub LoadGrid()

        ' Decides whether the imported code, unit and equation columns can be edited.
        Dim bOnlyToView As Boolean = False

        Try
            ' gsPermissions(8) equal to 2 makes the grid view-only and hides Save. Otherwise
            ' gsPermissions(11) equal to 3 allows editing and shows Save. When neither holds, the
            ' columns stay editable and Save keeps its current visibility.
            If gsPermissions(8) = 2 Then

                bOnlyToView = True
                tsbSaveMapping.Visible = False

            ElseIf gsPermissions(11) = 3 Then

                bOnlyToView = False
                tsbSaveMapping.Visible = True

            End If

            ' Clearing first keeps repeated calls from duplicating columns. The Add order below
            ' fixes indexes 0 to 6, which the Const_mi constants and the literal Cells(n) indexes
            ' elsewhere depend on.
            grdComponentMap.Columns.Clear()

            Dim miMatchesColumn As New DataGridViewTextBoxColumn
            miMatchesColumn.Name = "match"
            miMatchesColumn.HeaderText = GetLangString(266)
            miMatchesColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            miMatchesColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            miMatchesColumn.Width = 70
            miMatchesColumn.ReadOnly = True
            miMatchesColumn.Visible = False
            grdComponentMap.Columns.Add(miMatchesColumn)
            miMatchesColumn = Nothing


            Dim miJALNENEXColumn As New DataGridViewTextBoxColumn
            miJALNENEXColumn.Name = Const_DTableCol_JALNENEXComponent
            miJALNENEXColumn.HeaderText = GetLangString(267)
            miJALNENEXColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            miJALNENEXColumn.Width = 190
            miJALNENEXColumn.ReadOnly = True
            grdComponentMap.Columns.Add(miJALNENEXColumn)
            miJALNENEXColumn = Nothing


            Dim miUnitColumn As New DataGridViewTextBoxColumn
            miUnitColumn.Name = "JALNENEXComponentUnit"
            miUnitColumn.HeaderText = GetLangString(271)
            miUnitColumn.Width = 75
            miUnitColumn.ReadOnly = True
            miUnitColumn.SortMode = DataGridViewColumnSortMode.NotSortable

            grdComponentMap.Columns.Add(miUnitColumn)
            miUnitColumn = Nothing

            ' Index 3 holds the imported code. ValidateControls checks it for duplicates and, for
            ' XF1, for a numeric value. IsMappingComponentExists matches equation variables
            ' against it, and ValidateEquation puts it in front of equations that start with an
            ' operator.
            Dim miCustomColumn As New DataGridViewTextBoxColumn
            miCustomColumn.Name = Const_DTableCol_ImportedComponent
            miCustomColumn.HeaderText = GetLangString(268)
            miCustomColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            miCustomColumn.Width = 100
            miCustomColumn.ReadOnly = bOnlyToView
            grdComponentMap.Columns.Add(miCustomColumn)
            miCustomColumn = Nothing

            Dim miUnitsColumn As New DataGridViewTextBoxColumn
            miUnitsColumn.Name = Const_DTableCol_ImportedUnits
            miUnitsColumn.HeaderText = GetLangString(269)
            miUnitsColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            miUnitsColumn.Width = 75
            miUnitsColumn.ReadOnly = bOnlyToView
            grdComponentMap.Columns.Add(miUnitsColumn)
            miUnitsColumn = Nothing

            ' Index 5 holds the equation. A blank equation is saved as "0", and a loaded "0" is
            ' shown blank again.
            Dim miConversion As New DataGridViewTextBoxColumn
            miConversion.Name = Const_DTableCol_conversionEqn
            miConversion.HeaderText = GetLangString(270)
            miConversion.SortMode = DataGridViewColumnSortMode.NotSortable
            miConversion.Width = 140
            miConversion.ReadOnly = bOnlyToView
            grdComponentMap.Columns.Add(miConversion)
            miConversion = Nothing

            ' Index 6 is hidden. True marks a row to be written by SaveMapping and checked by
            ' ValidateEquation. The key handlers and ReadDataFromFile set it, and SaveMapping
            ' resets it after saving.
            Dim mcCheckBoxColumn As New DataGridViewCheckBoxColumn
            mcCheckBoxColumn.Name = "Select"
            mcCheckBoxColumn.HeaderText = "Select"
            mcCheckBoxColumn.Width = 75
            mcCheckBoxColumn.Visible = False
            mcCheckBoxColumn.SortMode = DataGridViewColumnSortMode.NotSortable

            grdComponentMap.Columns.Add(mcCheckBoxColumn)
            mcCheckBoxColumn = Nothing

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

#Region "Buttonstatus"

    ''' <summary>
    ''' The arguments map in order to Save, Clear, Print and Select setup. For example, typing sets
    ''' (True, True, False, False): Save and Clear work, but printing and loading another file wait
    ''' until the edit is saved or cleared.
    ''' </summary>
    Private Sub SetButtonStatus(ByVal bSave As Boolean, ByVal bClear As Boolean, ByVal bPrint As Boolean, ByVal bSelectSetup As Boolean)

        Try
            tsbSaveMapping.Enabled = bSave
            tsbClearMapping.Enabled = bClear
            tsbPrintMapping.Enabled = bPrint
            btnSelectSetup.Enabled = bSelectSetup

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region


#Region "GetLastMapig"
    ''' <summary>
    ''' Getting and setting the last opened mapping file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetLastMappingFile()

        Dim sFilePath As String = ""

        Try
            ' Reads the remembered path for the current target. An empty path or a missing file
            ' leaves the grid untouched and the buttons as Load set them.
            If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then
                mGlobal.GetKeyValueFromConfig(msLastXF1MappingFile, sFilePath)
            Else
                mGlobal.GetKeyValueFromConfig(msLastXMLMappingFile, sFilePath)
            End If

            If sFilePath.Trim <> "" Then

                If System.IO.File.Exists(sFilePath) Then

                    lblFilePath.Text = sFilePath
                    ' msFilePath has to be set before ReadDataFromFile, which imports from the
                    ' field.
                    msFilePath = sFilePath

                    ' On a failed or rejected load, only Select setup stays enabled.
                    If ReadDataFromFile(msFilePath) Then
                        lblFilePath.Text = msFilePath

                        SetButtonStatus(True, True, True, True)
                    End If

                End If

            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

    Private Sub frmSetComponents_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitializeCommonObjects()

        Try

            'Set the Form Properties 
            SetFormProperties()
            LoadFromLanguageFile()
            ' LoadGrid must run before the rows are filled. GetLastMappingFile later matches file
            ' entries against column 1 of the existing grid rows.
            LoadGrid()
            SetComponentGrid(grdComponentMap, True, False, True, False)

            Dim dt As DataTable = Nothing
            ShowJALNENEXComponents(dt)
            AddHandler grdComponentMap.CellContentClick, AddressOf HandleRowClickEvent
            AddHandler grdComponentMap.CellMouseMove, AddressOf HandleGridMouseHoverEvent

            ' The form starts with only Select setup enabled. GetLastMappingFile enables all four
            ' buttons if the remembered file loads.
            SetButtonStatus(False, False, False, True)

            GetLastMappingFile()

            ' For XF1 only, the note combines language strings 649 and 719. String 649 is also the
            ' message ValidateControls shows for a rejected XF1 code.
            If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then
                lblStatus.Visible = True
                lblStatus.Text = "Note:" & Space(1) & GetLangString(649) & " " & GetLangString(719)
            Else
                lblStatus.Visible = False
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub


#Region "HandleFormClosingEvent"

    Private Sub frmSetComponents_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Dim VResult As DialogResult = DialogResult.OK

        Try
            ' The prompt appears only while changes are unsaved; otherwise the form closes without
            ' touching the common objects.
            If mbChangesMade Then
                VResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNo)

                If VResult = Windows.Forms.DialogResult.Cancel Then

                    e.Cancel = True

                ElseIf VResult = Windows.Forms.DialogResult.No Then

                    e.Cancel = False

                    DestroyCommonObjects()

                ElseIf VResult = Windows.Forms.DialogResult.Yes Then
                    ' Yes runs the same validate-then-save chain as the Save button. A failed
                    ' check shows msErrorMessage, and a failed or cancelled save keeps the form
                    ' open.
                    If ValidateControls() Then
                        If ValidateEquation() Then
                            ' If the save dialog is cancelled, SaveMapping returns False and the
                            ' form stays open.
                            If SaveMapping() Then
                                DestroyCommonObjects()
                            Else
                                e.Cancel = True
                            End If
                        Else
                            MsgBox(msErrorMessage, MsgBoxStyle.Critical, gsMessageBox_Title)
                            e.Cancel = True

                        End If
                    Else
                        MsgBox(msErrorMessage, MsgBoxStyle.Critical, gsMessageBox_Title)
                        e.Cancel = True

                    End If
                End If
            Else
                e.Cancel = False

            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Builds a new, empty six-column table on every call. SaveMapping fills it with one row per
    ''' marked grid row and passes it to the mapping object. The component, imported component,
    ''' units and equation column names match the grid column names set in LoadGrid.
    ''' </summary>
    Public Function GetCloneTable() As DataTable

        Dim oDataTable As DataTable = Nothing

        Try
            If oDataTable Is Nothing Then
                '## Create No Mapping Details Table if Its Nothing
                oDataTable = New DataTable
                oDataTable.Columns.Add(New DataColumn(Const_DTableCol_JALNENEXComponent))
                oDataTable.Columns.Add(New DataColumn(Const_DTableCol_ImportedComponent))
                oDataTable.Columns.Add(New DataColumn(Const_DTableCol_ImportedUnits))
                oDataTable.Columns.Add(New DataColumn(Const_DTableCol_conversionEqn))
                oDataTable.Columns.Add(New DataColumn(Const_DTableCol_Index))
                oDataTable.Columns.Add(New DataColumn(Const_DTableCol_GrpName))

            End If

            oDataTable.AcceptChanges()

        Catch ex As Exception
            oDataTable.Clear()
            moexception.HandleException(ex)
        Finally
            GetCloneTable = oDataTable
        End Try

    End Function

#Region "SaveMapping"

    Private Function SaveMapping() As Boolean

        Dim bAns As Boolean = False
        Dim sFilePath As String = ""
        Dim oResult As DialogResult
        Dim iRow As Integer = 0, miIndex As Integer

        Dim oSaveFileDialog As SaveFileDialog = Nothing
        Dim oTempClone As DataTable = Nothing
        Dim oDataRow As DataRow = Nothing

        Try
            ' Collects the rows to write. A grid row is copied only when its hidden Select cell is
            ' True, so unmarked rows are left out of the file.
            oTempClone = GetCloneTable()

            For iRow = 0 To grdComponentMap.RowCount - 1

                If grdComponentMap.Rows(iRow).Cells(Const_miSelectChanged).Value = True Then
                    oDataRow = oTempClone.NewRow

                    ' The row showing language string 712 is stored under the CHO_peNDF constant
                    ' rather than its displayed text. ReadDataFromFile applies the same
                    ' substitution when matching, so save and load agree.
                    If grdComponentMap.Rows(iRow).Cells(1).EditedFormattedValue = GetLangString(712) Then
                        oDataRow(Const_DTableCol_JALNENEXComponent) = LanriVex.cConstantsChemcalComponents.CHO_peNDF
                    Else
                        oDataRow(Const_DTableCol_JALNENEXComponent) = "" & grdComponentMap.Rows(iRow).Cells(1).EditedFormattedValue
                    End If

                    oDataRow(Const_DTableCol_ImportedComponent) = "" & grdComponentMap.Rows(iRow).Cells(Const_miImportedComponent).EditedFormattedValue
                    oDataRow(Const_DTableCol_ImportedUnits) = "" & grdComponentMap.Rows(iRow).Cells(Const_miImportedUnits).EditedFormattedValue

                    oDataRow(Const_DTableCol_ImportedUnits) = "" & grdComponentMap.Rows(iRow).Cells(Const_miImportedUnits).EditedFormattedValue

                    ' Empty equations are written as "0"; ReadDataFromFile turns "0" back into an
                    ' empty cell.
                    If grdComponentMap.Rows(iRow).Cells(Const_miConversionEquation).EditedFormattedValue = "" Then
                        oDataRow(Const_DTableCol_conversionEqn) = "0"
                    Else
                        oDataRow(Const_DTableCol_conversionEqn) = "" & grdComponentMap.Rows(iRow).Cells(Const_miConversionEquation).EditedFormattedValue
                    End If

                    ' Stored as text and converted back to Integer after the save, to find the row
                    ' whose Select flag is reset.
                    oDataRow(Const_DTableCol_Index) = "" & grdComponentMap.Rows(iRow).Index

                    ' Concatenating with "" turns a missing Tag into an empty string.
                    oDataRow(Const_DTableCol_GrpName) = "" & grdComponentMap.Rows.Item(iRow).Tag

                    oTempClone.Rows.Add(oDataRow)

                End If

            Next

            ' Offers only *.FBM files, starting in the application folder.
            oSaveFileDialog = New System.Windows.Forms.SaveFileDialog()

            With oSaveFileDialog
                .Title = GetLangString(287)
                .InitialDirectory = Application.StartupPath
                .Filter = "FBM Mapping Files (*.FBM)|*.FBM"

                oResult = .ShowDialog

                If oResult = System.Windows.Forms.DialogResult.OK Then

                    sFilePath = .FileName

                    ' The path and the filled table are handed to the mapping object.
                    ' SaveMappingFile's result decides whether the rows are unmarked and the path
                    ' remembered.
                    mocComponentMapping.FileNameToSave = sFilePath
                    mocComponentMapping.SelectedComponentsToSaveInList = oTempClone

                    If mocComponentMapping.SaveMappingFile Then
                        ' Each saved row's Select flag is reset through its stored Index, so a
                        ' later save skips that row until a key handler or a load marks it again.
                        For i = 0 To oTempClone.Rows.Count - 1
                            miIndex = oTempClone.Rows(i).Item(Const_DTableCol_Index)
                            grdComponentMap.Rows(miIndex).Cells(6).Value = False

                        Next i
                        ' The saved path becomes the remembered file for the current target, which
                        ' GetLastMappingFile reloads the next time the form opens.
                        If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then
                            mGlobal.SaveKeyToConfig(msLastXF1MappingFile, sFilePath)
                        Else
                            mGlobal.SaveKeyToConfig(msLastXMLMappingFile, sFilePath)
                        End If
                        lblFilePath.Text = sFilePath
                        bAns = True
                    Else
                        ' On failure the mapping object's message is shown here and bAns stays
                        ' False.
                        msErrorMessage = mocComponentMapping.ErrorMessage
                        MessageBox.Show(msErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End If
                ElseIf oResult = Windows.Forms.DialogResult.Cancel Then
                    ' A cancelled dialog counts as no save, so callers keep the unsaved
                    ' changes.
                    bAns = False
                End If
            End With

            ' If a file was chosen but SaveMappingFile failed, the method calls itself. It
            ' rebuilds the table and reopens the dialog, repeating until a save succeeds or the
            ' dialog returns something other than OK.
            If bAns = False AndAlso oResult = System.Windows.Forms.DialogResult.OK Then
                bAns = SaveMapping()
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            oTempClone = Nothing
            If oSaveFileDialog IsNot Nothing Then oSaveFileDialog.Dispose()
            SaveMapping = bAns

        End Try

    End Function

#End Region

#Region "Validate_Control_&Equation"

    ''' <summary>
    ''' Check to see if number of missing parameters in expression is
    ''' greater than 1 (first element in mitAllMisUnknwonVariables() array contains
    ''' the number of missing parameters/variables) and performs check to see if 
    ''' all variables are within Standard Units or JALNENEX variable names.        
    '''<param name = "sExpression"> The expression being solved </param> 
    '''<param name = "bDonotValidate">whether to validate control for existence or not</param>
    ''' </summary>
    ''' <returns>True when all variables are within JALNENEX variable Names.
    ''' False when not all variables are within JALNENEX variable names.</returns>
    ''' <remarks></remarks>

    Private Function SolveEquation(ByVal sExpression As String, ByVal bDonotValidate As Boolean) As Boolean
        Dim bAns As Boolean = False

        Try

            ' The solver writes its debug file only when gsDebugEquations equals "YES", ignoring
            ' case.
            If UCase(gsDebugEquations) = "YES" Then
                moExpSolver.GenerateDebugFile = True
            Else
                moExpSolver.GenerateDebugFile = False
            End If

            ' A syntactically invalid expression fails at once with language string 289 followed
            ' by the expression in quotes.
            If moExpSolver.IsValidExpression(sExpression) Then
                moExpSolver.Expression = sExpression
                moExpSolver.SolveExpression()

                ''### Get Missing Values
                Dim sArrayOfVar As Array = moExpSolver.GetArrayOfVariables


                ' A variable array of length 1 or less passes without any lookup. Longer arrays go
                ' to IsMappingComponentExists unless bDonotValidate is set, in which case syntax
                ' alone decides.
                If sArrayOfVar.Length > 1 Then

                    If Not bDonotValidate Then
                        If IsMappingComponentExists(sArrayOfVar) Then
                            bAns = True
                        Else
                            msErrorMessage = GetLangString(288)
                        End If

                    Else
                        bAns = True

                    End If

                Else
                    bAns = True
                End If


            Else

                msErrorMessage = GetLangString(289) & " '" & sExpression & "'"

            End If

        Catch
        Finally
            ' The empty Catch swallows exceptions, so a solver error yields whatever bAns held.
            ' That is False unless a success branch already ran.
            SolveEquation = bAns
        End Try

    End Function


    Private Function IsMappingComponentExists(ByVal sArrayOfVar As Array) As Boolean
        Dim bAns As Boolean = False
        Dim sText As String = ""
        Dim bValidate As Boolean = False
        Dim sComp As String = ""

        Try
            ' For the XML target, each variable, trimmed and upper-cased, must equal some
            ' non-empty column-3 value treated the same way. The first variable with no match ends
            ' the loop with False.
            If muMappingFileFor = mGlobal.MappingFor.ForXML Then
                If sArrayOfVar.Length > 0 Then
                    ' The bound Length - 2 leaves out the array's last element. For example, an
                    ' array of three entries checks entries 0 and 1.
                    For X = 0 To sArrayOfVar.Length - 2

                        bAns = False
                        For j = 0 To grdComponentMap.Rows.Count - 1

                            ' A Nothing cell compares equal to "" here, so empty cells are
                            ' skipped.
                            If grdComponentMap.Rows(j).Cells(3).Value <> "" Then

                                If grdComponentMap.Rows(j).Cells(3).Value.ToString.Trim.ToUpper = sArrayOfVar(X).ToString().Trim.ToUpper Then
                                    bAns = True
                                    Exit For
                                End If
                            End If
                        Next

                        If Not bAns Then Exit For
                    Next
                End If

            Else
                ' For the XF1 target, each variable must be "N" (any case) followed by a number.
                ' For example, "n12" gives "12", which must equal a non-empty column-3 value
                ' exactly after upper-casing, without trimming. Purely numeric variables and names
                ' without the leading N fail.
                If sArrayOfVar.Length > 0 Then


                    For X = 0 To sArrayOfVar.Length - 2

                        bAns = False
                        Dim sLineText As String = ""

                        sText = sLineText & sArrayOfVar(X)


                        If Not IsNumeric(sText) Then

                            If sText.StartsWith("N", StringComparison.OrdinalIgnoreCase) Then

                                sComp = sText.Substring(1, sText.Length - 1)


                                If IsNumeric(sComp) Then
                                    For j = 0 To grdComponentMap.Rows.Count - 1
                                        If grdComponentMap.Rows(j).Cells(3).Value <> "" Then

                                            If grdComponentMap.Rows(j).Cells(3).Value.ToString.ToUpper = sComp Then
                                                bAns = True
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        If Not bAns Then Exit For
                    Next
                End If
            End If


        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            IsMappingComponentExists = bAns

        End Try
    End Function


    Private Function ValidateControls() As Boolean

        ' bAns ends as whatever the last step assigned. With no rows the loop never runs and the
        ' result is False.
        Dim bAns As Boolean = False
        Dim bStopLoop As Boolean = False
        Dim bValidate As Boolean = True

        Try

            Dim k As Integer
            For k = 0 To grdComponentMap.Rows.Count - 1

                ' Rows with an empty imported code are accepted without checks.
                If grdComponentMap.Rows(k).Cells(3).EditedFormattedValue <> "" Then
                    If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then
                        ' For XF1, a code for which moGlobalGen.CInt1 returns 0 is rejected with
                        ' language string 649, and the whole loop stops. The last row is exempt,
                        ' as it is from the digit rules in EditingControlShowing and MapKeyDown.
                        If moGlobalGen.CInt1("" & grdComponentMap.Rows(k).Cells(3).EditedFormattedValue) = 0 Then
                            If k <> grdComponentMap.Rows.Count - 1 Then
                                msErrorMessage = GetLangString(649)
                                bValidate = False
                                bAns = False
                                bStopLoop = True
                            Else
                                bAns = True
                            End If
                        End If
                    End If
                    If bValidate Then
                        For j = 0 To grdComponentMap.Rows.Count - 1
                            ' Comparing row indexes keeps a row from being matched against itself.
                            If grdComponentMap.Rows(k).Index <> grdComponentMap.Rows(j).Index Then
                                ' Compares the edited text of row k with the committed Value of
                                ' row j. On the first duplicate, row j's code is cleared and put
                                ' into edit mode so the user can retype it, language string 293 is
                                ' set, and the loop stops.
                                If grdComponentMap.Rows(k).Cells(3).EditedFormattedValue = grdComponentMap.Rows(j).Cells(3).Value Then
                                    bAns = False
                                    msErrorMessage = GetLangString(293)
                                    grdComponentMap.CurrentCell = grdComponentMap.Rows(j).Cells(3)
                                    grdComponentMap.CurrentCell.Selected = True
                                    grdComponentMap.CurrentCell.Value = ""
                                    grdComponentMap.BeginEdit(False)
                                    bStopLoop = True
                                    Exit For
                                Else
                                    bAns = True
                                End If
                            Else
                                bAns = True
                            End If
                        Next
                    End If
                    If bStopLoop Then
                        Exit For
                    End If
                Else
                    bAns = True
                End If
            Next


        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            ValidateControls = bAns
        End Try

    End Function


    Private Function ValidateEquation() As Boolean
        Dim bAns As Boolean = False

        ' An equation starting with one of these characters is read as relative to the row's
        ' imported code, which is put in front of it before solving.
        Dim sEquations() As Char = {"*", "/", "+", "-", "%", "^"}
        Dim sJalnenexUnit As String = ""
        Dim sEquation As String = ""
        Dim sComp As String = ""
        Dim bDoNotValidate As Boolean = False

        Try

            ' Only rows with the Select flag set are checked. If no row is marked, bAns keeps its
            ' initial False.
            For i = 0 To grdComponentMap.Rows.Count - 1

                ' Validating the Conversion Equation validation 
                bDoNotValidate = False
                sComp = "" & grdComponentMap.Rows(i).Cells(1).Value

                If grdComponentMap.Rows(i).Cells(6).EditedFormattedValue = True Then
                    sEquation = grdComponentMap.Rows(i).Cells(5).EditedFormattedValue

                    ' Rows whose column-1 text contains language string 96 are checked for syntax
                    ' only, not for variable names.
                    If sComp.Contains(GetLangString(96)) Then
                        bDoNotValidate = True
                    End If

                    If sEquation <> "" Then

                        For j = 0 To sEquations.Length - 1

                            ' For example, code "12" with equation "*0.1" is solved as "12*0.1",
                            ' while an equation such as "N12*0.1" is solved unchanged.
                            If sEquation(0) = sEquations(j) Then
                                sJalnenexUnit = grdComponentMap.Rows(i).Cells(3).EditedFormattedValue
                                sEquation = sJalnenexUnit & sEquation
                            End If

                        Next

                        If SolveEquation(sEquation, bDoNotValidate) Then
                            bAns = True
                        Else
                            ' Adds the failing equation and component name to the message
                            ' SolveEquation left, and stops at the first failing row.
                            msErrorMessage = msErrorMessage & "  " & sEquation & "  For " & sComp
                            bAns = False

                            Exit For

                        End If

                    Else
                        bAns = True
                    End If

                End If

            Next

        Catch ex As Exception

            moexception.HandleException(ex)

        Finally

            Erase sEquations
            ValidateEquation = bAns

        End Try

    End Function

#End Region

#Region "toolbar"

    Private Sub tsbSaveMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSaveMapping.Click

        Try
            ' Ending the edit commits the text still in the editor, so the validation below sees
            ' the same values in Value and EditedFormattedValue.
            If grdComponentMap.CurrentRow IsNot Nothing Then
                grdComponentMap.CurrentRow.DataGridView.EndEdit()
            End If
            grdComponentMap.RefreshEdit()
            grdComponentMap.EndEdit()

            ' Codes and duplicates are checked first, then equations, and only then is the file
            ' dialog shown. After a save, Save is disabled until the next edit, while Clear, Print
            ' and Select setup stay enabled.
            If ValidateControls() Then
                If ValidateEquation() Then
                    If SaveMapping() Then
                        mbChangesMade = False
                        SetButtonStatus(False, True, True, True)
                    End If
                Else
                    MsgBox(msErrorMessage, MsgBoxStyle.Critical, gsMessageBox_Title)

                End If
            Else
                MsgBox(msErrorMessage, MsgBoxStyle.Critical, gsMessageBox_Title)

            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

    Private Sub grdComponentMap_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdComponentMap.CellEnter

        ' Cells coloured LightSteelBlue keep focus even when read-only.
        If grdComponentMap.CurrentCell.Style.BackColor = Color.LightSteelBlue Then
            Exit Sub
        End If

        ' Other read-only cells are skipped by sending a Tab key, so focus moves on to the next
        ' cell.
        If grdComponentMap.CurrentCell.ReadOnly Then
            System.Windows.Forms.SendKeys.Send("{tab}")

        End If


    End Sub

    Private Sub grdComponentMap_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdComponentMap.CellMouseClick

        ' Records in mbClickHeader that a read-only column-1 cell was clicked.
        If grdComponentMap.CurrentCell.ReadOnly Then

            If grdComponentMap.CurrentCell.ColumnIndex = 1 Then

                mbClickHeader = True

            End If

        End If
    End Sub

    Private Sub grdComponentMap_Click(sender As Object, e As EventArgs) Handles grdComponentMap.Click

    End Sub

    Private Sub grdComponentMap_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdComponentMap.EditingControlShowing

        Try
            ' The grid reuses its editing control, so each handler is removed before it is added.
            ' Without this, every new edit would attach another copy and each key would be handled
            ' several times.
            RemoveHandler e.Control.KeyPress, AddressOf MapKeyPress
            AddHandler e.Control.KeyPress, AddressOf MapKeyPress


            RemoveHandler e.Control.KeyDown, AddressOf MapKeyDown
            AddHandler e.Control.KeyDown, AddressOf MapKeyDown

            RemoveHandler e.Control.KeyUp, AddressOf MapKeyUp
            AddHandler e.Control.KeyUp, AddressOf MapKeyUp

            If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then

                ' For XF1, the imported-code cell on any row but the last accepts at most four
                ' characters.
                If grdComponentMap.CurrentRow.Index <> grdComponentMap.Rows.Count - 1 And grdComponentMap.CurrentCell.ColumnIndex = Const_miImportedComponent Then


                    If grdComponentMap.CurrentCell.EditType IsNot Nothing Then

                        If grdComponentMap.CurrentCell.EditType Is GetType(DataGridViewTextBoxEditingControl) Then

                            Dim oTextBox As TextBox = CType(e.Control, TextBox)

                            oTextBox.MaxLength = 4
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub


    Private Function IsGridEmpty() As Boolean
        Dim iCount As Integer
        Dim bAns As Boolean = False

        Try
            ' Counts rows whose code, unit and equation are all empty and compares the count with
            ' the row count. With no rows, 0 equals 0, so the grid counts as empty.
            For i = 0 To grdComponentMap.Rows.Count - 1

                If grdComponentMap.Rows(i).Cells(3).EditedFormattedValue = "" And grdComponentMap.Rows(i).Cells(4).EditedFormattedValue = "" And
            grdComponentMap.Rows(i).Cells(5).EditedFormattedValue = "" Then
                    iCount = iCount + 1
                End If
            Next
            If (iCount = grdComponentMap.Rows.Count) Then
                bAns = True
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

            IsGridEmpty = bAns

        End Try

    End Function

#Region "KeyDown"

    Private Sub MapKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            ' For XF1 in the imported-code column, on any row but the last, only top-row digits,
            ' keypad digits and Backspace pass. Other keys are suppressed, so they never reach
            ' MapKeyPress.
            If grdComponentMap.Columns(grdComponentMap.CurrentCell.ColumnIndex).Name = Const_DTableCol_ImportedComponent Then

                If grdComponentMap.CurrentRow.Index <> grdComponentMap.Rows.Count - 1 Then

                    If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then

                        If e.KeyCode >= Keys.NumPad0 And e.KeyCode <= Keys.NumPad9 Then

                        ElseIf e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9 Then

                        ElseIf (e.KeyCode = Keys.Back) Then

                        Else

                            e.SuppressKeyPress = True
                            e.Handled = False
                        End If
                    End If
                End If
            End If

            ' Deleting counts as an edit. The current row is marked even if it becomes empty, so
            ' its cleared mapping is written on the next save.
            If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then
                grdComponentMap.CurrentRow.Cells(Const_miSelectChanged).Value = True
                ' Every row with content in columns 3 to 5 is marked too. EditedFormattedValue
                ' includes text still in the editor.
                For i = 0 To grdComponentMap.Rows.Count - 1

                    If grdComponentMap.Rows(i).Cells(3).EditedFormattedValue <> "" Or grdComponentMap.Rows(i).Cells(4).EditedFormattedValue <> "" Or
                    grdComponentMap.Rows(i).Cells(5).EditedFormattedValue <> "" Then

                        grdComponentMap.Rows(i).Cells(Const_miSelectChanged).Value = True
                    End If

                Next
                mbChangesMade = True
                ' Print and Select setup stay disabled until the change is saved or cleared.
                SetButtonStatus(True, True, False, False)

            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

    Private Sub MapKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)

        Try

            ' Runs on each key release after MapKeyDown. When every row is empty again, the form
            ' returns to its start state, with nothing unsaved and only Select setup enabled.
            If IsGridEmpty() Then
                mbChangesMade = False
                SetButtonStatus(False, False, False, True)
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

    Private Sub MapKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Try

            ' Fires for each character typed. It marks the current row and every row with content,
            ' as MapKeyDown does for Delete and Backspace.
            grdComponentMap.CurrentRow.Cells(Const_miSelectChanged).Value = True

            For i = 0 To grdComponentMap.Rows.Count - 1
                If grdComponentMap.Rows(i).Cells(3).EditedFormattedValue <> "" Or grdComponentMap.Rows(i).Cells(4).EditedFormattedValue <> "" Or
                       grdComponentMap.Rows(i).Cells(5).EditedFormattedValue <> "" Then

                    grdComponentMap.Rows(i).Cells(Const_miSelectChanged).Value = True
                End If
            Next
            mbChangesMade = True
            SetButtonStatus(True, True, False, False)

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Read the data from the selected file 
    ''' </summary>
    ''' <param name="sFilePath">file path of the selected mappin file</param>
    ''' <returns>true if succefully imported else false</returns>
    ''' <remarks></remarks>
    Private Function ReadDataFromFile(ByVal sFilePath As String) As Boolean
        Dim bAns As Boolean = False
        Dim dtComponentMappingData As DataTable = Nothing
        Dim sComp As String = ""
        Dim oDataRow As DataRow
        Dim bValidate As Boolean
        Try
            ' Imports from msFilePath, which callers set before calling, not from sFilePath.
            mocComponentMapping.FileNameToImport = msFilePath

            If (mocComponentMapping.ImportMappingFile) Then

                dtComponentMappingData = mocComponentMapping.GetComponentsToImportFromList
                bAns = True
                ' Every file row is compared with every grid row by component name. A match copies
                ' the code, unit and equation into columns 3 to 5 and marks the row. File rows
                ' with no match are ignored, and a later file row for the same component
                ' overwrites an earlier one.
                For iRowFromClassObject = 0 To dtComponentMappingData.Rows.Count - 1
                    For iRowFromGrid = 0 To grdComponentMap.Rows.Count - 1

                        ' The row showing language string 712 is matched by the CHO_peNDF
                        ' constant, mirroring SaveMapping.
                        If grdComponentMap.Rows(iRowFromGrid).Cells(1).Value = GetLangString(712) Then
                            sComp = LanriVex.cConstantsChemcalComponents.CHO_peNDF
                        Else
                            sComp = grdComponentMap.Rows(iRowFromGrid).Cells(1).Value
                        End If

                        ' Columns of the imported table are read by position: 0 is the JALNENEX
                        ' component, 1 the imported code, 2 the imported unit, 3 the equation.
                        If dtComponentMappingData.Rows(iRowFromClassObject)(0) = sComp Then

                            grdComponentMap.Rows(iRowFromGrid).Cells(3).Value = dtComponentMappingData.Rows(iRowFromClassObject)(1)

                            ' For XF1, a non-empty code other than "Price" (any case) must give a
                            ' non-zero moGlobalGen.CInt1 result. Otherwise the inner loop stops,
                            ' with the code already copied into column 3.
                            If dtComponentMappingData.Rows(iRowFromClassObject)(1) <> "" And UCase(dtComponentMappingData.Rows(iRowFromClassObject)(1)) <> UCase("Price") Then
                                If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then
                                    If moGlobalGen.CInt1(dtComponentMappingData.Rows(iRowFromClassObject)(1)) = 0 Then
                                        bAns = False
                                        bValidate = True
                                        Exit For
                                    End If
                                End If

                            End If
                            grdComponentMap.Rows(iRowFromGrid).Cells(4).Value = dtComponentMappingData.Rows(iRowFromClassObject)(2)
                            ' A stored "0" shows as an empty equation, the reverse of SaveMapping.
                            If dtComponentMappingData.Rows(iRowFromClassObject)(3) = "0" Then
                                grdComponentMap.Rows(iRowFromGrid).Cells(5).Value = ""

                            Else
                                grdComponentMap.Rows(iRowFromGrid).Cells(5).Value = dtComponentMappingData.Rows(iRowFromClassObject)(3)
                            End If

                            ' Loaded rows are marked so the next save writes them again.
                            grdComponentMap.Rows(iRowFromGrid).Cells(6).Value = True
                        End If
                    Next
                    ' A rejected XF1 code aborts the whole load. The user is told, ClearMapping
                    ' empties columns 3 to 5 and resets the buttons, and the result is False.
                    If bValidate Then
                        bAns = False
                        MessageBox.Show(GetLangString(650) & GetLangString(651) & vbCrLf & GetLangString(628), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bAns = False
                        ClearMapping()
                        Exit For
                    End If
                Next
            Else
                ' An import failure records the mapping object's message, and the result stays
                ' False.
                msErrorMessage = mocComponentMapping.ErrorMessage

            End If

            ' Only a successful load becomes the remembered file for the current target. bAns is
            ' True even when no grid row matched.
            If bAns Then
                If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then

                    mGlobal.SaveKeyToConfig(msLastXF1MappingFile, msFilePath)

                Else
                    mGlobal.SaveKeyToConfig(msLastXMLMappingFile, msFilePath)
                End If
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            dtComponentMappingData = Nothing
            ReadDataFromFile = bAns
        End Try


    End Function

    ''' <summary>open openfile dialog and load the selected mapping file
    ''' </summary>
    ''' <remarks></remarks>

    Private Sub SelectAndLoadSetup()
        Dim VResult As Integer
        Dim oFileDlg As New System.Windows.Forms.OpenFileDialog()

        Try

            With oFileDlg
                .Filter = "FBM Mapping Files (*.FBM)|*.FBM"
                ' The dialog opens in the folder of the current file.
                .InitialDirectory = GetFolderFromFilePath(msFilePath)

                VResult = .ShowDialog

                If VResult = System.Windows.Forms.DialogResult.OK Then
                    ' Existing mappings are cleared before loading, so the grid is left empty if
                    ' the load fails. msFilePath points at the chosen file either way.
                    ClearMapping()
                    msFilePath = IO.Path.GetFullPath(.FileName)
                    If ReadDataFromFile(msFilePath) Then
                        .Dispose()
                        lblFilePath.Text = msFilePath

                        SetButtonStatus(True, True, True, True)

                    End If
                ElseIf VResult = System.Windows.Forms.DialogResult.Cancel Then
                    Me.Show()
                End If

            End With

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            oFileDlg.Dispose()
        End Try

    End Sub

#Region "Select_SetUP"

    Private Sub btnSelectSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectSetup.Click

        Try

            SelectAndLoadSetup()

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

#End Region

    Private Sub SetStateOfRows()
        Try
            ' After a clear, each mComponentHandling Show routine below is called with False.
            mComponentHandling.ShowCommonEdit(False)

            mComponentHandling.ShowMinrealEdit(False)

            mComponentHandling.ShowVitaminEdit(False)

            mComponentHandling.ShowAminoAcids(False)

            mComponentHandling.ShowFattyAcids(False)

            mComponentHandling.ShowRates(False)

            mComponentHandling.ShowMinVitBioavailabilities(False)

            mComponentHandling.ShowIntestinalDigestibilities(False)

            mComponentHandling.ShowMiscellaneous(False)

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' To clear the mapping entries in the grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearMapping()
        Try
            Dim i As Integer
            lblFilePath.Text = ""
            For i = 0 To grdComponentMap.Rows.Count - 1

                ' Only the imported code, unit and equation are cleared. The JALNENEX component
                ' names and the Select flags stay as they are.
                grdComponentMap.Rows(i).Cells(3).Value = ""
                grdComponentMap.Rows(i).Cells(4).Value = ""
                grdComponentMap.Rows(i).Cells(5).Value = ""

            Next

            ' RefreshEdit pushes the cleared values into an editor that may still be open on the
            ' current cell.
            grdComponentMap.RefreshEdit()

            ' Cleared state: nothing unsaved and only Select setup enabled.
            mbChangesMade = False

            SetButtonStatus(False, False, False, True)

            SetStateOfRows()

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub tsbClearMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClearMapping.Click

        Dim VResult As DialogResult

        Try

            ' With unsaved changes the user is asked first: No clears without saving, and Yes
            ' saves first. With no changes the grid is cleared directly.
            If mbChangesMade Then
                VResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNo)

                If VResult = Windows.Forms.DialogResult.Cancel Then

                ElseIf VResult = Windows.Forms.DialogResult.No Then

                    ClearMapping()

                ElseIf VResult = Windows.Forms.DialogResult.Yes Then

                    ' Yes validates and saves first, and clears only when the save succeeded.
                    If ValidateControls() Then
                        If ValidateEquation() Then
                            If SaveMapping() Then
                                ClearMapping()
                            End If
                        Else
                            MsgBox(msErrorMessage, MsgBoxStyle.Critical, gsMessageBox_Title)
                        End If
                    Else
                        MsgBox(msErrorMessage, MsgBoxStyle.Critical, gsMessageBox_Title)
                    End If

                End If
            Else

                ClearMapping()

            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try

    End Sub


    Private Sub tsbPrintMapping_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPrintMapping.Click

        ' The Boolean result of GenerateReport is not used here.
        GenerateReport()

    End Sub

    Private Function GenerateReport() As Boolean

        Dim bAns As Boolean = False
        Dim iRow As Integer = 0, iSection As Integer = 0, iRowIndex As Integer = 0
        Dim oTextElement As New ElsaNix.cTextElement

        Try

            ' A fresh report object is configured on every print, with RTF and Excel output
            ' switched on.
            moReport = New ElsaNix.cReport

            'To set the report format like Excel,pdf or Rtf.
            moReport.ApplicationName = "JALNENEX"
            moReport.ReportType = "ComponentMappingReport"
            moReport.ShowRTFReport = True
            moReport.ShowExcelReport = True
            moReport.ViewReport = True
            'To set the report Icon and report caption
            ElsaNix.cReport.ReportIcon = frmMainScreen.Icon
            ElsaNix.cReport.ReportCaption = GetLangString(495)

            oTextElement = New ElsaNix.cTextElement
            ' One text element holding only a line break is added to RenderObjects ahead of the
            ' file, page header and details sections.
            oTextElement.Text = vbCrLf


            ' Sections are filled only after ReadReport and StartReport both succeed. Each section
            ' that starts is filled according to its type and name and then ended.
            If moReport.ReadReport Then

                If moReport.StartReport Then

                    For iSection = 0 To moReport.Sections.Count - 1

                        If moReport.StartSection(moReport.Sections(iSection).Name) Then
                            If moReport.Sections(iSection).Type = ElsaNix.mEnumerations.EnumSectionType.ValueOnSameRow Then

                                ' Same-row sections take one value in cell 1: the file path, the
                                ' report title, or the configured header or footer text.
                                Select Case moReport.Sections(iSection).Name

                                    Case msSection_MappingFile

                                        moReport.RenderObjects.Add(oTextElement)
                                        moReport.CurrentSection.Columns(0).HeaderText = GetLangString(496)
                                        moReport.CurrentSection.CellValue(1) = lblFilePath.Text

                                    Case msSection_MappingRptHeader

                                        moReport.RenderObjects.Add(oTextElement)
                                        moReport.CurrentSection.CellValue(1) = GetLangString(495)

                                    Case msSection_RptFooter

                                        moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(False)

                                    Case msSection_RptHeader

                                        moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(True)

                                    Case Else

                                End Select

                            ElseIf moReport.Sections(iSection).Type = ElsaNix.mEnumerations.EnumSectionType.ValueOnNextRow Then

                                Select Case moReport.Sections(iSection).Name

                                    Case msSection_MappingDetailsDetails

                                        moReport.RenderObjects.Add(oTextElement)

                                        moReport.CurrentSection.Columns(0).HeaderText = GetLangString(267)
                                        moReport.CurrentSection.Columns(1).HeaderText = GetLangString(271)
                                        moReport.CurrentSection.Columns(2).HeaderText = GetLangString(268)
                                        moReport.CurrentSection.Columns(3).HeaderText = GetLangString(269)
                                        moReport.CurrentSection.Columns(4).HeaderText = GetLangString(270)


                                        ' Every grid row is printed, marked or not. Grid columns 1
                                        ' to 5 go to report cells 1 to 5, leaving out the hidden
                                        ' match and Select columns.
                                        For iRowIndex = 0 To grdComponentMap.RowCount - 1

                                            iRow = moReport.CurrentSection.AddRow()

                                            moReport.CurrentSection.CellValue(1, iRow) = "" & grdComponentMap.Rows(iRowIndex).Cells(1).Value
                                            moReport.CurrentSection.CellValue(2, iRow) = "" & grdComponentMap.Rows(iRowIndex).Cells(2).Value
                                            moReport.CurrentSection.CellValue(3, iRow) = "" & grdComponentMap.Rows(iRowIndex).Cells(3).Value
                                            moReport.CurrentSection.CellValue(4, iRow) = "" & grdComponentMap.Rows(iRowIndex).Cells(4).Value
                                            moReport.CurrentSection.CellValue(5, iRow) = "" & grdComponentMap.Rows(iRowIndex).Cells(5).Value

                                        Next

                                End Select

                            End If

                            moReport.EndSection()

                        End If

                    Next

                    moReport.EndReport()

                End If

            End If

        Catch ex As Exception
            bAns = False
            moexception.HandleException(ex)
        Finally
            GenerateReport = bAns
        End Try

    End Function

    Private Function SetReportHeaderFooter(ByVal bForReportHeader As Boolean) As String
        Dim sText As String = ""

        Try
            ' Returns an empty string unless the report settings load and the stored header or
            ' footer setting equals one of five language strings. The setting is compared with
            ' translated text, so it must equal that text to match.
            If LanriVex.cReportSettings.GetReportSettings() Then

                If bForReportHeader Then
                    If LanriVex.cReportSettings.HeaderSettings <> "" Then

                        Select Case LanriVex.cReportSettings.HeaderSettings

                            Case GetLangString(392) 'Client Name
                                sText = LanriVex.cCompany.CompanyName
                            Case GetLangString(393) 'Date
                                sText = FormatDateTime(Now, DateFormat.ShortDate)
                            Case GetLangString(394) 'Phone Number
                                sText = GetLangString(53) & " :-" & LanriVex.cCompany.Phone
                            Case GetLangString(412) 'Fax Number
                                sText = GetLangString(54) & " :-" & LanriVex.cCompany.Fax
                            Case GetLangString(413) 'Email Address
                                sText = GetLangString(319) & " :-" & LanriVex.cCompany.Email

                            Case Else 'Do nothing

                        End Select

                    End If
                Else
                    If LanriVex.cReportSettings.FooterSettings <> "" Then

                        Select Case LanriVex.cReportSettings.FooterSettings

                            Case GetLangString(392) 'Client Name
                                sText = LanriVex.cCompany.CompanyName
                            Case GetLangString(393) 'Date
                                sText = FormatDateTime(Now, DateFormat.ShortDate)
                            Case GetLangString(394) 'Phone Number
                                sText = GetLangString(53) & " :-" & LanriVex.cCompany.Phone
                            Case GetLangString(412) 'Fax Number
                                sText = GetLangString(54) & " :-" & LanriVex.cCompany.Fax
                            Case GetLangString(413) 'Email Address
                                sText = GetLangString(319) & " :-" & LanriVex.cCompany.Email
                            Case Else 'Do nothing

                        End Select

                    End If

                End If
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            SetReportHeaderFooter = sText
        End Try

    End Function

    Private Sub grdComponentMap_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles grdComponentMap.KeyDown

        ' Grid-level counterpart of MapKeyDown's XF1 digit filter for the imported-code column.
        ' Unlike MapKeyDown, it applies to the last row as well.
        If grdComponentMap.Columns(grdComponentMap.CurrentCell.ColumnIndex).Name = Const_DTableCol_ImportedComponent Then

            If muMappingFileFor = mGlobal.MappingFor.ForXF1 Then

                If e.KeyCode >= Keys.NumPad0 And e.KeyCode <= Keys.NumPad9 Then

                ElseIf e.KeyCode >= Keys.D0 And e.KeyCode <= Keys.D9 Then

                ElseIf (e.KeyCode = Keys.Back) Then

                Else

                    e.SuppressKeyPress = True
                    e.Handled = False
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            ' The form caption and the group box share language string 163.
            Me.Text = GetLangString(163)
            grpFeedComponentMapping.Text = GetLangString(163)
            lblSelectFile.Text = GetLangString(1052)
            tsbSaveMapping.ToolTipText = GetLangString(287)
            tsbPrintMapping.ToolTipText = GetLangString(496)
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

End Class
