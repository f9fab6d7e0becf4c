' Builds the column layouts of the composites form's three grids and keeps the composite
' navigation buttons in step with the current composite index. Every method here sends exceptions
' to moException.HandleException, so InitializeCommonObjects must run before any of them. Once the
' catch block has started, a Nothing moException would raise a NullReferenceException there.
' Columns are named from shared constants, and other code reads cells by those names;
' IsAnotherRowSelected, for one, reads the select column that AddColumnsToMasterFeedGrid creates.
' Navigation first loads the composite at miCompIndex, then enables or disables the four buttons
' from that index and the composite count.
Option Explicit On
Imports LanriVex
Imports PriroZo
Imports System.Windows.Forms
Imports TalriLio.mGlobal
Partial Public Class frmComposites
    Inherits System.Windows.Forms.Form

    'Variables

    Private Sub ApplyColorSettings(ByRef oGrid As DataGridView)
        ' Grid-wide colours go on first and read-only column colours second, so the read-only
        ' styling is applied last.
        Dim oColorSetting As cColorSetting = New cColorSetting
        Try
            oColorSetting.ApplyColorSetting_ForGrid(oGrid)
            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(oGrid)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oColorSetting = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Scans grdMasterFeedbank top to bottom and returns True at the first row whose select
    ''' checkbox reads as ticked. EditedFormattedValue includes a pending edit in the current cell,
    ''' so a box just clicked counts before it is committed. An empty grid, or any exception, gives
    ''' False.
    ''' </summary>
    Private Function IsAnotherRowSelected() As Boolean

        Dim i As Integer = 0
        Dim bRowSelected As Boolean = False
        Try
            For i = 0 To grdMasterFeedbank.RowCount - 1
                ' Cells(msGridCol_Select) only resolves after AddColumnsToMasterFeedGrid has built
                ' the columns.
                If grdMasterFeedbank.Rows(i).Cells(msGridCol_Select).EditedFormattedValue = True Then
                    bRowSelected = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            bRowSelected = False
            moException.HandleException(ex)
        Finally
            ' The result is set in Finally, so the exception path also returns a value, which is
            ' False there.
            IsAnotherRowSelected = bRowSelected
        End Try
    End Function

    ''' <summary>
    ''' Shows the composite at miCompIndex, then sets First/Previous and Next/Last from its position
    ''' among NoOfCompositesInMasterFeedbank composites. It finishes by enabling all menu items and
    ''' calling ChangeStatus(False).
    ''' </summary>
    Private Sub AssignCompositeDetailsOnNevigation()
        Dim i As Integer = 0

        Try

            ' The screen is filled before the buttons are set, so the buttons always describe the
            ' composite being shown.
            AssignDataToScreen(miCompIndex)
            i = moMasterComposites.NoOfCompositesInMasterFeedbank

            'Enable or disable the Navigation buttons
            If miCompIndex = 0 And miCompIndex = i - 1 Then
                SetNavigationStatus(False, False, False, False)
            ElseIf miCompIndex = 0 And miCompIndex < i - 1 Then
                SetNavigationStatus(False, False, True, True)
            ElseIf miCompIndex > 0 And miCompIndex < i - 1 Then
                SetNavigationStatus(True, True, True, True)
            Else
                SetNavigationStatus(True, True, False, False)

            End If
            SetMenuStatus(True, True, True, True, True, True)
            ChangeStatus(False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The panel is always enabled, whatever flags are passed, so each button's own Enabled value
    ''' decides what can be clicked.
    ''' </summary>
    Private Sub SetNavigationStatus(ByVal bFirst As Boolean, ByVal bPrev As Boolean, ByVal bNext As Boolean, ByVal bLast As Boolean)
        Try
            'Enable the Navigation Panel
            pnlNavigation.Enabled = True

            btnFirst.Enabled = bFirst
            btnPrevious.Enabled = bPrev
            btnNext.Enabled = bNext
            btnLast.Enabled = bLast

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears and rebuilds grdFeedDetails, so repeated calls never duplicate columns. With Fill
    ''' sizing the visible columns share the width in proportion to FillWeight. For example, Feed
    ''' Name at 190 against the checkbox at 50 gets 3.8 times its width. Apart from the checkbox,
    ''' msGridCol_FEDFeedAmount is the only column not marked ReadOnly.
    ''' </summary>
    Private Sub AddColumnsToCompositeFeedsGrid()

        Dim oTextCol As DataGridViewTextBoxColumn = Nothing
        Dim oCheckBoxColumn As DataGridViewCheckBoxColumn = Nothing
        Try
            grdFeedDetails.Columns.Clear()

            oCheckBoxColumn = New DataGridViewCheckBoxColumn
            With oCheckBoxColumn
                .Name = msGridCol_Select
                .HeaderText = GetLangString(7)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 50
            End With
            grdFeedDetails.Columns.Add(oCheckBoxColumn)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_FeedName
                .HeaderText = GetLangString(8)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 190
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_SourceID
                .HeaderText = GetLangString(9)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 80
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                ' No FillWeight is set here, so the DataGridView default of 100 applies, and Fill
                ' sizing decides the displayed width rather than the 200 given below.
                .Name = msGridCol_MillID
                .HeaderText = GetLangString(93)
                .Width = 200
                .ReadOnly = True
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            ' The DM and FED amount columns share header string 421, and the two percent columns
            ' share 363. The columns differ only by Name.
            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_DMFeedAmount
                .HeaderText = GetLangString(421)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 90
                .ReadOnly = True
                .MaxInputLength = 8
                .DefaultCellStyle.Format = msNumber_Fromat
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_DMPercentValue
                .HeaderText = GetLangString(363)
                .ReadOnly = True
                .DefaultCellStyle.Format = msNumber_Fromat
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 90
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            ' ReadOnly is left unset, so this is the one numeric column the user can edit in the
            ' grid. MaxInputLength caps typed input at 8 characters.
            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_FEDFeedAmount
                .HeaderText = GetLangString(421)
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 90
                .MaxInputLength = 8
                .DefaultCellStyle.Format = msNumber_Fromat
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_FEDDMPercentValue
                .HeaderText = GetLangString(363)
                .ReadOnly = True
                .DefaultCellStyle.Format = msNumber_Fromat
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 90
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_FeedPrice
                ' The price header combines string 96, the currency from cProgramSettings and a
                ' per-unit suffix. It uses 382 when the current unit is Metric_Label and 381 for
                ' any other unit.
                If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label Then
                    .HeaderText = GetLangString(96) + "(" + cProgramSettings.Currency + GetLangString(382) + ")"
                Else
                    .HeaderText = GetLangString(96) + "(" + cProgramSettings.Currency + GetLangString(381) + ")"
                End If

                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 90
                .SortMode = DataGridViewColumnSortMode.NotSortable
                .DefaultCellStyle.Format = msNumber_Fromat
                .ReadOnly = True
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing

            ' This is a hidden column with a literal English header. It has no AutoSizeMode, and
            ' being invisible it takes no part in the Fill width split.
            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_FeedType
                .HeaderText = "Feed Type"
                .Width = 200
                .ReadOnly = True
                .Visible = False
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedDetails.Columns.Add(oTextCol)
            oTextCol = Nothing


            ' Rows are fixed by code: users cannot add, delete, reorder or resize. EditOnEnter
            ' starts editing as soon as a cell gets focus, so a checkbox toggles on the first
            ' click.
            grdFeedDetails.AllowUserToAddRows = False
            grdFeedDetails.AllowUserToOrderColumns = False
            grdFeedDetails.AllowUserToResizeRows = False
            grdFeedDetails.AllowUserToResizeColumns = False
            grdFeedDetails.AllowUserToDeleteRows = False
            grdFeedDetails.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            grdFeedDetails.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            grdFeedDetails.MultiSelect = False
            grdFeedDetails.EditMode = DataGridViewEditMode.EditOnEnter
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Creates only the exception handler, the general helper and the master composite store. Other
    ''' objects used by the form are assigned elsewhere.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New cException
        moGlobalGen = New cGlobalGen
        moMasterComposites = New cComposite_Master

    End Sub
    ''' <summary>
    ''' Also releases moMasterFeeds and moMills, which InitializeCommonObjects does not create.
    ''' After this call, no method here can report an exception through moException.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moException = Nothing
        moGlobalGen = Nothing
        moMasterComposites = Nothing
        moMasterFeeds = Nothing
        moMills = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the composite feeds grid, these columns use fixed pixel widths and Automatic sorting,
    ''' so the user can reorder rows by clicking headers.
    ''' </summary>
    Private Sub AddColumnsToMasterFeedGrid()

        Dim oTextCol As DataGridViewTextBoxColumn = Nothing
        Dim oCheckBoxColumn As DataGridViewCheckBoxColumn = Nothing
        Try
            grdMasterFeedbank.Columns.Clear()
            oCheckBoxColumn = New DataGridViewCheckBoxColumn
            With oCheckBoxColumn
                .Name = msGridCol_Select
                .HeaderText = GetLangString(7)
                .Width = 50
            End With
            grdMasterFeedbank.Columns.Add(oCheckBoxColumn)


            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_FeedName
                .HeaderText = GetLangString(8)
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 130
            End With
            grdMasterFeedbank.Columns.Add(oTextCol)

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_SourceID
                .HeaderText = GetLangString(9)
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 65
            End With
            grdMasterFeedbank.Columns.Add(oTextCol)

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_MillID
                .HeaderText = GetLangString(93)
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 75
            End With
            grdMasterFeedbank.Columns.Add(oTextCol)

            ' The hidden Feed Index column stays attached to its row after a sort, so a row can
            ' still be traced back to its feed even when its display position changes. This header
            ' is looked up with a literal text key instead of a numeric one.
            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msGridCol_FeedIndex
                .HeaderText = GetLangString("Feed Index")
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.Automatic
                .Width = 75
                .Visible = False
            End With
            grdMasterFeedbank.Columns.Add(oTextCol)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Builds five read-only output columns with no header text. Columns 1–2 and 4–5 repeat the
    ''' same pattern: 110 pixels, then 45 pixels formatted "#0.00". Column 3 sits between them at 10
    ''' pixels.
    ''' </summary>
    Private Sub AddColumnsToOutputGrid()
        Dim oTextCol As DataGridViewTextBoxColumn = Nothing
        Try

            grdOutput.Columns.Clear()

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msOutPut_Col1
                .Width = 110
                .ReadOnly = True
            End With
            grdOutput.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msOutPut_Col2
                .ReadOnly = True
                .Width = 45
                ' "#0.00" always shows two decimals and at least one integer digit, so 3.14159
                ' displays as 3.14 and 0.5 as 0.50.
                .DefaultCellStyle.Format = "#0.00"
            End With
            grdOutput.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msOutPut_Col3
                .Width = 10
                .ReadOnly = True
            End With
            grdOutput.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msOutPut_Col4
                .Width = 110
                .ReadOnly = True
            End With
            grdOutput.Columns.Add(oTextCol)
            oTextCol = Nothing

            oTextCol = New DataGridViewTextBoxColumn
            With oTextCol
                .Name = msOutPut_Col5
                .Width = 45
                .ReadOnly = True
                .DefaultCellStyle.Format = "#0.00"
            End With
            grdOutput.Columns.Add(oTextCol)
            oTextCol = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub AddChemicalComponetsToOutputGrid()
        Try

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

End Class
