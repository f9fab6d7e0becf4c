' Prepares a form that compares an imported laboratory feed analysis with feeds from the master
' feed bank in a grid. The caller hands over the analysis through the ImportedFeedAnalysis
' property, which also records the file path. The imported feeds and master feeds are then loaded
' into two combo boxes, with the master bank fetched only when first needed. The grid gets five
' columns, and DisplayChemcicalComponentValues fills one column section by section. Every Catch
' routes through moException, so InitializeCommonObjects must run before any other helper here,
' and ChangeStatus and MakeControlEnableDisable both set the same combo boxes, so whichever runs
' last decides their state.
#Region "      Option Statements"

Option Explicit On

#End Region

#Region "      Class Overview"

' Form Name           : frmImportAnalysis
' Purpose             : To display the Master Feeds which will be compared to the Feed analyzed in the Laboratory. 

#End Region

Imports LanriVex
Imports System.IO
Imports PriroZo
Imports ElsaNix

Partial Public Class frmImportAnalysis
    Inherits System.Windows.Forms.Form

#Region "      Form variables"

#End Region

#Region "      Reports"
#End Region

#Region "      Properties"
    ''' <summary>
    ''' Write-only entry point for the analysis object; reading it back is not possible, so later
    ''' code uses moImportAnalysis directly.
    ''' </summary>
    Friend WriteOnly Property ImportedFeedAnalysis() As LanriVex.cImportFeedAnalysis
        Set(ByVal value As LanriVex.cImportFeedAnalysis)
            moImportAnalysis = value
            ' The path is copied at assignment time, so passing Nothing raises an exception here
            ' rather than leaving an empty path.
            msFileToImport = moImportAnalysis.FileToImport
        End Set
    End Property
#End Region

#Region "      Methods"

#Region "      General Methods for Form Create/destroy etc..."

    ''' <summary>
    ''' Limits, centres and maximises the window; the minimum size comes from the miForm_MinWidth
    ''' and miForm_MinHeight fields.
    ''' </summary>
    Private Sub SetFormProperties()
        Try
            Me.MinimumSize = New Size(miForm_MinWidth, miForm_MinHeight)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.WindowState = FormWindowState.Maximized
            ' The icon is taken from frmMainScreen so this window matches the main screen.
            Me.Icon = frmMainScreen.Icon
            Me.MinimizeBox = False
            Me.MaximizeBox = True
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Must run first: every Catch block in this file calls moException, which is Nothing until
    ''' this runs.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New cException
        moGlobalGen = New cGlobalGen
        moDataTable = New DataTable
    End Sub

    ''' <summary>
    ''' Drops the references created in InitializeCommonObjects plus the imported analysis;
    ''' moMasterFeeds is left as it is.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moException = Nothing
        moGlobalGen = Nothing
        moImportAnalysis = Nothing
        moDataTable = Nothing
    End Sub

    ''' <summary>
    ''' Builds the grid's five columns in order: component, imported value, master value, variation
    ''' and transfer. With Fill sizing the widths share out by FillWeight, so the total is 180 + 4 ×
    ''' 120 = 660. The component column therefore gets about 27% of the width and each other column
    ''' about 18%.
    ''' </summary>
    Private Sub AddColumnToGrid()
        Dim obTextBoxColumn As DataGridViewTextBoxColumn = Nothing
        Dim obCheckBoxColumn As DataGridViewCheckBoxColumn = Nothing

        Try
            obTextBoxColumn = New DataGridViewTextBoxColumn
            With obTextBoxColumn
                .Name = msGridCol_ChemCompName
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 180
                .HeaderText = GetLangString(0) ' "Component"
                .ReadOnly = True
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedsImported.Columns.Add(CType(obTextBoxColumn, DataGridViewColumn))

            obTextBoxColumn = New DataGridViewTextBoxColumn
            With obTextBoxColumn
                .Name = msGridCol_ImportedValues
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 120
                .HeaderText = GetLangString(398) ' "Imported Feed Composition"
                .ReadOnly = True
                ' Two fixed decimals, so 3.14159 shows as 3.14 and 0.5 as 0.50.
                .DefaultCellStyle.Format = "#0.00"
                .SortMode = DataGridViewColumnSortMode.NotSortable

            End With
            grdFeedsImported.Columns.Add(CType(obTextBoxColumn, DataGridViewColumn))

            obTextBoxColumn = New DataGridViewTextBoxColumn
            With obTextBoxColumn
                .Name = msGridCol_MasterFeedValues
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 120
                .HeaderText = GetLangString(399) ' "Master Feed Composition"
                .ReadOnly = True
                .DefaultCellStyle.Format = "#0.00"
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedsImported.Columns.Add(CType(obTextBoxColumn, DataGridViewColumn))

            obTextBoxColumn = New DataGridViewTextBoxColumn
            With obTextBoxColumn
                .Name = msGridCol_Varation
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 120
                .HeaderText = GetLangString(400)
                .ReadOnly = True
                .DefaultCellStyle.Format = "#0.00"
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            grdFeedsImported.Columns.Add(CType(obTextBoxColumn, DataGridViewColumn))

            ' The transfer check box is the only column not marked ReadOnly, so it is the only
            ' cell the user can change.
            obCheckBoxColumn = New DataGridViewCheckBoxColumn
            With obCheckBoxColumn
                .Name = msGridCol_Transfer
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .FillWeight = 120
                .HeaderText = GetLangString(401) ' "Transfer" 
            End With
            grdFeedsImported.Columns.Add(CType(obCheckBoxColumn, DataGridViewColumn))

            ' Cell selection lets a single transfer cell be clicked without selecting the whole
            ' row.
            grdFeedsImported.SelectionMode = DataGridViewSelectionMode.CellSelect

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Only the local variable is cleared; the grid keeps the column objects it was given.
            obTextBoxColumn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Resets the form to its empty state. Order matters here: ChangeStatus(False) enables both
    ''' combo boxes, then MakeControlEnableDisable(False) disables them again, so they end up
    ''' disabled while the load and print menus stay enabled.
    ''' </summary>
    Private Sub SetDefaultSettings()
        Try
            msFileToImport = ""
            MakeControlClear()
            ChangeStatus(False)
            SetButtonStatus(True, False, True, True)
            MakeControlEnableDisable(False)
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    Private Sub MakeControlClear()
        Try
            cboImportedFeed.Items.Clear()
            cboMasterFeeds.Items.Clear()

            'Clear all Grid Values
            If grdFeedsImported.RowCount > 0 Then grdFeedsImported.Rows.Clear()

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Toggles the feed selectors, grid and search group together.
    ''' </summary>
    Private Sub MakeControlEnableDisable(ByVal bFlag As Boolean)
        Try
            cboImportedFeed.Enabled = bFlag
            cboMasterFeeds.Enabled = bFlag
            grdFeedsImported.Enabled = bFlag
            grpSearchInGrid.Enabled = bFlag

            ' The search button and Next are switched off whatever bFlag is, even when enabling.
            btnSearchInGrid.Enabled = False
            btnNext.Enabled = False
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Only the load-analysis and print menu items are set here, from bLoadFile and bPrint.
    ''' </summary>
    Private Sub SetButtonStatus(ByVal bSelectImportFile As Boolean, ByVal bSelectMapFile As Boolean, ByVal bLoadFile As Boolean, ByVal bPrint As Boolean)
        Try
            mnuLoadAnalysis.Enabled = bLoadFile
            mnuPrint.Enabled = bPrint

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Records whether changes are pending and mirrors that in the Accept button. Pending changes
    ''' lock the feed selectors and the load and print menus and enable Cancel; clearing them
    ''' reverses this.
    ''' </summary>
    Private Sub ChangeStatus(ByVal bFlag As Boolean)
        Try
            mbChangesMade = bFlag
            btnAccept.Enabled = bFlag

            If bFlag Then
                cboImportedFeed.Enabled = False
                cboMasterFeeds.Enabled = False

                SetButtonStatus(False, False, False, False)
                mnuCancel.Enabled = True
            Else
                mnuCancel.Enabled = False
                cboImportedFeed.Enabled = True
                cboMasterFeeds.Enabled = True

                ' btnAccept.Enabled was just set to False, so the first argument is False here;
                ' load and print are re-enabled.
                SetButtonStatus(btnAccept.Enabled, False, True, True)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Lists every imported feed in its original order. Zero feeds leaves the box empty but still
    ''' returns True; only an exception returns False.
    ''' </summary>
    Private Function FillImportedFeeds() As Boolean
        Dim bSuccess As Boolean = False
        Dim iCounter As Integer = 0

        Try
            cboImportedFeed.Items.Clear()
            If moImportAnalysis.NoOfImportedFeeds > 0 Then
                With moImportAnalysis
                    For iCounter = 0 To .NoOfImportedFeeds - 1
                        cboImportedFeed.Items.Add(.ImportedAnalysisFeed(iCounter))
                    Next
                End With
            End If
            bSuccess = True
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            ' The result is assigned in Finally so it is returned on both the success and the
            ' exception path.
            FillImportedFeeds = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Fills the master feed box, loading the master bank on first use.
    ''' </summary>
    Private Function FillMasterFeeds() As Boolean
        Dim bSuccess As Boolean = False
        Dim iCounter As Integer = 0

        Try
            cboMasterFeeds.Items.Clear()

            ' Loads the bank only when it is not already loaded, so later calls reuse it.
            If moMasterFeeds Is Nothing Then
                GetMaterFeeds()
            End If

            If Not moMasterFeeds Is Nothing Then
                With moMasterFeeds
                    For iCounter = 0 To .NoOfFeedsInMasterFeedBank
                        ' Each entry is name, mill ID and source ID joined by single spaces, e.g.
                        ' "Corn 12 3".
                        cboMasterFeeds.Items.Add(.FeedName(iCounter) & Space(1) & .FeedMillID(iCounter) & Space(1) & .FeedSourceID(iCounter))
                    Next
                    ' The loop starts at 0 and always adds at least one item, so selecting the
                    ' first entry has something to select.
                    cboMasterFeeds.SelectedIndex = 0
                End With
                ' True only when the master bank is available; if loading still leaves it as
                ' Nothing, the box stays empty and False is returned.
                bSuccess = True
            End If
        Catch ex As Exception
            bSuccess = False
            moException.HandleException(ex)
        Finally
            FillMasterFeeds = bSuccess
        End Try
    End Function

    ''' <summary>
    ''' Lets the user pick an XML analysis file, starting in the application folder. Returns the
    ''' full path, or an empty string on cancel or error.
    ''' </summary>
    Private Function SelectAnalysisFile() As String
        Dim ofdAnalysisFile As OpenFileDialog = New OpenFileDialog()
        Dim iDialogOpen As Integer
        Dim sFilePathName As String = ""
        Try
            ofdAnalysisFile.Filter = "Standard Lab Analysis File(*.xml)|*.xml"
            ofdAnalysisFile.InitialDirectory = Application.StartupPath
            iDialogOpen = ofdAnalysisFile.ShowDialog()

            ' ShowDialog returns a DialogResult, and 1 is DialogResult.OK.
            If iDialogOpen = 1 Then
                sFilePathName = IO.Path.GetFullPath(ofdAnalysisFile.FileName)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' The dialog is disposed on every path, including after an exception.
            ofdAnalysisFile.Dispose()
            SelectAnalysisFile = sFilePathName
        End Try
    End Function

    ''' <summary>
    ''' Fills one grid column, given by iColumnIndex, for a chemical component in a fixed section
    ''' order, from the general values through to IDFAs.
    ''' </summary>
    Private Function DisplayChemcicalComponentValues(ByVal iColumnIndex As Integer, ByVal oChemicalComp As cFeedChemicalComponent) As Boolean
        Dim bSuccess As Boolean = False
        Try
            'First display the General Values...
            bSuccess = DisplayChemcicalComponentValues_General(iColumnIndex, oChemicalComp)

            ' Each section runs only if every earlier one succeeded; the first failure skips the
            ' rest and the function returns False.
            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_IDS(iColumnIndex, oChemicalComp)
            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_Rates(iColumnIndex, oChemicalComp)
            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_AA(iColumnIndex, oChemicalComp)

            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_Additives(iColumnIndex, oChemicalComp)

            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_Minerals(iColumnIndex, oChemicalComp)
            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_Vitamins(iColumnIndex, oChemicalComp)
            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_BioAvails(iColumnIndex, oChemicalComp)

            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_FAT(iColumnIndex, oChemicalComp)
            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_Mycotoxin(iColumnIndex, oChemicalComp)
            If (bSuccess) Then bSuccess = DisplayChemcicalComponentValues_IDFAs(iColumnIndex, oChemicalComp)
        Catch ex As Exception
            moException.HandleException(ex)
            bSuccess = False
        Finally
            DisplayChemcicalComponentValues = bSuccess
        End Try

    End Function

#End Region

#End Region

End Class
