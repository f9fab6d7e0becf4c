' Fills one entry of FeedChemicalComponent, picked by iIndex, from database rows, one Private
' function per nutrient group: general values, proteins, vitamins, minerals and carbohydrates.
' Most groups read a main row (oDataRow) and a second row (oDataFeed3Row); the carbohydrate group
' reads only the main row, and either row may be Nothing, in which case its fields are left as
' they were. Each value is turned into text and parsed by moGlobalGen.CSng1. The shared fields
' cProgramSettings.CurrentUnit and mbSkipUnitConversion decide whether some values pass through
' ConvertValueToEnglishUnit, and muSourceToGetFeeds picks column names or branches. Each function
' returns True only when no exception occurs, and otherwise leaves a message in msErrorMessage.
Option Strict Off
Option Explicit On

Imports PriroZo

Partial Public Class cFeed_Master
    Inherits cFeed

#Region "Assign Chemical Components"


    ''' <summary>
    ''' Copies the general values for the component at iIndex from both rows. Because the second row
    ''' is read after the main row, any calibration value it has overwrites the one taken from the
    ''' main row.
    ''' </summary>
    Private Function AssignChemicalComponents_General(ByVal oDataRow As System.Data.DataRow, _
                                                      ByVal oDataFeed3Row As System.Data.DataRow, _
                                                      ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Dim sValue As Single = 0.0
        Dim sValue_new_scale As Single = 0.0
        Try
            ' The With expression is evaluated before either row is checked, so an iIndex outside
            ' FeedChemicalComponent raises an exception even when both rows are Nothing, and the
            ' function returns False.
            With Me.FeedChemicalComponent(iIndex)


                If (oDataRow Is Nothing = False) Then
                    ' A concentration that parses to NaN is stored as 0, so General_Conc never
                    ' receives NaN from this path. CSng1 runs twice on the same field, once for
                    ' the test and once for the value.
                    If Single.IsNaN(moGlobalGen.CSng1("" & oDataRow(msGeneral_Conc))) Then
                        .General_Conc = 0.0


                    Else
                        .General_Conc = moGlobalGen.CSng1("" & oDataRow(msGeneral_Conc))
                    End If

                    ' Density is handled three ways. For the master feedbank and the feed list it
                    ' is always read and may be converted. For the feed library it is read without
                    ' conversion, and only if the column exists. For any other source
                    ' General_Density keeps its earlier value.
                    If muSourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank Or _
                        muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedList Then
                        If (cProgramSettings.CurrentUnit = mGlobal.Units.Metric_Label Or mbSkipUnitConversion = True) Then
                            .General_Density = moGlobalGen.CSng1("" & oDataRow(msGeneral_Density))
                        Else

                            sValue = moGlobalGen.CSng1("" & oDataRow(msGeneral_Density))

                            ' The English-unit branch converts density with the ForLength
                            ' conversion kind, not the ForVit_NEL kind used for the energy values
                            ' below.
                            .General_Density = Me.ConvertValueToEnglishUnit(sValue, mGlobal.ConverionFor.ForLength)

                        End If
                    ElseIf muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedLibrary Then
                        If (oDataRow.Table.Columns.Contains(msGeneral_Density)) Then
                            .General_Density = moGlobalGen.CSng1("" & oDataRow(msGeneral_Density))
                        End If
                    End If

                    ' Dry matter and forage are copied without any unit conversion, whatever unit
                    ' setting is active.
                    .General_DM = moGlobalGen.CSng1("" & oDataRow(msGeneral_DM))
                    .General_Forage = moGlobalGen.CSng1("" & oDataRow(msGeneral_Forage))

                    ' Metric mode or mbSkipUnitConversion keeps the stored value. Otherwise the
                    ' parsed NEl value is passed through ConvertValueToEnglishUnit with the
                    ' ForVit_NEL kind.
                    If (cProgramSettings.CurrentUnit = mGlobal.Units.Metric_Label Or mbSkipUnitConversion = True) Then
                        .General_NEl_3X = moGlobalGen.CSng1("" & oDataRow(msGeneral_NEl_3X))
                    Else
                        sValue = moGlobalGen.CSng1("" & oDataRow(msGeneral_NEl_3X))
                        .General_NEl_3X = Me.ConvertValueToEnglishUnit(sValue, mGlobal.ConverionFor.ForVit_NEL)
                    End If


                    ' Only the Calibrate_Starch column is tested, and the other three columns are
                    ' read on the assumption that they come with it. A missing Fiber, GPN or FPN
                    ' column raises an exception, which the Catch turns into a False return.
                    If (oDataRow.Table.Columns.Contains(msGeneral_Calibrate_Starch)) Then
                        .General_Calibrate_Starch = moGlobalGen.CSng1("" & oDataRow(msGeneral_Calibrate_Starch))
                        .General_Calibrate_Fiber = moGlobalGen.CSng1("" & oDataRow(msGeneral_Calibrate_Fiber))
                        .General_GPN = moGlobalGen.CSng1("" & oDataRow(msGeneral_GPN))
                        .General_FPN = moGlobalGen.CSng1("" & oDataRow(msGeneral_FPN))
                    Else
                        ' Without the calibration columns the four values are reset to zero, not
                        ' left at their earlier values. The second-row block below may still
                        ' replace them.
                        .General_Calibrate_Starch = 0
                        .General_Calibrate_Fiber = 0
                        .General_GPN = 0
                        .General_FPN = 0
                    End If
                End If

                ' The second row carries the additional general values. When it is Nothing, all of
                ' these fields keep whatever the component already held.
                If (oDataFeed3Row Is Nothing = False) Then
                    .General_Vegetable_Fat = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Vegetable_Fat))
                    .General_Urea = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Urea))
                    ' CP_NPN is optional in the second row. When the column is absent,
                    ' General_CP_NPN keeps its earlier value rather than being zeroed.
                    If oDataFeed3Row.Table.Columns.Contains(msGeneral_CP_NPN) Then
                        .General_CP_NPN = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_CP_NPN))
                    End If
                    .General_UNDF = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_UNDF))
                    .General_TSI = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_TSI))
                    .General_Salt = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Salt))
                    .General_dStarch2 = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_dStarch2))
                    .General_dStarch7 = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_dStarch7))
                    .General_Animal_Protein = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Animal_Protein))
                    .General_Gosypol = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Gosypol))

                    ' NEg and NEm follow the same unit rule as NEl. Each is parsed into sValue
                    ' first and then converted with the ForVit_NEL kind in English mode.
                    If (cProgramSettings.CurrentUnit = mGlobal.Units.Metric_Label Or mbSkipUnitConversion = True) Then
                        .General_Inputted_NEg = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Inputted_NEg))
                        .General_Inputted_NEm = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Inputted_NEm))
                    Else

                        sValue = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Inputted_NEg))

                        .General_Inputted_NEg = Me.ConvertValueToEnglishUnit(sValue, mGlobal.ConverionFor.ForVit_NEL)
                        sValue = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Inputted_NEm))

                        .General_Inputted_NEm = Me.ConvertValueToEnglishUnit(sValue, mGlobal.ConverionFor.ForVit_NEL)
                    End If

                    ' TDN and the dNDF values are copied as parsed, with no unit conversion.
                    .General_Inputted_TDN = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Inputted_TDN))
                    .General_DNDF_X = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_DNDF_X))
                    .General_dNDF_In_Vitro_Hours = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_dNDF_In_Vitro_Hours))

                    ' When the second row has the calibration columns, its values replace those
                    ' set from the main row. When it lacks them, the main row's values, or the
                    ' zeros set above, stay.
                    If (oDataFeed3Row.Table.Columns.Contains(msGeneral_Calibrate_Starch)) Then
                        .General_Calibrate_Starch = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Calibrate_Starch))
                        .General_Calibrate_Fiber = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_Calibrate_Fiber))
                        .General_GPN = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_GPN))
                        .General_FPN = moGlobalGen.CSng1("" & oDataFeed3Row(msGeneral_FPN))
                    End If
                End If

            End With
            ' This is reached only if every read and assignment succeeded. A failure partway
            ' through leaves earlier fields already written, while the return value becomes False.
            bAns = True

        Catch ex As Exception
            ' The message is looked up by a fixed language-string index, one per nutrient group,
            ' and the exception itself goes to moException.
            msErrorMessage = GetLangString(91)
            moException.HandleException(ex)
        Finally
            ' Setting the return value in Finally makes the function return bAns on both the
            ' success path and the caught-exception path.
            AssignChemicalComponents_General = bAns
        End Try
    End Function

    ''' <summary>
    ''' Copies the protein values. Five come from the main row and RUP comes from the second row,
    ''' with no unit conversion. A Nothing row skips its fields, and any exception gives False with
    ''' message 92.
    ''' </summary>
    Private Function AssignChemicalComponents_Protines(ByVal oDataRow As System.Data.DataRow, _
                                                       ByVal oDataFeed3Row As System.Data.DataRow, _
                                                       ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False

        Try
            With Me.FeedChemicalComponent(iIndex)

                If (oDataRow Is Nothing = False) Then
                    .Protine_ADIP = moGlobalGen.CSng1("" & oDataRow(msProtine_ADIP))
                    .Protine_CP = moGlobalGen.CSng1("" & oDataRow(msProtine_CP))
                    ' The NDIPCP property is filled from the msProtine_NDIP column, and the
                    ' property below it from the msProtine_NPN column.
                    .Protine_NDIPCP = moGlobalGen.CSng1("" & oDataRow(msProtine_NDIP))
                    .Protine_NH3 = moGlobalGen.CSng1("" & oDataRow(msProtine_NPN))
                    .Protine_SP = moGlobalGen.CSng1("" & oDataRow(msProtine_SP))
                End If
                ' RUP is the only protein value taken from the second row.
                If (oDataFeed3Row Is Nothing = False) Then
                    .Protine_RUP = moGlobalGen.CSng1("" & oDataFeed3Row(msProtine_RUP))
                End If
            End With
            bAns = True
        Catch ex As Exception
            msErrorMessage = GetLangString(92)
            moException.HandleException(ex)
        Finally
            AssignChemicalComponents_Protines = bAns
        End Try
    End Function

    ''' <summary>
    ''' Copies the vitamin values and the organic trace-mineral values. Column names depend on the
    ''' feed source, and only vitamins A, D and E are unit-converted.
    ''' </summary>
    Private Function AssignChemicalComponents_Vitamins(ByVal oDataRow As System.Data.DataRow, _
                                                       ByVal oDataFeed3Row As System.Data.DataRow, _
                                                       ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False
        Dim sValue As Single = 0.0

        Try
            With Me.FeedChemicalComponent(iIndex)
                If (oDataRow Is Nothing = False) Then
                    .Vit_Biotin = moGlobalGen.CSng1("" & oDataRow(msVit_Biotin))
                    .Vit_Choline = moGlobalGen.CSng1("" & oDataRow(msVit_Choline))
                    .Vit_Chromium = moGlobalGen.CSng1("" & oDataRow(msVit_Chromium))
                    .Vit_Niacin = moGlobalGen.CSng1("" & oDataRow(msVit_Niacin))

                    ' Feed-library rows are read with fixed literal column names for the organic
                    ' minerals. Every other source uses the column names held in the ms fields.
                    If muSourceToGetFeeds = mGlobal.SourceForFeed.FromFeedLibrary Then
                        .Vit_Organic_Chromium = moGlobalGen.CSng1("" & oDataRow("Organic_Chromium"))
                        .Vit_Organic_Cobalt = moGlobalGen.CSng1("" & oDataRow("Organic_Cobalt"))
                        .Vit_Organic_Copper = moGlobalGen.CSng1("" & oDataRow("Organic_Copper"))
                        .Vit_Organic_Manganese = moGlobalGen.CSng1("" & oDataRow("Organic_Manganese"))
                        .Vit_Organic_Selenium = moGlobalGen.CSng1("" & oDataRow("Organic_Selenium"))
                        .Vit_Organic_Zinc = moGlobalGen.CSng1("" & oDataRow("Organic_Zinc"))
                    Else
                        .Vit_Organic_Chromium = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Chromium))
                        .Vit_Organic_Cobalt = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Cobalt))
                        .Vit_Organic_Copper = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Copper))
                        .Vit_Organic_Manganese = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Manganese))
                        .Vit_Organic_Selenium = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Selenium))
                        .Vit_Organic_Zinc = moGlobalGen.CSng1("" & oDataRow(msVit_Organic_Zinc))
                    End If

                    ' Vitamins A, D and E are converted in English mode with the same ForVit_NEL
                    ' kind used for the energy values. Biotin, choline, chromium, niacin and the
                    ' organic minerals are never converted.
                    If (cProgramSettings.CurrentUnit = mGlobal.Units.Metric_Label Or mbSkipUnitConversion = True) Then
                        .Vit_Vitamin_A = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_A))
                        .Vit_Vitamin_D = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_D))
                        .Vit_Vitamin_E = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_E))
                    Else

                        sValue = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_A))
                        .Vit_Vitamin_A = Me.ConvertValueToEnglishUnit(sValue, mGlobal.ConverionFor.ForVit_NEL)

                        sValue = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_D))
                        .Vit_Vitamin_D = Me.ConvertValueToEnglishUnit(sValue, mGlobal.ConverionFor.ForVit_NEL)

                        sValue = moGlobalGen.CSng1("" & oDataRow(msVit_Vitamin_E))
                        .Vit_Vitamin_E = Me.ConvertValueToEnglishUnit(sValue, mGlobal.ConverionFor.ForVit_NEL)
                    End If
                End If

                If (oDataFeed3Row Is Nothing = False) Then
                    ' These four second-row vitamins are read without a column check, so a row
                    ' lacking any of them raises an exception, and the function returns False.
                    .Vit_Beta_Carotene = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Beta_Carotene))
                    .Vit_Carotene = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Carotene))
                    .Vit_Natural_Vit_E = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Natural_Vit_E))
                    .Vit_Thiamine = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Thiamine))
                    ' The Menadione column is taken to mean that all seven of the following
                    ' columns are present. When it is absent, those seven fields keep their
                    ' earlier values instead of being reset.
                    If oDataFeed3Row.Table.Columns.Contains(msVit_Menadione) Then
                        .Vit_Menadione = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Menadione))
                        .Vit_Vit_C = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Vit_C))
                        .Vit_Riboflavin = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Riboflavin))
                        .Vit_PantothenicAcid = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_PantothenicAcid))
                        .Vit_Pyridoxine = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Pyridoxine))
                        .Vit_FolicAcid = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_FolicAcid))
                        .Vit_Vit_B12 = moGlobalGen.CSng1("" & oDataFeed3Row(msVit_Vit_B12))
                    End If
                End If

            End With
            bAns = True

        Catch ex As Exception
            msErrorMessage = GetLangString(93)
            moException.HandleException(ex)
        Finally
            AssignChemicalComponents_Vitamins = bAns
        End Try
    End Function

    ''' <summary>
    ''' Copies the mineral values, most from the main row and three from the second row. No unit
    ''' conversion is applied; any exception gives False with message 94.
    ''' </summary>
    Private Function AssignChemicalComponents_Minerals(ByVal oDataRow As System.Data.DataRow, _
                                                       ByVal oDataFeed3Row As System.Data.DataRow, _
                                                       ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False

        Try
            With Me.FeedChemicalComponent(iIndex)

                If (oDataRow Is Nothing = False) Then
                    .Mineral_Calcium = moGlobalGen.CSng1("" & oDataRow(msMineral_Calcium))
                    .Mineral_Chlorine = moGlobalGen.CSng1("" & oDataRow(msMineral_Chlorine))
                    .Mineral_Cobolt = moGlobalGen.CSng1("" & oDataRow(msMineral_Cobolt))
                    .Mineral_Copper = moGlobalGen.CSng1("" & oDataRow(msMineral_Copper))
                    ' Iodine, phosphorus, potassium and sulfur are read by fixed literal column
                    ' names. The other minerals use the column names held in the ms fields.
                    .Mineral_Iodine = moGlobalGen.CSng1("" & oDataRow("I"))
                    .Mineral_Iron = moGlobalGen.CSng1("" & oDataRow(msMineral_Iron))
                    .Mineral_Magnesium = moGlobalGen.CSng1("" & oDataRow(msMineral_Magnesium))
                    .Mineral_Manganese = moGlobalGen.CSng1("" & oDataRow(msMineral_Manganese))
                    .Mineral_Phosphorus = moGlobalGen.CSng1("" & oDataRow("P"))
                    .Mineral_Potassium = moGlobalGen.CSng1("" & oDataRow("K"))
                    .Mineral_Selenium = moGlobalGen.CSng1("" & oDataRow(msMineral_Selenium))
                    .Mineral_Sodium = moGlobalGen.CSng1("" & oDataRow(msMineral_Sodium))
                    .Mineral_Sulfur = moGlobalGen.CSng1("" & oDataRow("S"))
                    .Mineral_Zinc = moGlobalGen.CSng1("" & oDataRow(msMineral_Zinc))
                End If

                ' Molybdenum, organic iron and available phosphorus exist only in the second row,
                ' so they are left unchanged when that row is Nothing.
                If (oDataFeed3Row Is Nothing = False) Then
                    .Mineral_Molybdenum = moGlobalGen.CSng1("" & oDataFeed3Row(msMineral_Molybdenum))
                    .Mineral_Organic_Fe = moGlobalGen.CSng1("" & oDataFeed3Row(msMineral_Organic_Fe))
                    .Mineral_P_avail = moGlobalGen.CSng1("" & oDataFeed3Row(msMineral_P_avail))
                End If

            End With
            bAns = True

        Catch ex As Exception
            msErrorMessage = GetLangString(94)
            moException.HandleException(ex)
        Finally
            AssignChemicalComponents_Minerals = bAns
        End Try

    End Function

    ''' <summary>
    ''' Copies the carbohydrate and organic-acid values from the main row only, as parsed and with
    ''' no unit conversion. This group takes no second row.
    ''' </summary>
    Private Function AssignChemicalComponents_CHO(ByVal oDataRow As System.Data.DataRow, _
                                                  ByVal iIndex As Integer) As Boolean
        Dim bAns As Boolean = False

        Try
            With Me.FeedChemicalComponent(iIndex)
                ' With a Nothing row, no field is written, but the function still returns True,
                ' provided iIndex is valid.
                If (oDataRow Is Nothing = False) Then
                    .CHO_Acetic = moGlobalGen.CSng1("" & oDataRow(msCHO_Acetic))
                    .CHO_ADF = moGlobalGen.CSng1("" & oDataRow(msCHO_ADF))
                    .CHO_ASH = moGlobalGen.CSng1("" & oDataRow(msCHO_ASH))
                    .CHO_Butyric = moGlobalGen.CSng1("" & oDataRow(msCHO_Butyric))
                    .CHO_Lactic = moGlobalGen.CSng1("" & oDataRow(msCHO_Lactic))
                    ' The Lignin_DM property is filled from the msCHO_Lignin column.
                    .CHO_Lignin_DM = moGlobalGen.CSng1("" & oDataRow(msCHO_Lignin))
                    .CHO_NDF = moGlobalGen.CSng1("" & oDataRow(msCHO_NDF))
                    .CHO_Other_OAs = moGlobalGen.CSng1("" & oDataRow(msCHO_Other_OAs))
                    .CHO_peNDF = moGlobalGen.CSng1("" & oDataRow(msCHO_peNDF))
                    .CHO_Propionic = moGlobalGen.CSng1("" & oDataRow(msCHO_Propionic))
                    .CHO_Soluble_Fiber = moGlobalGen.CSng1("" & oDataRow(msCHO_Soluble_Fiber))
                    .CHO_Starch = moGlobalGen.CSng1("" & oDataRow(msCHO_Starch))
                    .CHO_Sugar = moGlobalGen.CSng1("" & oDataRow(msCHO_Sugar))
                    .CHO_NFC = moGlobalGen.CSng1("" & oDataRow(msCHO_NFC))
                End If
            End With
            ' True here means only that nothing threw. It does not mean that any value was
            ' actually copied.
            bAns = True

        Catch ex As Exception
            msErrorMessage = GetLangString(95)
            moException.HandleException(ex)
        Finally
            AssignChemicalComponents_CHO = bAns
        End Try
    End Function
#End Region

End Class
