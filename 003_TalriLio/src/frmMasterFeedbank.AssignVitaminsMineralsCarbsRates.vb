' Copies the nutrient values typed into one feed's grid row back into the chemical-component
' record at the same index, in four groups: vitamins, minerals, carbohydrates and rates. Each
' method first asks moMasterFeeds whether its group was edited for that index, and writes only
' that group if so. Each cell is found by column name, made into a string and converted with
' moGlobalGen.CDbl1. The methods do not depend on each other, so a caller may run any of them in
' any order for one row. On failure each one returns False and leaves a localized message in
' msErrorMessage. Option Strict Off lets two rate cells be assigned as raw Object values with
' run-time conversion.
Option Strict Off
Option Explicit On
Imports PriroZo
Imports LanriVex

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the localized text of the last group that failed to copy. It is only written when an
    ''' exception is caught and is never cleared here, so a caller should read it only after a False
    ''' return.
    ''' </summary>
    Private msErrorMessage As String

    ''' <summary>
    ''' Writes the vitamin cells of oDataGridViewRow into component iIndex. Returns True when the
    ''' group was copied or was not edited, and False only when an exception is thrown. The row and
    ''' iIndex must refer to the same feed, because nothing here checks that they match.
    ''' </summary>
    Private Function AssignChemicalComponents_Vitamins(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        ' Starts as False so that any exception skips the success assignment and the method
        ' reports failure.
        Dim bFunctionReturnValue As Boolean = False
        Try
            ' When the group is unchanged the record is left alone, so stored values are not
            ' replaced by a round trip through the grid text.
            If moMasterFeeds.IsVitaminesGroupEdited(iIndex) Then
                ' DirectCast throws InvalidCastException if moMasterFeeds is not a cFeed. That
                ' exception lands in the Catch below, so it turns into a False return rather than
                ' escaping the method.
                With DirectCast(moMasterFeeds, cFeed).FeedChemicalComponent(iIndex)
                    ' Concatenating with "" turns a cell Value of Nothing into "", so CDbl1 always
                    ' receives a String. If a column name is missing from the grid, the Cells
                    ' lookup throws, and the properties already set above it stay assigned because
                    ' nothing is rolled back.
                    .Vit_Biotin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Biotin).Value)
                    .Vit_Choline = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Choline).Value)
                    .Vit_Chromium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Chromium).Value)
                    .Vit_Niacin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Niacin).Value)
                    .Vit_Menadione = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Menadione).Value)
                    .Vit_Vit_C = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Vit_C).Value)
                    .Vit_Riboflavin = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Riboflavin).Value)
                    .Vit_PantothenicAcid = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_PantothenicAcid).Value)
                    .Vit_Pyridoxine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Pyridoxine).Value)
                    .Vit_FolicAcid = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_FolicAcid).Value)
                    .Vit_Vit_B12 = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Vit_B12).Value)
                    .Vit_Organic_Chromium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Organic_Chromium).Value)
                    .Vit_Organic_Cobalt = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Organic_Cobalt).Value)
                    .Vit_Organic_Copper = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Organic_Copper).Value)
                    .Vit_Organic_Manganese = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Organic_Manganese).Value)
                    .Vit_Organic_Selenium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Organic_Selenium).Value)
                    .Vit_Organic_Zinc = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Organic_Zinc).Value)
                    .Vit_Vitamin_A = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Vitamin_A).Value)
                    .Vit_Vitamin_D = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Vitamin_D).Value)
                    .Vit_Vitamin_E = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Vitamin_E).Value)
                    .Vit_Beta_Carotene = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Beta_Carotene).Value)
                    .Vit_Carotene = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Carotene).Value)
                    .Vit_Natural_Vit_E = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Natural_Vit_E).Value)
                    .Vit_Thiamine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Vit_Thiamine).Value)
                End With
            End If

            ' Reached both after copying and when the group was not edited, so True does not mean
            ' that anything changed.
            bFunctionReturnValue = True

        Catch ex As Exception
            ' The message is set before the exception is handled, so it is already in place by the
            ' time moException sees the error.
            msErrorMessage = GetLangString(77)
            moException.HandleException(ex)
        End Try

        Return bFunctionReturnValue
    End Function

    ''' <summary>
    ''' Same pattern as the vitamin copy, but gated by the mineral edit flag. It fills the Mineral_
    ''' properties, including available phosphorus and organic iron, from the columns of the same
    ''' names.
    ''' </summary>
    Private Function AssignChemicalComponents_Minerals(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bFunctionReturnValue As Boolean = False
        Try
            ' The mineral flag is separate from the other groups' flags, so a row can have only
            ' some of its groups written back.
            If moMasterFeeds.IsMineralGroupEdited(iIndex) Then
                With DirectCast(moMasterFeeds, cFeed).FeedChemicalComponent(iIndex)
                    .Mineral_Calcium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Calcium).Value)
                    .Mineral_Chlorine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Chlorine).Value)
                    .Mineral_Cobolt = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Cobolt).Value)
                    .Mineral_Copper = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Copper).Value)
                    .Mineral_Iodine = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Iodine).Value)
                    .Mineral_Iron = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Iron).Value)
                    .Mineral_Magnesium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Magnesium).Value)
                    .Mineral_Manganese = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Manganese).Value)
                    .Mineral_Phosphorus = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Phosphorus).Value)
                    .Mineral_Potassium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Potassium).Value)
                    .Mineral_Selenium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Selenium).Value)
                    .Mineral_Sodium = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Sodium).Value)
                    .Mineral_Sulfur = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Sulfur).Value)
                    .Mineral_Zinc = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Zinc).Value)
                    .Mineral_Molybdenum = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Molybdenum).Value)
                    .Mineral_Organic_Fe = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_Organic_Fe).Value)
                    .Mineral_P_avail = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Mineral_P_avail).Value)
                End With
            End If

            ' As in the other groups, True covers both the copy and the skip.
            bFunctionReturnValue = True

        Catch ex As Exception
            ' Each group uses its own string number, so the message shows which group failed.
            msErrorMessage = GetLangString(78)
            moException.HandleException(ex)
        End Try

        Return bFunctionReturnValue
    End Function

    ''' <summary>
    ''' Copies the carbohydrate group, which includes the fiber, starch, sugar and organic-acid
    ''' values, when its edit flag for iIndex is set.
    ''' </summary>
    Private Function AssignChemicalComponents_CHO(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bFunctionReturnValue As Boolean = False
        Try
            If moMasterFeeds.IsCHOGroupEdited(iIndex) Then
                With DirectCast(moMasterFeeds, cFeed).FeedChemicalComponent(iIndex)
                    .CHO_Acetic = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Acetic).Value)
                    .CHO_ADF = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_ADF).Value)
                    .CHO_ASH = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_ASH).Value)
                    .CHO_Butyric = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Butyric).Value)
                    .CHO_Lactic = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Lactic).Value)
                    .CHO_Lignin_DM = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Lignin_DM).Value)
                    .CHO_NDF = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_NDF).Value)
                    .CHO_Other_OAs = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Other_OAs).Value)
                    ' Unlike the other cells, this column is found by the text that
                    ' GetLangString(712) returns. The grid's peNDF column must therefore be named
                    ' with exactly that localized text, or the lookup throws and the whole CHO
                    ' group reports failure.
                    .CHO_peNDF = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(GetLangString(712)).Value)
                    .CHO_Propionic = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Propionic).Value)
                    .CHO_Soluble_Fiber = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Soluble_Fiber).Value)
                    .CHO_Starch = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Starch).Value)
                    .CHO_Sugar = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_Sugar).Value)
                    .CHO_NFC = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.CHO_NFC).Value)
                End With
            End If

            ' Any properties assigned before a failing cell keep their new values even though
            ' False is returned.
            bFunctionReturnValue = True

        Catch ex As Exception
            ' Message number 79 marks the carbohydrate group in msErrorMessage.
            msErrorMessage = GetLangString(79)
            moException.HandleException(ex)
        End Try

        Return bFunctionReturnValue
    End Function

    ''' <summary>
    ''' Copies the rates group for iIndex: the carbohydrate and protein kd values, the dNDF values
    ''' at several hours, and the uNDF and Ross settings. All but two cells go through CDbl1; those
    ''' two are assigned raw.
    ''' </summary>
    Private Function AssignChemicalComponents_Rates(ByVal oDataGridViewRow As DataGridViewRow, ByVal iIndex As Integer) As Boolean
        Dim bFunctionReturnValue As Boolean = False
        Try
            ' Gated by the rates edit flag, independent of the CHO flag, even though both groups
            ' touch carbohydrate data.
            If moMasterFeeds.IsRatesGroupEdited(iIndex) Then
                With DirectCast(moMasterFeeds, cFeed).FeedChemicalComponent(iIndex)
                    .Rates_CHO_A1_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_A1_kd).Value)
                    .Rates_CHO_A2_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_A2_kd).Value)
                    .Rates_CHO_A3_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_A3_kd).Value)
                    .Rates_CHO_A4_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_A4_kd).Value)
                    .Rates_CHO_B1_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).Value)
                    .Rates_CHO_B2_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_B2_kd).Value)
                    .Rates_CHO_B3_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_B3_kd).Value)
                    .Rates_CHO_C_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_CHO_C_kd).Value)
                    .Rates_PRT_A_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_PRT_A_kd).Value)
                    .Rates_PRT_B1_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_PRT_B1_kd).Value)
                    .Rates_PRT_B2_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_PRT_B2_kd).Value)
                    .Rates_PRT_B3_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_PRT_B3_kd).Value)
                    .Rates_PRT_C_kd = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_PRT_C_kd).Value)
                    ' The cell's Value is assigned as an Object without going through CDbl1. Under
                    ' Option Strict Off it is converted to the property's type at run time, and a
                    ' value that cannot convert throws into the Catch.
                    .Rates_uNDF_For_CHO_C = oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_uNDF_For_CHO_C).Value
                    .Rates_dNDF_12HR = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).Value)
                    .Rates_dNDF_30HR = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).Value)
                    .Rates_dNDF_120HR = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).Value)
                    .Rates_dNDF_240HR = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).Value)
                    ' This is also a raw Object assignment with late conversion to the property's
                    ' type, so this cell does not get the "" & string step used elsewhere.
                    .Rates_Use_UN_Ross = oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_Use_UN_Ross).Value
                    .Rates_RUN_Ross = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_RUN_Ross).Value)
                    .Rates_IUN_Ross = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_IUN_Ross).Value)
                    .Rates_dNDF_72HR = moGlobalGen.CDbl1("" & oDataGridViewRow.Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).Value)
                End With
            End If

            ' True here means either that the rates were copied or that the group was not edited.
            bFunctionReturnValue = True

        Catch ex As Exception
            ' Message number 80 marks the rates group, and the exception is passed to moException
            ' after the message is stored.
            msErrorMessage = GetLangString(80)
            moException.HandleException(ex)
        End Try

        ' Callers can stop on the first False and show msErrorMessage, which still holds that
        ' failure's text.
        Return bFunctionReturnValue
    End Function

End Class
