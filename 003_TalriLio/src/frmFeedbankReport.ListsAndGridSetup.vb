Imports ElsaNix.modDataAccess
Imports System.Drawing.Printing


Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Feedbank Report Common Declarations"

#End Region

#Region "Feedbank Report Form Specific Declarations"

    ''' <summary>
    ''' Method to fill the feed banks in the available list of feed banks in the report
    ''' </summary>
    Private Sub FillFeedbank()

        Dim oFeedBanks As LanriVex.cFeedbank = Nothing
        Dim iIndex As Integer = 0

        Try

            ' Clearing first keeps repeated calls from listing the same feed bank twice.
            chklstFeedbanks.Items.Clear()

            ' The list is filled only when the details load and at least one feed bank exists.
            ' Otherwise it stays empty after the clear above.
            oFeedBanks = New LanriVex.cFeedbank

            'get all the feedbanks along with the details to display
            If oFeedBanks.GetFeedBanksDetails(True) = True AndAlso Not oFeedBanks.NoOfFeedbanks < 1 Then
                'run through all the feed banks found
                For iIndex = 0 To oFeedBanks.NoOfFeedbanks - 1
                    ' List positions follow the order of the feed bank collection, and every bank
                    ' starts unchecked.
                    chklstFeedbanks.Items.Add(oFeedBanks.FeedbankName(iIndex), False)
                Next
            End If

        Catch ex As Exception
            ' The error is handled here and not rethrown, so the list may be left partly filled.
            moException.HandleException(ex)
        Finally
            oFeedBanks = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Method to fill the Feed Types list available in the report found on the selected feedbank
    ''' </summary>
    Private Sub FillFeedTypes()

        Dim oFeedTypes As LanriVex.cFeedTypes = Nothing
        Dim iRowIndex As Integer = 0, iCurrentGridRow As Integer = 0

        Try
            ' Rows are cleared so that refilling does not duplicate the "All" row or the feed
            ' types.
            grdFeedTypes.Rows.Clear()


            oFeedTypes = New LanriVex.cFeedTypes()

            With oFeedTypes
                ' If the lookup fails or returns no feed types, the grid stays empty and no "All"
                ' row is added.
                If .GetFeedTypes(True) = True Then
                    If .NoOfFeedTypes >= 1 Then

                        ' Inserting a new blank row in the grid
                        iCurrentGridRow = grdFeedTypes.Rows.Add()
                        ' Populating the newly added row with "All" in 1st column and "False" in 2nd column
                        grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_ALL)
                        grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_Include).Value = False

                        ' Inserting the other available Feed Types in the grid
                        For iRowIndex = 0 To .NoOfFeedTypes - 1
                            ' The "All" row sits at grid index 0, so feed type N lands on grid row
                            ' N + 1. For example, three feed types give four rows, with types 0 to
                            ' 2 at rows 1 to 3.
                            iCurrentGridRow = grdFeedTypes.Rows.Add()

                            ' The type is upper-cased before comparing, so matching ignores case.
                            ' A type not named in this chain still gets a row and a checkbox, but
                            ' its feed type cell is left unset.
                            If .FeedType(iRowIndex).ToUpper.Equals("COMPOSITE") = True Then
                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_COMPOSITES)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("ADDITIVE") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_ADDITIVES)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("AMINO ACID") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_AMINOACID)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("ANIMAL PROTEIN") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_ANIMALPROTEIN)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("CALF LIQUID FEED") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_CALFLF)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("COMMERCIAL FAT") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_COMMERCIALFAT)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("COMMERCIAL MIN/VIT") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_COMMERCIALMV)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("COMMERCIAL PROTEIN") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_COMMERCIALPROTEIN)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("ENERGY") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_ENERGY)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("FAT") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_FAT)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("GRAIN TYPE FORAGE") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_GRAINTYPEFORAGE)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("HAY CROP FORAGE") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_HAYFORAGE)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("MIN/VIT") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_MINVIT)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("PLANT PROTEIN") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_PLANTPROTEIN)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("TROPICAL ENERGY") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_TROPICALENERGY)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("TROPICAL GRAIN FORAGE") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_TROPICALGRAINFORAGE)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("TROPICAL HAY CROP FORAGE") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_TROPICALHAYCROPFORAGE)
                            ElseIf .FeedType(iRowIndex).ToUpper.Equals("TROPICAL PROTEIN") = True Then

                                grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_FeedType).Value = GetLangString(LANG_STRING_TROPICALPROTEIN)
                            End If
                            ' Every feed type row, like the "All" row, starts unchecked.
                            grdFeedTypes.Rows(iCurrentGridRow).Cells(msGridCol_Include).Value = False

                        Next
                    End If

                End If

            End With
            ' Colours are applied after the rows exist, so the new rows receive them.
            ApplyColorSettings(grdFeedTypes)

        Catch ex As Exception
            ' An error here leaves the grid partly filled, and the colour settings below are
            ' skipped.
            moException.HandleException(ex)
        Finally
            oFeedTypes = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Method to add the columns to the component's grid
    ''' </summary>
    Private Sub AddColumnsToComponentGrid()

        Dim oTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn = Nothing

        Try

            'add component name column
            oTextColumn = New DataGridViewTextBoxColumn
            With oTextColumn
                .Name = msGridCol_ChemCompName
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ' Both columns use the same fill weight of 180, so each takes half of the grid
                ' width (180 of 360).
                .FillWeight = 180
                .HeaderText = GetLangString(CStr(478))
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdComponentdetails.Columns.Add(oTextColumn)

            oTextColumn = New DataGridViewTextBoxColumn
            With oTextColumn
                .Name = msGridCol_ColumnNo
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 180
                .HeaderText = GetLangString(CStr(480))
                ' Only this column is editable; the component name column is read-only.
                .ReadOnly = False
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdComponentdetails.Columns.Add(oTextColumn)

            'Do not allow addition, deletion  re-ordering or resizing of 
            'columns or rows in the Chem Comp Grid

            With grdComponentdetails
                ' With adding turned off there is no blank new-row placeholder, so the row count
                ' equals the number of component rows.
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
            End With

        Catch ex As Exception
            ' The error is handled and not rethrown, so the grid may be left with only some of its
            ' columns.
            moException.HandleException(ex)
        Finally
            oTextColumn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Method to set the form's properties including size and position
    ''' </summary>
    Private Sub SetFormProperties()

        Try
            Me.MinimumSize = New Size(miForm_MinWidth, miForm_MinHeight)
            Me.StartPosition = FormStartPosition.CenterScreen
            ' Maximized takes effect over CenterScreen; the centred position and minimum size
            ' matter only once the window is restored.
            Me.WindowState = FormWindowState.Maximized
            Me.Icon = frmMainScreen.Icon
            Me.MinimizeBox = False
            Me.MaximizeBox = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

#End Region

#Region "Common Global Variables"

    ''' <summary>
    ''' Method to initialize the common objects used in Feedbank Report
    ''' </summary>
    Private Sub InitializeCommonObjects()

        ' Every method's Catch block calls moException, so this must run before any of them;
        ' otherwise the error handler itself is Nothing.
        moException = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen
        moReportFormat = New LanriVex.cReportFormat
        moStringArray = {GetLangString(8), GetLangString(9), GetLangString(195), GetLangString(95), GetLangString(96), GetLangString(4), GetLangString(522)}


    End Sub

    ''' <summary>
    ''' Method to destroy the common objects used in Feedbank Report
    ''' </summary>
    Private Sub DestroyCommonObjects()

        ' After this runs, an exception in any method here would reach a Catch block whose handler
        ' is Nothing.
        moException = Nothing
        moGlobalGen = Nothing
        moReportFormat = Nothing

    End Sub

    ''' <summary>
    ''' Method to set the properties of the chemical components grid
    ''' </summary>
    Private Sub SetChemicalCompGrid()

        Try
            ' Sending the grid object and setting its properties
            Call SetComponentGrid(Me.grdComponentdetails, False, True, False, False)

            ' Passing the data table from where the function will fetch the entries.
            Dim oDataTable As DataTable = Nothing
            ShowJALNENEXComponents(oDataTable)

            ' Setting the HandleRowClickEvent which will select the entire row when clicked on any place of the grid.
            RemoveHandler Me.grdComponentdetails.CellContentClick, AddressOf HandleRowClickEvent
            ' The handler is removed before it is added, so calling this method again does not
            ' attach the click handler twice.
            AddHandler Me.grdComponentdetails.CellContentClick, AddressOf HandleRowClickEvent

            ' Unlike the click handler, this handler and the CellEnter handler are not removed
            ' first, so each call to this method attaches them again.
            AddHandler Me.grdComponentdetails.CellMouseMove, AddressOf HandleGridMouseHoverEvent

            'When the cursor reaches the cell of the grid, entire row is set 
            AddHandler Me.grdComponentdetails.CellEnter, AddressOf HandleCellEnterEvent


        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Method to add the columns to the feed-type grid
    ''' </summary>
    Private Sub AddColumnsToFeedTypeGrid()

        Dim oTextColumn As System.Windows.Forms.DataGridViewTextBoxColumn = Nothing
        Dim oCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn = Nothing

        Try

            'add feed type column
            oTextColumn = New DataGridViewTextBoxColumn
            With oTextColumn
                .Name = msGridCol_FeedType
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ' Both columns use a fill weight of 180, so they split the grid width equally.
                .FillWeight = 180
                .HeaderText = GetLangString(CStr(4))
                .ReadOnly = True
                ' Automatic sorting lets a header click reorder the rows, which can move the "All"
                ' row away from the top.
                .SortMode = DataGridViewColumnSortMode.Automatic
            End With
            grdFeedTypes.Columns.Add(oTextColumn)

            'add checkbox column
            oCheckBoxColumn = New DataGridViewCheckBoxColumn
            With oCheckBoxColumn
                .Name = msGridCol_Include
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 180
                .HeaderText = GetLangString(CStr(479))
                .ReadOnly = False
                .SortMode = DataGridViewColumnSortMode.Automatic
            End With
            grdFeedTypes.Columns.Add(oCheckBoxColumn)

            'Do not allow addition, deletion  re-ordering or resizing of 
            'columns or rows 
            With grdFeedTypes
                ' With adding turned off there is no placeholder row, so the row count is the
                ' "All" row plus the feed types.
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
            End With

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oCheckBoxColumn = Nothing
            oTextColumn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Method to apply the color settings to the given grid
    ''' </summary>
    Private Sub ApplyColorSettings(ByRef oGrid As DataGridView)

        Dim oColorSetting As New PriroZo.cColorSetting

        Try
            oColorSetting.ApplyColorSetting_ForGrid(oGrid)
            ' This is called after the whole-grid setting, so the read-only column styling is
            ' applied last.
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(oGrid)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oColorSetting = Nothing
        End Try

    End Sub

#End Region

End Class
