' Reads one chemical-component value at a time from an imported feed record, with one method for
' each group of components: minerals, protein, carbohydrate, fat, amino acids, vitamins and rates.
' Each method takes the feed record and a component key string. It matches the key against the
' constants in cConstantsChemcalComponents and copies the matching field of
' oCol.oFeedDetails.oChemicalComponents into a local Single. A key that belongs to another group,
' or to no group, matches no Case and yields 0. Errors go to the shared moException handler, and
' every result is assigned in a Finally block. The methods keep no state between calls, so they
' can be called in any order.
Partial Public Class cImportExportFeeds
    Inherits cFeed

#Region " JALNENEX -> FBM Routines "

#Region "Return Nutrient Values"

    ''' <summary>
    ''' Unlike the other methods, this one declares its result As Object, so the Single it reads
    ''' reaches the caller boxed. An unmatched key gives a boxed 0, not Nothing, and a caller that
    ''' needs a number relies on conversion from Object. oCol is passed ByRef but is never
    ''' reassigned, so the caller's reference stays as passed.
    ''' </summary>
    Private Function ReturnMineralValues( _
                    ByRef oCol As ImportedFeedsDetails, _
                    ByVal sJALNENEXComp As String) As Object
        ' Holds the value until the Finally block copies it out. As a Single it starts at 0, which
        ' is the result whenever no Case matches.
        Dim oData As Single

        ' If the feed record, its details or its component object is Nothing, the field read
        ' throws a NullReferenceException, which lands in the Catch below instead of reaching the
        ' caller.
        Try
            ' The key is compared by string equality against each constant in turn, and the first
            ' equal Case wins. If two constants ever held the same text, only the earlier field
            ' would be returned. Whether letter case matters follows the project's Option Compare
            ' setting.
            Select Case sJALNENEXComp
                ' Each Case pairs a constant with the field of the same name. A new mineral
                ' component needs its own Case here, or its key will quietly return 0.
                Case cConstantsChemcalComponents.Mineral_Calcium
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Calcium
                Case cConstantsChemcalComponents.Mineral_Phosphorus
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Phosphorus
                Case cConstantsChemcalComponents.Mineral_Magnesium
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Magnesium
                Case cConstantsChemcalComponents.Mineral_Potassium
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Potassium
                Case cConstantsChemcalComponents.Mineral_Sulfur
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Sulfur
                Case cConstantsChemcalComponents.Mineral_Sodium
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Sodium
                Case cConstantsChemcalComponents.Mineral_Chlorine
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Chlorine
                Case cConstantsChemcalComponents.Mineral_Iron
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Iron
                Case cConstantsChemcalComponents.Mineral_Zinc
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Zinc
                Case cConstantsChemcalComponents.Mineral_Copper
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Copper
                Case cConstantsChemcalComponents.Mineral_Manganese
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Manganese
                Case cConstantsChemcalComponents.Mineral_Selenium
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Selenium
                Case cConstantsChemcalComponents.Mineral_Cobolt
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Cobolt
                Case cConstantsChemcalComponents.Mineral_Iodine
                    oData = oCol.oFeedDetails.oChemicalComponents.Mineral_Iodine
            End Select

        Catch ex As Exception
            ' Only the single field read can throw, so oData is still 0 at this point. A failed
            ' read therefore returns 0, just like an unknown key, once the handler returns.
            moException.HandleException(ex)

        Finally

            ' Assigning to the function name inside Finally sets the return value on both the
            ' normal path and the handled-error path, without a separate Return statement.
            ReturnMineralValues = oData

        End Try

    End Function

    ''' <summary>
    ''' Does the same lookup for the five protein keys but returns a Single directly. Keys from
    ''' other groups return 0. For example, passing Mineral_Calcium here matches nothing and gives
    ''' 0, even when a calcium value is stored.
    ''' </summary>
    Private Function ReturnProtineValues( _
                ByRef oCol As ImportedFeedsDetails, _
                ByVal sJALNENEXComp As String) As Single
        ' Unlike the later methods, this one has no explicit zero assignment. The default value of
        ' a Single already makes an unmatched key return 0.
        Dim oData As Single

        ' A Nothing record or detail object throws on the read inside the matched Case and is
        ' caught below.
        Try
            ' Only keys listed here are served. A key with different text, even for the same
            ' nutrient, falls through to 0.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.Protine_CP
                    oData = oCol.oFeedDetails.oChemicalComponents.Protine_CP
                Case cConstantsChemcalComponents.Protine_SP
                    oData = oCol.oFeedDetails.oChemicalComponents.Protine_SP
                Case cConstantsChemcalComponents.Protine_NH3
                    oData = oCol.oFeedDetails.oChemicalComponents.Protine_NH3
                Case cConstantsChemcalComponents.Protine_ADIP
                    oData = oCol.oFeedDetails.oChemicalComponents.Protine_ADIP
                Case cConstantsChemcalComponents.Protine_NDIPCP
                    oData = oCol.oFeedDetails.oChemicalComponents.Protine_NDIPCP
            End Select

        Catch ex As Exception
            ' The exception goes to the shared handler, and the zero left in oData becomes the
            ' result.
            moException.HandleException(ex)

        Finally

            ' Runs on every exit path, so the caller receives 0 for both an unknown key and a
            ' handled failure.
            ReturnProtineValues = oData

        End Try

    End Function

    ''' <summary>
    ''' Looks up carbohydrate components: fibre fractions, ash, organic acids, sugar and starch. Any
    ''' key outside these fourteen constants returns 0.
    ''' </summary>
    Private Function ReturnCHOValues( _
                ByRef oCol As ImportedFeedsDetails, _
                ByVal sJALNENEXComp As String) As Single
        Dim oData As Single

        ' Spells out the zero that an unmatched key or a handled failure returns.
        oData = 0

        Try
            ' The fibre keys CHO_ADF, CHO_NDF and CHO_peNDF are distinct constants. Each one reads
            ' only its own field, so asking for NDF never returns peNDF.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.CHO_ADF
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_ADF
                Case cConstantsChemcalComponents.CHO_NDF
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_NDF
                Case cConstantsChemcalComponents.CHO_peNDF
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_peNDF
                Case cConstantsChemcalComponents.CHO_Lignin_DM
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Lignin_DM
                Case cConstantsChemcalComponents.CHO_ASH
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_ASH
                Case cConstantsChemcalComponents.CHO_NFC
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_NFC
                Case cConstantsChemcalComponents.CHO_Lactic
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Lactic
                Case cConstantsChemcalComponents.CHO_Acetic
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Acetic
                Case cConstantsChemcalComponents.CHO_Propionic
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Propionic
                Case cConstantsChemcalComponents.CHO_Butyric
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Butyric
                Case cConstantsChemcalComponents.CHO_Other_OAs
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Other_OAs
                Case cConstantsChemcalComponents.CHO_Sugar
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Sugar
                Case cConstantsChemcalComponents.CHO_Starch
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Starch
                Case cConstantsChemcalComponents.CHO_Soluble_Fiber
                    oData = oCol.oFeedDetails.oChemicalComponents.CHO_Soluble_Fiber
            End Select
        Catch ex As Exception
            ' The handler takes the exception, execution moves to Finally, and the result is the 0
            ' set above.
            moException.HandleException(ex)

        Finally
            ' Copies oData out as the return value on both the success path and the handled-error
            ' path.
            ReturnCHOValues = oData

        End Try

    End Function

    ''' <summary>
    ''' Looks up fat components: ether extract, total fatty acids, glycerol and the individual
    ''' fatty-acid fields. An unmatched key returns 0.
    ''' </summary>
    Private Function ReturnFATValues( _
                ByRef oCol As ImportedFeedsDetails, _
                ByVal sJALNENEXComp As String) As Single
        Dim oData As Single

        oData = 0

        Try
            ' FAT_TFA_EE and FAT_TFA_DM are separate keys reading separate fields, so the caller
            ' must pass the exact constant for the basis it wants.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.FAT_EE
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_EE
                Case cConstantsChemcalComponents.FAT_TFA_EE
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_TFA_EE
                Case cConstantsChemcalComponents.FAT_TFA_DM
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_TFA_DM
                Case cConstantsChemcalComponents.FAT_Glycerol
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_Glycerol
                Case cConstantsChemcalComponents.FAT_C12_0
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C12_0
                Case cConstantsChemcalComponents.FAT_C14_0
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C14_0
                Case cConstantsChemcalComponents.FAT_C16_0
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C16_0
                Case cConstantsChemcalComponents.FAT_C16_1
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C16_1
                Case cConstantsChemcalComponents.FAT_C18_0
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C18_0
                Case cConstantsChemcalComponents.FAT_C18_1_Trans
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C18_1_Trans
                Case cConstantsChemcalComponents.FAT_C18_1_Cis
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C18_1_Cis
                Case cConstantsChemcalComponents.FAT_C18_2
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C18_2
                Case cConstantsChemcalComponents.FAT_C18_3
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_C18_3
                Case cConstantsChemcalComponents.FAT_Other_Lipid
                    oData = oCol.oFeedDetails.oChemicalComponents.FAT_Other_Lipid
            End Select
        Catch ex As Exception
            ' A failure while reading leaves oData at 0, so the caller cannot tell it from a
            ' stored zero.
            moException.HandleException(ex)

        Finally
            ReturnFATValues = oData

        End Try

    End Function

    ''' <summary>
    ''' Looks up the ten amino-acid fields by key and returns 0 for any key not listed.
    ''' </summary>
    Private Function ReturnAAValues( _
                ByRef oCol As ImportedFeedsDetails, _
                ByVal sJALNENEXComp As String) As Single
        Dim oData As Single

        oData = 0

        Try
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.AA_MET
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_MET
                Case cConstantsChemcalComponents.AA_LYS
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_LYS
                Case cConstantsChemcalComponents.AA_ARG
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_ARG
                Case cConstantsChemcalComponents.AA_THR
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_THR
                Case cConstantsChemcalComponents.AA_LEU
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_LEU
                Case cConstantsChemcalComponents.AA_ILE
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_ILE
                Case cConstantsChemcalComponents.AA_VAL
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_VAL
                Case cConstantsChemcalComponents.AA_HIS
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_HIS
                Case cConstantsChemcalComponents.AA_PHE
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_PHE
                Case cConstantsChemcalComponents.AA_TRP
                    oData = oCol.oFeedDetails.oChemicalComponents.AA_TRP
            End Select
        Catch ex As Exception
            ' Errors are reported through moException, and the method still returns the zero set
            ' earlier.
            moException.HandleException(ex)

        Finally
            ReturnAAValues = oData

        End Try

    End Function

    ''' <summary>
    ''' Besides vitamins, this group reads Vit_Chromium and the organic trace-mineral fields.
    ''' Vit_Organic_Zinc is therefore served here and is a different field from Mineral_Zinc, which
    ''' only ReturnMineralValues returns.
    ''' </summary>
    Private Function ReturnVITValues( _
                ByRef oCol As ImportedFeedsDetails, _
                ByVal sJALNENEXComp As String) As Single
        Dim oData As Single

        oData = 0

        Try
            ' A mineral key such as Mineral_Zinc matches nothing in this Select and returns 0. The
            ' caller must route each key to the method for its group.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.Vit_Vitamin_A
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Vitamin_A
                Case cConstantsChemcalComponents.Vit_Vitamin_D
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Vitamin_D
                Case cConstantsChemcalComponents.Vit_Vitamin_E
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Vitamin_E
                Case cConstantsChemcalComponents.Vit_Niacin
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Niacin
                Case cConstantsChemcalComponents.Vit_Biotin
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Biotin
                Case cConstantsChemcalComponents.Vit_Choline
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Choline
                Case cConstantsChemcalComponents.Vit_Chromium
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Chromium
                Case cConstantsChemcalComponents.Vit_Organic_Chromium
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Chromium
                Case cConstantsChemcalComponents.Vit_Organic_Zinc
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Zinc
                Case cConstantsChemcalComponents.Vit_Organic_Copper
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Copper
                Case cConstantsChemcalComponents.Vit_Organic_Manganese
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Manganese
                Case cConstantsChemcalComponents.Vit_Organic_Selenium
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Selenium
                Case cConstantsChemcalComponents.Vit_Organic_Cobalt
                    oData = oCol.oFeedDetails.oChemicalComponents.Vit_Organic_Cobalt
            End Select
        Catch ex As Exception
            ' A handled failure returns 0, the same result as an unknown key.
            moException.HandleException(ex)

        Finally
            ReturnVITValues = oData

        End Try

    End Function

    ''' <summary>
    ''' Looks up rate and digestibility values: carbohydrate and protein fraction kd values, uNDF,
    ''' the timed dNDF values and the Ross fields. The result is returned as a Single, and unmatched
    ''' keys give 0.
    ''' </summary>
    Private Function ReturnRATESValues( _
                ByRef oCol As ImportedFeedsDetails, _
                ByVal sJALNENEXComp As String) As Single
        Dim oData As Single

        oData = 0

        Try
            ' Case order only matters if two constants share the same text. For distinct keys,
            ' each returns its own field wherever it sits in the list.
            Select Case sJALNENEXComp
                Case cConstantsChemcalComponents.Rates_CHO_A1_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A1_kd
                Case cConstantsChemcalComponents.Rates_CHO_A2_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A2_kd
                Case cConstantsChemcalComponents.Rates_CHO_A3_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A3_kd
                Case cConstantsChemcalComponents.Rates_CHO_A4_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_A4_kd
                Case cConstantsChemcalComponents.Rates_CHO_B1_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_B1_kd
                Case cConstantsChemcalComponents.Rates_CHO_B2_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_B2_kd
                Case cConstantsChemcalComponents.Rates_CHO_B3_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_B3_kd
                Case cConstantsChemcalComponents.Rates_CHO_C_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_CHO_C_kd
                Case cConstantsChemcalComponents.Rates_PRT_A_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_PRT_A_kd
                Case cConstantsChemcalComponents.Rates_PRT_B1_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_PRT_B1_kd
                Case cConstantsChemcalComponents.Rates_PRT_B2_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_PRT_B2_kd
                Case cConstantsChemcalComponents.Rates_PRT_B3_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_PRT_B3_kd
                Case cConstantsChemcalComponents.Rates_PRT_C_kd
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_PRT_C_kd
                Case cConstantsChemcalComponents.Rates_uNDF_For_CHO_C
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_uNDF_For_CHO_C
                Case cConstantsChemcalComponents.Rates_dNDF_12HR
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_12HR
                Case cConstantsChemcalComponents.Rates_dNDF_30HR
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_30HR
                Case cConstantsChemcalComponents.Rates_dNDF_120HR
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_120HR
                Case cConstantsChemcalComponents.Rates_dNDF_240HR
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_240HR
                ' Rates_Use_UN_Ross is read and returned as a Single like every other value here,
                ' so whatever number the field holds passes through unchanged.
                Case cConstantsChemcalComponents.Rates_Use_UN_Ross
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_Use_UN_Ross
                Case cConstantsChemcalComponents.Rates_RUN_Ross
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_RUN_Ross
                Case cConstantsChemcalComponents.Rates_IUN_Ross
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_IUN_Ross
                ' Rates_dNDF_72HR comes after the Ross keys rather than beside the other dNDF
                ' times. Because matching is by equality, its position does not change the value
                ' returned.
                Case cConstantsChemcalComponents.Rates_dNDF_72HR
                    oData = oCol.oFeedDetails.oChemicalComponents.Rates_dNDF_72HR
            End Select

        Catch ex As Exception
            ' Exceptions are handed to the shared handler instead of reaching the caller directly,
            ' and the zero from the start becomes the result.
            moException.HandleException(ex)

        Finally
            ' Sets the return value from oData on every exit path, completing the same lookup
            ' pattern that all seven methods share.
            ReturnRATESValues = oData

        End Try

    End Function

#End Region

#End Region

End Class
