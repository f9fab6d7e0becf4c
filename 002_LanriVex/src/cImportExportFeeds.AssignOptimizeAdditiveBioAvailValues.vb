' Copies one imported value into a feed's chemical-component record. Each routine takes a
' component key and a value string, matches the key against constants in
' cConstantsChemcalComponents, converts the string with moGlobalGen.CSng1, and writes the result
' to the matching property of oCol.oFeedDetails.oChemicalComponents. The three routines split the
' keys into optimize limits, additive amounts and bioavailability entries. They share no state
' beyond the class's moGlobalGen and moException members, and they need no particular call order.
' A key that a routine does not recognize leaves the record unchanged. Option Strict Off lets
' implicit narrowing conversions compile in this file.
Option Strict Off
Option Explicit On

Imports SSI.Components.SIREG
Imports SSI.Components.SIREG.ComponentEnum
Imports SSI.Components.SIREG.ValueType
Partial Public Class cImportExportFeeds
    Inherits cFeed
    ''' <summary>
    ''' Sets one optimize limit on oCol from a key and a value string. oCol is passed ByRef but is
    ''' never replaced; only properties reached through oCol.oFeedDetails.oChemicalComponents
    ''' change. That chain must therefore be non-null for anything to be stored, and a Nothing link
    ''' raises a NullReferenceException that the Catch below absorbs.
    ''' </summary>
    Private Sub AssignOptimizeValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        ' Every failure inside, whether from the conversion or from the property chain, ends in
        ' the Catch. The Sub therefore returns normally unless the handler itself throws, and the
        ' caller gets no sign of whether a value was stored.
        Try
            ' Keys are compared as strings using the project's Option Compare setting, since this
            ' file sets none. The first Case whose constant equals the key wins. With no Case
            ' Else, an unrecognized key, such as one meant for the additive or BioAvails routine,
            ' falls through and changes nothing.
            Select Case sJALNENEXComp
                ' The 30 keys form six groups (LDC, LBC, DC, RH, GF, DP). Each group has Default,
                ' Min, Max, Safe_Max and Safe_Min, and each key maps to the property of the same
                ' name.
                Case cConstantsChemcalComponents.Optimize_LDC_Default
                    ' Example: if sJALNENEXComp equals Optimize_LDC_Default and sResultValue is
                    ' "2.5", CSng1("2.5") is evaluated first and only its returned value reaches
                    ' the setter. If CSng1 throws, Optimize_LDC_Default keeps its earlier value.
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Default = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LDC_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LDC_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Max = moGlobalGen.CSng1(sResultValue)
                ' Safe_Max is tested before Safe_Min in every group. The order only matters if two
                ' constants share a value, in which case the earlier Case takes the key.
                Case cConstantsChemcalComponents.Optimize_LDC_Safe_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Safe_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LDC_Safe_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LDC_Safe_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LBC_Default
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Default = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LBC_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LBC_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LBC_Safe_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Safe_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_LBC_Safe_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_LBC_Safe_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DC_Default
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Default = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DC_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DC_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DC_Safe_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Safe_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DC_Safe_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DC_Safe_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_RH_Default
                    oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Default = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_RH_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_RH_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_RH_Safe_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Safe_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_RH_Safe_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_RH_Safe_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_GF_Default
                    oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Default = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_GF_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_GF_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_GF_Safe_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Safe_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_GF_Safe_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_GF_Safe_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DP_Default
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Default = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DP_Min
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Min = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DP_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DP_Safe_Max
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Safe_Max = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Optimize_DP_Safe_Min
                    ' Last optimize key. A new optimize constant needs its own Case here, or
                    ' values sent under it are dropped without notice.
                    oCol.oFeedDetails.oChemicalComponents.Optimize_DP_Safe_Min = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' The exception goes to the class's handler and is not rethrown, so the import
            ' continues with its next value. The target property is left as it was, because the
            ' assignment is the only statement in each Case and it never completes.
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets one additive amount on oCol with the same contract as AssignOptimizeValues. A
    ''' recognized key gets CSng1 of the value string, any other key is ignored, and errors go to
    ''' moException.
    ''' </summary>
    Private Sub AssignAdditivesValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        Try
            ' 33 additive keys are matched, each to the ADDITIVES_ property of the same name. A
            ' key from another group falls through without effect.
            Select Case sJALNENEXComp

                ' Example: a key equal to ADDITIVES_Monensin with value string "30" stores
                ' CSng1("30") in ADDITIVES_Monensin. Every other additive is left untouched, since
                ' each call writes at most one property.
                Case cConstantsChemcalComponents.ADDITIVES_Monensin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Monensin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Lasalocid
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Lasalocid = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Decoquinate
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Decoquinate = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Yeast
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Yeast = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Beta_Agonist
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Beta_Agonist = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Virginiamycin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Virginiamycin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Aureomycin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Aureomycin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Chlortetracycline
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Chlortetracycline = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Oxytetracycline
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Oxytetracycline = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Salinomycin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Salinomycin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Zinc_Bacitracin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Enzymes
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Enzymes = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Toxin_Binders
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Toxin_Binders = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Flavor
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Flavor = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Pigment
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Pigment = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Altosid
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Altosid = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Amprolium
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Amprolium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Bambermycin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Bambermycin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Clarifly
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Clarifly = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_EDDI
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_EDDI = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Fenbendazole
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Fenbendazole = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_MGA
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_MGA = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Neomycin_Base
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Neomycin_Base = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Rabon
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Rabon = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Rumatel
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Rumatel = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Tilmicosin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Tilmicosin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Tylosin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Tylosin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Zilpaterol
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Zilpaterol = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_BMD
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_BMD = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Sulfamethazine
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Sulfamethazine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Laidlomycin
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Laidlomycin = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Poloxalene
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Poloxalene = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.ADDITIVES_Ractopamine
                    ' Last additive case. The Select has no Case Else, so an additive constant
                    ' without a Case here is silently skipped.
                    oCol.oFeedDetails.oChemicalComponents.ADDITIVES_Ractopamine = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' Failures are reported through moException and swallowed. The caller therefore sees
            ' the same outcome for a skipped key and a failed conversion.
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sets one BioAvails entry on oCol, following the same pattern as the optimize and additive
    ''' routines: key match, CSng1 conversion, and swallow-on-error.
    ''' </summary>
    Private Sub AssignBioAvailsValues(ByRef oCol As ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        Try
            ' 19 keys are matched, from element keys such as Ca and P through the three vitamin
            ' keys and the two DCAD inputs. An unmatched key changes nothing.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.BioAvails_Ca
                    ' Example: key BioAvails_Ca with value string "0.8" stores CSng1("0.8") in
                    ' BioAvails_Ca. Because CSng1 runs before the setter, a conversion failure
                    ' leaves BioAvails_Ca unchanged.
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_Ca = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_P
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_P = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_Mg
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_Mg = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_K
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_K = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_S
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_S = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_Na
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_Na = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_CL
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_CL = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_FE
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_FE = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_ZN
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_ZN = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_CU
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_CU = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_ms
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_MN = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_SE
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_SE = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_CO
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_CO = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_I
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_I = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_VIT_A
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_VIT_A = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_VIT_D
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_VIT_D = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_VIT_E
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_VIT_E = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1
                    ' DCAD1 and DCAD2 are separate keys with separate properties, so importing one
                    ' does not touch the other.
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_INOUTTED_DCAD1 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2
                    oCol.oFeedDetails.oChemicalComponents.BioAvails_INOUTTED_DCAD2 = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' As in the other routines, the exception is handled here and not rethrown. A bad
            ' BioAvails value therefore stops only this one assignment, not the caller's loop over
            ' further values.
            moException.HandleException(ex)
        End Try
    End Sub
End Class
