' Builds one DataGridView into a collapsible list of chemical-component groups. Each group has a
' bold, underlined LightSteelBlue header row, followed by one row for each component whose
' ShowOnInterface is not False; the display names can also be collected into a DataTable.
' SetComponentGrid stores the grid and layout flags. ShowJALNENEXComponents then runs the Add
' methods in a fixed order, each recording its header row in a *_TabIndex field and its row range
' in muGroupPageDetails, and finishes by hiding every non-header row and applying colors. The form
' then sends grid events to the Handle methods: clicking a header toggles its group through a Show
' method using an "S"/"H" row tag, entering a read-only non-header cell sends a Tab, and sort
' comparisons involving header rows are marked handled. All state is held in module-level fields,
' so the module serves one grid at a time.
Imports System.Collections.ObjectModel
Imports LanriVex

Friend Module mComponentHandling
    ''' <summary>
    ''' Shared handler passed the exception from most Catch blocks in this module; methods whose
    ''' Catch is empty skip it.
    ''' </summary>
    Private moexception As New PriroZo.cException
    Private moGlobalGen As New PriroZo.cGlobalGen

    ''' <summary>
    ''' One range per group, in the order the Add methods run. Each *_GrpRow field holds its group's
    ''' position here, taken from Count just before the Add. The collection is rebuilt on every
    ''' ShowJALNENEXComponents call, so a position holds only while groups are added in the same
    ''' order. With general edit rows enabled, the general-edit group takes position 0 and the
    ''' general group moves to 1; without them the general group is 0.
    ''' </summary>
    Private muGroupPageDetails As Collection(Of TabPageDetails)

    ''' <summary>
    ''' The grid every method reads and writes. It is assigned only by SetComponentGrid, so that
    ''' call must come before any other method. Until then this is Nothing, and any access throws,
    ''' including in the event handlers that have no Try block.
    ''' </summary>
    Private grdComponents As DataGridView
    ''' <summary>
    ''' Position in muGroupPageDetails of each group's range, used as the index by the Show methods
    ''' and ReturnStartRowAndEndRow. Without general edit rows the Add order gives general 0,
    ''' mineral 1, vitamin 2, amino acids 3, fat 4, rates 5, bioavailability 6, digestibility 7,
    ''' miscellaneous 8, mycotoxin 9; with them each moves up by one. miCommon_GrpRow is not
    ''' assigned in this module, so it keeps its default 0, which is the general-edit group's
    ''' position when that group is added.
    ''' </summary>
    Private miCommon_GrpRow As Integer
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
    Private miMycotoxin_GrpRow As Integer
    ''' <summary>
    ''' Column names of the grid that every Add and Show method writes to; the grid passed to
    ''' SetComponentGrid must contain columns with exactly these names, or the Cells lookups throw.
    ''' </summary>
    Private Const msJALNENEXComponent As String = "JALNENEXComponent"
    Private Const msJALNENEXComponentUnit As String = "JALNENEXComponentUnit"
    ''' <summary>
    ''' Grid row index of each group's header row. Each Add method sets it from RowCount just before
    ''' adding the header. RowsAllInVisible, SetColorSettings, HandleCellEnterEvent,
    ''' HandleRowClickEvent and HandleComponentSort compare against these values, so they are valid
    ''' only after ShowJALNENEXComponents has run on the current grid contents.
    ''' </summary>
    Private miCommonEdit_TabIndex As Integer = 0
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
    Private miMycotoxin_TabIndex As Integer = 0
    ''' <summary>
    ''' Row that RowsAllInVisible re-shows and tags "Price" when mbShowPrice is True. The last
    ''' assignment before RowsAllInVisible wins, which with price enabled is always the row appended
    ''' at the end of ShowJALNENEXComponents.
    ''' </summary>
    Private miPriceRow As Integer = 0

    ''' <summary>
    ''' Layout flags copied from SetComponentGrid's arguments. Changing one only takes effect on the
    ''' next ShowJALNENEXComponents call, because the Add methods read them while building rows.
    ''' </summary>
    Private mbShowUnitInDffColumn As Boolean = False
    ''' <summary>
    ''' Table that receives one "ChemicalComp" row per component row. It is either the table the
    ''' caller passes to ShowJALNENEXComponents or one created on demand by
    ''' AddChemcialCompponentToTable.
    ''' </summary>
    Private moComponentDataTable As Data.DataTable = Nothing
    Private mbShowGeneralEditsRows As Boolean = False
    Private mbShowPrice As Boolean = False
    Private mbNoShowC18_4_ID As Boolean = False
    ''' <summary>
    ''' Must be called before ShowJALNENEXComponents, because it stores the grid and the layout
    ''' flags that every Add and Show method reads. With bShowUnitInDiffColum False, the unit is
    ''' appended to the name text and row tags carry a "|index" suffix.
    ''' </summary>
    Friend Sub SetComponentGrid(ByVal grdToSet As DataGridView, ByVal bShowUnitInDiffColum As Boolean,
                                Optional ByVal bAddGeneralInfoRows As Boolean = False,
                                Optional ByVal bShowPrice As Boolean = False,
                                Optional ByVal bNoShowC18_4_ID As Boolean = False)
        Try
            ' Only references and flags are stored here; no rows exist until
            ' ShowJALNENEXComponents builds them.
            grdComponents = grdToSet
            mbShowUnitInDffColumn = bShowUnitInDiffColum
            mbShowGeneralEditsRows = bAddGeneralInfoRows
            mbShowPrice = bShowPrice
            mbNoShowC18_4_ID = bNoShowC18_4_ID
            grdComponents.SelectionMode = DataGridViewSelectionMode.CellSelect
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the whole grid and returns the name table through the ByRef argument. Calling it
    ''' again discards all rows, the header indexes, the group ranges and the "S"/"H" expand state,
    ''' because every row is new.
    ''' </summary>
    Friend Sub ShowJALNENEXComponents(Optional ByRef oDatatable As System.Data.DataTable = Nothing)
        Try
            ' A table passed in keeps its columns but loses its rows on the next line. It must
            ' already have a String column named "ChemicalComp", since
            ' AddChemcialCompponentToTable writes only that column and creates a table only when
            ' this one is Nothing.
            moComponentDataTable = oDatatable
            ' A fresh collection, so group positions restart at 0 on every rebuild; the *_GrpRow
            ' values set by the Add methods below assume this.
            muGroupPageDetails = New Collection(Of TabPageDetails)
            If Not moComponentDataTable Is Nothing Then moComponentDataTable.Rows.Clear()
            ' When enabled, this must run before AddCommonEditComponents: it clears the grid and
            ' adds its own rows, and AddCommonEditComponents clears the grid only when this flag
            ' is False, so the general-edit rows survive.
            If mbShowGeneralEditsRows = True Then AddGeneralEditComponents()

            ' This call order fixes the positions in muGroupPageDetails and the header row
            ' indexes. Moving or removing a call changes every later *_GrpRow value.
            AddCommonEditComponents()
            AddMineralComponents()
            AddVitaminComponents()
            AddAminoAcids()
            AddFattyAcids()
            AddRates()
            AddMinVitBioavailabilities()
            AddIntestinalDigestibilities()
            AddMiscellaneous()
            AddMycotoxin()

            ' The price row is appended after every group, so it lies outside every range in
            ' muGroupPageDetails and no Show method toggles it. RowsAllInVisible makes it visible
            ' and tags it.
            If mbShowPrice = True Then
                Dim lnIndex As Integer = grdComponents.Rows.Add()
                miPriceRow = lnIndex
                With grdComponents.Rows(lnIndex)
                    .Cells(msJALNENEXComponent).Value = GetLangString(96) ' price
                    ' Only English_Label gets the per-Ton text; every other unit setting falls to
                    ' the per-MT branch.
                    If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
                        .Cells(msJALNENEXComponentUnit).Value = GetLangString(96) & "(" & cProgramSettings.Currency & "/Ton)"
                    Else
                        .Cells(msJALNENEXComponentUnit).Value = GetLangString(96) & "(" & cProgramSettings.Currency & "/MT)"
                    End If
                End With
            End If
            ' Must run after all Add calls because it dereferences every header index. Any index
            ' left from an earlier build that exceeds the new row count would throw here and be
            ' handled.
            RowsAllInVisible()
            ' Runs last so the header color is the final color applied to each header name cell.
            SetColorSettings()
            ' Hands back the table, including one created inside this call when the caller passed
            ' Nothing.
            oDatatable = moComponentDataTable
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the shared color scheme, then repaints each header name cell LightSteelBlue. That
    ''' color is also what HandleGridMouseHoverEvent tests to show the hand cursor, so a header
    ''' painted any other color loses its click cue.
    ''' </summary>
    Friend Sub SetColorSettings()
        Dim loColorSetting As New PriroZo.cColorSetting
        Try
            ' The generic read-only and grid color settings come first, and the header colors
            ' below are set after them.
            loColorSetting.ApplyColorSettings_ForReadOnlyColumn(grdComponents)
            loColorSetting.ApplyColorSetting_ForGrid(grdComponents)
            grdComponents.Rows(miGeneral_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miGeneral_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miAA_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miBioAvails_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miIDigest_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miMinerals_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miVitamines_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miMisc_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miFAT_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miRATES_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            grdComponents.Rows(miMycotoxin_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            ' The second general-edit header exists only when general edit rows were added, so it
            ' is colored only then.
            If mbShowGeneralEditsRows = True Then grdComponents.Rows(miCommonEdit_TabIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates a new Font with the grid's default family and size, in bold plus underline, for
    ''' header name cells. Each call returns a separate instance. On failure the handler is called
    ''' and Nothing is returned, which leaves the cell with its inherited font.
    ''' </summary>
    Friend Function GetNewFontStyle() As Font
        Dim loReturnFont As Font = Nothing
        Try
            loReturnFont = New Font(grdComponents.DefaultCellStyle.Font.FontFamily, grdComponents.DefaultCellStyle.Font.Size, FontStyle.Bold Or FontStyle.Underline)
        Catch ex As Exception
            loReturnFont = Nothing
            moexception.HandleException(ex)
        Finally
            ' The result is assigned in Finally, so the value set in either the Try or the Catch
            ' branch is returned.
            GetNewFontStyle = loReturnFont
        End Try
    End Function

    ''' <summary>
    ''' Builds the general-edit block at the top of the grid. Row 0 is a header and rows 1 to 4 are
    ''' plain rows. Row 5 is the header whose index goes into miCommonEdit_TabIndex. Fifteen rows
    ''' follow, at 6 to 20, which become the range at position 0. Unlike component rows, these rows
    ''' get no Tag, no unit and no DataTable entry.
    ''' </summary>
    Friend Sub AddGeneralEditComponents()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        Dim loColorSetting As New PriroZo.cColorSetting
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            ' As the first Add method when enabled, it alone empties the grid for the rebuild.
            grdComponents.Rows.Clear()
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)

                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(488)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(8)
            End With
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(9)
            End With
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(195)
            End With
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(95)
            End With
            ' RowCount is 5 here (rows 0 to 4), so the header added next sits at index 5, and that
            ' is the row HandleRowClickEvent treats as the toggle for ShowGeneral.
            miCommonEdit_TabIndex = grdComponents.RowCount

          
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(521)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            loTabpageDetails = New TabPageDetails()
            ' Range starts after the header: index 6. The header is therefore outside the range
            ' ShowGeneral loops over.
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(96) ' Price 
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(4)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(522)
            End With


            ' miPriceRow is reassigned on several rows below. Only the last one, at index 20 in
            ' this block, survives the method, and ShowJALNENEXComponents overwrites it again when
            ' mbShowPrice is True.
            lnCurrentRow = grdComponents.Rows.Add()
            miPriceRow = lnCurrentRow
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(691)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(773)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(781)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            miPriceRow = lnCurrentRow
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(782)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(800)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(801)
            End With


            lnCurrentRow = grdComponents.Rows.Add()
            miPriceRow = lnCurrentRow
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(802)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(803)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            miPriceRow = lnCurrentRow
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(804)
            End With


            lnCurrentRow = grdComponents.Rows.Add()
            miPriceRow = lnCurrentRow
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(807)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(808)
            End With

            lnCurrentRow = grdComponents.Rows.Add()
            miPriceRow = lnCurrentRow
            With grdComponents.Rows(lnCurrentRow)
                .Cells(msJALNENEXComponent).Value = GetLangString(809)
            End With

            ' EndRowIndex is RowCount - 1 = 20, giving the range 6..20. It is set before the Add
            ' because TabPageDetails is a structure and the collection keeps a copy.
            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the general group: a header, then the General items below General_Calibrate_Starch, all
    ''' PROTINE and CHO items, and FAT item 0. The range starts after the header and ends at the
    ''' last row added.
    ''' </summary>
    Friend Sub AddCommonEditComponents()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        Dim loColorSetting As New PriroZo.cColorSetting
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            ' Clears the grid only when AddGeneralEditComponents did not run. Otherwise the 21
            ' rows it added (0 to 20) stay, and this group begins at 21.
            If mbShowGeneralEditsRows = False Then grdComponents.Rows.Clear()

            ' The header index is 0 without general edit rows and 21 with them. The group position
            ' on the next line is correspondingly 0 or 1.
            miGeneral_TabIndex = grdComponents.RowCount
            miGenenral_GrpRow = muGroupPageDetails.Count
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(278)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            loTabpageDetails = New TabPageDetails()
            loTabpageDetails.StartRowIndex = grdComponents.RowCount

            If cChemicalComponent.General_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.General_ChemicalComponents.Count - 1
                    ' The General collection is split by index at General_Calibrate_Starch. Items
                    ' below it appear here and the rest appear in AddMiscellaneous, so each
                    ' General item lands in exactly one group.
                    If i < cChemicalCompEnum.General_Calibrate_Starch Then
                        ' Written as Not (… = False), so an item is shown unless ShowOnInterface
                        ' is explicitly False.
                        If Not (cChemicalComponent.General_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                            lnCurrentRow = grdComponents.Rows.Add()
                            lsCurrentUnit = cChemicalComponent.General_ChemicalComponents.Item(i).ComponentMetricUnit
                            With grdComponents.Rows(lnCurrentRow)
                                .Cells(msJALNENEXComponent).Value = cChemicalComponent.General_ChemicalComponents.Item(i).ComponentName
                                ' With a separate unit column, the Tag is the bare GroupID.
                                ' Otherwise the unit joins the name after one space, and the Tag
                                ' becomes GroupID, "|" and i. The index i counts within this
                                ' collection, hidden items included; for example, a GroupID G at i
                                ' = 3 gives "G|3".
                                If mbShowUnitInDffColumn = True Then
                                    .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                    .Tag = cChemicalComponent.General_ChemicalComponents.Item(i).GroupID
                                Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                    .Tag = cChemicalComponent.General_ChemicalComponents.Item(i).GroupID & "|" & i
                                End If
                                ' The table receives the text as displayed, so with the unit
                                ' appended to the name, the stored name includes the unit too.
                                AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                            End With
                        End If

                    End If
                Next
            End If

            If cChemicalComponent.PROTINE_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.PROTINE_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.PROTINE_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        lsCurrentUnit = cChemicalComponent.PROTINE_ChemicalComponents.Item(i).ComponentMetricUnit
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.PROTINE_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.PROTINE_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.PROTINE_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If

            If cChemicalComponent.CHO_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.CHO_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.CHO_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        lsCurrentUnit = cChemicalComponent.CHO_ChemicalComponents.Item(i).ComponentMetricUnit
                        With grdComponents.Rows(lnCurrentRow)
                            ' The peNDF component is shown under a localized caption instead of
                            ' its stored name; its Tag and unit follow the same rule as every
                            ' other row.
                            If cChemicalComponent.CHO_ChemicalComponents.Item(i).ComponentName = cConstantsChemcalComponents.CHO_peNDF Then
                                .Cells(msJALNENEXComponent).Value = GetLangString(712)
                            Else : .Cells(msJALNENEXComponent).Value = cChemicalComponent.CHO_ChemicalComponents.Item(i).ComponentName
                            End If
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.CHO_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.CHO_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If

            ' Only FAT item 0 belongs to this group. AddFattyAcids starts its loop at 1, so each
            ' FAT item appears in exactly one group. The Tag suffix here is always "|0".
            If cChemicalComponent.FAT_ChemicalComponents.Count > 0 Then
                Dim i As Integer = 0
                lsCurrentUnit = cChemicalComponent.FAT_ChemicalComponents.Item(i).ComponentMetricUnit
                lnCurrentRow = grdComponents.Rows.Add()
                With grdComponents.Rows(lnCurrentRow)
                    .Cells(msJALNENEXComponent).Value = cChemicalComponent.FAT_ChemicalComponents.Item(i).ComponentName
                    If mbShowUnitInDffColumn = True Then
                        .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                        .Tag = cChemicalComponent.FAT_ChemicalComponents.Item(i).GroupID
                    Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                        .Tag = cChemicalComponent.FAT_ChemicalComponents.Item(i).GroupID & "|" & i
                    End If
                    AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                End With
            End If
            ' If no component rows were added, EndRowIndex is StartRowIndex - 1. The Show loops
            ' over this range then run zero times.
            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Appends one row holding sValue to moComponentDataTable, creating a one-column String table
    ''' named "ChemicalComp" if none exists. It is called once per component row, never for headers,
    ''' so table row n matches the n-th component row in grid order. A caller-supplied table without
    ''' that column makes Item("ChemicalComp") throw, and the handler takes it.
    ''' </summary>
    Private Sub AddChemcialCompponentToTable(ByVal sValue As String)
        Dim loNewRow As DataRow = Nothing

        Try
            If moComponentDataTable Is Nothing Then
                moComponentDataTable = New DataTable
                moComponentDataTable.Columns.Add("ChemicalComp", System.Type.GetType("System.String"))
            End If
            loNewRow = moComponentDataTable.NewRow
            loNewRow.Item("ChemicalComp") = sValue
            moComponentDataTable.Rows.Add(loNewRow)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            loNewRow = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Adds the minerals header and one row per shown MINERAL item.
    ''' </summary>
    Friend Sub AddMineralComponents()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            loTabpageDetails = New TabPageDetails()
            ' Header index and range start are both taken from RowCount before the header is
            ' added. From this group on, StartRowIndex therefore equals the header row, so the
            ' range includes it; that is why each Show method re-shows its header after the loop.
            miMinerals_TabIndex = grdComponents.RowCount
            miMineral_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(279)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.MINERAL_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.MINERAL_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.MINERAL_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        lsCurrentUnit = cChemicalComponent.MINERAL_ChemicalComponents.Item(i).ComponentMetricUnit
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.MINERAL_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.MINERAL_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.MINERAL_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If

            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Adds the vitamins header and one row per shown VITAMINES item. The range starts at the
    ''' header row, as in AddMineralComponents.
    ''' </summary>
    Friend Sub AddVitaminComponents()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            loTabpageDetails = New TabPageDetails()
            miVitamines_TabIndex = grdComponents.RowCount
            miVitamin_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(280)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.VITAMINES_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.VITAMINES_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        ' Vitamins are the only group here whose unit follows the program unit
                        ' setting: Metric_Label uses the metric unit, and any other setting uses
                        ' the English unit. The choice is made at build time, so a later change of
                        ' unit needs a rebuild.
                        If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label Then
                            lsCurrentUnit = cChemicalComponent.VITAMINES_ChemicalComponents.Item(i).ComponentMetricUnit
                        Else : lsCurrentUnit = cChemicalComponent.VITAMINES_ChemicalComponents.Item(i).ComponentEnglishUnit
                        End If
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.VITAMINES_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.VITAMINES_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.VITAMINES_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If
            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the amino-acid header and one row per shown AA item. The range starts at the header
    ''' row.
    ''' </summary>
    Friend Sub AddAminoAcids()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            loTabpageDetails = New TabPageDetails()
            miAA_TabIndex = grdComponents.RowCount
            miAA_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(281)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.AA_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.AA_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.AA_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        lsCurrentUnit = cChemicalComponent.AA_ChemicalComponents.Item(i).ComponentMetricUnit
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.AA_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.AA_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.AA_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If
           

            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the fatty-acid header and the FAT items from index 1 upward; item 0 was placed in the
    ''' general group by AddCommonEditComponents.
    ''' </summary>
    Friend Sub AddFattyAcids()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            loTabpageDetails = New TabPageDetails()
            miFAT_TabIndex = grdComponents.RowCount
            miFAT_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(282)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.FAT_ChemicalComponents.Count > 0 Then
                ' Starting at 1 means a FAT collection with one item yields a header-only group,
                ' whose range is just the header row.
                For i As Integer = 1 To cChemicalComponent.FAT_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.FAT_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        lsCurrentUnit = cChemicalComponent.FAT_ChemicalComponents.Item(i).ComponentMetricUnit
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.FAT_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.FAT_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.FAT_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If


            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the rates header and one row per shown Rates item. The range starts at the header row.
    ''' </summary>
    Friend Sub AddRates()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            loTabpageDetails = New TabPageDetails()
            miRATES_TabIndex = grdComponents.RowCount
            miRates_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(283)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.Rates_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.Rates_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.Rates_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        lsCurrentUnit = cChemicalComponent.Rates_ChemicalComponents.Item(i).ComponentMetricUnit
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.Rates_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.Rates_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.Rates_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If
            

            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the mineral/vitamin bioavailability header and one row per shown BioAvails item. The
    ''' range starts at the header row.
    ''' </summary>
    Friend Sub AddMinVitBioavailabilities()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try

            loTabpageDetails = New TabPageDetails()
            miBioAvails_TabIndex = grdComponents.RowCount
            miBioAvails_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(284)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.BioAvails_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.BioAvails_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.BioAvails_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lsCurrentUnit = cChemicalComponent.BioAvails_ChemicalComponents.Item(i).ComponentMetricUnit
                        lnCurrentRow = grdComponents.Rows.Add()
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.BioAvails_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.BioAvails_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.BioAvails_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If
            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds one header followed by the IDs_CHO_PRT items and then the IDs_FAs items, all in a
    ''' single range. Each row's Tag uses its own collection's GroupID, and i restarts at 0 for the
    ''' second collection, so "|index" suffixes can repeat within this group.
    ''' </summary>
    Friend Sub AddIntestinalDigestibilities()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        ' Starts True and is reset on every shown item, so the C18_4_ID decision never carries
        ' over to the next item.
        Dim lbShowC18_4_ID As Boolean = True
        Try
            loTabpageDetails = New TabPageDetails()
            miIDigest_TabIndex = grdComponents.RowCount
            miIDigest_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(285)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count > 0 Then

                For i As Integer = 0 To cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lnCurrentRow = grdComponents.Rows.Add()
                        lsCurrentUnit = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(i).ComponentMetricUnit
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With

                    End If
                Next
            End If
            If cChemicalComponent.IDs_FAs_ChemicalComponents.Count > 0 Then

                For i As Integer = 0 To cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.IDs_FAs_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        ' Only the item whose database name is exactly "C18_4_ID" can be
                        ' suppressed, and only when mbNoShowC18_4_ID is True; every other shown
                        ' item is always added.
                        If cChemicalComponent.IDs_FAs_ChemicalComponents.Item(i).ComponentNameFormDB = "C18_4_ID" Then
                            If mbNoShowC18_4_ID = True Then
                                lbShowC18_4_ID = False
                            Else : If mbNoShowC18_4_ID = False Then lbShowC18_4_ID = True
                            End If
                        Else : lbShowC18_4_ID = True
                        End If
                        If lbShowC18_4_ID = True Then
                            lsCurrentUnit = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(i).ComponentMetricUnit
                            lnCurrentRow = grdComponents.Rows.Add()
                            With grdComponents.Rows(lnCurrentRow)
                                .Cells(msJALNENEXComponent).Value = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(i).ComponentName
                                If mbShowUnitInDffColumn = True Then
                                    .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                    .Tag = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(i).GroupID
                                Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                    .Tag = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(i).GroupID & "|" & i
                                End If
                                AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                            End With
                        End If

                    End If
                Next
            End If

            ' One range covers both collections, so ShowIntestinalDigestibilities toggles them
            ' together.
            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the miscellaneous header, all shown Additives items, then the General items from
    ''' General_Calibrate_Starch upward. For example, with a split at k and N General items, indices
    ''' 0 to k-1 went to the general group and k to N-1 land here.
    ''' </summary>
    Friend Sub AddMiscellaneous()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            loTabpageDetails = New TabPageDetails()
            miMisc_TabIndex = grdComponents.RowCount
            miMisc_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(286)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.Additives_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.Additives_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.Additives_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lsCurrentUnit = cChemicalComponent.Additives_ChemicalComponents.Item(i).ComponentMetricUnit
                        lnCurrentRow = grdComponents.Rows.Add()
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.Additives_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.Additives_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.Additives_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If
            If cChemicalComponent.General_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.General_ChemicalComponents.Count - 1
                    ' The complement of the test in AddCommonEditComponents; changing one test
                    ' without the other would drop items or show them twice.
                    If (i >= cChemicalCompEnum.General_Calibrate_Starch) Then
                        If Not (cChemicalComponent.General_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                            lnCurrentRow = grdComponents.Rows.Add()
                            lsCurrentUnit = cChemicalComponent.General_ChemicalComponents.Item(i).ComponentMetricUnit
                            With grdComponents.Rows(lnCurrentRow)
                                .Cells(msJALNENEXComponent).Value = cChemicalComponent.General_ChemicalComponents.Item(i).ComponentName
                                If mbShowUnitInDffColumn = True Then
                                    .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                    .Tag = cChemicalComponent.General_ChemicalComponents.Item(i).GroupID
                                Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                    .Tag = cChemicalComponent.General_ChemicalComponents.Item(i).GroupID & "|" & i
                                End If
                                AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                            End With
                        End If
                    End If
                Next
            End If
            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Adds the mycotoxin header and one row per shown Mycotoxin item. The range starts at the
    ''' header row.
    ''' </summary>
    Friend Sub AddMycotoxin()
        Dim lnCurrentRow As Integer = 0
        Dim lnIndex As Integer = 0
        
        Dim loTabpageDetails As TabPageDetails
        Dim lsCurrentUnit As String = ""
        Try
            loTabpageDetails = New TabPageDetails()
            miMycotoxin_TabIndex = grdComponents.RowCount
            miMycotoxin_GrpRow = muGroupPageDetails.Count
            loTabpageDetails.StartRowIndex = grdComponents.RowCount
            lnCurrentRow = grdComponents.Rows.Add()
            With grdComponents.Rows(lnCurrentRow)
                .ReadOnly = True
                .Cells(msJALNENEXComponent).Value = GetLangString(677)
                .Cells(msJALNENEXComponent).Style.Font = GetNewFontStyle()
                .Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue
            End With

            If cChemicalComponent.Mycotoxin_ChemicalComponents.Count > 0 Then
                For i As Integer = 0 To cChemicalComponent.Mycotoxin_ChemicalComponents.Count - 1
                    If Not (cChemicalComponent.Mycotoxin_ChemicalComponents.Item(i).ShowOnInterface = False) Then
                        lsCurrentUnit = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(i).ComponentMetricUnit
                        lnCurrentRow = grdComponents.Rows.Add()
                        With grdComponents.Rows(lnCurrentRow)
                            .Cells(msJALNENEXComponent).Value = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(i).ComponentName
                            If mbShowUnitInDffColumn = True Then
                                .Cells(msJALNENEXComponentUnit).Value = lsCurrentUnit
                                .Tag = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(i).GroupID
                            Else : .Cells(msJALNENEXComponent).Value = .Cells(msJALNENEXComponent).Value & Space(1) & lsCurrentUnit
                                .Tag = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(i).GroupID & "|" & i
                            End If
                            AddChemcialCompponentToTable(.Cells(msJALNENEXComponent).Value)
                        End With
                    End If
                Next
            End If
            loTabpageDetails.EndRowIndex = grdComponents.RowCount - 1
            muGroupPageDetails.Add(loTabpageDetails)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Finds the row range of the group whose GroupID matches sGroupID, compared case-insensitively
    ''' through ToUpper. Cases are tried in order and each reads Item(0) of its collection, so an
    ''' empty collection reached before the match throws and both outputs become -1. A GroupID
    ''' matching no case leaves both ByRef arguments unchanged. If two collections share a GroupID,
    ''' the first case wins.
    ''' </summary>
    Friend Sub ReturnStartRowAndEndRow(ByVal sGroupID As String, ByRef iStartRowIndex As Integer, ByRef iEndRowIndex As Integer)
        Dim loTabpageDetails As TabPageDetails
        Try
            ' Case-insensitive comparison: both sides are uppercased, so "commonedite" also
            ' matches the literal case below.
            Select Case sGroupID.ToUpper
                Case cChemicalComponent.General_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miGenenral_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.Additives_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miMisc_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.BioAvails_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miBioAvails_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.FAT_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miFAT_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miIDigest_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.MINERAL_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miMineral_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.VITAMINES_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miVitamin_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.Rates_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miRates_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                Case cChemicalComponent.AA_ChemicalComponents.Item(0).GroupID.ToUpper
                    loTabpageDetails = muGroupPageDetails(miAA_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
                ' A fixed key selects the range at miCommon_GrpRow, which is 0. That is the
                ' general-edit range only when general edit rows were added; otherwise position 0
                ' is the general group.
                Case "CommonEdite".ToUpper
                    loTabpageDetails = muGroupPageDetails(miCommon_GrpRow)
                    iStartRowIndex = loTabpageDetails.StartRowIndex
                    iEndRowIndex = loTabpageDetails.EndRowIndex
            End Select
        Catch ex As Exception
            ' -1 for both marks failure; callers looping from start to end with these values run
            ' zero times.
            iStartRowIndex = -1
            iEndRowIndex = -1
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Collapses every group: all rows are hidden, then each header is shown again. Runs once per
    ''' rebuild; header Tags are still empty, so the first click on any header expands it.
    ''' </summary>
    Friend Sub RowsAllInVisible()
        Try
            For Each oRow As DataGridViewRow In grdComponents.Rows
                oRow.Visible = False
            Next
            grdComponents.Rows(miGeneral_TabIndex).Visible = True
            grdComponents.Rows(miMinerals_TabIndex).Visible = True
            grdComponents.Rows(miVitamines_TabIndex).Visible = True
            grdComponents.Rows(miAA_TabIndex).Visible = True
            grdComponents.Rows(miFAT_TabIndex).Visible = True
            grdComponents.Rows(miRATES_TabIndex).Visible = True
            grdComponents.Rows(miBioAvails_TabIndex).Visible = True
            grdComponents.Rows(miIDigest_TabIndex).Visible = True
            grdComponents.Rows(miMisc_TabIndex).Visible = True
            grdComponents.Rows(miMycotoxin_TabIndex).Visible = True
            ' The general-edit header exists only when general edit rows were built, so it is
            ' re-shown only then.
            If mbShowGeneralEditsRows = True Then grdComponents.Rows(miCommonEdit_TabIndex).Visible = True
            If mbShowPrice = True Then
                grdComponents.Rows(miPriceRow).Visible = True
                ' Marks the price row so it can be told apart from component rows, whose Tags hold
                ' a GroupID.
                grdComponents.Rows(miPriceRow).Tag = "Price"
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets visibility for the general group's range, found through miGenenral_GrpRow, and keeps
    ''' its header visible. That range starts after the header, so the re-show on the header line
    ''' does not change anything here.
    ''' </summary>
    Friend Sub ShowCommonEdit(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miGenenral_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miGeneral_TabIndex).Visible = True
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets visibility for the minerals range. The range begins at the header row, so the loop
    ''' hides the header when bVisible is False, and the line after the loop restores it.
    ''' </summary>
    Friend Sub ShowMinrealEdit(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miMineral_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miMinerals_TabIndex).Visible = True
            End With
        Catch ex As Exception
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as ShowMinrealEdit for the vitamins range: the loop covers the header, then the
    ''' header is made visible again.
    ''' </summary>
    Friend Sub ShowVitaminEdit(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miVitamin_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miVitamines_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the amino-acid range and its header.
    ''' </summary>
    Friend Sub ShowAminoAcids(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miAA_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miAA_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the fatty-acid range and its header.
    ''' </summary>
    Friend Sub ShowFattyAcids(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miFAT_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miFAT_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the rates range and its header.
    ''' </summary>
    Friend Sub ShowRates(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miRates_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miRATES_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the bioavailability range and its header.
    ''' </summary>
    Friend Sub ShowMinVitBioavailabilities(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miBioAvails_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miBioAvails_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles both digestibility collections at once, since AddIntestinalDigestibilities put them
    ''' in one range.
    ''' </summary>
    Friend Sub ShowIntestinalDigestibilities(ByVal bvisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miIDigest_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bvisible
                Next
                grdComponents.Rows(miIDigest_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Toggles the additives and the upper General items together, as they share one range.
    ''' </summary>
    Friend Sub ShowMiscellaneous(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miMisc_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miMisc_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern for the mycotoxin range and its header.
    ''' </summary>
    Friend Sub ShowMycotoxin(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miMycotoxin_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miMycotoxin_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the range at miCommon_GrpRow (position 0) and keeps the miCommonEdit_TabIndex header
    ''' visible. With general edit rows, that is rows 6..20 under header 5; the header lies outside
    ''' the range.
    ''' </summary>
    Friend Sub ShowGeneral(ByVal bVisible As Boolean)
        Dim i As Integer
        Dim loTabpageDetails As New TabPageDetails
        Try
            loTabpageDetails = muGroupPageDetails(miCommon_GrpRow)
            With loTabpageDetails
                For i = .StartRowIndex To .EndRowIndex
                    grdComponents.Rows(i).Visible = bVisible
                Next
                grdComponents.Rows(miCommonEdit_TabIndex).Visible = True
            End With
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Skips over read-only cells by sending a Tab keystroke when the entered row is not a header.
    ''' Header rows are exempt so they can receive clicks. The read-only test uses CurrentCell
    ''' rather than e, and SendKeys acts on whatever control has focus.
    ''' </summary>
    Friend Sub HandleCellEnterEvent(ByVal sebder As Object, ByVal e As DataGridViewCellEventArgs)
        Dim lbSkipTab As Boolean = True
        If e.RowIndex = miGeneral_TabIndex Then lbSkipTab = False
        If e.RowIndex = miMinerals_TabIndex Then lbSkipTab = False
        If e.RowIndex = miVitamines_TabIndex Then lbSkipTab = False
        If e.RowIndex = miAA_TabIndex Then lbSkipTab = False
        If e.RowIndex = miFAT_TabIndex Then lbSkipTab = False
        If e.RowIndex = miRATES_TabIndex Then lbSkipTab = False
        If e.RowIndex = miBioAvails_TabIndex Then lbSkipTab = False
        If e.RowIndex = miIDigest_TabIndex Then lbSkipTab = False
        If e.RowIndex = miMisc_TabIndex Then lbSkipTab = False
        If e.RowIndex = miMycotoxin_TabIndex Then lbSkipTab = False
        ' miCommonEdit_TabIndex means a header only when general edit rows exist; otherwise it
        ' keeps an earlier value, so it is checked only under the flag.
        If mbShowGeneralEditsRows = True Then
            If e.RowIndex = miCommonEdit_TabIndex Then lbSkipTab = False
        End If
        If lbSkipTab = True Then
            If grdComponents.CurrentCell.ReadOnly = True Then System.Windows.Forms.SendKeys.Send("{tab}")
        End If
    End Sub

    ''' <summary>
    ''' Expands or collapses a group when the name cell of its header is clicked. Clicks in any
    ''' other column are ignored, apart from clearing the selection at the end.
    ''' </summary>
    Friend Sub HandleRowClickEvent(ByVal Sender As Object, ByVal e As DataGridViewCellEventArgs)
        If grdComponents.Columns(e.ColumnIndex).Name = msJALNENEXComponent Then
            If e.RowIndex = miGeneral_TabIndex Then
                ' Concatenating with "" turns a Nothing Tag into "". Any Tag other than "S",
                ' including the empty Tag of a freshly built row, expands the group and stores
                ' "S"; a header tagged "S" collapses and stores "H".
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowCommonEdit(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowCommonEdit(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miMinerals_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowMinrealEdit(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowMinrealEdit(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miVitamines_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowVitaminEdit(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowVitaminEdit(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miAA_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowAminoAcids(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowAminoAcids(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miFAT_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowFattyAcids(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowFattyAcids(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miRATES_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowRates(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowRates(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miBioAvails_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowMinVitBioavailabilities(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowMinVitBioavailabilities(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miIDigest_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowIntestinalDigestibilities(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowIntestinalDigestibilities(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miMisc_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowMiscellaneous(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowMiscellaneous(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            ElseIf e.RowIndex = miMycotoxin_TabIndex Then
                If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                    ShowMycotoxin(True)
                    grdComponents.Rows(e.RowIndex).Tag = "S"
                Else : ShowMycotoxin(False)
                    grdComponents.Rows(e.RowIndex).Tag = "H"
                End If
            End If
            ' Checked separately from the ElseIf chain and only under the flag. Without general
            ' edit rows, miGeneral_TabIndex is 0, and miCommonEdit_TabIndex may also be 0, so this
            ' guard keeps row 0 from being toggled twice in one click.
            If mbShowGeneralEditsRows = True Then
                If e.RowIndex = miCommonEdit_TabIndex Then
                    If ("" & grdComponents.Rows(e.RowIndex).Tag) <> "S" Then
                        ShowGeneral(True)
                        grdComponents.Rows(e.RowIndex).Tag = "S"
                    Else : ShowGeneral(False)
                        grdComponents.Rows(e.RowIndex).Tag = "H"
                    End If
                End If
            End If
        End If
        ' Clears any selection left by the click.
        grdComponents.ClearSelection()
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over name cells painted LightSteelBlue, which are the header rows, and
    ''' the default cursor elsewhere. Sender is late-bound as Object, so its Cursor property is set
    ''' at run time. ColumnIndex -1 is the row header and RowIndex -1 is the column header; neither
    ''' changes the cursor through the inner tests.
    ''' </summary>
    Friend Sub HandleGridMouseHoverEvent(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        Try
            If Not e.ColumnIndex = -1 Then
                'e.ColumnIndex = -1 denotes row heading
                If grdComponents.Columns(e.ColumnIndex).Name = msJALNENEXComponent And e.RowIndex >= 0 Then
                    If grdComponents.Rows(e.RowIndex).Cells(msJALNENEXComponent).Style.BackColor = Color.LightSteelBlue Then
                        sender.Cursor = Cursors.Hand
                    Else
                        sender.Cursor = Cursors.Default
                    End If
                Else
                    sender.Cursor = Cursors.Default
                End If
            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' For a sort comparison where either row is a group header, sets Handled to True without
    ''' touching SortResult, so the grid uses SortResult as it stands instead of comparing cell
    ''' values. The general-edit header is not in either list.
    ''' </summary>
    Friend Sub HandleComponentSort(ByVal sender As Object, ByVal e As DataGridViewSortCompareEventArgs)
        Try
            If e.RowIndex1 = miGeneral_TabIndex Or _
               e.RowIndex1 = miBioAvails_TabIndex Or _
               e.RowIndex1 = miFAT_TabIndex Or e.RowIndex1 = miIDigest_TabIndex Or _
               e.RowIndex1 = miAA_TabIndex Or e.RowIndex1 = miMinerals_TabIndex Or _
               e.RowIndex1 = miVitamines_TabIndex Or e.RowIndex1 = miMisc_TabIndex Or _
               e.RowIndex1 = miRATES_TabIndex Or e.RowIndex1 = miMycotoxin_TabIndex Then
                e.Handled = True
            End If
            If e.RowIndex2 = miGeneral_TabIndex Or _
                e.RowIndex2 = miBioAvails_TabIndex Or _
                e.RowIndex2 = miFAT_TabIndex Or e.RowIndex2 = miIDigest_TabIndex Or _
                e.RowIndex2 = miAA_TabIndex Or e.RowIndex2 = miMinerals_TabIndex Or _
                e.RowIndex2 = miVitamines_TabIndex Or e.RowIndex2 = miMisc_TabIndex Or _
                e.RowIndex2 = miRATES_TabIndex Or e.RowIndex2 = miMycotoxin_TabIndex Then
                e.Handled = True
            End If
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A value type holding one group's first and last grid row, inclusive. The collection stores
    ''' copies, so both fields must be set before the Add; changing a local copy afterwards does not
    ''' affect the stored range.
    ''' </summary>
    Private Structure TabPageDetails
        Dim StartRowIndex As Integer
        Dim EndRowIndex As Integer
    End Structure
End Module
