' Copies additive and bioavailability values from the user's feed data into cells of the report
' output grid, one cell per call. Each of the two functions takes a grid row index, a component
' key string and a column index. It matches the key against constants from
' cConstantsChemcalComponents and writes the matching property of the feed record at the same
' index in moUserFeedbank.FeedChemicalComponent. Both functions share the form's grdRptOutput
' grid, the moUserFeedbank data and the moException handler with the rest of this partial class.
' Because the grid row index doubles as the feed index, the grid rows must be in the same order as
' the feed records before either function runs.
Imports PriroZo
Imports LanriVex

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region " FeedAnalysisReport "

#Region " Fill ChemicalComponent"

    ''' <summary>
    ''' Writes one additive value into a single grid cell. The caller picks the row, which is also
    ''' the feed record, and the column, and sChemicalComp decides which additive property is read.
    ''' For example, row 3 with the Monensin constant and column 5 copies
    ''' FeedChemicalComponent(3).ADDITIVES_Monensin into cell 5 of grid row 3.
    ''' </summary>
    Private Function FillChemicalComponent_Additives(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String,
                                                    ByVal iColumnIndex As Integer) As Boolean
        ' Starts as False so that any path which leaves the Try block early reports failure.
        Dim bMethodSucceed As Boolean = False
        Try
            ' Indexing Rows by iGrdRowIndex throws when the grid has no such row, for instance a
            ' negative index or one past the last row, and the Catch below turns that into a False
            ' result.
            With grdRptOutput.Rows.Item(iGrdRowIndex)
                ' Select Case tests the cases from top to bottom and runs only the first match, so
                ' if two constants ever held the same string, the later property would never be
                ' shown. There is no Case Else, so a key that matches none of the constants leaves
                ' the cell as it was and the function still returns True.
                Select Case sChemicalComp
                    Case cConstantsChemcalComponents.ADDITIVES_Aureomycin
                        ' The same iGrdRowIndex selects the feed record, so grid row N shows the
                        ' feed at position N. Any exception raised while reading that record or
                        ' its property is handled by the Catch, just like a grid error.
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Aureomycin
                    Case cConstantsChemcalComponents.ADDITIVES_Beta_Agonist
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Beta_Agonist
                    Case cConstantsChemcalComponents.ADDITIVES_Chlortetracycline
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Chlortetracycline
                    Case cConstantsChemcalComponents.ADDITIVES_Decoquinate
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Decoquinate
                    Case cConstantsChemcalComponents.ADDITIVES_Enzymes
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Enzymes
                    Case cConstantsChemcalComponents.ADDITIVES_Flavor
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Flavor
                    Case cConstantsChemcalComponents.ADDITIVES_Lasalocid
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Lasalocid
                    Case cConstantsChemcalComponents.ADDITIVES_Monensin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Monensin
                    Case cConstantsChemcalComponents.ADDITIVES_Oxytetracycline
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Oxytetracycline
                    Case cConstantsChemcalComponents.ADDITIVES_Pigment
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Pigment
                    Case cConstantsChemcalComponents.ADDITIVES_Salinomycin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Salinomycin
                    Case cConstantsChemcalComponents.ADDITIVES_Toxin_Binders
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Toxin_Binders
                    Case cConstantsChemcalComponents.ADDITIVES_Virginiamycin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Virginiamycin
                    Case cConstantsChemcalComponents.ADDITIVES_Yeast
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Yeast
                    Case cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Zinc_Bacitracin
                    Case cConstantsChemcalComponents.ADDITIVES_Altosid
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Altosid
                    Case cConstantsChemcalComponents.ADDITIVES_Amprolium
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Amprolium
                    Case cConstantsChemcalComponents.ADDITIVES_Bambermycin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Bambermycin
                    Case cConstantsChemcalComponents.ADDITIVES_Clarifly
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Clarifly
                    Case cConstantsChemcalComponents.ADDITIVES_EDDI
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_EDDI
                    Case cConstantsChemcalComponents.ADDITIVES_Fenbendazole
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Fenbendazole
                    Case cConstantsChemcalComponents.ADDITIVES_MGA
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_MGA
                    Case cConstantsChemcalComponents.ADDITIVES_Neomycin_Base
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Neomycin_Base
                    Case cConstantsChemcalComponents.ADDITIVES_Rabon
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Rabon
                    Case cConstantsChemcalComponents.ADDITIVES_Rumatel
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Rumatel
                    Case cConstantsChemcalComponents.ADDITIVES_Tilmicosin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Tilmicosin
                    Case cConstantsChemcalComponents.ADDITIVES_Tylosin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Tylosin
                    Case cConstantsChemcalComponents.ADDITIVES_Zilpaterol
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Zilpaterol
                    Case cConstantsChemcalComponents.ADDITIVES_BMD
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_BMD
                    Case cConstantsChemcalComponents.ADDITIVES_Sulfamethazine
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Sulfamethazine
                    Case cConstantsChemcalComponents.ADDITIVES_Laidlomycin
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Laidlomycin
                    Case cConstantsChemcalComponents.ADDITIVES_Poloxalene
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Poloxalene
                    Case cConstantsChemcalComponents.ADDITIVES_Ractopamine
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).ADDITIVES_Ractopamine
                End Select
            End With
            ' Reached when the cell write, or the fall-through for an unmatched key, finished
            ' without an exception.
            bMethodSucceed = True
        Catch ex As Exception
            bMethodSucceed = False
            ' The exception goes to the form's shared handler instead of being rethrown, so the
            ' caller learns that the cell was not filled only from the returned Boolean.
            moException.HandleException(ex)
        End Try
        ' True means no exception occurred, not that a cell was written, since an unknown key also
        ' returns True.
        Return bMethodSucceed
    End Function

    ''' <summary>
    ''' Follows the same steps as FillChemicalComponent_Additives, but for the BioAvails group of
    ''' properties. The caller must send each key to the function for its group, because an additive
    ''' key passed here matches no case, changes nothing and still returns True.
    ''' </summary>
    Private Function FillChemicalComponent_BioAvails(ByVal iGrdRowIndex As Integer, ByVal sChemicalComp As String,
                                                     ByVal iColumnIndex As Integer) As Boolean
        Dim bMethodSucceed As Boolean = False
        Try
            ' Uses the same row lookup as the additive version, so a row index the grid lacks ends
            ' up in the Catch and gives False.
            With grdRptOutput.Rows.Item(iGrdRowIndex)
                ' Only the first matching case runs, and an unknown key falls through without
                ' touching the cell, exactly as in the additive function.
                Select Case sChemicalComp
                    ' Each case reads from the feed record whose position equals the grid row, so
                    ' a grid that was sorted or had rows inserted after filling would pair values
                    ' with the wrong feeds.
                    Case cConstantsChemcalComponents.BioAvails_Ca
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_Ca
                    Case cConstantsChemcalComponents.BioAvails_CL
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_CL
                    Case cConstantsChemcalComponents.BioAvails_CO
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_CO
                    Case cConstantsChemcalComponents.BioAvails_CU
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_CU
                    Case cConstantsChemcalComponents.BioAvails_FE
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_FE
                    Case cConstantsChemcalComponents.BioAvails_I
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_I
                    ' The two INOUTTED_DCAD keys read two separate properties, so they fill
                    ' separate cells only when the caller gives them different columns. The same
                    ' column would leave whichever call ran last.
                    Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_INOUTTED_DCAD1
                    Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_INOUTTED_DCAD2
                    Case cConstantsChemcalComponents.BioAvails_K
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_K
                    Case cConstantsChemcalComponents.BioAvails_Mg
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_Mg
                    Case cConstantsChemcalComponents.BioAvails_ms
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_MN
                    Case cConstantsChemcalComponents.BioAvails_Na
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_Na
                    Case cConstantsChemcalComponents.BioAvails_P
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_P
                    Case cConstantsChemcalComponents.BioAvails_S
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_S
                    Case cConstantsChemcalComponents.BioAvails_SE
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_SE
                    Case cConstantsChemcalComponents.BioAvails_VIT_A
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_VIT_A
                    Case cConstantsChemcalComponents.BioAvails_VIT_D
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_VIT_D
                    Case cConstantsChemcalComponents.BioAvails_VIT_E
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_VIT_E
                    Case cConstantsChemcalComponents.BioAvails_ZN
                        .Cells(iColumnIndex).Value = moUserFeedbank.FeedChemicalComponent(iGrdRowIndex).BioAvails_ZN
                End Select
            End With
            ' Reached when the write, or the fall-through for an unmatched key, completed without
            ' an exception.
            bMethodSucceed = True
        Catch ex As Exception
            bMethodSucceed = False
            ' Any failure is passed to the form's shared handler rather than to the caller, which
            ' sees only the False result.
            moException.HandleException(ex)
        End Try
        ' A caller filling many cells can stop on the first False, or keep going and let
        ' moException record each failure, since nothing here rethrows.
        Return bMethodSucceed
    End Function

#End Region

#End Region
End Class
