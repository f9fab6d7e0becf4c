' Copies one feed's composition, held in a cFeedChemicalComponent, into a single row of the
' dgvFeeds grid, one group per function: CHO, FAT, AA, mineral, vitamin and rate columns. Each
' function finds its columns by name through cConstantsChemcalComponents. Each returns True on
' success, and any exception goes to moException instead of escaping. The rates function also
' reads the row's feed name, mill ID and source ID cells to ask IsCompositeExists about the feed,
' so those cells must be filled before it runs. For a matching composite, the dNDF and Ross
' columns show "NA" and are locked.
Option Strict Off
Option Explicit On

Imports LanriVex
Partial Module mHandleFeedForm

#Region "Global Variables"

#End Region

#Region "Chemical and component"
    ''' <summary>
    ''' Writes the CHO group into row iGrdRowIndex. It returns True only when every assignment
    ''' completes. An invalid row index, or a column name the grid lacks, raises an exception that
    ''' is caught below, and the function returns False. Cells written earlier in the list keep
    ''' their new values, because nothing is rolled back.
    ''' </summary>
    Private Function FillChemicalComponent_CHO(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim bReturn As Boolean = False
        Try
            ' The row is looked up once here and reused by every Cells call in the block. If
            ' iGrdRowIndex is outside the grid's rows, this lookup throws and no cell is changed.
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(cConstantsChemcalComponents.CHO_Acetic).Value = oFeedChemicalComp.CHO_Acetic
                .Cells(cConstantsChemcalComponents.CHO_ADF).Value = oFeedChemicalComp.CHO_ADF
                .Cells(cConstantsChemcalComponents.CHO_ASH).Value = oFeedChemicalComp.CHO_ASH
                .Cells(cConstantsChemcalComponents.CHO_Butyric).Value = oFeedChemicalComp.CHO_Butyric
                .Cells(cConstantsChemcalComponents.CHO_Lactic).Value = oFeedChemicalComp.CHO_Lactic
                .Cells(cConstantsChemcalComponents.CHO_Lignin_DM).Value = oFeedChemicalComp.CHO_Lignin_DM
                .Cells(cConstantsChemcalComponents.CHO_NDF).Value = oFeedChemicalComp.CHO_NDF
                .Cells(cConstantsChemcalComponents.CHO_NFC).Value = oFeedChemicalComp.CHO_NFC
                .Cells(cConstantsChemcalComponents.CHO_Other_OAs).Value = oFeedChemicalComp.CHO_Other_OAs
                ' Unlike its neighbours, this column is keyed by the text from
                ' mGlobal.GetLangString(712) rather than a constant, so a grid column must carry
                ' exactly that name. If none does, the assignment throws and the CHO cells below
                ' it are left unwritten.
                .Cells(mGlobal.GetLangString(712)).Value = oFeedChemicalComp.CHO_peNDF
                .Cells(cConstantsChemcalComponents.CHO_Propionic).Value = oFeedChemicalComp.CHO_Propionic
                .Cells(cConstantsChemcalComponents.CHO_Soluble_Fiber).Value = oFeedChemicalComp.CHO_Soluble_Fiber
                .Cells(cConstantsChemcalComponents.CHO_Starch).Value = oFeedChemicalComp.CHO_Starch
                .Cells(cConstantsChemcalComponents.CHO_Sugar).Value = oFeedChemicalComp.CHO_Sugar
            End With
            ' Reached only after all fourteen CHO assignments succeed.
            bReturn = True
        Catch ex As Exception
            bReturn = False
            ' The exception is reported through the shared handler and not rethrown, so callers
            ' learn of the failure only through the False result.
            moException.HandleException(ex)
        Finally
            ' Assigning to the function name sets the return value. Doing it in Finally returns
            ' the same bReturn flag on both the success and the exception path.
            FillChemicalComponent_CHO = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Writes the FAT group into the row under the same contract as FillChemicalComponent_CHO. It
    ''' returns True after every cell is set and False after a caught exception, with no rollback of
    ''' cells already written.
    ''' </summary>
    Private Function FillChemicalComponent_FAT(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim bReturn As Boolean = False
        Try
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(cConstantsChemcalComponents.FAT_C12_0).Value = oFeedChemicalComp.FAT_C12_0
                .Cells(cConstantsChemcalComponents.FAT_C14_0).Value = oFeedChemicalComp.FAT_C14_0
                .Cells(cConstantsChemcalComponents.FAT_C16_0).Value = oFeedChemicalComp.FAT_C16_0
                .Cells(cConstantsChemcalComponents.FAT_C16_1).Value = oFeedChemicalComp.FAT_C16_1
                .Cells(cConstantsChemcalComponents.FAT_C18_0).Value = oFeedChemicalComp.FAT_C18_0
                .Cells(cConstantsChemcalComponents.FAT_C18_1_Cis).Value = oFeedChemicalComp.FAT_C18_1_Cis
                .Cells(cConstantsChemcalComponents.FAT_C18_1_Trans).Value = oFeedChemicalComp.FAT_C18_1_Trans
                .Cells(cConstantsChemcalComponents.FAT_C18_2).Value = oFeedChemicalComp.FAT_C18_2
                .Cells(cConstantsChemcalComponents.FAT_C18_3).Value = oFeedChemicalComp.FAT_C18_3
                .Cells(cConstantsChemcalComponents.FAT_C18_4).Value = oFeedChemicalComp.FAT_C18_4
                .Cells(cConstantsChemcalComponents.FAT_EE).Value = oFeedChemicalComp.FAT_EE
                .Cells(cConstantsChemcalComponents.FAT_Glycerol).Value = oFeedChemicalComp.FAT_Glycerol
                .Cells(cConstantsChemcalComponents.FAT_Other_Lipid).Value = oFeedChemicalComp.FAT_Other_Lipid
                .Cells(cConstantsChemcalComponents.FAT_TFA_DM).Value = oFeedChemicalComp.FAT_TFA_DM
                .Cells(cConstantsChemcalComponents.FAT_TFA_EE).Value = oFeedChemicalComp.FAT_TFA_EE

                ' FAT_EPA, FAT_DPA and FAT_DHA are filled in the same pass, so the grid must
                ' define these columns as well. If any is missing, the call reports False after
                ' the earlier FAT cells have already changed.
                .Cells(cConstantsChemcalComponents.FAT_EPA).Value = oFeedChemicalComp.FAT_EPA
                .Cells(cConstantsChemcalComponents.FAT_DPA).Value = oFeedChemicalComp.FAT_DPA
                .Cells(cConstantsChemcalComponents.FAT_DHA).Value = oFeedChemicalComp.FAT_DHA

            End With
            bReturn = True
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            FillChemicalComponent_FAT = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Writes the AA group into the row, with the same True/False contract and no rollback as the
    ''' other fill functions.
    ''' </summary>
    Private Function FillChemicalComponent_AA(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim bReturn As Boolean = False
        Try
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(cConstantsChemcalComponents.AA_ARG).Value = oFeedChemicalComp.AA_ARG
                .Cells(cConstantsChemcalComponents.AA_HIS).Value = oFeedChemicalComp.AA_HIS
                .Cells(cConstantsChemcalComponents.AA_ILE).Value = oFeedChemicalComp.AA_ILE
                .Cells(cConstantsChemcalComponents.AA_LEU).Value = oFeedChemicalComp.AA_LEU
                .Cells(cConstantsChemcalComponents.AA_LYS).Value = oFeedChemicalComp.AA_LYS
                .Cells(cConstantsChemcalComponents.AA_MET).Value = oFeedChemicalComp.AA_MET
                .Cells(cConstantsChemcalComponents.AA_PHE).Value = oFeedChemicalComp.AA_PHE
                .Cells(cConstantsChemcalComponents.AA_THR).Value = oFeedChemicalComp.AA_THR
                .Cells(cConstantsChemcalComponents.AA_TRP).Value = oFeedChemicalComp.AA_TRP
                .Cells(cConstantsChemcalComponents.AA_VAL).Value = oFeedChemicalComp.AA_VAL

                ' AA_Leucine, AA_Isoleucine and AA_Valine are distinct columns from AA_LEU, AA_ILE
                ' and AA_VAL above. Each is filled from its own property, so the grid must contain
                ' both sets.
                .Cells(cConstantsChemcalComponents.AA_Leucine).Value = oFeedChemicalComp.AA_Leucine
                .Cells(cConstantsChemcalComponents.AA_Isoleucine).Value = oFeedChemicalComp.AA_Isoleucine
                .Cells(cConstantsChemcalComponents.AA_Valine).Value = oFeedChemicalComp.AA_Valine
            End With
            bReturn = True
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            FillChemicalComponent_AA = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Writes the mineral group into the row, with the same True/False contract and no rollback as
    ''' the other fill functions.
    ''' </summary>
    Private Function FillChemicalComponent_Mineral(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim bReturn As Boolean = False
        Try
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(cConstantsChemcalComponents.Mineral_Calcium).Value = oFeedChemicalComp.Mineral_Calcium
                .Cells(cConstantsChemcalComponents.Mineral_Chlorine).Value = oFeedChemicalComp.Mineral_Chlorine
                .Cells(cConstantsChemcalComponents.Mineral_Cobolt).Value = oFeedChemicalComp.Mineral_Cobolt
                .Cells(cConstantsChemcalComponents.Mineral_Copper).Value = oFeedChemicalComp.Mineral_Copper
                .Cells(cConstantsChemcalComponents.Mineral_Iodine).Value = oFeedChemicalComp.Mineral_Iodine
                .Cells(cConstantsChemcalComponents.Mineral_Iron).Value = oFeedChemicalComp.Mineral_Iron
                .Cells(cConstantsChemcalComponents.Mineral_Magnesium).Value = oFeedChemicalComp.Mineral_Magnesium
                .Cells(cConstantsChemcalComponents.Mineral_Manganese).Value = oFeedChemicalComp.Mineral_Manganese
                .Cells(cConstantsChemcalComponents.Mineral_Phosphorus).Value = oFeedChemicalComp.Mineral_Phosphorus
                .Cells(cConstantsChemcalComponents.Mineral_Potassium).Value = oFeedChemicalComp.Mineral_Potassium
                .Cells(cConstantsChemcalComponents.Mineral_Selenium).Value = oFeedChemicalComp.Mineral_Selenium
                .Cells(cConstantsChemcalComponents.Mineral_Sodium).Value = oFeedChemicalComp.Mineral_Sodium
                .Cells(cConstantsChemcalComponents.Mineral_Sulfur).Value = oFeedChemicalComp.Mineral_Sulfur
                .Cells(cConstantsChemcalComponents.Mineral_Zinc).Value = oFeedChemicalComp.Mineral_Zinc

                ' Mineral_Molybdenum, Mineral_Organic_Fe and Mineral_P_avail follow the fourteen
                ' earlier minerals in the same With block. A missing column for any of them makes
                ' the function return False even though the earlier minerals were already written.
                .Cells(cConstantsChemcalComponents.Mineral_Molybdenum).Value = oFeedChemicalComp.Mineral_Molybdenum
                .Cells(cConstantsChemcalComponents.Mineral_Organic_Fe).Value = oFeedChemicalComp.Mineral_Organic_Fe
                .Cells(cConstantsChemcalComponents.Mineral_P_avail).Value = oFeedChemicalComp.Mineral_P_avail
            End With
            bReturn = True
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            FillChemicalComponent_Mineral = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Writes the Vit_ group into the row; its column set includes the Vit_Organic_ and chromium
    ''' entries. It keeps the same True/False contract as the other fill functions.
    ''' </summary>
    Private Function FillChemicalComponent_Vitamines(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim bReturn As Boolean = False
        Try
            With dgvFeeds.Rows(iGrdRowIndex)
                .Cells(cConstantsChemcalComponents.Vit_Biotin).Value = oFeedChemicalComp.Vit_Biotin
                .Cells(cConstantsChemcalComponents.Vit_Choline).Value = oFeedChemicalComp.Vit_Choline
                .Cells(cConstantsChemcalComponents.Vit_Chromium).Value = oFeedChemicalComp.Vit_Chromium
                .Cells(cConstantsChemcalComponents.Vit_Niacin).Value = oFeedChemicalComp.Vit_Niacin
                .Cells(cConstantsChemcalComponents.Vit_Organic_Chromium).Value = oFeedChemicalComp.Vit_Organic_Chromium
                .Cells(cConstantsChemcalComponents.Vit_Organic_Cobalt).Value = oFeedChemicalComp.Vit_Organic_Cobalt
                .Cells(cConstantsChemcalComponents.Vit_Organic_Copper).Value = oFeedChemicalComp.Vit_Organic_Copper
                .Cells(cConstantsChemcalComponents.Vit_Organic_Manganese).Value = oFeedChemicalComp.Vit_Organic_Manganese
                .Cells(cConstantsChemcalComponents.Vit_Organic_Selenium).Value = oFeedChemicalComp.Vit_Organic_Selenium
                .Cells(cConstantsChemcalComponents.Vit_Organic_Zinc).Value = oFeedChemicalComp.Vit_Organic_Zinc
                .Cells(cConstantsChemcalComponents.Vit_Vitamin_A).Value = oFeedChemicalComp.Vit_Vitamin_A
                .Cells(cConstantsChemcalComponents.Vit_Vitamin_D).Value = oFeedChemicalComp.Vit_Vitamin_D
                .Cells(cConstantsChemcalComponents.Vit_Vitamin_E).Value = oFeedChemicalComp.Vit_Vitamin_E

                ' The blank-line-separated blocks are written top to bottom, so a failure in a
                ' later block leaves every earlier Vit_ cell already updated.
                .Cells(cConstantsChemcalComponents.Vit_Beta_Carotene).Value = oFeedChemicalComp.Vit_Beta_Carotene
                .Cells(cConstantsChemcalComponents.Vit_Carotene).Value = oFeedChemicalComp.Vit_Carotene
                .Cells(cConstantsChemcalComponents.Vit_Natural_Vit_E).Value = oFeedChemicalComp.Vit_Natural_Vit_E

                .Cells(cConstantsChemcalComponents.Vit_Thiamine).Value = oFeedChemicalComp.Vit_Thiamine
                .Cells(cConstantsChemcalComponents.Vit_Menadione).Value = oFeedChemicalComp.Vit_Menadione
                .Cells(cConstantsChemcalComponents.Vit_Vit_C).Value = oFeedChemicalComp.Vit_Vit_C
                .Cells(cConstantsChemcalComponents.Vit_Riboflavin).Value = oFeedChemicalComp.Vit_Riboflavin
                .Cells(cConstantsChemcalComponents.Vit_PantothenicAcid).Value = oFeedChemicalComp.Vit_PantothenicAcid
                .Cells(cConstantsChemcalComponents.Vit_Pyridoxine).Value = oFeedChemicalComp.Vit_Pyridoxine
                .Cells(cConstantsChemcalComponents.Vit_FolicAcid).Value = oFeedChemicalComp.Vit_FolicAcid
                .Cells(cConstantsChemcalComponents.Vit_Vit_B12).Value = oFeedChemicalComp.Vit_Vit_B12
            End With
            bReturn = True
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            FillChemicalComponent_Vitamines = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Writes the rate group and decides, per row, whether the dNDF and Ross columns hold numbers
    ''' or "NA" and whether the user may edit them. Every branch below sets both Value and ReadOnly
    ''' on those cells. Refilling a row that was previously locked or unlocked therefore leaves it
    ''' in the state that matches the current feed.
    ''' </summary>
    Private Function FillChemicalComponent_Rates(ByVal iGrdRowIndex As Integer, ByVal oFeedChemicalComp As cFeedChemicalComponent) As Boolean
        Dim bReturn As Boolean = False
        Dim oComposite As cComposite_Master = Nothing

        Try
            With dgvFeeds.Rows(iGrdRowIndex)
                ' The kd rates are copied straight through with no formatting and no composite
                ' check, unlike the dNDF and Ross values further down.
                .Cells(cConstantsChemcalComponents.Rates_CHO_A1_kd).Value = oFeedChemicalComp.Rates_CHO_A1_kd
                .Cells(cConstantsChemcalComponents.Rates_CHO_A2_kd).Value = oFeedChemicalComp.Rates_CHO_A2_kd
                .Cells(cConstantsChemcalComponents.Rates_CHO_A3_kd).Value = oFeedChemicalComp.Rates_CHO_A3_kd
                .Cells(cConstantsChemcalComponents.Rates_CHO_A4_kd).Value = oFeedChemicalComp.Rates_CHO_A4_kd
                .Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).Value = oFeedChemicalComp.Rates_CHO_B1_kd
                .Cells(cConstantsChemcalComponents.Rates_CHO_B2_kd).Value = oFeedChemicalComp.Rates_CHO_B2_kd
                .Cells(cConstantsChemcalComponents.Rates_CHO_B3_kd).Value = oFeedChemicalComp.Rates_CHO_B3_kd
                .Cells(cConstantsChemcalComponents.Rates_CHO_C_kd).Value = oFeedChemicalComp.Rates_CHO_C_kd
                .Cells(cConstantsChemcalComponents.Rates_PRT_A_kd).Value = oFeedChemicalComp.Rates_PRT_A_kd
                .Cells(cConstantsChemcalComponents.Rates_PRT_B1_kd).Value = oFeedChemicalComp.Rates_PRT_B1_kd
                .Cells(cConstantsChemcalComponents.Rates_PRT_B2_kd).Value = oFeedChemicalComp.Rates_PRT_B2_kd
                .Cells(cConstantsChemcalComponents.Rates_PRT_B3_kd).Value = oFeedChemicalComp.Rates_PRT_B3_kd
                .Cells(cConstantsChemcalComponents.Rates_PRT_C_kd).Value = oFeedChemicalComp.Rates_PRT_C_kd

                ' The flag is stored in the cell as the text "False" or "True" rather than as a
                ' Boolean. Any value that does not compare equal to False is written as "True".
                If oFeedChemicalComp.Rates_uNDF_For_CHO_C = False Then
                    .Cells(cConstantsChemcalComponents.Rates_uNDF_For_CHO_C).Value = "False"
                Else
                    .Cells(cConstantsChemcalComponents.Rates_uNDF_For_CHO_C).Value = "True"
                End If

                oComposite = New cComposite_Master


                ' The composite test passes the EditedFormattedValue of the feed name, mill ID and
                ' source ID cells, which is what the row currently shows, including an uncommitted
                ' edit. Those three cells must already identify the feed when this runs. A False
                ' result leads to formatted dNDF numbers; otherwise all five dNDF cells become
                ' "NA".
                If IsCompositeExists(.Cells(msFeedName).EditedFormattedValue, .Cells(msMill_ID).EditedFormattedValue, .Cells(msSourceID).EditedFormattedValue) = False Then

                    ' Concatenating with "" turns the property into a string first, so a Nothing
                    ' value arrives as "". moGlobalGen.CSng1 then converts it to Single, and
                    ' Format renders it with msNumber_Fromat. For example, a stored 45.5 becomes
                    ' "45.5", then 45.5, then the text msNumber_Fromat produces for 45.5.
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).Value = Format(moGlobalGen.CSng1("" & oFeedChemicalComp.Rates_dNDF_12HR), msNumber_Fromat)
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).Value = Format(moGlobalGen.CSng1("" & oFeedChemicalComp.Rates_dNDF_30HR), msNumber_Fromat)
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).Value = Format(moGlobalGen.CSng1("" & oFeedChemicalComp.Rates_dNDF_120HR), msNumber_Fromat)
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).Value = Format(moGlobalGen.CSng1("" & oFeedChemicalComp.Rates_dNDF_240HR), msNumber_Fromat)
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).Value = Format(moGlobalGen.CSng1("" & oFeedChemicalComp.Rates_dNDF_72HR), msNumber_Fromat)

                    ' Editability depends only on mbFormOpenedFrom_UserFeedbank. The five dNDF
                    ' cells are unlocked when that flag is False and locked when it is True.
                    If mbFormOpenedFrom_UserFeedbank = False Then
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).ReadOnly = False
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).ReadOnly = False
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).ReadOnly = False
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).ReadOnly = False
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).ReadOnly = False
                    Else
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).ReadOnly = True
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).ReadOnly = True
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).ReadOnly = True
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).ReadOnly = True
                        .Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).ReadOnly = True
                    End If

                Else
                    ' When IsCompositeExists returns True, each dNDF cell gets the text "NA" and
                    ' is locked whatever mbFormOpenedFrom_UserFeedbank holds. The stored numbers
                    ' are then neither shown nor editable in this row.
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).Value = "NA"
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).ReadOnly = True
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).Value = "NA"
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).ReadOnly = True
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).Value = "NA"
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).ReadOnly = True
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).Value = "NA"
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).ReadOnly = True
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).Value = "NA"
                    .Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).ReadOnly = True
                End If

                ' Uses the same text encoding as Rates_uNDF_For_CHO_C. This flag is written on
                ' every call, whatever IsCompositeExists returns.
                If oFeedChemicalComp.Rates_Use_UN_Ross = False Then
                    .Cells(cConstantsChemcalComponents.Rates_Use_UN_Ross).Value = "False"
                Else
                    .Cells(cConstantsChemcalComponents.Rates_Use_UN_Ross).Value = "True"
                End If

                ' The same three cells are passed again, and this function writes none of them.
                ' The inputs therefore match the first check, and the Ross columns follow the same
                ' numeric-or-"NA" rule as the dNDF columns.
                If IsCompositeExists(.Cells(msFeedName).EditedFormattedValue, .Cells(msMill_ID).EditedFormattedValue, .Cells(msSourceID).EditedFormattedValue) = False Then

                    ' Uses the same string-then-Single conversion and msNumber_Fromat formatting
                    ' as the dNDF values above.
                    .Cells(cConstantsChemcalComponents.Rates_RUN_Ross).Value = Format(moGlobalGen.CSng1("" & oFeedChemicalComp.Rates_RUN_Ross), msNumber_Fromat)
                    .Cells(cConstantsChemcalComponents.Rates_IUN_Ross).Value = Format(moGlobalGen.CSng1("" & oFeedChemicalComp.Rates_IUN_Ross), msNumber_Fromat)

                    ' Same lock rule as for the dNDF cells: editable only when
                    ' mbFormOpenedFrom_UserFeedbank is False.
                    If mbFormOpenedFrom_UserFeedbank = False Then
                        .Cells(cConstantsChemcalComponents.Rates_RUN_Ross).ReadOnly = False
                        .Cells(cConstantsChemcalComponents.Rates_IUN_Ross).ReadOnly = False
                    Else
                        .Cells(cConstantsChemcalComponents.Rates_RUN_Ross).ReadOnly = True
                        .Cells(cConstantsChemcalComponents.Rates_IUN_Ross).ReadOnly = True
                    End If
                Else
                    ' When IsCompositeExists returns True, both Ross cells show "NA" and stay
                    ' locked.
                    .Cells(cConstantsChemcalComponents.Rates_RUN_Ross).Value = "NA"
                    .Cells(cConstantsChemcalComponents.Rates_RUN_Ross).ReadOnly = True
                    .Cells(cConstantsChemcalComponents.Rates_IUN_Ross).Value = "NA"
                    .Cells(cConstantsChemcalComponents.Rates_IUN_Ross).ReadOnly = True
                End If

            End With
            ' Set only when the whole rate group, including both composite checks and all
            ' formatting, completed without an exception.
            bReturn = True
        Catch ex As Exception
            bReturn = False
            ' A failure raised inside IsCompositeExists, CSng1 or Format also lands here, leaving
            ' any earlier rate cells already updated and returning False.
            moException.HandleException(ex)
        Finally
            oComposite = Nothing
            ' Returns bReturn as the other fill functions do, so True means every cell in the rate
            ' group was written and its lock state set.
            FillChemicalComponent_Rates = bReturn
        End Try
    End Function

#End Region

End Module
