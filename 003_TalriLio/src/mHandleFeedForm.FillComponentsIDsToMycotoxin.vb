' Copies one feed's chemical-component values into a row of the dgvFeeds grid, and checks whether
' a composite exists in a cached lookup table. Each Fill function handles one group of properties
' of a cFeedChemicalComponent and writes each value into the cell whose column key is the matching
' constant in cConstantsChemcalComponents. The six Fill functions share one pattern: they read
' nothing back, and they report success as True or failure as False after passing the exception to
' moException. The target row must already exist in dgvFeeds and carry all the keyed columns
' before any Fill function is called. IsCompositeExists loads the composite lookup into the
' module-level moData_Composites on first use and then answers every later call from that cached
' DataTable.
Option Strict Off
Option Explicit On
Partial Module mHandleFeedForm

    'Universal Exception collector for the Module - used in all procedures.

    'Universal GlobalGen collector for the Module - used in all procedures.

#Region "Fill Datagrid With cFeedChemicalComponent Items"
    ''' <summary>
    ''' Writes the IDS_CHO_* and IDS_PRT_* values of oFeedChemicalComp into row iGrdRowIndex of
    ''' dgvFeeds. It returns True once all thirteen cells are assigned and False if any assignment
    ''' throws.
    ''' </summary>
    Private Function FillChemicalComponent_IDS(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean

        Try
            ' The row is looked up once for the whole block. An index outside the grid's Rows
            ' throws here, and the function then returns False without touching any cell.
            With dgvFeeds.Rows(iGrdRowIndex)
                ' Each assignment resolves the cell by column key before it reads the property. If
                ' a key has no matching column, indexing throws at that line. A Nothing component
                ' throws on its first property read, so a null oFeedChemicalComp writes no cell at
                ' all.
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_A1_ID).Value = oFeedChemicalComp.IDS_CHO_A1_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_A2_ID).Value = oFeedChemicalComp.IDS_CHO_A2_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_A3_ID).Value = oFeedChemicalComp.IDS_CHO_A3_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_A4_ID).Value = oFeedChemicalComp.IDS_CHO_A4_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_B1_ID).Value = oFeedChemicalComp.IDS_CHO_B1_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_B2_ID).Value = oFeedChemicalComp.IDS_CHO_B2_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_B3_ID).Value = oFeedChemicalComp.IDS_CHO_B3_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_CHO_C_ID).Value = oFeedChemicalComp.IDS_CHO_C_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_A_ID).Value = oFeedChemicalComp.IDS_PRT_A_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_B1_ID).Value = oFeedChemicalComp.IDS_PRT_B1_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_B2_ID).Value = oFeedChemicalComp.IDS_PRT_B2_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_B3_ID).Value = oFeedChemicalComp.IDS_PRT_B3_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDS_PRT_C_ID).Value = oFeedChemicalComp.IDS_PRT_C_ID
            End With

            ' True is reached only when every assignment above has completed without an exception.
            Return True

        Catch myException As Exception ' Global generic exception handler placed in all procedures and functions.

            ' Cells assigned before the failing line keep their new values because nothing is
            ' rolled back. On a False result the row can be partly filled, with earlier cells
            ' updated and later ones unchanged.
            moException.HandleException(myException)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the IDFA group of columns for the row, with the same contract as the IDS filler: it
    ''' takes a row index and a component, returns True when all eighteen cells are written and
    ''' returns False after reporting an exception.
    ''' </summary>
    Private Function FillChemicalComponent_IDFAS(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean

        Try
            With dgvFeeds.Rows(iGrdRowIndex)
                ' Values are stored in the cells exactly as the properties return them. No scaling
                ' or rounding happens here, so IDFA_Adj_Factor and IDFA_Lipolysis_Rate reach the
                ' grid unchanged.
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_Adj_Factor).Value = oFeedChemicalComp.IDFA_Adj_Factor
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C12_0).Value = oFeedChemicalComp.IDFA_C12_0
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C14_0).Value = oFeedChemicalComp.IDFA_C14_0
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C16_0).Value = oFeedChemicalComp.IDFA_C16_0
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C16_1).Value = oFeedChemicalComp.IDFA_C16_1
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C18_0).Value = oFeedChemicalComp.IDFA_C18_0
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C18_1_Cis).Value = oFeedChemicalComp.IDFA_C18_1_Cis
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C18_1_Trans).Value = oFeedChemicalComp.IDFA_C18_1_Trans
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C18_2).Value = oFeedChemicalComp.IDFA_C18_2
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C18_3).Value = oFeedChemicalComp.IDFA_C18_3
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_C18_4_ID).Value = oFeedChemicalComp.IDFA_C18_4_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_DHA_ID).Value = oFeedChemicalComp.IDFA_DHA_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_EPA_ID).Value = oFeedChemicalComp.IDFA_EPA_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_DPA_ID).Value = oFeedChemicalComp.IDFA_DPA_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_FAT).Value = oFeedChemicalComp.IDFA_FAT
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_Lipolysis_Rate).Value = oFeedChemicalComp.IDFA_Lipolysis_Rate
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_OtherLipid_ID).Value = oFeedChemicalComp.IDFA_OtherLipid_ID
                .Cells(LanriVex.cConstantsChemcalComponents.IDFA_Ash).Value = oFeedChemicalComp.IDFA_Ash
            End With

            Return True

        Catch myException As Exception ' Global generic exception handler placed in all procedures and functions.

            moException.HandleException(myException)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies every ADDITIVES_* property into the row's additive columns. Because the code only
    ''' assigns values, adding an additive means adding a property, a column-key constant and one
    ''' line here. The line order does not matter, because each line is independent of the others.
    ''' </summary>
    Private Function FillChemicalComponent_Additives(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean

        Try
            ' The same failure rule holds: a bad row index, a missing column key or a Nothing
            ' component makes the function return False. Cells written before the failing line
            ' keep their new values.
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Aureomycin).Value = oFeedChemicalComp.ADDITIVES_Aureomycin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Beta_Agonist).Value = oFeedChemicalComp.ADDITIVES_Beta_Agonist
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Chlortetracycline).Value = oFeedChemicalComp.ADDITIVES_Chlortetracycline
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Decoquinate).Value = oFeedChemicalComp.ADDITIVES_Decoquinate
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Enzymes).Value = oFeedChemicalComp.ADDITIVES_Enzymes
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Flavor).Value = oFeedChemicalComp.ADDITIVES_Flavor
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Lasalocid).Value = oFeedChemicalComp.ADDITIVES_Lasalocid
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Monensin).Value = oFeedChemicalComp.ADDITIVES_Monensin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Oxytetracycline).Value = oFeedChemicalComp.ADDITIVES_Oxytetracycline
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Pigment).Value = oFeedChemicalComp.ADDITIVES_Pigment
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Salinomycin).Value = oFeedChemicalComp.ADDITIVES_Salinomycin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Toxin_Binders).Value = oFeedChemicalComp.ADDITIVES_Toxin_Binders
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Virginiamycin).Value = oFeedChemicalComp.ADDITIVES_Virginiamycin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Yeast).Value = oFeedChemicalComp.ADDITIVES_Yeast
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin).Value = oFeedChemicalComp.ADDITIVES_Zinc_Bacitracin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Amprolium).Value = oFeedChemicalComp.ADDITIVES_Amprolium
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Bambermycin).Value = oFeedChemicalComp.ADDITIVES_Bambermycin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Fenbendazole).Value = oFeedChemicalComp.ADDITIVES_Fenbendazole
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_MGA).Value = oFeedChemicalComp.ADDITIVES_MGA
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Neomycin_Base).Value = oFeedChemicalComp.ADDITIVES_Neomycin_Base
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Rabon).Value = oFeedChemicalComp.ADDITIVES_Rabon
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Rumatel).Value = oFeedChemicalComp.ADDITIVES_Rumatel
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Tylosin).Value = oFeedChemicalComp.ADDITIVES_Tylosin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Tilmicosin).Value = oFeedChemicalComp.ADDITIVES_Tilmicosin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_EDDI).Value = oFeedChemicalComp.ADDITIVES_EDDI
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Altosid).Value = oFeedChemicalComp.ADDITIVES_Altosid
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Clarifly).Value = oFeedChemicalComp.ADDITIVES_Clarifly
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Zilpaterol).Value = oFeedChemicalComp.ADDITIVES_Zilpaterol
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_BMD).Value = oFeedChemicalComp.ADDITIVES_BMD
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Sulfamethazine).Value = oFeedChemicalComp.ADDITIVES_Sulfamethazine
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Laidlomycin).Value = oFeedChemicalComp.ADDITIVES_Laidlomycin
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Poloxalene).Value = oFeedChemicalComp.ADDITIVES_Poloxalene
                .Cells(LanriVex.cConstantsChemcalComponents.ADDITIVES_Ractopamine).Value = oFeedChemicalComp.ADDITIVES_Ractopamine
            End With

            Return True

        Catch myException As Exception ' Global generic exception handler placed in all procedures and functions.

            moException.HandleException(myException)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the BioAvails_* values into the row, one cell for each property line in the block.
    ''' The result follows the same True or False contract as the other fillers.
    ''' </summary>
    Private Function FillChemicalComponent_BioAvails(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean

        Try
            ' Each line pairs a column-key constant with a property of the component. The constant
            ' decides which cell receives the value, so the property name alone does not fix the
            ' target column.
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_Ca).Value = oFeedChemicalComp.BioAvails_Ca
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_CL).Value = oFeedChemicalComp.BioAvails_CL
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_CO).Value = oFeedChemicalComp.BioAvails_CO
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_CU).Value = oFeedChemicalComp.BioAvails_CU
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_FE).Value = oFeedChemicalComp.BioAvails_FE
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_I).Value = oFeedChemicalComp.BioAvails_I
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1).Value = oFeedChemicalComp.BioAvails_INOUTTED_DCAD1
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2).Value = oFeedChemicalComp.BioAvails_INOUTTED_DCAD2
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_K).Value = oFeedChemicalComp.BioAvails_K
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_Mg).Value = oFeedChemicalComp.BioAvails_Mg
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_ms).Value = oFeedChemicalComp.BioAvails_MN
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_Na).Value = oFeedChemicalComp.BioAvails_Na
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_P).Value = oFeedChemicalComp.BioAvails_P
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_S).Value = oFeedChemicalComp.BioAvails_S
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_SE).Value = oFeedChemicalComp.BioAvails_SE
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_VIT_A).Value = oFeedChemicalComp.BioAvails_VIT_A
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_VIT_D).Value = oFeedChemicalComp.BioAvails_VIT_D
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_VIT_E).Value = oFeedChemicalComp.BioAvails_VIT_E
                .Cells(LanriVex.cConstantsChemcalComponents.BioAvails_ZN).Value = oFeedChemicalComp.BioAvails_ZN
            End With

            Return True

        Catch myException As Exception ' Global generic exception handler placed in all procedures and functions.

            moException.HandleException(myException)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the Optimize_* settings into the grid. For each code (DC, DP, GF, RH, LDC, LBC, LS,
    ''' LG, DS, DG, GS, GG) it writes a Default, a Max and a Min value, giving thirty-six cells in
    ''' total.
    ''' </summary>
    Private Function FillChemicalComponent_Optimeze(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean

        Try
            With dgvFeeds.Rows(iGrdRowIndex)
                ' The Default, Max and Min values are copied as given. No check here ensures that
                ' Min ≤ Default ≤ Max, so the grid shows whatever the component holds.
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DC_Default).Value = oFeedChemicalComp.Optimize_DC_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DC_Max).Value = oFeedChemicalComp.Optimize_DC_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DC_Min).Value = oFeedChemicalComp.Optimize_DC_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DP_Default).Value = oFeedChemicalComp.Optimize_DP_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DP_Max).Value = oFeedChemicalComp.Optimize_DP_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DP_Min).Value = oFeedChemicalComp.Optimize_DP_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GF_Default).Value = oFeedChemicalComp.Optimize_GF_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GF_Max).Value = oFeedChemicalComp.Optimize_GF_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GF_Min).Value = oFeedChemicalComp.Optimize_GF_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_RH_Default).Value = oFeedChemicalComp.Optimize_RH_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_RH_Max).Value = oFeedChemicalComp.Optimize_RH_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_RH_Min).Value = oFeedChemicalComp.Optimize_RH_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LDC_Default).Value = oFeedChemicalComp.Optimize_LDC_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LDC_Max).Value = oFeedChemicalComp.Optimize_LDC_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LDC_Min).Value = oFeedChemicalComp.Optimize_LDC_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LBC_Default).Value = oFeedChemicalComp.Optimize_LBC_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LBC_Max).Value = oFeedChemicalComp.Optimize_LBC_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LBC_Min).Value = oFeedChemicalComp.Optimize_LBC_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LS_Default).Value = oFeedChemicalComp.Optimize_LS_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LS_Max).Value = oFeedChemicalComp.Optimize_LS_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LS_Min).Value = oFeedChemicalComp.Optimize_LS_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LG_Default).Value = oFeedChemicalComp.Optimize_LG_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LG_Max).Value = oFeedChemicalComp.Optimize_LG_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_LG_Min).Value = oFeedChemicalComp.Optimize_LG_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DS_Default).Value = oFeedChemicalComp.Optimize_DS_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DS_Max).Value = oFeedChemicalComp.Optimize_DS_Max
                ' VB identifiers are case-insensitive, so Optimize_Ds_Min refers to the same
                ' member as Optimize_DS_Min.
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DS_Min).Value = oFeedChemicalComp.Optimize_Ds_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DG_Default).Value = oFeedChemicalComp.Optimize_DG_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DG_Max).Value = oFeedChemicalComp.Optimize_DG_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_DG_Min).Value = oFeedChemicalComp.Optimize_DG_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GS_Default).Value = oFeedChemicalComp.Optimize_GS_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GS_Max).Value = oFeedChemicalComp.Optimize_GS_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GS_Min).Value = oFeedChemicalComp.Optimize_GS_Min
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GG_Default).Value = oFeedChemicalComp.Optimize_GG_Default
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GG_Max).Value = oFeedChemicalComp.Optimize_GG_Max
                .Cells(LanriVex.cConstantsChemcalComponents.Optimize_GG_Min).Value = oFeedChemicalComp.Optimize_GG_Min
            End With

            Return True

        Catch myException As Exception ' Global generic exception handler placed in all procedures and functions.

            moException.HandleException(myException)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the Mycotoxin_* columns for the row, writing eighteen cells with the same single-row,
    ''' True-or-False behaviour as the other Fill functions in this region.
    ''' </summary>
    Private Function FillChemicalComponent_MyCotoxin(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean

        Try
            ' All lines in this With block write into one row only. Filling several feeds requires
            ' the caller to call this function once for each row index.
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1).Value = oFeedChemicalComp.Mycotoxin_Aflatoxin_B1
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2).Value = oFeedChemicalComp.Mycotoxin_Aflatoxin_B2
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1).Value = oFeedChemicalComp.Mycotoxin_Aflatoxin_G1
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2).Value = oFeedChemicalComp.Mycotoxin_Aflatoxin_G2
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Citrinin).Value = oFeedChemicalComp.Mycotoxin_Citrinin
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl).Value = oFeedChemicalComp.Mycotoxin_DON_15_Acetyl
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl).Value = oFeedChemicalComp.Mycotoxin_DON_3_Acetyl
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Ergot).Value = oFeedChemicalComp.Mycotoxin_Ergot
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1).Value = oFeedChemicalComp.Mycotoxin_Fumonisin_B1
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2).Value = oFeedChemicalComp.Mycotoxin_Fumonisin_B2
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3).Value = oFeedChemicalComp.Mycotoxin_Fumonisin_B3
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Mold).Value = oFeedChemicalComp.Mycotoxin_Mold
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Ochratoxin).Value = oFeedChemicalComp.Mycotoxin_Ochratoxin
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Patulin).Value = oFeedChemicalComp.Mycotoxin_Patulin
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Slaframine).Value = oFeedChemicalComp.Mycotoxin_Slaframine
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_T2).Value = oFeedChemicalComp.Mycotoxin_T2
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Vomitoxin).Value = oFeedChemicalComp.Mycotoxin_Vomitoxin
                .Cells(LanriVex.cConstantsChemcalComponents.Mycotoxin_Zearalenone).Value = oFeedChemicalComp.Mycotoxin_Zearalenone
            End With

            Return True

        Catch myException As Exception ' Global generic exception handler placed in all procedures and functions.

            moException.HandleException(myException)

            Return False
        End Try
    End Function
#End Region

    '******************************************************************************************
    ' Function: IsCompositeExists
    '
    ' Description: this function is used to check if special ingredients in used or nor
    '
    '******************************************************************************************
    Private Function IsCompositeExists(ByVal sCompositeName As String _
                                        , ByVal sMillName As String _
                                        , ByVal sSourceId As String) As Boolean

        ' The composite object is needed only to build the lookup table. It is created only when
        ' the cache is empty and is dropped right after use.
        Dim oComposite As LanriVex.cComposite_Master = Nothing
        ' drComposite holds the rows returned by DataTable.Select. An array of length zero means
        ' that no composite matched the filter.
        Dim drComposite() As DataRow = Nothing

        Try

            ' The lookup table is loaded on the first call and reused afterwards. Composites added
            ' after that first load are not seen until moData_Composites is set back to Nothing.
            If moData_Composites Is Nothing Then

                oComposite = New LanriVex.cComposite_Master()
                ' The first table of the returned DataSet becomes the cache. If the load throws,
                ' the Catch returns False and the cache stays Nothing, so the next call tries the
                ' load again.
                moData_Composites = oComposite.GetCompositeLookupDataset().Tables(0)

                oComposite = Nothing

            End If

            ' Guards the Select so that it runs only against a loaded table.
            If Not moData_Composites Is Nothing Then

                ' Builds a DataTable filter on three columns, with each value passed through
                ' moGlobalGen.QuotedString. For example, the inputs ("Mix A", "M1", "7") give Name
                ' = <quoted Mix A> AND Mill_ID = <quoted M1> AND SourceID = <quoted 7>. The mill
                ' name is matched against the Mill_ID column.
                drComposite = moData_Composites.Select("Name = " & moGlobalGen.QuotedString(sCompositeName, False) _
                                                & " AND  Mill_ID = " & moGlobalGen.QuotedString(sMillName, False) _
                                                & " AND  SourceID = " & moGlobalGen.QuotedString(sSourceId, False))

                ' A single matching row is enough, so duplicate composites with the same name,
                ' mill and source still give True.
                If drComposite.Length > 0 Then

                    Return True
                Else

                    Return False

                End If

            End If

        Catch ex As Exception

            ' Filter errors and load errors both end in False. A caller therefore cannot tell "not
            ' found" apart from "lookup failed" by the return value alone.
            moException.HandleException(ex)
            Return False

        Finally

            ' Finally runs even after the Returns inside Try, so the row array is always released
            ' before the function exits.
            drComposite = Nothing

        End Try

        ' Fallback result for any path through Try that does not return, which is treated the same
        ' as no match.
        Return False

    End Function

End Module
