' Copies groups of chemical-component values from a master feed record into one slot of the form's
' user feedbank feed collection, with one private function per group: rates, fats, additives,
' optimizer limits, IDs, bio availability, amino acids, fatty acid IDs and mycotoxins. Every
' function reads entry 0 of oMasterFeed.FeedChemicalComponent and writes into
' moUserFeedbankFeeds.FeedChemicalComponent(iIndex), so the state they share is that form-level
' collection plus msErrorMessage and moException; the rates group also uses moGlobalGen. Each
' follows the same pattern: it starts with a False result, copies its fields inside a With block,
' sets True after the last copy, and on any exception stores a GetLangString message, hands the
' exception to moException.HandleException and returns False. The groups write properties with
' distinct prefixes and none calls another, so a caller that wants a full copy must call each one
' and check each Boolean.
Option Explicit On
Option Compare Binary

Imports PriroZo
Imports LanriVex

Partial Public Class frmUserFeedbank
    Inherits System.Windows.Forms.Form

#Region "Designer: Private member variables"

#End Region 'Designer: Private member variables

#Region "User Feedbank Feeds: Assign Chemical component properties"
    ''' <summary>
    ''' ***************************************************************************
    ''' <para>TITLE: Assign Chemical Component properties - Rates</para>
    ''' ***************************************************************************
    ''' <remarks>
    ''' </remarks>
    ''' </summary>
    ''' <param name="oMasterFeed">Name of a master feed of a mixed composition based on consumer selecting exact match.</param>
    ''' <param name="iIndex">The element number of a feed in the array list</param>
    ''' <returns>boolean</returns>
    ''' <remarks>
    ''' Created:    2012Feb01       Tested:
    ''' Modified:
    ''' ***************************************************************************
    ''' </remarks>
    Private Function AssignChemicalComponents_Rates(ByVal oMasterFeed As cFeed_Master,
                                                     ByVal iIndex As Integer) As Boolean
        ' The result starts False and is only changed once every assignment in the Try block has
        ' run, so any exception leaves the function returning False.
        Dim bRetVal As Boolean = False
        ' The source row is fixed at 0 and never changes, while iIndex only picks the destination;
        ' for example, iIndex = 3 copies master entry 0 into user slot 3, and iIndex = 0 copies it
        ' into user slot 0.
        Dim iIndex_FeedChemicalComponent As Integer = 0

        ' Both the master lookup and the user-slot lookup are inside the Try, so a Nothing
        ' oMasterFeed (NullReferenceException) or an index either collection rejects is caught
        ' below instead of reaching the caller.
        Try
            ' The With target is evaluated once, so every dotted name below writes to that one
            ' user element, while the master side is indexed again on each line.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' The carbohydrate and protein kd values are assigned straight from the master,
                ' with no call in between, in contrast to the dNDF and Ross values further down.
                .Rates_CHO_A1_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_A1_kd
                .Rates_CHO_A2_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_A2_kd
                .Rates_CHO_A3_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_A3_kd
                .Rates_CHO_A4_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_A4_kd
                .Rates_CHO_B1_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_B1_kd
                .Rates_CHO_B2_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_B2_kd
                .Rates_CHO_B3_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_B3_kd
                .Rates_CHO_C_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_CHO_C_kd
                .Rates_PRT_A_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_PRT_A_kd
                .Rates_PRT_B1_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_PRT_B1_kd
                .Rates_PRT_B2_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_PRT_B2_kd
                .Rates_PRT_B3_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_PRT_B3_kd
                .Rates_PRT_C_kd = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_PRT_C_kd
                ' Rates_uNDF_For_CHO_C is copied directly, like the kd values above it.
                .Rates_uNDF_For_CHO_C = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_uNDF_For_CHO_C
                ' The dNDF time points pass through moGlobalGen.CSng1 before assignment, so the
                ' shown code routes these fields differently from the kd fields; a new field in
                ' this method has to follow the pattern of its own kind.
                .Rates_dNDF_12HR = moGlobalGen.CSng1(oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_dNDF_12HR)
                .Rates_dNDF_30HR = moGlobalGen.CSng1(oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_dNDF_30HR)
                .Rates_dNDF_120HR = moGlobalGen.CSng1(oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_dNDF_120HR)
                .Rates_dNDF_240HR = moGlobalGen.CSng1(oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_dNDF_240HR)
                ' Rates_Use_UN_Ross is assigned directly, whereas its two companion values RUN and
                ' IUN below go through CSng1.
                .Rates_Use_UN_Ross = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_Use_UN_Ross
                .Rates_RUN_Ross = moGlobalGen.CSng1(oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_RUN_Ross)
                .Rates_IUN_Ross = moGlobalGen.CSng1(oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_IUN_Ross)
                ' The 72-hour dNDF value comes last, after the Ross fields, but it takes the same
                ' CSng1 path as the other dNDF time points.
                .Rates_dNDF_72HR = moGlobalGen.CSng1(oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Rates_dNDF_72HR)
            End With
            ' This line is reached only if all 22 assignments above completed.
            bRetVal = True
        Catch ex As Exception
            ' Fields assigned before a failing line keep their new values, so a False result can
            ' leave the slot holding a mix of master values and earlier values; message 80 marks
            ' the rates group and overwrites any earlier text in msErrorMessage.
            msErrorMessage = GetLangString(80)
            ' The exception is passed on to the form's handler and is not rethrown here, so
            ' control falls through to the return with bRetVal still False.
            moException.HandleException(ex)
        End Try
        ' This is the only exit point, reached on both the success path and the failure path.
        Return bRetVal
    End Function

    ''' <summary>
    ''' ***************************************************************************
    ''' <para>TITLE: Assign Chemical Component properties - FAT</para>
    ''' ***************************************************************************
    ''' <remarks>
    ''' </remarks>
    ''' </summary>
    ''' <param name="oMasterFeed">Name of a master feed of a mixed composition based on consumer selecting exact match.</param>
    ''' <param name="iIndex">The element number of a feed in the array list</param>
    ''' <returns>boolean</returns>
    ''' <remarks>
    ''' Created:    2012Feb01       Tested:
    ''' Modified:
    ''' ***************************************************************************
    ''' </remarks>
    Private Function AssignChemicalComponents_FAT(ByVal oMasterFeed As cFeed_Master,
                                                     ByVal iIndex As Integer) As Boolean
        ' As in the rates group, False is the default result and stays False unless the whole copy
        ' finishes.
        Dim bRetVal As Boolean = False
        ' The master row is always 0, whatever slot iIndex names on the user side.
        Dim iIndex_FeedChemicalComponent As Integer = 0

        ' A Nothing master feed or a rejected slot index raises inside this Try and ends in the
        ' Catch, not at the caller.
        Try
            ' The user element is resolved once for the whole block, and all 18 fat properties
            ' below are written to it.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' Every fat value, from the chain-length entries through EE, glycerol, total fatty
                ' acid and the long-chain acids, is assigned directly; none of them goes through
                ' moGlobalGen.CSng1 as some rate values do.
                .FAT_C12_0 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C12_0
                .FAT_C14_0 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C14_0
                .FAT_C16_0 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C16_0
                .FAT_C16_1 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C16_1
                .FAT_C18_0 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C18_0
                .FAT_C18_1_Trans = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C18_1_Trans
                .FAT_C18_1_Cis = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C18_1_Cis
                .FAT_C18_2 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C18_2
                .FAT_C18_3 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C18_3
                ' FAT_EE, FAT_Glycerol and FAT_Other_Lipid are separate properties, and each is
                ' copied on its own; none is computed from the chain-length values here.
                .FAT_EE = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_EE
                .FAT_Glycerol = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_Glycerol
                .FAT_Other_Lipid = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_Other_Lipid
                ' Both total fatty acid bases, the DM and the EE forms, are copied as the master
                ' holds them, with no conversion between the two in this method.
                .FAT_TFA_DM = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_TFA_DM
                .FAT_TFA_EE = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_TFA_EE
                ' DHA, EPA, C18_4 and DPA are copied after the totals, and the same names appear
                ' in the fatty acid ID group further down.
                .FAT_DHA = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_DHA
                .FAT_EPA = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_EPA
                .FAT_C18_4 = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_C18_4
                .FAT_DPA = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).FAT_DPA
            End With
            ' True means all 18 fat fields were written to the user slot.
            bRetVal = True
        Catch ex As Exception
            ' Message 81 is used for the fat group; as with every group, fields copied before the
            ' failure stay in place.
            msErrorMessage = GetLangString(81)
            ' The exception stops here after the handler call, and the caller sees only the False
            ' result and the message field.
            moException.HandleException(ex)
        End Try
        ' The result returned is False unless the copy reached the end.
        Return bRetVal
    End Function
    ''' <summary>
    ''' ***************************************************************************
    ''' <para>TITLE: Assign Chemical Component properties - Additives</para>
    ''' ***************************************************************************
    ''' <remarks>
    ''' </remarks>
    ''' </summary>
    ''' <param name="oMasterFeed">Name of a master feed of a mixed composition based on consumer selecting exact match.</param>
    ''' <param name="iIndex">The element number of a feed in the array list</param>
    ''' <returns>boolean</returns>
    ''' <remarks>
    ''' Created:    2012Feb01       Tested:
    ''' Modified:
    ''' ***************************************************************************
    ''' </remarks>
    Private Function AssignChemicalComponents_Additives(ByVal oMasterFeed As cFeed_Master,
                                                     ByVal iIndex As Integer) As Boolean
        ' The result is False until the last additive has been copied.
        Dim bRetVal As Boolean = False
        ' The master entry index stays 0 for the whole copy.
        Dim iIndex_FeedChemicalComponent As Integer = 0

        ' Any failure reading the master or writing the user slot, including a Nothing
        ' oMasterFeed, is caught below.
        Try
            ' The user element for slot iIndex is looked up once, and the 33 additive properties
            ' below all land on it.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' Each additive value is assigned directly from master entry 0, and there is no
                ' filtering, conversion or check that a value is present.
                .ADDITIVES_Aureomycin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Aureomycin
                .ADDITIVES_Beta_Agonist = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Beta_Agonist
                .ADDITIVES_Chlortetracycline = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Chlortetracycline
                .ADDITIVES_Decoquinate = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Decoquinate
                .ADDITIVES_Enzymes = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Enzymes
                .ADDITIVES_Flavor = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Flavor
                .ADDITIVES_Lasalocid = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Lasalocid
                .ADDITIVES_Monensin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Monensin
                .ADDITIVES_Oxytetracycline = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Oxytetracycline
                .ADDITIVES_Pigment = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Pigment
                .ADDITIVES_Salinomycin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Salinomycin
                .ADDITIVES_Toxin_Binders = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Toxin_Binders
                .ADDITIVES_Virginiamycin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Virginiamycin
                .ADDITIVES_Yeast = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Yeast
                .ADDITIVES_Zinc_Bacitracin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Zinc_Bacitracin
                ' The additive names are not in alphabetical order (Altosid follows
                ' Zinc_Bacitracin), so a new additive is easier to find by searching for its name
                ' than by its position.
                .ADDITIVES_Altosid = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Altosid
                .ADDITIVES_Amprolium = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Amprolium
                .ADDITIVES_Bambermycin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Bambermycin
                .ADDITIVES_Clarifly = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Clarifly
                .ADDITIVES_EDDI = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_EDDI
                .ADDITIVES_Fenbendazole = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Fenbendazole
                .ADDITIVES_MGA = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_MGA
                .ADDITIVES_Neomycin_Base = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Neomycin_Base
                .ADDITIVES_Rabon = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Rabon
                .ADDITIVES_Rumatel = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Rumatel
                .ADDITIVES_Tilmicosin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Tilmicosin
                .ADDITIVES_Tylosin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Tylosin
                .ADDITIVES_Zilpaterol = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Zilpaterol
                .ADDITIVES_BMD = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_BMD
                .ADDITIVES_Sulfamethazine = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Sulfamethazine
                .ADDITIVES_Laidlomycin = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Laidlomycin
                .ADDITIVES_Poloxalene = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Poloxalene
                ' Ractopamine is the last of the 33 assignments, and bRetVal turns True only after
                ' it succeeds.
                .ADDITIVES_Ractopamine = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).ADDITIVES_Ractopamine
            End With
            ' This is reached only when no additive assignment threw.
            bRetVal = True
        Catch ex As Exception
            ' Message 82 marks an additive-group failure and replaces whatever msErrorMessage held
            ' before.
            msErrorMessage = GetLangString(82)
            ' The handler receives the original exception, and the function then continues to
            ' return False.
            moException.HandleException(ex)
        End Try
        ' The single return gives False on any exception and True after a full copy.
        Return bRetVal
    End Function

    ''' <summary>
    ''' ***************************************************************************
    ''' <para>TITLE: Assign Chemical Component properties - Optimizers</para>
    ''' ***************************************************************************
    ''' <remarks>
    ''' </remarks>
    ''' </summary>
    ''' <param name="oMasterFeed">Name of a master feed of a mixed composition based on consumer selecting exact match.</param>
    ''' <param name="iIndex">The element number of a feed in the array list</param>
    ''' <returns>boolean</returns>
    ''' <remarks>
    ''' Created:    2012Feb01       Tested:
    ''' Modified:
    ''' ***************************************************************************
    ''' </remarks>
    Private Function AssignChemicalComponents_Optimizers(ByVal oMasterFeed As cFeed_Master,
                                            ByVal iIndex As Integer) As Boolean
        ' The result defaults to False, so a partial optimizer copy is reported as a failure.
        Dim bRetVal As Boolean = False
        ' The master row is fixed at 0, and only the destination slot varies with iIndex.
        Dim iIndex_FeedChemicalComponent As Integer = 0

        ' Exceptions from either collection or from a Nothing master feed end in the Catch below.
        Try
            ' The user element is resolved once, and all 48 optimizer properties are written to
            ' it.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' The DC, DP, GF, LBC, LDC and RH groups each copy a Default, Max and Min value,
                ' which makes 18 properties.
                .Optimize_DC_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DC_Default
                .Optimize_DC_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DC_Max
                .Optimize_DC_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DC_Min
                .Optimize_DP_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DP_Default
                .Optimize_DP_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DP_Max
                .Optimize_DP_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DP_Min
                ' Default, Max and Min are copied as separate values, and nothing here checks that
                ' Min is not above Default or that Default is not above Max, so the master's
                ' values arrive unchanged.
                .Optimize_GF_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GF_Default
                .Optimize_GF_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GF_Max
                .Optimize_GF_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GF_Min
                .Optimize_LBC_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LBC_Default
                .Optimize_LBC_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LBC_Max
                .Optimize_LBC_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LBC_Min
                .Optimize_LDC_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LDC_Default
                .Optimize_LDC_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LDC_Max
                .Optimize_LDC_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LDC_Min
                .Optimize_RH_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_RH_Default
                .Optimize_RH_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_RH_Max
                .Optimize_RH_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_RH_Min
                ' From LS onward, each group also carries Safe_Max and Safe_Min, giving five
                ' values each for LS, LG, DS, DG, GS and GG, which makes 30 properties.
                .Optimize_LS_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LS_Default
                .Optimize_LS_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LS_Max
                .Optimize_LS_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LS_Min
                .Optimize_LS_Safe_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LS_Safe_Max
                .Optimize_LS_Safe_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LS_Safe_Min
                .Optimize_LG_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LG_Default
                .Optimize_LG_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LG_Max
                .Optimize_LG_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LG_Min
                .Optimize_LG_Safe_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LG_Safe_Max
                .Optimize_LG_Safe_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_LG_Safe_Min
                .Optimize_DS_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DS_Default
                .Optimize_DS_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DS_Max
                ' Visual Basic identifiers are case-insensitive, so Optimize_Ds_Min names the same
                ' property as Optimize_DS_Min would, on both sides of the assignment.
                .Optimize_Ds_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_Ds_Min
                .Optimize_DS_Safe_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DS_Safe_Max
                .Optimize_DS_Safe_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DS_Safe_Min
                .Optimize_DG_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DG_Default
                .Optimize_DG_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DG_Max
                .Optimize_DG_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DG_Min
                ' The Safe limits are copied next to the ordinary Max and Min values without any
                ' comparison between the two pairs.
                .Optimize_DG_Safe_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DG_Safe_Max
                .Optimize_DG_Safe_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_DG_Safe_Min
                .Optimize_GS_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GS_Default
                .Optimize_GS_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GS_Max
                .Optimize_GS_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GS_Min
                .Optimize_GS_Safe_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GS_Safe_Max
                .Optimize_GS_Safe_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GS_Safe_Min
                .Optimize_GG_Default = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GG_Default
                .Optimize_GG_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GG_Max
                .Optimize_GG_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GG_Min
                .Optimize_GG_Safe_Max = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GG_Safe_Max
                ' GG Safe_Min is the 48th and last optimizer value, and completing it is what
                ' allows the True result.
                .Optimize_GG_Safe_Min = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).Optimize_GG_Safe_Min
            End With
            ' True is set only after all 48 optimizer assignments have run.
            bRetVal = True
        Catch ex As Exception
            ' Message 83 is stored for the optimizer group, and any values copied before the
            ' failure remain in the user slot.
            msErrorMessage = GetLangString(83)
            ' The handler is given the exception, which is not rethrown, so the caller only gets
            ' False.
            moException.HandleException(ex)
        End Try
        ' This returns the outcome of the copy, False unless every optimizer line ran.
        Return bRetVal
    End Function

    ''' <summary>
    ''' ***************************************************************************
    ''' <para>TITLE: Assign Chemical Component properties - Ids</para>
    ''' ***************************************************************************
    ''' <remarks>
    ''' </remarks>
    ''' </summary>
    ''' <param name="oMasterFeed">Name of a master feed of a mixed composition based on consumer selecting exact match.</param>
    ''' <param name="iIndex">The element number of a feed in the array list</param>
    ''' <returns>boolean</returns>
    ''' <remarks>
    ''' Created:    2012Feb01       Tested:
    ''' Modified:
    ''' ***************************************************************************
    ''' </remarks>
    Private Function AssignChemicalComponents_IDs(ByVal oMasterFeed As cFeed_Master,
                                            ByVal iIndex As Integer) As Boolean
        ' The result starts False and changes only after the last ID is copied.
        Dim bRetVal As Boolean = False
        ' The master entry read is always 0.
        Dim iIndex_FeedChemicalComponent As Integer = 0

        ' A Nothing master feed or a bad slot index is caught below.
        Try
            ' The user slot is looked up once for the 13 assignments.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' The carbohydrate suffixes A1 to A4, B1 to B3 and C, and the protein suffixes A,
                ' B1 to B3 and C, are the same ones the rates group copies as _kd values; here the
                ' _ID variants are copied directly.
                .IDS_CHO_A1_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_A1_ID
                .IDS_CHO_A2_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_A2_ID
                .IDS_CHO_A3_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_A3_ID
                .IDS_CHO_A4_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_A4_ID
                .IDS_CHO_B1_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_B1_ID
                .IDS_CHO_B2_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_B2_ID
                .IDS_CHO_B3_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_B3_ID
                .IDS_CHO_C_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_CHO_C_ID
                .IDS_PRT_A_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_PRT_A_ID
                .IDS_PRT_B1_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_PRT_B1_ID
                .IDS_PRT_B2_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_PRT_B2_ID
                .IDS_PRT_B3_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_PRT_B3_ID
                ' PRT_C is the final ID, and after it the function reports success.
                .IDS_PRT_C_ID = oMasterFeed.FeedChemicalComponent(iIndex_FeedChemicalComponent).IDS_PRT_C_ID
            End With
            ' All 13 ID properties have been written when this line runs.
            bRetVal = True
        Catch ex As Exception
            ' Message 84 marks an ID-group failure.
            msErrorMessage = GetLangString(84)
            ' The handler is called with the exception, and execution then returns False.
            moException.HandleException(ex)
        End Try
        ' This is the single exit, shared by both outcomes.
        Return bRetVal
    End Function

    ''' <summary>
    ''' Copies the bio availability figures of master entry 0 into user feed slot iIndex. It returns False and
    ''' sets message 85 on an exception.
    ''' </summary>
    Private Function AssignChemicalComponents_BioAvails(ByVal oMasterFeed As cFeed_Master, ByVal iIndex As Integer) As Boolean
        ' The result stays False unless the end of the Try block is reached.
        Dim bRetVal As Boolean = False
        ' iRow has the same role as iIndex_FeedChemicalComponent in the methods above: a fixed
        ' master index of 0.
        Dim iRow As Integer = 0
        ' A Nothing oMasterFeed or a rejected iIndex is caught below, like in the other groups.
        Try
            ' The user element is evaluated once, and the 19 bio availability fields below are
            ' written to it.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' Minerals, the two DCAD entries and the vitamins are all copied directly, with no
                ' call in between.
                .BioAvails_Ca = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_Ca
                .BioAvails_CL = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_CL
                .BioAvails_CO = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_CO
                .BioAvails_CU = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_CU
                .BioAvails_FE = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_FE
                .BioAvails_I = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_I
                ' Both DCAD entries are copied as separate properties; neither is derived from the
                ' minerals here.
                .BioAvails_INOUTTED_DCAD1 = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_INOUTTED_DCAD1
                .BioAvails_INOUTTED_DCAD2 = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_INOUTTED_DCAD2
                .BioAvails_K = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_K
                .BioAvails_Mg = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_Mg
                .BioAvails_MN = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_MN
                .BioAvails_Na = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_Na
                .BioAvails_P = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_P
                .BioAvails_S = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_S
                .BioAvails_SE = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_SE
                ' Vitamins A, D and E follow the minerals and are copied in the same direct way.
                .BioAvails_VIT_A = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_VIT_A
                .BioAvails_VIT_D = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_VIT_D
                .BioAvails_VIT_E = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_VIT_E
                .BioAvails_ZN = oMasterFeed.FeedChemicalComponent(iRow).BioAvails_ZN
            End With
            ' Success is recorded only after the ZN value is in place.
            bRetVal = True
        Catch ex As Exception
            msErrorMessage = GetLangString(85)
            ' The exception goes to the form's handler and is not rethrown.
            moException.HandleException(ex)
        End Try
        ' This returns False on failure and True after all 19 copies.
        Return bRetVal
    End Function

    ''' <summary>
    ''' Copies the amino acid figures of master entry 0 into user feed slot iIndex. It returns False and
    ''' sets message 86 on an exception.
    ''' </summary>
    Private Function AssignChemicalComponents_AmioAcids(ByVal oMasterFeed As cFeed_Master, ByVal iIndex As Integer) As Boolean
        ' The result starts False, as in every group.
        Dim bRetVal As Boolean = False
        ' The master index is fixed at 0.
        Dim iRow As Integer = 0
        ' Failures reading the master or writing the slot end in the Catch.
        Try
            ' The same user element receives all 13 amino acid values.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' The abbreviated amino acid values, ARG through VAL, are copied directly.
                .AA_ARG = oMasterFeed.FeedChemicalComponent(iRow).AA_ARG
                .AA_HIS = oMasterFeed.FeedChemicalComponent(iRow).AA_HIS
                .AA_ILE = oMasterFeed.FeedChemicalComponent(iRow).AA_ILE
                .AA_LEU = oMasterFeed.FeedChemicalComponent(iRow).AA_LEU
                .AA_LYS = oMasterFeed.FeedChemicalComponent(iRow).AA_LYS
                .AA_MET = oMasterFeed.FeedChemicalComponent(iRow).AA_MET
                .AA_PHE = oMasterFeed.FeedChemicalComponent(iRow).AA_PHE
                .AA_THR = oMasterFeed.FeedChemicalComponent(iRow).AA_THR
                .AA_TRP = oMasterFeed.FeedChemicalComponent(iRow).AA_TRP
                .AA_VAL = oMasterFeed.FeedChemicalComponent(iRow).AA_VAL
                ' AA_Leucine, AA_Isoleucine and AA_Valine are distinct properties from AA_LEU,
                ' AA_ILE and AA_VAL; each is copied on its own, and neither is computed from the
                ' other here.
                .AA_Leucine = oMasterFeed.FeedChemicalComponent(iRow).AA_Leucine
                .AA_Isoleucine = oMasterFeed.FeedChemicalComponent(iRow).AA_Isoleucine
                .AA_Valine = oMasterFeed.FeedChemicalComponent(iRow).AA_Valine
            End With
            ' True is set only after all 13 amino acid assignments have run.
            bRetVal = True
        Catch ex As Exception
            msErrorMessage = GetLangString(86)
            ' The handler receives the exception, and the function then returns False.
            moException.HandleException(ex)
        End Try
        ' This is the only exit point.
        Return bRetVal
    End Function

    ''' <summary>
    ''' Copies the fatty acid ID figures of master entry 0 into user feed slot iIndex. It returns False and
    ''' sets message 87 on an exception.
    ''' </summary>
    Private Function AssignChemicalComponents_FAIDs(ByVal oMasterFeed As cFeed_Master, ByVal iIndex As Integer) As Boolean
        ' The result is False until every fatty acid ID field is copied.
        Dim bRetVal As Boolean = False
        ' Master row 0 is the only source row.
        Dim iRow As Integer = 0
        ' A Nothing master feed or a bad index is caught below.
        Try
            ' The user slot is looked up once for all 18 assignments.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' The chain-length IDs mirror the FAT_ chain-length names, but they are separate
                ' properties with the IDFA_ prefix.
                .IDFA_C12_0 = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C12_0
                .IDFA_C14_0 = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C14_0
                .IDFA_C16_0 = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C16_0
                .IDFA_C16_1 = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C16_1
                .IDFA_C18_0 = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C18_0
                .IDFA_C18_1_Cis = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C18_1_Cis
                .IDFA_C18_1_Trans = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C18_1_Trans
                .IDFA_C18_2 = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C18_2
                .IDFA_C18_3 = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C18_3
                ' IDFA_FAT, the lipolysis rate, the other-lipid ID, the adjustment factor and the
                ' ash value are copied directly, with no calculation between them.
                .IDFA_FAT = oMasterFeed.FeedChemicalComponent(iRow).IDFA_FAT
                .IDFA_Lipolysis_Rate = oMasterFeed.FeedChemicalComponent(iRow).IDFA_Lipolysis_Rate
                .IDFA_OtherLipid_ID = oMasterFeed.FeedChemicalComponent(iRow).IDFA_OtherLipid_ID
                .IDFA_Adj_Factor = oMasterFeed.FeedChemicalComponent(iRow).IDFA_Adj_Factor
                .IDFA_Ash = oMasterFeed.FeedChemicalComponent(iRow).IDFA_Ash
                ' The four long-chain IDs use an _ID suffix that the earlier IDFA_ names do not
                ' have, so a new field has to follow the exact property name.
                .IDFA_C18_4_ID = oMasterFeed.FeedChemicalComponent(iRow).IDFA_C18_4_ID
                .IDFA_DHA_ID = oMasterFeed.FeedChemicalComponent(iRow).IDFA_DHA_ID
                .IDFA_EPA_ID = oMasterFeed.FeedChemicalComponent(iRow).IDFA_EPA_ID
                .IDFA_DPA_ID = oMasterFeed.FeedChemicalComponent(iRow).IDFA_DPA_ID
            End With
            ' All 18 fatty acid ID fields have been written at this point.
            bRetVal = True
        Catch ex As Exception
            msErrorMessage = GetLangString(87)
            ' The exception is handed off and not rethrown.
            moException.HandleException(ex)
        End Try
        ' This returns the copy's outcome.
        Return bRetVal
    End Function

    ''' <summary>
    ''' Copies the mycotoxin figures of master entry 0 into user feed slot iIndex. It returns False and
    ''' sets message 673 on an exception.
    ''' </summary>
    Private Function AssignChemicalComponents_Mycotoxin(ByVal oMasterFeed As cFeed_Master, ByVal iIndex As Integer) As Boolean
        ' The result stays False unless the whole mycotoxin copy succeeds.
        Dim bRetVal As Boolean = False
        ' The source index is fixed at 0, independent of iIndex.
        Dim iRow As Integer = 0
        ' A Nothing master feed or an out-of-range slot is caught below.
        Try
            ' The user element is resolved once, and all 18 mycotoxin values are written to it.
            With moUserFeedbankFeeds.FeedChemicalComponent(iIndex)
                ' Each mycotoxin value is assigned straight from the master, with no conversion or
                ' range check.
                .Mycotoxin_Aflatoxin_B1 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Aflatoxin_B1
                .Mycotoxin_Aflatoxin_B2 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Aflatoxin_B2
                .Mycotoxin_Aflatoxin_G1 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Aflatoxin_G1
                .Mycotoxin_Aflatoxin_G2 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Aflatoxin_G2
                .Mycotoxin_Citrinin = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Citrinin
                .Mycotoxin_DON_15_Acetyl = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_DON_15_Acetyl
                .Mycotoxin_DON_3_Acetyl = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_DON_3_Acetyl
                .Mycotoxin_Ergot = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Ergot
                .Mycotoxin_Fumonisin_B1 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Fumonisin_B1
                .Mycotoxin_Fumonisin_B2 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Fumonisin_B2
                .Mycotoxin_Fumonisin_B3 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Fumonisin_B3
                .Mycotoxin_Mold = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Mold
                .Mycotoxin_Ochratoxin = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Ochratoxin
                .Mycotoxin_Patulin = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Patulin
                .Mycotoxin_Slaframine = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Slaframine
                .Mycotoxin_T2 = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_T2
                ' Mycotoxin_Vomitoxin and the two acetyl DON values are separate properties, and
                ' each is copied independently.
                .Mycotoxin_Vomitoxin = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Vomitoxin
                .Mycotoxin_Zearalenone = oMasterFeed.FeedChemicalComponent(iRow).Mycotoxin_Zearalenone
            End With
            ' True is reached only after the zearalenone value is assigned.
            bRetVal = True
        Catch ex As Exception
            ' Message 673 does not follow the 80 to 87 run used by the other groups, so the number
            ' for a new group cannot be worked out from that sequence.
            msErrorMessage = GetLangString(673)
            ' The handler gets the exception, and the function then returns False.
            moException.HandleException(ex)
        End Try
        ' This returns False on any exception and True after all 18 copies.
        Return bRetVal
    End Function

#End Region 'User Feedbank Feed

End Class
