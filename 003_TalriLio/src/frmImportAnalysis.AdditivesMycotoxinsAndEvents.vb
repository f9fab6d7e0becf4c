' Compares the analysis values of feeds loaded from an import file with the values of a chosen
' master feed in grdFeedsImported, and hands the rows the user ticks back to the import object for
' transfer into that master feed. Loading a file fills the imported-feed list. Picking an imported
' feed builds one grid row per component, tagged "group|name", and then refills the master column
' through the master-feed handler. The additive and mycotoxin passes find rows by the name half of
' that tag, write the master value and compute the percent difference, which also ticks the row.
' Accept, or Yes when closing with changes, copies the ticks back by row index and runs the
' transfer, while printing, grid search and the log viewer read the same grid and objects.
Imports PriroZo
Imports LanriVex

Partial Public Class frmImportAnalysis
    Inherits System.Windows.Forms.Form

    ' * Grid constants


#Region "Fill Chemical Composition For Selected Values"

    ''' <summary>
    ''' Writes the master feed's additive values into column iColumnIndex of each row whose
    ''' component name is an additive, then recomputes that row's difference. Only the name half of
    ''' the tag is compared, trimmed and upper-cased on both sides, so a tag "x|  monensin " matches
    ''' the Monensin constant whatever its case or surrounding spaces; the group half is not checked
    ''' here. Returns True once all rows are walked, or False after an exception has gone to
    ''' moException, in which case rows before the failing one are already written.
    ''' </summary>
    Private Function DisplayChemcicalComponentValues_Additives(ByVal iColumnIndex As Integer, ByVal oChemicalComp As cFeedChemicalComponent) As Boolean

        Dim Index As Integer = 0
        Dim RowIndex As Integer = 0
        Dim sTag As String
        Dim arrTagVals() As String

        Dim bOk As Boolean = False

        Try
            ' With no rows the loop body never runs and the method still returns True.
            For RowIndex = 0 To (grdFeedsImported.RowCount - 1)
                ' the second part of the row tag is the component name
                With grdFeedsImported.Rows(RowIndex)
                    ' Because "|" is appended before splitting, index 1 always exists:
                    ' "G|Monensin" gives {"G","Monensin",""} and a bare tag "S" gives {"S",""}, so
                    ' the Select below cannot go out of range.
                    sTag = CStr(.Tag)
                    ' A tag without "|" (such as a summary or header row) gives an empty name,
                    ' which matches no case below, so that row is left as it is.
                    arrTagVals = Split(sTag & "|", "|")
                    ', but we uppercase and trime the string to make sure we don't miss getting the correct value. 
                    Select Case arrTagVals(1).Trim.ToUpper
                        ' Case expressions are tested in order and the first match wins, so if two
                        ' constants normalised to the same text only the earlier one would fill
                        ' the row.
                        Case cConstantsChemcalComponents.ADDITIVES_Aureomycin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Aureomycin
                            ' Runs after the cell write because it reads the master value back
                            ' from the msGridCol_MasterFeedValues cell of this row; it also sets
                            ' the row's Transfer tick.
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Beta_Agonist.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Beta_Agonist
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Chlortetracycline.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Chlortetracycline
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Decoquinate.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Decoquinate
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Enzymes.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Enzymes
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Flavor.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Flavor
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Lasalocid.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Lasalocid
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Monensin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Monensin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Oxytetracycline.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Oxytetracycline
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Pigment.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Pigment
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Salinomycin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Salinomycin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Toxin_Binders.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Toxin_Binders
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Virginiamycin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Virginiamycin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Yeast.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Yeast
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Zinc_Bacitracin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Altosid.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Altosid
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Amprolium.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Amprolium
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Bambermycin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Bambermycin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Clarifly.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Clarifly
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_EDDI.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_EDDI
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Fenbendazole.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Fenbendazole
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_MGA.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_MGA
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Neomycin_Base.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Neomycin_Base
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Rabon.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Rabon
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Rumatel.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Rumatel
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Tilmicosin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Tilmicosin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Tylosin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Tylosin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.ADDITIVES_Zilpaterol.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.ADDITIVES_Zilpaterol
                            CalculateDifferenceInPercent(RowIndex)

                    End Select
                End With
            Next
            ' Reached only when no row raised an exception.
            bOk = True

        Catch ex As Exception
            ' The exception is reported here and not rethrown, so the caller only learns of it
            ' through the False result.
            moException.HandleException(ex)
            bOk = False
        Finally
            ' Set in Finally so the function result is assigned on both the success and the
            ' exception path.
            DisplayChemcicalComponentValues_Additives = bOk
        End Try
    End Function

    ''' <summary>
    ''' Same row walk and tag rule as the additives pass, but matching mycotoxin names and copying
    ''' the matching mycotoxin values; the return value follows the same True/False rule.
    ''' </summary>
    Private Function DisplayChemcicalComponentValues_Mycotoxin(ByVal iColumnIndex As Integer, ByVal oChemicalComp As cFeedChemicalComponent) As Boolean

        Dim Index As Integer = 0
        Dim RowIndex As Integer = 0
        Dim sTag As String
        Dim arrTagVals() As String
        Dim bOk As Boolean = False

        Try
            ' An empty grid leaves the loop unrun and returns True.
            For RowIndex = 0 To (grdFeedsImported.RowCount - 1)

                ' the second part of the row tag is the component name
                With grdFeedsImported.Rows(RowIndex)
                    sTag = CStr(.Tag)
                    ' Same tag rule as the additives pass: a tag without "|" matches no case and
                    ' the row is left as it is.
                    arrTagVals = Split(sTag & "|", "|")
                    ', but we uppercase and trime the string to make sure we don't miss getting the correct value. 
                    Select Case arrTagVals(1).Trim.ToUpper
                        ' First matching case wins; the group half of the tag plays no part in the
                        ' match.
                        Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Aflatoxin_B1
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Aflatoxin_B2
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Aflatoxin_G1
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Aflatoxin_G2
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Citrinin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Citrinin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_DON_15_Acetyl
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_DON_3_Acetyl
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Ergot.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Ergot
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Fumonisin_B1
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Fumonisin_B2
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Fumonisin_B3
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Mold.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Mold
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Ochratoxin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Ochratoxin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Patulin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Patulin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Slaframine.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Slaframine
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_T2.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_T2
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Vomitoxin.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Vomitoxin
                            CalculateDifferenceInPercent(RowIndex)

                        Case cConstantsChemcalComponents.Mycotoxin_Zearalenone.Trim.ToUpper
                            .Cells(iColumnIndex).Value = oChemicalComp.Mycotoxin_Zearalenone
                            CalculateDifferenceInPercent(RowIndex)
                    End Select
                End With
            Next
            bOk = True

        Catch ex As Exception
            moException.HandleException(ex)
            bOk = False
        Finally
            DisplayChemcicalComponentValues_Mycotoxin = bOk
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Reads the imported and master values of one row as text, converts them with CSng1 and stores
    ''' (imported − master) / master × 100 in the variation cell. Example: imported 11, master 10
    ''' gives 10, shown black; imported 8.5, master 10 gives −15, shown red. A master value of 0
    ''' puts language text 545 in the cell instead and leaves its colour as it was. The Transfer
    ''' tick is set on both paths. Exceptions are handled here, so the calling pass carries on with
    ''' the next row and still reports success.
    ''' </summary>
    Private Sub CalculateDifferenceInPercent(ByVal iRowIndex As Integer)
        Dim oRow As DataGridViewRow
        Dim fImported As Single = 0.0
        Dim fPercent As Single = 0.0
        Dim value As Single = 0.0


        Try
            oRow = grdFeedsImported.Rows(iRowIndex)
            ' Prefixing "" turns a Nothing cell value into an empty string before conversion.
            fImported = moGlobalGen.CSng1("" & oRow.Cells(msGridCol_ImportedValues).Value)
            value = moGlobalGen.CSng1("" & oRow.Cells(msGridCol_MasterFeedValues).Value)

            ' The zero test keeps the division below from running with a zero divisor.
            If value <> 0 Then
                fPercent = (((fImported - value) / value) * 100)

                oRow.Cells(msGridCol_Varation).Value = fPercent
                ' The threshold is strict: a difference of exactly 10 or −10 percent stays black.
                If Math.Abs(fPercent) > 10 Then
                    oRow.Cells(msGridCol_Varation).Style.ForeColor = Color.Red
                Else
                    oRow.Cells(msGridCol_Varation).Style.ForeColor = Color.Black
                End If
            Else
                oRow.Cells(msGridCol_Varation).Value = GetLangString(545) 'Not Applicable
            End If
            ' Turn the column values to True
            oRow.Cells(msGridCol_Transfer).Value = True
            oRow = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Ticks Transfer on every row whose tag is neither exactly "S" nor exactly "H"; rows built
    ''' from an imported feed carry "group|name" tags, so all of them are ticked, and a row with no
    ''' tag compares as "" and is ticked too. ChangeStatus(False) follows the ticking, and an
    ''' exception stops the walk part way and is only reported.
    ''' </summary>
    Private Sub CheckAllValues()
        Dim RowIndex As Integer = 0
        Try
            For RowIndex = 0 To (grdFeedsImported.RowCount - 1)
                ' skip the summary and the header rows
                If "" & grdFeedsImported.Rows(RowIndex).Tag <> "S" And "" & grdFeedsImported.Rows(RowIndex).Tag <> "H" Then
                    grdFeedsImported.Rows(RowIndex).Cells(msGridCol_Transfer).Value = True
                End If
            Next
            ChangeStatus(False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing and returns False when no master feed is selected. Otherwise it stores each
    ''' row's tick in moImportAnalysis under the imported feed index, the row index and the
    ''' component's group as the import object holds it (its own text, not the converted text in the
    ''' grid tag). It then gives the object the current master list and runs the transfer for the
    ''' two selected indexes, showing the object's ErrorMessage when that fails. The result decides
    ''' whether Accept resets the status and whether the form may close.
    ''' </summary>
    Private Function TransferValues() As Boolean
        Dim bOk As Boolean = False
        Dim OSelectedChemicalComp As cFeedChemicalComponent
        Dim sSelectedFeed As String
        Dim sMFeedDesc As String

        Dim iMasterFeedIndex As Integer

        Dim MasterFeedSelectedIndex As Integer = -1

        Try
            If cboMasterFeeds.SelectedIndex <> -1 Then
                ' Grid row i holds imported component i, so each Transfer tick goes back under the
                ' component's own index and group.
                For iRow As Integer = 0 To grdFeedsImported.RowCount - 1
                    ' CBool of a Transfer cell that was never set (Nothing) gives False, so
                    ' untouched rows are sent as not to be transferred; the row count matches the
                    ' component count because the grid is rebuilt whenever the imported feed
                    ' changes.
                    moImportAnalysis(cboImportedFeed.SelectedIndex, iRow, moImportAnalysis.ImportedChemicalComponentGroup(cboImportedFeed.SelectedIndex, iRow)) = CBool(grdFeedsImported.Rows(iRow).Cells(msGridCol_Transfer).Value)
                Next
                ' The master index passed next is the same index the master-feed handler uses on
                ' moMasterFeeds, so the import object needs this list to resolve it.
                moImportAnalysis.MasterFeeds = moMasterFeeds
                bOk = moImportAnalysis.TransferValuesToMasterFeed(cboMasterFeeds.SelectedIndex, cboImportedFeed.SelectedIndex)
                If Not bOk Then MessageBox.Show(moImportAnalysis.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            TransferValues = bOk
        End Try
    End Function

    ''' <summary>
    ''' Only clicks on the Transfer column count, and only for row indexes above 0, so the column
    ''' header (−1) and the first grid row do not call ChangeStatus(True).
    ''' </summary>
    Private Sub grdFeedsImported_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedsImported.CellContentClick
        Try
            If e.RowIndex > 0 Then
                If grdFeedsImported.Columns(e.ColumnIndex).Name = msGridCol_Transfer Then
                    ChangeStatus(True)
                End If

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prompts only when mbChangesMade is True. Cancel keeps the form open; No closes without
    ''' transferring; Yes runs TransferValues and closes only if it succeeds, so a failed transfer
    ''' leaves the form open after its error message. DestroyCommonObjects is called only on the No
    ''' and successful Yes paths.
    ''' </summary>
    Private Sub frmImportAnalysis_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim bResult As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK

        If mbChangesMade = True Then
            bResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel)
            If bResult = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True

            ElseIf bResult = Windows.Forms.DialogResult.No Then
                e.Cancel = False
                DestroyCommonObjects()

            ElseIf bResult = Windows.Forms.DialogResult.Yes Then
                ' TransferValues shows its own error text on failure, so this path only has to
                ' block the close.
                If TransferValues() Then
                    DestroyCommonObjects()
                Else
                    e.Cancel = True
                End If
            End If
        Else
            e.Cancel = False
        End If
    End Sub

    ''' <summary>
    ''' InitializeCommonObjects runs before the Try, so an exception from it is not caught by this
    ''' handler.
    ''' </summary>
    Private Sub frmImportAnalysis_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitializeCommonObjects()
        Try
            Call SetFormProperties()
            Call LoadFromLanguageFile()
            ' Columns must exist before FillImportedFeed, because selecting the first imported
            ' feed raises SelectedIndexChanged, whose handler adds rows and writes their cells by
            ' column name.
            Call AddColumnToGrid()

            Call FillImportedFeed()
            Call FillMasterFeeds()
            ' Next is enabled by a search, and Search by non-blank search text, so both start off.
            btnNext.Enabled = False
            btnSearchInGrid.Enabled = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the imported-feed list as "feed - description" entries from moImportAnalysis. With
    ''' no import object or no feeds the list stays empty and the grid is not rebuilt here. With
    ''' feeds, selecting entry 0 raises SelectedIndexChanged, which builds the grid for that feed.
    ''' </summary>
    Private Sub FillImportedFeed()
        Dim nIndex As Integer = 0

        Try

            cboImportedFeed.Items.Clear()
            If moImportAnalysis IsNot Nothing Then
                If moImportAnalysis.NoOfImportedFeeds > 0 Then
                    ' Display the list of imported feeds
                    Me.moComponentData = moImportAnalysis.ImportedChemicalComponentsDataTable
                    For nIndex = 0 To moImportAnalysis.NoOfImportedFeeds - 1
                        cboImportedFeed.Items.Add(moImportAnalysis.ImportedAnalysisFeed(nIndex) & " - " & moImportAnalysis.ImportedAnalysisFeedDesc_1(nIndex))

                    Next
                    ' Setting the index is what fills the grid, through
                    ' cboImportedFeed_SelectedIndexChanged.
                    cboImportedFeed.SelectedIndex = 0
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces moMasterFeeds with a new master list read with its chemical components and returns
    ''' the result of GetFeedDetails. On a False result the list's ErrorMessage is shown; an
    ''' exception also returns False.
    ''' </summary>
    Private Function GetMaterFeeds() As Boolean
        Dim bReturnValue As Boolean = False
        Try
            ' The values are compared and transferred here, so the chemical components are loaded
            ' with the feeds.
            moMasterFeeds = New cFeed_Master
            With moMasterFeeds
                .IsChemicalComponentRequired = True
                .SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                bReturnValue = .GetFeedDetails
                If Not bReturnValue Then
                    MessageBox.Show(.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End With
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            GetMaterFeeds = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Text 966 is shared by the caption and the imported-feed group, and mnuPrint uses it again
    ''' for the report caption and headers.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Me.Text = GetLangString(966)
        grpImportedFeedDetails.Text = GetLangString(966)
        grpSearchInGrid.Text = GetLangString(954)
        lblSearchFor.Text = GetLangString(956)
        lblMasterFeeds.Text = GetLangString(967)
        lblImportedFeeds.Text = GetLangString(968)
        grpLabSampleDetails.Text = GetLangString(969)
        lblLab.Text = GetLangString(713)
        lblLabSampleID.Text = GetLangString(714)
        lblSubmissionDate.Text = GetLangString(970)
    End Sub

    Private Sub mnuLoadAnalysis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadAnalysis.Click
        Try
            ' A file handed over by the opener is loaded first; every later load asks for a file.
            If msFileToImport = "" Then msFileToImport = SelectAnalysisFile()
            If msFileToImport <> "" Then
                ' The import object is created once and reused by later loads; because the field
                ' is declared WithEvents, its DisplayMessage events reach
                ' moImportAnalysis_DisplayMessage.
                If moImportAnalysis Is Nothing Then moImportAnalysis = New cImportFeedAnalysis
                moImportAnalysis.FileToImport = msFileToImport
                ' Cleared before the load runs, so a failed load also leads to a file prompt on
                ' the next click.
                msFileToImport = ""
                ' Only a successful load refills the imported-feed list and changes the controls
                ' and buttons; a failed one shows the error and leaves the form as it was.
                If moImportAnalysis.LoadAnalysisFile() Then
                    FillImportedFeed()
                    MakeControlEnableDisable(True)
                    SetButtonStatus(True, False, True, True)
                Else
                    MessageBox.Show(moImportAnalysis.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One grid row per component of the chosen imported feed, in the feed's own order, so row i
    ''' is component i when the Transfer ticks are handed back. The row tag is "group|name"; the
    ''' library names its groups with its texts 28 (General) to 40 (Optimize), which become this
    ''' program's 101 to 113 that DisplayChemcicalComponentValues_General selects on.
    ''' </summary>
    Private Sub cboImportedFeed_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboImportedFeed.SelectedIndexChanged
        Dim iFeed As Integer = cboImportedFeed.SelectedIndex
        Dim iComp As Integer = 0
        Dim iGroup As Integer = 0
        Dim iRow As Integer = 0
        Dim sGroup As String = ""
        Try
            ' Rows are cleared first, so a −1 selection leaves an empty grid while the lab text
            ' boxes keep the previous feed's text.
            grdFeedsImported.Rows.Clear()
            If iFeed >= 0 Then
                For iComp = 0 To moImportAnalysis.NoOfChemicalComponenets(iFeed) - 1
                    sGroup = moImportAnalysis.ImportedChemicalComponentGroup(iFeed, iComp)
                    ' Thirteen group texts are tried; for example a group equal to the library's
                    ' text 30 becomes this program's text 103, and a group matching none of them
                    ' keeps the library's own text in the tag.
                    For iGroup = 0 To 12
                        If sGroup = LanriVex.mGlobal.GetLangString(28 + iGroup) Then
                            sGroup = GetLangString(101 + iGroup)
                            Exit For
                        End If
                    Next
                    iRow = grdFeedsImported.Rows.Add()
                    With grdFeedsImported.Rows(iRow)
                        ' The name half of the tag is the raw component name; the matching passes
                        ' trim and upper-case it themselves.
                        .Tag = sGroup & "|" & moImportAnalysis.ImportedChemicalComponent(iFeed, iComp)
                        .Cells(msGridCol_ChemCompName).Value = moImportAnalysis.ImportedChemicalComponent(iFeed, iComp)
                        .Cells(msGridCol_ImportedValues).Value = moImportAnalysis.ImportedChemicalComponentValue(iFeed, iComp)
                    End With
                Next
                txtLab.Text = moImportAnalysis.ImportedAnalysisFeedLab(iFeed)
                txtLabSampleID.Text = moImportAnalysis.ImportedAnalysisFeedLabSampleID(iFeed)
                ' ToShortDateString formats the submission date in the current culture's short
                ' date form.
                txtSubmissionDate.Text = moImportAnalysis.ImportedAnalysisSampleSubmissionDate(iFeed).ToShortDateString
            End If
            ' Called directly so the new rows get master values, differences and ticks for
            ' whichever master feed is already selected.
            cboMasterFeeds_SelectedIndexChanged(sender, e)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the chosen master feed beside the imported values; Accept is then open for the
    ''' transfer of the ticked rows.
    ''' </summary>
    Private Sub cboMasterFeeds_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMasterFeeds.SelectedIndexChanged
        Try
            ' Every row is reset first, so rows the new master fill does not match keep no master
            ' value, difference or tick from the previous master feed.
            For Each oRow As DataGridViewRow In grdFeedsImported.Rows
                oRow.Cells(msGridCol_MasterFeedValues).Value = Nothing
                oRow.Cells(msGridCol_Varation).Value = Nothing
                oRow.Cells(msGridCol_Transfer).Value = False
            Next
            ' Both conditions are plain comparisons, so the non-short-circuit And evaluates them
            ' without side effects.
            If cboMasterFeeds.SelectedIndex >= 0 And grdFeedsImported.RowCount > 0 Then
                ' The column index tells the fill passes to write into the master column;
                ' CalculateDifferenceInPercent then ticks each row that received a value.
                DisplayChemcicalComponentValues(grdFeedsImported.Columns(msGridCol_MasterFeedValues).Index, moMasterFeeds.FeedChemicalComponent(cboMasterFeeds.SelectedIndex))
            End If
            ' Comes after the fill, once the fill has set its ticks.
            ChangeStatus(False)
            btnAccept.Enabled = (cboMasterFeeds.SelectedIndex >= 0 And grdFeedsImported.RowCount > 0)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            ' ChangeStatus(False) runs only after a successful transfer; on failure TransferValues
            ' has already shown the error.
            If TransferValues() Then ChangeStatus(False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Close raises FormClosing, so unsaved ticks lead to the Yes/No/Cancel prompt there.
        Me.Close()
    End Sub

    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        ' Filling both columns again drops the changed ticks.
        cboImportedFeed_SelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Builds a new report on each print. Every section that starts is filled by its name and
    ''' ended; a section whose StartSection fails is skipped without EndSection. The report prints
    ''' only when EndReport succeeds, and any ErrorMessage left by any step is shown afterwards.
    ''' </summary>
    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        Dim i As Integer = 0
        Dim iRow As Integer = 0
        Dim iGridRow As Integer = 0
        Try
            moReport = New ElsaNix.cReport
            moReport.ApplicationName = "JALNENEX"
            moReport.ReportType = "ImportAnalysisRpt"
            moReport.ViewReport = False
            ElsaNix.cReport.ReportIcon = Me.Icon
            ElsaNix.cReport.ReportCaption = GetLangString(966)
            ' AndAlso skips StartReport when ReadReport fails.
            If moReport.ReadReport AndAlso moReport.StartReport Then
                ' The detail section gets one row per grid row: component, imported value, master
                ' value and difference, as shown.
                For i = 0 To moReport.Sections.Count - 1
                    If moReport.StartSection(moReport.Sections(i).Name) Then
                        Select Case moReport.Sections(i).Name
                            Case msSection_ImportAnalysisDetails
                                For iGridRow = 0 To grdFeedsImported.RowCount - 1
                                    iRow = moReport.CurrentSection.AddRow
                                    ' Grid columns 0 to 3 are taken by position and written to
                                    ' report columns 1 to 4, so reordering the grid's first four
                                    ' columns changes the printout; FormattedValue prints the text
                                    ' as displayed, including the not-applicable text.
                                    For iCol As Integer = 0 To 3
                                        moReport.CurrentSection.CellValue(iCol + 1, iRow) = grdFeedsImported.Rows(iGridRow).Cells(iCol).FormattedValue
                                    Next
                                Next
                            Case msSection_ImpFeed
                                moReport.CurrentSection.CellValue(1) = cboImportedFeed.Text
                            Case msSection_MstFeed
                                moReport.CurrentSection.CellValue(1) = cboMasterFeeds.Text
                            Case msSection_ImpAnalysisRptHeader, msSection_RptHeader
                                moReport.CurrentSection.CellValue(1) = GetLangString(966)
                            Case msSection_RptFooter
                                ' The footer date is the current date in the current culture's
                                ' short format.
                                moReport.CurrentSection.CellValue(1) = Now.ToShortDateString
                        End Select
                        moReport.EndSection()
                    End If
                Next
                If moReport.EndReport Then moReport.PrintReport()
            End If
            If moReport.ErrorMessage <> "" Then MessageBox.Show(moReport.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each click builds a new one-column table of component names in grid order, so table row i is
    ''' grid row i, and a new cSearch over it. The first match is looked up for the trimmed search
    ''' text, and Next is enabled from SearchNext.
    ''' </summary>
    Private Sub btnSearchInGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearchInGrid.Click
        Try
            ' The search matches grid cells against a table of the component column, which is
            ' column 0 in both.
            moDataTable = New DataTable
            moDataTable.Columns.Add(msGridCol_ChemCompName)
            For Each oRow As DataGridViewRow In grdFeedsImported.Rows
                ' A Nothing name cell is added as an empty string.
                moDataTable.Rows.Add("" & oRow.Cells(msGridCol_ChemCompName).Value)
            Next
            moSearch = New cSearch
            With moSearch
                .SourceSortedColumn = msGridCol_ChemCompName
                .SourceSortedColumnIndex = 0
                .SourceSortedOrder = "ASC"
                .SourceDataTable = moDataTable
                .SourceGrid = grdFeedsImported
                .GetDataTableFirstRow(txtSearchForInGrid.Text.Trim)
                btnNext.Enabled = .SearchNext
            End With
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the cSearch built by the last Search click; Next is enabled only after such a search,
    ''' and a text change disables it again.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            moSearch.GetDataTableNextRow()
            btnNext.Enabled = moSearch.SearchNext
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub txtSearchForInGrid_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearchForInGrid.TextChanged
        ' Next never goes on with a search made for other text.
        btnSearchInGrid.Enabled = (txtSearchForInGrid.Text.Trim <> "")
        btnNext.Enabled = False
    End Sub

    ''' <summary>
    ''' The import writes its faults to the application log, which is shown here.
    ''' </summary>
    Private Sub btnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLog.Click
        ' Opens the log file at cInit.LogFilePath through cLogDetails; an exception is only
        ' reported, and the reference is dropped in Finally on both paths.
        Dim oLog As cLogDetails = Nothing
        Try
            oLog = New cLogDetails
            oLog.AppendToFile = False
            oLog.LogFileName = cInit.LogFilePath
            oLog.ApplicationName = "JALNENEX"
            oLog.AppProcessType = cLogDetails.ProcessType.Other
            oLog.ShowLogFile()
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oLog = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Refresh repaints the status strip at once, so the message shows even while the caller keeps
    ''' the UI thread busy.
    ''' </summary>
    Private Sub moImportAnalysis_DisplayMessage(ByVal sMessage As String) Handles moImportAnalysis.DisplayMessage
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
    End Sub

End Class
