' Five private routines each store one imported result string in a field of
' oCol.oFeedDetails.oChemicalComponents, after converting it with moGlobalGen.CSng1. Each routine
' covers one family of keys from cConstantsChemcalComponents (General_, Mineral_, Protine_, CHO_
' and FAT_) and chooses the field by comparing the key with that family's constants. A key from
' another family matches no Case in a routine and leaves the feed unchanged, so each key must
' reach the routine for its own family. The routines share only moGlobalGen and moException, and
' none needs another to run first. Every routine sends its errors to moException.HandleException
' instead of raising them, so each one returns normally to its caller.
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml.XPath
Imports TortaNo
Imports PriroZo.cGlobalGen
Imports PriroZo.cException


Partial Public Class cImportExportFeeds
    Inherits cFeed


    ''' <summary>
    ''' Copies one reported value into the General_ field whose constant equals sJALNENEXComp. A
    ''' call writes at most one field, and every other field on the feed keeps its value. For
    ''' example, General_DM's constant with "35" sets only General_DM, to whatever CSng1 returns for
    ''' "35". ByRef lets the write reach the caller's own variable, which matters if
    ''' ImportedFeedsDetails is a structure.
    ''' </summary>
    Private Sub AssignGeneralValues(ByRef oCol As cImportExportFeeds.ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        ' The Try covers both the conversion and the write, so anything that throws while CSng1
        ' runs or while the oFeedDetails.oChemicalComponents chain is reached goes to the Catch
        ' below and not to the caller.
        Try
            ' Select Case runs only the first Case whose constant equals the key, and there is no
            ' Case Else. An unknown key writes nothing and raises nothing, and that includes a key
            ' from another family, such as a Mineral_ key. If two of these constants held the same
            ' value, only the earlier field in this list would ever be set.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.General_DM
                    ' Every branch converts in the same way. Supporting a new component therefore
                    ' needs both a constant and a Case here, and a field with no Case is never
                    ' filled by this routine.
                    oCol.oFeedDetails.oChemicalComponents.General_DM = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Conc
                    oCol.oFeedDetails.oChemicalComponents.General_Conc = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Forage
                    oCol.oFeedDetails.oChemicalComponents.General_Forage = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Density
                    oCol.oFeedDetails.oChemicalComponents.General_Density = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_NEl_3X
                    oCol.oFeedDetails.oChemicalComponents.General_NEl_3X = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Animal_Protein
                    oCol.oFeedDetails.oChemicalComponents.General_Animal_Protein = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_DNDF_X
                    oCol.oFeedDetails.oChemicalComponents.General_DNDF_X = moGlobalGen.CSng1(sResultValue)
                ' The match is on the constant's value, not on the field name, so General_DNDF_X
                ' and General_dNDF_In_Vitro_Hours stay separate only as long as their constants
                ' differ.
                Case cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours
                    oCol.oFeedDetails.oChemicalComponents.General_dNDF_In_Vitro_Hours = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_dStarch2
                    oCol.oFeedDetails.oChemicalComponents.General_dStarch2 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_dStarch7
                    oCol.oFeedDetails.oChemicalComponents.General_dStarch7 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Gosypol
                    oCol.oFeedDetails.oChemicalComponents.General_Gosypol = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Inputted_NEg
                    oCol.oFeedDetails.oChemicalComponents.General_Inputted_NEg = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Inputted_NEm
                    oCol.oFeedDetails.oChemicalComponents.General_Inputted_NEm = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Inputted_TDN
                    oCol.oFeedDetails.oChemicalComponents.General_Inputted_TDN = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Salt
                    oCol.oFeedDetails.oChemicalComponents.General_Salt = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_TSI
                    oCol.oFeedDetails.oChemicalComponents.General_TSI = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_UNDF
                    oCol.oFeedDetails.oChemicalComponents.General_UNDF = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Urea
                    oCol.oFeedDetails.oChemicalComponents.General_Urea = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Vegetable_Fat
                    oCol.oFeedDetails.oChemicalComponents.General_Vegetable_Fat = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_CP_NPN
                    oCol.oFeedDetails.oChemicalComponents.General_CP_NPN = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Calibrate_Starch
                    oCol.oFeedDetails.oChemicalComponents.General_Calibrate_Starch = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_Calibrate_Fiber
                    oCol.oFeedDetails.oChemicalComponents.General_Calibrate_Fiber = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_GPN
                    oCol.oFeedDetails.oChemicalComponents.General_GPN = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.General_FPN
                    oCol.oFeedDetails.oChemicalComponents.General_FPN = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' After HandleException the Sub ends normally, and nothing here tells the caller that
            ' the value was dropped. If the failure happened before the assignment, the field
            ' keeps whatever it held before.
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Works like AssignGeneralValues, but for the 17 Mineral_ keys. For example, the
    ''' Mineral_Calcium constant with "0.8" sets only Mineral_Calcium, to CSng1("0.8"). The
    ''' General_DM constant with the same value changes nothing here, because no Case in this list
    ''' matches it. oCol is ByRef so the write reaches the caller's own variable.
    ''' </summary>
    Private Sub AssignMineralValues(ByRef oCol As cImportExportFeeds.ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        Try
            ' A second call with a key that was already applied overwrites the earlier value, so
            ' when an import repeats a mineral, the last call made wins.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.Mineral_Calcium
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Calcium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Phosphorus
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Phosphorus = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Magnesium
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Magnesium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Potassium
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Potassium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Sulfur
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Sulfur = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Sodium
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Sodium = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Chlorine
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Chlorine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Iron
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Iron = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Zinc
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Zinc = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Copper
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Copper = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Manganese
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Manganese = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Selenium
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Selenium = moGlobalGen.CSng1(sResultValue)
                ' Mineral_Cobolt is matched by its constant like every other case, so the key must
                ' equal that constant's value exactly as defined.
                Case cConstantsChemcalComponents.Mineral_Cobolt
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Cobolt = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Iodine
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Iodine = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Molybdenum
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Molybdenum = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_Organic_Fe
                    oCol.oFeedDetails.oChemicalComponents.Mineral_Organic_Fe = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Mineral_P_avail
                    oCol.oFeedDetails.oChemicalComponents.Mineral_P_avail = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' Failures are absorbed in the same way as in the other routines: they are reported
            ' through moException, and the caller carries on with the feed as it stands.
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the six Protine_ keys: CP, SP, NH3, ADIP, NDIPCP and RUP. With the Protine_CP
    ''' constant and "18.5", only Protine_CP changes, to CSng1("18.5"). A CHO_ or FAT_ key passed
    ''' here leaves every field as it was.
    ''' </summary>
    Private Sub AssignProtineValues(ByRef oCol As cImportExportFeeds.ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        Try
            ' Each call sets at most one protein field. Filling all six takes six calls, each with
            ' its own key and value.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.Protine_CP
                    oCol.oFeedDetails.oChemicalComponents.Protine_CP = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Protine_SP
                    oCol.oFeedDetails.oChemicalComponents.Protine_SP = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Protine_NH3
                    oCol.oFeedDetails.oChemicalComponents.Protine_NH3 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Protine_ADIP
                    oCol.oFeedDetails.oChemicalComponents.Protine_ADIP = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Protine_NDIPCP
                    oCol.oFeedDetails.oChemicalComponents.Protine_NDIPCP = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.Protine_RUP
                    oCol.oFeedDetails.oChemicalComponents.Protine_RUP = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' Nothing is thrown back, so a caller looping over many results keeps going after a
            ' bad value, and that component stays unset or keeps its earlier value.
            moException.HandleException(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Handles the 14 CHO_ keys, which cover fibre, ash, NFC, acids, sugar, starch and soluble
    ''' fibre. For example, the CHO_NDF constant with "42" writes CSng1("42") into CHO_NDF alone.
    ''' The other CHO_ fields, such as CHO_ADF, keep their earlier values.
    ''' </summary>
    Private Sub AssignCHOValues(ByRef oCol As cImportExportFeeds.ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        Try
            ' This routine treats every CHO_ field as independent. Setting one field here never
            ' updates another, even one that might be derived from it.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.CHO_ADF
                    oCol.oFeedDetails.oChemicalComponents.CHO_ADF = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_NDF
                    oCol.oFeedDetails.oChemicalComponents.CHO_NDF = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_peNDF
                    oCol.oFeedDetails.oChemicalComponents.CHO_peNDF = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Lignin_DM
                    oCol.oFeedDetails.oChemicalComponents.CHO_Lignin_DM = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_ASH
                    oCol.oFeedDetails.oChemicalComponents.CHO_ASH = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_NFC
                    oCol.oFeedDetails.oChemicalComponents.CHO_NFC = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Lactic
                    oCol.oFeedDetails.oChemicalComponents.CHO_Lactic = moGlobalGen.CSng1(sResultValue)
                ' The acid fields (Lactic, Acetic, Propionic, Butyric, Other_OAs) are separate
                ' cases, so each needs its own call with its own key.
                Case cConstantsChemcalComponents.CHO_Acetic
                    oCol.oFeedDetails.oChemicalComponents.CHO_Acetic = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Propionic
                    oCol.oFeedDetails.oChemicalComponents.CHO_Propionic = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Butyric
                    oCol.oFeedDetails.oChemicalComponents.CHO_Butyric = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Other_OAs
                    oCol.oFeedDetails.oChemicalComponents.CHO_Other_OAs = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Sugar
                    oCol.oFeedDetails.oChemicalComponents.CHO_Sugar = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Starch
                    oCol.oFeedDetails.oChemicalComponents.CHO_Starch = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.CHO_Soluble_Fiber
                    oCol.oFeedDetails.oChemicalComponents.CHO_Soluble_Fiber = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' Handled and swallowed like the other routines. Only the field named by the key could
            ' have been affected.
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the 18 FAT_ keys: EE, total fatty acids on two bases, glycerol, the fatty-acid chain
    ''' fields, other lipid, DHA, EPA and DPA. For example, the FAT_C18_2 constant with "1.2" stores
    ''' CSng1("1.2") only in FAT_C18_2. A key from another family passed here has no effect.
    ''' </summary>
    Private Sub AssignFATValues(ByRef oCol As cImportExportFeeds.ImportedFeedsDetails, ByVal sResultValue As String, ByVal sJALNENEXComp As String)
        Try
            ' The order of the Cases only matters if two FAT_ constants share a value, because
            ' then the earlier one wins. Otherwise, cases such as C18_4 or DPA can be placed
            ' anywhere in the list without changing the result.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.FAT_EE
                    oCol.oFeedDetails.oChemicalComponents.FAT_EE = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_TFA_EE
                    oCol.oFeedDetails.oChemicalComponents.FAT_TFA_EE = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_TFA_DM
                    oCol.oFeedDetails.oChemicalComponents.FAT_TFA_DM = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_Glycerol
                    oCol.oFeedDetails.oChemicalComponents.FAT_Glycerol = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C12_0
                    oCol.oFeedDetails.oChemicalComponents.FAT_C12_0 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C14_0
                    oCol.oFeedDetails.oChemicalComponents.FAT_C14_0 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C16_0
                    oCol.oFeedDetails.oChemicalComponents.FAT_C16_0 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C16_1
                    oCol.oFeedDetails.oChemicalComponents.FAT_C16_1 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C18_0
                    oCol.oFeedDetails.oChemicalComponents.FAT_C18_0 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C18_1_Trans
                    oCol.oFeedDetails.oChemicalComponents.FAT_C18_1_Trans = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C18_1_Cis
                    oCol.oFeedDetails.oChemicalComponents.FAT_C18_1_Cis = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C18_2
                    oCol.oFeedDetails.oChemicalComponents.FAT_C18_2 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C18_3
                    oCol.oFeedDetails.oChemicalComponents.FAT_C18_3 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_Other_Lipid
                    oCol.oFeedDetails.oChemicalComponents.FAT_Other_Lipid = moGlobalGen.CSng1(sResultValue)
                ' DHA, EPA, C18_4 and DPA are separate cases, like the other fields. Each is
                ' written only when its own key arrives.
                Case cConstantsChemcalComponents.FAT_DHA
                    oCol.oFeedDetails.oChemicalComponents.FAT_DHA = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_EPA
                    oCol.oFeedDetails.oChemicalComponents.FAT_EPA = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_C18_4
                    oCol.oFeedDetails.oChemicalComponents.FAT_C18_4 = moGlobalGen.CSng1(sResultValue)
                Case cConstantsChemcalComponents.FAT_DPA
                    oCol.oFeedDetails.oChemicalComponents.FAT_DPA = moGlobalGen.CSng1(sResultValue)
            End Select
        Catch ex As Exception
            ' As in the other routines, the exception goes to moException and the Sub returns
            ' normally, so callers cannot tell from this routine alone whether the FAT_ value was
            ' stored.
            moException.HandleException(ex)

        End Try
    End Sub
End Class
