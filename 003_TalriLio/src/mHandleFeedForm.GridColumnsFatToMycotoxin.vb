' Appends each group's chemical-component columns to the dgvFeeds grid and records where that
' group's columns lie. Every AddColumnsFor function follows one pattern. It reads the group's
' static component list from cChemicalComponent and adds one column per entry to the right of all
' existing columns. It then pushes a TabPageDetails holding that column span onto the shared
' muGroupPageDetails list and stores the entry's position in the group's own tab index field.
' Because spans are taken from dgvFeeds.ColumnCount, the call order fixes both the column
' positions and the tab indexes. Failures go to moException.HandleException and make the function
' return False.
#Region " Option Statements "

Option Explicit On
Option Strict Off

#End Region

#Region " Imports "

Imports PriroZo
Imports System.Windows.Forms
Imports System.Collections.ObjectModel
Imports LanriVex.BELVATEC_DLL
Imports LanriVex.BELVATECDLLTranspose

#End Region

Partial Module mHandleFeedForm
#Region " Member Variables "

#End Region
#Region " Methods "
    ' special group indexing for chemical component to show or hide columns


    Private Function AddColumnsForFatGroup(ByVal bColumnReadOnly) As Boolean
        ' Builds the FAT group's columns from FAT_ChemicalComponents and registers their span.
        ' bResults starts False and becomes True only after the span is registered, so any
        ' exception leaves it False, and that is what Finally returns. The parameter has no
        ' declared type, so under Option Strict Off it arrives as Object and is converted when it
        ' is assigned to ReadOnly.
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try
            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            ' The current column count is the index the first new column will receive, so the span
            ' starts right after whatever groups were added earlier. For example, with 12 columns
            ' already present, StartColIndex is 12.
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page

            ' With an empty list no column is added, yet a zero-width span (start equal to end) is
            ' still registered below, so the group still gets a tab index.
            If LanriVex.cChemicalComponent.FAT_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.FAT_ChemicalComponents.Count - 1

                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.FAT_ChemicalComponents(iCount).ComponentName
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 80
                    Dim uChemicalComponentDetails As LanriVex.cChemicalComponent.ChemicalComponentDetails
                    dgvColumn.MaxInputLength = 8
                    ' The loop position is compared with an enum value, so the entry at the
                    ' FAT_Other_Lipid position is always made read-only, whatever bColumnReadOnly
                    ' says. This relies on the list order matching that enum.
                    If iCount = LanriVex.cChemicalCompEnum.FAT_Other_Lipid Then
                        dgvColumn.ReadOnly = True
                    Else
                        ' Every other FAT column takes the caller's flag.
                        dgvColumn.ReadOnly = bColumnReadOnly
                    End If
                    ' The GroupID is carried on the column's Tag, so code holding only the column
                    ' can still tell which group it belongs to.
                    dgvColumn.Tag = LanriVex.cChemicalComponent.FAT_ChemicalComponents(iCount).GroupID
                    ' msNumber_Fromat governs how formattable cell values are displayed, while
                    ' MaxInputLength above caps typed text at 8 characters.
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    ' Columns with ShowOnInterface False are still added, only hidden, so they
                    ' take a slot inside the group's span and shift every later index.
                    dgvColumn.Visible = LanriVex.cChemicalComponent.FAT_ChemicalComponents(iCount).ShowOnInterface

                    ' Columns.Add appends at the end, which keeps the span contiguous. Clearing
                    ' dgvColumn afterwards only drops the local reference; the grid keeps the
                    ' column.
                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next
            End If

            ' EndRowIndex receives the column count after the loop, so the span is start-inclusive
            ' and end-exclusive. For example, a start of 12 with five components gives EndRowIndex
            ' 17, covering columns 12 to 16.
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            ' The tab index is read before Add, so it equals the position the new entry will take.
            ' If two groups were registered before, miFAT_TabIndex becomes 2 and
            ' muGroupPageDetails(2) is this group.
            miFAT_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            ' If the exception happens mid-loop, the columns already added stay in the grid.
            ' However, no TabPageDetails is registered and miFAT_TabIndex keeps its previous
            ' value.
            moException.HandleException(ex)
            bResults = False
        Finally
            ' Assigning the function name inside Finally makes bResults the return value on both
            ' the success path and the exception path.
            AddColumnsForFatGroup = bResults
        End Try

    End Function


    ''' <summary>
    ''' Builds the AA columns from AA_ChemicalComponents in the same pattern as the FAT group, but
    ''' no column is forced read-only: every column takes the caller's flag. The flag is again
    ''' untyped and is converted on assignment.
    ''' </summary>
    Private Function AddColumnsForAAGroup(ByVal bColumnReadOnly) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.AA_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.AA_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.AA_ChemicalComponents(iCount).ComponentName
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 80
                    dgvColumn.ReadOnly = bColumnReadOnly
                    dgvColumn.Tag = LanriVex.cChemicalComponent.AA_ChemicalComponents(iCount).GroupID
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    dgvColumn.Visible = LanriVex.cChemicalComponent.AA_ChemicalComponents(iCount).ShowOnInterface


                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next
            End If


            ' The span and tab index are recorded exactly as for FAT, and miAA_TabIndex points at
            ' this group's entry in muGroupPageDetails.
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miAA_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForAAGroup = bResults
        End Try

    End Function


    ''' <summary>
    ''' Builds the mineral columns from MINERAL_ChemicalComponents in the shared pattern. All
    ''' columns follow the caller's flag, and the span is kept in the entry indexed by
    ''' miMinerals_TabIndex.
    ''' </summary>
    Private Function AddColumnsForMineralsGroup(ByVal bColumnReadOnly) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page


            If LanriVex.cChemicalComponent.MINERAL_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.MINERAL_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(iCount).ComponentName
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 80
                    dgvColumn.ReadOnly = bColumnReadOnly
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    dgvColumn.Tag = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(iCount).GroupID
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.Visible = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(iCount).ShowOnInterface

                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next


            End If
            ' An empty mineral list still registers a zero-width span here, so miMinerals_TabIndex
            ' is set whenever no exception occurs.
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miMinerals_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            moException.HandleException(ex)
            bResults = False
        Finally
            AddColumnsForMineralsGroup = bResults
        End Try

    End Function

    ''' <summary>
    ''' Builds the vitamin columns in the shared pattern. Unlike the first three builders, the
    ''' read-only flag is declared Boolean, so no conversion happens when it is assigned.
    ''' </summary>
    Private Function AddColumnsForVitaminesGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(iCount).ComponentName
                    dgvColumn.HeaderText = dgvColumn.Name
                    ' Vitamin columns are laid out at width 100 instead of the 80 used by most
                    ' other groups; width has no effect on the recorded span.
                    dgvColumn.Width = 100
                    dgvColumn.ReadOnly = bColumnsReadOnly
                    dgvColumn.Tag = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(iCount).GroupID
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.Visible = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(iCount).ShowOnInterface

                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next

            End If
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miVitamines_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForVitaminesGroup = bResults
        End Try

    End Function

    ''' <summary>
    ''' Builds the rates columns, the only group here that mixes combo box and text columns. For
    ''' each entry it first decides the column kind and then adds exactly one column of that kind.
    ''' Both kinds carry the same name, Tag and visibility rules, so the span and tab index work as
    ''' in the other groups.
    ''' </summary>
    Private Function AddColumnsForRatesGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        ' The combo column variable lives outside the loop and is reset to Nothing after each add,
        ' so each combo entry gets a fresh instance.
        Dim dgvColumnCombo As DataGridViewComboBoxColumn : dgvColumnCombo = Nothing
        Dim bisComboCoulmns As Boolean = False
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.Rates_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.Rates_ChemicalComponents.Count - 1

                    ' Both names are compared exactly, and the comparison is case-sensitive under
                    ' the default binary comparison. For either name, the column kind depends on
                    ' mbFormOpenedFrom_UserFeedbank; every other component gets a text column. For
                    ' example, "Use-UN-Ross" with the form not opened from the user feedbank sets
                    ' bisComboCoulmns to False and gets a combo column; opened from there, it gets
                    ' a text column.
                    If LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).ComponentName = "uNDF-For-CHO-C" Or
                            LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).ComponentName = "Use-UN-Ross" Then
                        If Not mbFormOpenedFrom_UserFeedbank Then
                            bisComboCoulmns = False
                        Else
                            bisComboCoulmns = True
                        End If
                    Else
                        bisComboCoulmns = True
                    End If

                    ' A False flag selects the combo branch. This column receives no items,
                    ' display format or input length limit here, only its name, header, type,
                    ' width, Tag, read-only flag and visibility.
                    If Not bisComboCoulmns Then
                        dgvColumnCombo = New DataGridViewComboBoxColumn
                        dgvColumnCombo.Name = LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).ComponentName
                        dgvColumnCombo.HeaderText = dgvColumnCombo.Name
                        ' ValueType is set to String on both kinds of rates column, so their cells
                        ' are typed as text.
                        dgvColumnCombo.ValueType = System.Type.GetType("System.String")
                        dgvColumnCombo.Width = 80
                        dgvColumnCombo.Tag = LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).GroupID
                        dgvColumnCombo.ReadOnly = bColumnsReadOnly
                        dgvColumnCombo.Visible = LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).ShowOnInterface

                        dgvFeeds.Columns.Add(dgvColumnCombo)
                        dgvColumnCombo = Nothing
                    Else
                        ' The text branch uses the same settings as the other groups' text
                        ' columns, plus a String ValueType.
                        Dim dgvColoumnText As New DataGridViewTextBoxColumn

                        dgvColoumnText.Name = LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).ComponentName
                        dgvColoumnText.HeaderText = dgvColoumnText.Name
                        dgvColoumnText.ValueType = System.Type.GetType("System.String")
                        dgvColoumnText.Width = 80
                        dgvColoumnText.DefaultCellStyle.Format = msNumber_Fromat
                        dgvColoumnText.Tag = LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).GroupID
                        dgvColoumnText.MaxInputLength = 8
                        dgvColoumnText.ReadOnly = bColumnsReadOnly
                        dgvColoumnText.Visible = LanriVex.cChemicalComponent.Rates_ChemicalComponents(iCount).ShowOnInterface

                        dgvFeeds.Columns.Add(dgvColoumnText)
                        dgvColoumnText = Nothing
                    End If


                Next
            End If
            ' The span covers both combo and text columns, since each branch appends exactly one
            ' column per entry.
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miRATES_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForRatesGroup = bResults
        End Try

    End Function


    ''' <summary>
    ''' Builds the IDs_CHO_PRT columns in the shared pattern, with the caller's read-only flag on
    ''' every column. The span is registered under miIDS_PRT_TabIndex.
    ''' </summary>
    Private Function AddColumnsForIDs_CHO_PRT_Group(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(iCount).ComponentName
                    dgvColumn.Tag = LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(iCount).GroupID
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 80
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.ReadOnly = bColumnsReadOnly
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    dgvColumn.Visible = LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(iCount).ShowOnInterface

                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next
            End If
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miIDS_PRT_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForIDs_CHO_PRT_Group = bResults
        End Try

    End Function



    ''' <summary>
    ''' Builds the IDs_FAs columns the same way and stores the entry index in miIDS_FA_TabIndex.
    ''' This group's tab position therefore depends on how many groups were registered before the
    ''' call.
    ''' </summary>
    Private Function AddColumnsForIDs_FAs_Group(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(iCount).ComponentName
                    dgvColumn.Tag = LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(iCount).GroupID
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 80
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.ReadOnly = bColumnsReadOnly
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    dgvColumn.Visible = LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(iCount).ShowOnInterface

                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next
            End If
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miIDS_FA_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForIDs_FAs_Group = bResults
        End Try

    End Function

    ''' <summary>
    ''' Builds the additive columns in the shared pattern at width 100, and their span goes into the
    ''' entry indexed by miAdditives_TabIndex.
    ''' </summary>
    Private Function AddColumnsForAdditivesGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.Additives_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.Additives_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.Additives_ChemicalComponents(iCount).ComponentName
                    dgvColumn.Tag = LanriVex.cChemicalComponent.Additives_ChemicalComponents(iCount).GroupID
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 100
                    dgvColumn.ReadOnly = bColumnsReadOnly
                    dgvColumn.Visible = LanriVex.cChemicalComponent.Additives_ChemicalComponents(iCount).ShowOnInterface
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat


                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next
            End If
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miAdditives_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForAdditivesGroup = bResults
        End Try

    End Function

    ''' <summary>
    ''' Builds the BioAvails columns in the shared pattern. Each entry yields one text column
    ''' limited to 8 typed characters and shown only when ShowOnInterface is set.
    ''' </summary>
    Private Function AddColumnsForBioAvailsGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.BioAvails_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.BioAvails_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.BioAvails_ChemicalComponents(iCount).ComponentName
                    dgvColumn.Tag = LanriVex.cChemicalComponent.BioAvails_ChemicalComponents(iCount).GroupID
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 80
                    dgvColumn.ReadOnly = bColumnsReadOnly
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    dgvColumn.Visible = LanriVex.cChemicalComponent.BioAvails_ChemicalComponents(iCount).ShowOnInterface
                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next
            End If
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miBioAvails_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)
            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForBioAvailsGroup = bResults
        End Try

    End Function


    ''' <summary>
    ''' Builds the optimize columns but, unlike the other groups, leaves some list entries out, so
    ''' this group's span can be narrower than its component list.
    ''' </summary>
    Private Function AddColumnsForOptimizeGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page
            If LanriVex.cChemicalComponent.Optimize_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.Optimize_ChemicalComponents.Count - 1
                    ' Entries whose list position equals any of the Safe_Max or Safe_Min enum
                    ' values get no column at all, not even a hidden one. For example, a list of
                    ' 10 entries with 4 matching positions produces 6 columns, so a StartColIndex
                    ' of 40 gives an EndRowIndex of 46. Because columns are skipped, a column's
                    ' offset within the span no longer equals its list position.
                    If iCount <> LanriVex.cChemicalCompEnum.Optimize_DC_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_DC_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_DP_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_DP_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_LDC_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_LDC_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_GF_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_GF_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_LBC_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_LBC_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_LDC_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_LDC_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_RH_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_RH_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_LS_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_LS_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_LG_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_LG_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_DS_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_DS_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_DG_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_DG_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_GS_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_GS_Safe_Min _
                            And iCount <> LanriVex.cChemicalCompEnum.Optimize_GG_Safe_Max And iCount <> LanriVex.cChemicalCompEnum.Optimize_GG_Safe_Min Then

                        Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                        dgvColumn.Name = LanriVex.cChemicalComponent.Optimize_ChemicalComponents(iCount).ComponentName
                        dgvColumn.Tag = LanriVex.cChemicalComponent.Optimize_ChemicalComponents(iCount).GroupID
                        dgvColumn.HeaderText = dgvColumn.Name
                        dgvColumn.Width = 80
                        dgvColumn.MaxInputLength = 8
                        dgvColumn.ReadOnly = bColumnsReadOnly
                        dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                        dgvColumn.Visible = LanriVex.cChemicalComponent.Optimize_ChemicalComponents(iCount).ShowOnInterface

                        dgvFeeds.Columns.Add(dgvColumn)
                        dgvColumn = Nothing
                    End If

                Next

            End If
            ' EndRowIndex counts only the columns actually added, so skipped entries are not part
            ' of the span.
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miOprtimzes_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForOptimizeGroup = bResults
        End Try

    End Function

    ''' <summary>
    ''' Builds the mycotoxin columns in the shared pattern, with each text column taking the
    ''' caller's read-only flag.
    ''' </summary>
    Private Function AddColumnsForMycotoxinGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bResults As Boolean = False
        Dim iCount As Integer = 0
        Try

            Dim uTabPageDetails As TabPageDetails
            uTabPageDetails = New TabPageDetails
            uTabPageDetails.StartColIndex = dgvFeeds.ColumnCount 'give the start column index for tab page

            If LanriVex.cChemicalComponent.Mycotoxin_ChemicalComponents.Count > 0 Then
                For iCount = 0 To LanriVex.cChemicalComponent.Mycotoxin_ChemicalComponents.Count - 1
                    Dim dgvColumn As DataGridViewTextBoxColumn : dgvColumn = New DataGridViewTextBoxColumn
                    dgvColumn.Name = LanriVex.cChemicalComponent.Mycotoxin_ChemicalComponents(iCount).ComponentName
                    dgvColumn.Tag = LanriVex.cChemicalComponent.Mycotoxin_ChemicalComponents(iCount).GroupID
                    dgvColumn.HeaderText = dgvColumn.Name
                    dgvColumn.Width = 80
                    dgvColumn.MaxInputLength = 8
                    dgvColumn.ReadOnly = bColumnsReadOnly
                    dgvColumn.DefaultCellStyle.Format = msNumber_Fromat
                    dgvColumn.Visible = LanriVex.cChemicalComponent.Mycotoxin_ChemicalComponents(iCount).ShowOnInterface
                    dgvFeeds.Columns.Add(dgvColumn)
                    dgvColumn = Nothing
                Next
            End If
            ' miMycotoxin_TabIndex is whatever count muGroupPageDetails had when this builder ran;
            ' where the function sits in this module does not decide it.
            uTabPageDetails.EndRowIndex = dgvFeeds.ColumnCount  'Give the end Row index for Tab page
            miMycotoxin_TabIndex = muGroupPageDetails.Count          'gave id for tab page
            muGroupPageDetails.Add(uTabPageDetails)

            bResults = True
        Catch ex As Exception
            bResults = False
            moException.HandleException(ex)
        Finally
            AddColumnsForMycotoxinGroup = bResults
        End Try

    End Function

#End Region


End Module
