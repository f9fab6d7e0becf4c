' Copies feed-rate, fatty-acid and additive values from data rows onto the chemical component at a
' given index of the feed's component collection. Each of the three functions takes a primary row
' and a second Feed3 row and fills properties only from the rows that are not Nothing. Each
' returns True when every read succeeds, or False after setting the language-specific error
' message and passing the exception to the shared handler. Cells are joined to an empty string
' before conversion, so DBNull reaches moGlobalGen.CSng1 as empty text. Columns that older tables
' may lack are tested with Columns.Contains before they are read.
Imports PriroZo

Partial Public Class cFeed_Master
    Inherits cFeed


#Region "Class-Level Constants"





#End Region

#Region "Class-Level Variables"

#End Region

#Region "Private Methods"


    ''' <summary>
    ''' Fills the CHO and protein digestion rates from oDataRow, and the uNDF flag, dNDF hourly
    ''' values and Ross settings from oFeedData3.
    ''' </summary>
    Private Function AssignChemicalComponents_Rates(ByVal oDataRow As DataRow, ByVal oFeedData3 As DataRow, ByVal iIndex As Integer) As Boolean

        ' Starts as False so that any exception caught below leaves the function returning False.
        AssignChemicalComponents_Rates = False

        Try
            ' If iIndex does not resolve and this lookup throws, the Catch runs before any
            ' property is assigned.
            Dim oFeedChemicalComponent = FeedChemicalComponent(iIndex)


            ' When oDataRow is Nothing, the CHO and protein rates keep whatever values the
            ' component already held.
            If oDataRow IsNot Nothing Then
                oFeedChemicalComponent.Rates_CHO_A1_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_A1_kd))
                oFeedChemicalComponent.Rates_CHO_A2_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_A2_kd))
                oFeedChemicalComponent.Rates_CHO_A3_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_A3_kd))
                oFeedChemicalComponent.Rates_CHO_A4_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_A4_kd))
                oFeedChemicalComponent.Rates_CHO_B1_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_B1_kd))
                oFeedChemicalComponent.Rates_CHO_B2_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_B2_kd))
                oFeedChemicalComponent.Rates_CHO_B3_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_B3_kd))
                oFeedChemicalComponent.Rates_CHO_C_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_CHO_C_kd))


                ' The protein column constants use the PROT spelling while the properties use PRT,
                ' so a rename on one side must be matched on the other.
                oFeedChemicalComponent.Rates_PRT_A_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_PROT_A_kd))
                oFeedChemicalComponent.Rates_PRT_B1_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_PROT_B1_kd))
                oFeedChemicalComponent.Rates_PRT_B2_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_PROT_B2_kd))
                oFeedChemicalComponent.Rates_PRT_B3_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_PROT_B3_kd))
                oFeedChemicalComponent.Rates_PRT_C_kd = moGlobalGen.CSng1("" & oDataRow.Item(msRates_PROT_C_kd))
            End If

            '8/11/2022-----------------------------------------------
            If oFeedData3 IsNot Nothing Then

                ' The empty-string test keeps a DBNull or blank cell from reaching CBool, which
                ' throws on empty text, and sets the flag to False instead.
                If "" & oFeedData3.Item(msRates_uNDF_For_CHO_C) <> "" Then
                    oFeedChemicalComponent.Rates_uNDF_For_CHO_C = CBool(oFeedData3.Item(msRates_uNDF_For_CHO_C))
                Else
                    oFeedChemicalComponent.Rates_uNDF_For_CHO_C = False
                End If

                ' These values are read without a Columns.Contains check, so a Feed3 table without
                ' any of these columns raises an exception and the function returns False.
                oFeedChemicalComponent.Rates_dNDF_12HR = moGlobalGen.CSng1("" & oFeedData3.Item(msRates_dNDF_12HR))
                oFeedChemicalComponent.Rates_dNDF_30HR = moGlobalGen.CSng1("" & oFeedData3.Item(msRates_dNDF_30HR))
                oFeedChemicalComponent.Rates_dNDF_120HR = moGlobalGen.CSng1("" & oFeedData3.Item(msRates_dNDF_120HR))
                oFeedChemicalComponent.Rates_dNDF_240HR = moGlobalGen.CSng1("" & oFeedData3.Item(msRates_dNDF_240HR))
                oFeedChemicalComponent.Rates_dNDF_72HR = moGlobalGen.CSng1("" & oFeedData3.Item(msRates_dNDF_72HR))


                ' Handled like the uNDF flag: a blank or DBNull cell becomes False rather than
                ' going through CBool.
                If "" & oFeedData3.Item(msRates_Use_UN_Ross) <> "" Then
                    oFeedChemicalComponent.Rates_Use_UN_Ross = CBool(oFeedData3.Item(msRates_Use_UN_Ross))
                Else
                    oFeedChemicalComponent.Rates_Use_UN_Ross = False
                End If
                oFeedChemicalComponent.Rates_RUN_Ross = moGlobalGen.CSng1("" & oFeedData3.Item(msRates_RUN_Ross))
                oFeedChemicalComponent.Rates_IUN_Ross = moGlobalGen.CSng1("" & oFeedData3.Item(msRates_IUN_Ross))

                '--------------------------------------------------------------
            End If
            ' Only the local reference is cleared; the component stays in the collection with its
            ' new values.
            oFeedChemicalComponent = Nothing

            AssignChemicalComponents_Rates = True


        Catch ex As Exception
            ' The message prefix is set before the handler is called, so it is in place when the
            ' exception is handled.
            msErrorMessage = GetLangString(116) ''"cFeed.AssignChemicalComponents_Rates: "
            moException.HandleException(ex)
        Finally

        End Try


    End Function
    ''' <summary>
    ''' Fills fatty-acid fractions from oDataRow and takes DHA and EPA from the Feed3 row when the
    ''' main row lacks those columns.
    ''' </summary>
    Private Function AssignChemicalComponents_FAT(ByVal oDataRow As DataRow, ByVal oDataFeed3Row As DataRow, ByVal iIndex As Integer) As Boolean

        ' Starts as False so that an exception in the lookup or in any column read returns False.
        AssignChemicalComponents_FAT = False

        Try
            Dim oFeedChemicalComponent = FeedChemicalComponent(iIndex)


            ' The Feed3 row is read only inside this block, so when oDataRow is Nothing no fat
            ' value is assigned, even if oDataFeed3Row is given.
            If oDataRow IsNot Nothing Then
                oFeedChemicalComponent.FAT_C12_0 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C12_0))
                oFeedChemicalComponent.FAT_C14_0 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C14_0))
                oFeedChemicalComponent.FAT_C16_0 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C16_0))
                oFeedChemicalComponent.FAT_C16_1 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C16_1))
                oFeedChemicalComponent.FAT_C18_0 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C18_0))
                oFeedChemicalComponent.FAT_C18_1_Trans = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C18_1_Trans))
                oFeedChemicalComponent.FAT_C18_1_Cis = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C18_1_Cis))
                oFeedChemicalComponent.FAT_C18_2 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C18_2))
                oFeedChemicalComponent.FAT_C18_3 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C18_3))
                oFeedChemicalComponent.FAT_EE = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_EE))
                oFeedChemicalComponent.FAT_Glycerol = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_Glycerol))
                oFeedChemicalComponent.FAT_Other_Lipid = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_Other_Lipid))
                oFeedChemicalComponent.FAT_TFA_DM = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_TFA_DM))
                oFeedChemicalComponent.FAT_TFA_EE = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_TFA_EE))

                'FAT_C18_4 & FAT_DPA were added to Feed3 Feedstuff table 04.06.2023

                If oDataRow.Table.Columns.Contains(msFAT_C18_4) Then
                    ' The C18_4 column alone gates both reads, so a table that has C18_4 but no
                    ' DPA column throws here and the function returns False.
                    oFeedChemicalComponent.FAT_C18_4 = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_C18_4))
                    oFeedChemicalComponent.FAT_DPA = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_DPA))
                Else
                    ' With no such column, both fields are reset to zero rather than keeping
                    ' earlier values.
                    oFeedChemicalComponent.FAT_C18_4 = 0.0
                    oFeedChemicalComponent.FAT_DPA = 0.0
                End If

                '----------------------------------------------------------------------------

                'FAT_DHA & FAT_EPA  were moved to new Feed3 Feedstuff table and Feed3 Feedstuff dropped from Feed_Inputs.mdb 04.06.2023

                If oDataRow.Table.Columns.Contains(msFAT_DHA) Then
                    ' DHA and EPA are taken from the main row first; the Feed3 row is consulted
                    ' only when the main table lacks the DHA column.
                    oFeedChemicalComponent.FAT_DHA = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_DHA))
                    oFeedChemicalComponent.FAT_EPA = moGlobalGen.CSng1("" & oDataRow.Item(msFAT_EPA))

                ElseIf oDataFeed3Row IsNot Nothing Then
                    ' If neither source applies, DHA and EPA keep their existing values, unlike
                    ' C18_4 and DPA, which fall back to zero.
                    oFeedChemicalComponent.FAT_DHA = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msFAT_DHA))
                    oFeedChemicalComponent.FAT_EPA = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msFAT_EPA))
                End If
            End If

            ' Only the local reference is cleared; the component keeps the assigned fat values.
            oFeedChemicalComponent = Nothing

            AssignChemicalComponents_FAT = True


        Catch ex As Exception
            msErrorMessage = GetLangString(97)  ''"cFeed.AssignChemicalComponents_FAT: "
            moException.HandleException(ex)
        Finally

        End Try


    End Function

    ''' <summary>
    ''' Fills additive amounts, with the older set read from oDataRow and the newer set read from
    ''' the Feed3 row.
    ''' </summary>
    Private Function AssignChemicalComponents_Additives(ByVal oDataRow As DataRow, ByVal oDataFeed3Row As DataRow, ByVal iIndex As Integer) As Boolean

        ' Starts as False so that any failed column read or conversion makes the caller see False.
        AssignChemicalComponents_Additives = False

        Try
            Dim oFeedChemicalComponent = FeedChemicalComponent(iIndex)


            ' The two row blocks are independent, so either row can be Nothing and the other is
            ' still applied.
            If oDataRow IsNot Nothing Then
                oFeedChemicalComponent.ADDITIVES_Aureomycin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Aureomycin))
                oFeedChemicalComponent.ADDITIVES_Beta_Agonist = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Beta_Agonist))
                oFeedChemicalComponent.ADDITIVES_Chlortetracycline = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Chlortetracycline))
                oFeedChemicalComponent.ADDITIVES_Decoquinate = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Decoquinate))
                oFeedChemicalComponent.ADDITIVES_Enzymes = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Enzymes))
                oFeedChemicalComponent.ADDITIVES_Flavor = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Flavor))
                oFeedChemicalComponent.ADDITIVES_Lasalocid = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Lasalocid))
                oFeedChemicalComponent.ADDITIVES_Monensin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Monensin))
                oFeedChemicalComponent.ADDITIVES_Oxytetracycline = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Oxytetracycline))
                oFeedChemicalComponent.ADDITIVES_Pigment = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Pigment))
                oFeedChemicalComponent.ADDITIVES_Salinomycin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Salinomycin))
                oFeedChemicalComponent.ADDITIVES_Toxin_Binders = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Toxin_Binders))
                oFeedChemicalComponent.ADDITIVES_Virginiamycin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Virginiamycin))
                oFeedChemicalComponent.ADDITIVES_Yeast = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Yeast))
                oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin = moGlobalGen.CSng1("" & oDataRow.Item(msAdditive_Zinc_Bacitracin))
            End If

            ' With no Feed3 row, every additive from this block keeps its prior value on the
            ' component.
            If oDataFeed3Row IsNot Nothing Then
                oFeedChemicalComponent.ADDITIVES_Altosid = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Altosid))
                oFeedChemicalComponent.ADDITIVES_Amprolium = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Amprolium))
                oFeedChemicalComponent.ADDITIVES_Bambermycin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Bambermycin))
                oFeedChemicalComponent.ADDITIVES_Fenbendazole = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Fenbendazole))
                oFeedChemicalComponent.ADDITIVES_MGA = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_MGA))

                ' These reads have no column check, so every one of these columns must exist in
                ' the Feed3 table or the whole call returns False.
                oFeedChemicalComponent.ADDITIVES_Neomycin_Base = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Neomycin_Base))
                oFeedChemicalComponent.ADDITIVES_Rabon = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Rabon))
                oFeedChemicalComponent.ADDITIVES_Rumatel = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Rumatel))
                oFeedChemicalComponent.ADDITIVES_Tilmicosin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Tilmicosin))
                oFeedChemicalComponent.ADDITIVES_EDDI = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_EDDI))
                oFeedChemicalComponent.ADDITIVES_Tylosin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Tylosin))
                oFeedChemicalComponent.ADDITIVES_Clarifly = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Clarifly))
                oFeedChemicalComponent.ADDITIVES_Zilpaterol = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Zilpaterol))

                'BMD was added to Feed3 Feedstuff 06.15.2019

                If oDataFeed3Row.Table.Columns.Contains(msAdditive_BMD) Then
                    ' The presence of the BMD column gates five additives; when it is absent,
                    ' those five keep their previous values instead of being zeroed.
                    oFeedChemicalComponent.ADDITIVES_BMD = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_BMD))
                    oFeedChemicalComponent.ADDITIVES_Sulfamethazine = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Sulfamethazine))
                    oFeedChemicalComponent.ADDITIVES_Laidlomycin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Laidlomycin))
                    oFeedChemicalComponent.ADDITIVES_Poloxalene = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Poloxalene))
                    oFeedChemicalComponent.ADDITIVES_Ractopamine = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msAdditive_Ractopamine))
                End If
            End If
            ' Clears only the local reference; the component held in the collection keeps the
            ' assigned additive values.
            oFeedChemicalComponent = Nothing

            AssignChemicalComponents_Additives = True

        Catch ex As Exception
            ' Each method uses its own language string index, so the reported prefix names the
            ' method that failed.
            msErrorMessage = GetLangString(111)  ''"cFeed.AssignChemicalComponents_Additives: "
            moException.HandleException(ex)
        Finally

        End Try


    End Function

#End Region

End Class
