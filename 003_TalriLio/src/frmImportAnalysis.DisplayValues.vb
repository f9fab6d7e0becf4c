' Fills one column of the imported-feeds grid with the values of one chemical-component record,
' and refreshes the difference for each row it fills. Every row carries a "group|name" tag, and a
' row gets a value only when its name part, trimmed and upper-cased, equals the text of a matching
' key. After a cell is written, CalculateDifferenceInPercent runs for that row. The General,
' Protine, CHO and FAT groups are matched by a hand-written branch for each key. The other groups
' go through one reflection-driven routine that pairs each key property of
' cConstantsChemcalComponents with the cFeedChemicalComponent property of the same name. Both
' routines hand any exception to the form's moException handler and report success as a Boolean,
' and rows written before a failure keep their new values.
Imports System.Data.OleDb
Imports TalriLio.ImportLab
Imports LanriVex
Imports LanriVex.cConstantsGeneral
Imports TORTANO.Utilities
Imports ZenroMex.General
Imports ZenroMex.SSIExceptionsOverall
Imports ZenroMex.Translations


Partial Public Class frmImportAnalysis
    Inherits System.Windows.Forms.Form


#Region "Display Values"

    ''' <summary>
    ''' Walks every grid row once and uses the group label in the tag (GetLangString 101 to 104) to
    ''' pick the branch for General, Protine, CHO or FAT. Rows under any other label, or whose name
    ''' matches no key of their group, are skipped. Within a branch the first matching ElseIf wins,
    ''' so if two keys had the same text only the earlier property would be shown.
    ''' </summary>
    Private Function DisplayChemcicalComponentValues_General(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' Becomes True only after the full loop; the Catch sets it False again, and the Finally
        ' assigns it as the result.
        Dim bReturnValue As Boolean = False

        Dim iRow As Integer = 0

        Try

            Dim sText As String
            Dim aSplitUnParsed() As String

            ' Every row is visited, including rows that belong to groups this routine does not
            ' handle; those simply fall through the Select Case.
            For iRow = 0 To Me.grdFeedsImported.RowCount - 1

                'Position:
                Dim oRow As DataGridViewRow = Me.grdFeedsImported.Rows(iRow)


                ' The tag is "group|name". A tag without "|" (such as a summary or header row)
                ' gives an empty name, which matches no component, so that row is left as it is.
                sText = oRow.Tag
                ' Appending "|" before splitting guarantees at least two elements, so index 1
                ' always exists; for a tag "CHO|NDF" the split gives "CHO", "NDF" and "".
                aSplitUnParsed = Split(sText & "|", "|")

                'General:
                Select Case aSplitUnParsed(0)

                    ' The group part is not trimmed or upper-cased here, unlike the name, so the
                    ' tag must carry the label exactly as GetLangString returns it.
                    Case GetLangString(101)


                        ' Both sides of each test are trimmed and upper-cased, so a tag name " abc
                        ' " matches a key text of "ABC" or "Abc".
                        sText = aSplitUnParsed(1).Trim.ToUpper

                        ' Each branch writes the value into the given column as it stands, with no
                        ' conversion, and then refreshes that one row.
                        If sText = cConstantsChemcalComponents.General_DM.Trim.ToUpper Then
                            'Dry Matter:
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_DM
                            ' Runs only for a row that has just been written, after the new value
                            ' is in place; rows with no match never reach it.
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Forage.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Forage
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Density.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Density
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Conc.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Conc
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Animal_Protein.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Animal_Protein
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.General_DNDF_X.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_DNDF_X
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_dNDF_In_Vitro_Hours
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.General_dStarch2.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_dStarch2
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_dStarch7.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_dStarch7
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Gosypol.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Gosypol
                            CalculateDifferenceInPercent(iRow)


                            'Inputted:
                        ElseIf sText = cConstantsChemcalComponents.General_Inputted_NEg.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Inputted_NEg
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Inputted_NEm.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Inputted_NEm
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.General_Inputted_TDN.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Inputted_TDN
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Salt.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Salt
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_TSI.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_TSI
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_UNDF.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_UNDF
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Urea.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Urea
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Vegetable_Fat.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Vegetable_Fat
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_NEl_3X.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_NEl_3X
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Calibrate_Starch.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Calibrate_Starch
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.General_Calibrate_Fiber.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_Calibrate_Fiber
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.General_GPN.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_GPN
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.General_FPN.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.General_FPN
                            CalculateDifferenceInPercent(iRow)

                        End If


                        'Protine:
                    Case GetLangString(102)


                        ' Protine names go through the same first-match chain, and only the six
                        ' listed properties can be shown; any other name under this label leaves
                        ' its row untouched.
                        sText = aSplitUnParsed(1).Trim.ToUpper

                        If sText = cConstantsChemcalComponents.Protine_ADIP.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.Protine_ADIP
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.Protine_CP.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.Protine_CP
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.Protine_NDIPCP.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.Protine_NDIPCP
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.Protine_NH3.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.Protine_NH3
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.Protine_SP.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.Protine_SP
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.Protine_RUP.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.Protine_RUP
                            CalculateDifferenceInPercent(iRow)


                        End If

                        'CHO:
                    Case GetLangString(103)

                        ' CHO names follow the same pattern, with one computed entry among the
                        ' direct copies.
                        sText = aSplitUnParsed(1).Trim.ToUpper

                        If sText = cConstantsChemcalComponents.CHO_Acetic.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Acetic
                            CalculateDifferenceInPercent(iRow)


                        ElseIf sText = cConstantsChemcalComponents.CHO_ADF.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_ADF
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_ASH.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_ASH
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Butyric.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Butyric
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Lactic.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Lactic
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Lignin_DM.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Lignin_DM
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = "Lignin(%DM)".ToUpper Then
                            ' This branch is reached only when the name differs from the
                            ' CHO_Lignin_DM key text, because that key is tested first. The cell
                            ' gets lignin scaled by NDF: for CHO_Lignin_DM 5 and CHO_NDF 40 it
                            ' shows 5 * (40 / 100) = 2. The literal is upper-cased but not
                            ' trimmed, and sText is already trimmed, so padded tag names still
                            ' match.
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Lignin_DM * (oChemicalComp.CHO_NDF / 100)
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_NDF.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_NDF
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_NFC.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_NFC
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Other_OAs.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Other_OAs
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_peNDF.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_peNDF
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Propionic.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Propionic
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Soluble_Fiber.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Soluble_Fiber
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Starch.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Starch
                            CalculateDifferenceInPercent(iRow)

                        ElseIf sText = cConstantsChemcalComponents.CHO_Sugar.Trim.ToUpper Then
                            oRow.Cells(iColumnIndex).Value = oChemicalComp.CHO_Sugar
                            CalculateDifferenceInPercent(iRow)

                        End If

                        'FAT:
                    Case GetLangString(104)

                        ' Every row under the FAT label receives FAT_EE whatever its name part is,
                        ' so several FAT rows would all show the same value.
                        oRow.Cells(iColumnIndex).Value = oChemicalComp.FAT_EE
                        CalculateDifferenceInPercent(iRow)


                End Select

            Next


            ' Reached only if no row raised an exception; a failure part-way leaves earlier rows
            ' filled and later rows unchanged.
            bReturnValue = True
        Catch ex As Exception

            ' The exception is handed to the form's handler instead of propagating, so the caller
            ' learns of the failure only through the False result.
            Me.moException.HandleException(ex)
            bReturnValue = False

        Finally
            ' Assigning to the function name in Finally sets the result on both the success path
            ' and the failure path.
            DisplayChemcicalComponentValues_General = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' The groups below share one pass. A row whose tag names a key of the group (a
    ''' cConstantsChemcalComponents property whose name starts with sGroupPrefix) gets the value of
    ''' the cFeedChemicalComponent property of the same name, then its difference. A key with no
    ''' property of that name is left out.
    ''' </summary>
    Private Function DisplayChemcicalComponentValues_Group(ByVal iColumnIndex As Integer, ByVal oChemicalComp As LanriVex.cFeedChemicalComponent, ByVal sGroupPrefix As String) As Boolean
        ' Stays False unless the whole loop completes, because the Catch below does not change it.
        Dim bReturnValue As Boolean = False
        Dim sText As String
        Dim oProperty As Reflection.PropertyInfo
        Try
            For iRow As Integer = 0 To grdFeedsImported.RowCount - 1
                ' Only the name part of the tag is used here; the group part is ignored, so a row
                ' under any group whose name equals one of this group's key texts is filled. A tag
                ' of Nothing becomes "|" and yields an empty name.
                sText = Split(CStr(grdFeedsImported.Rows(iRow).Tag) & "|", "|")(1).Trim.ToUpper
                ' The key list is read again by reflection for every row; GetProperties with no
                ' arguments returns the public properties of the constants type.
                For Each oKey As Reflection.PropertyInfo In GetType(cConstantsChemcalComponents).GetProperties()
                    ' A key belongs to the group when its name starts with the prefix plus "_".
                    ' With "Vit", "Vit_E" qualifies but "Vitamin_E" does not, and the test is
                    ' case-sensitive. The key's text is read with no instance, as a shared
                    ' property, then trimmed and upper-cased like the row name.
                    If oKey.Name.StartsWith(sGroupPrefix & "_") AndAlso CStr(oKey.GetValue(Nothing, Nothing)).Trim.ToUpper = sText Then
                        ' The value property is looked up by the key's own name, so the key and
                        ' the value must be spelled alike on both classes; when no property of
                        ' that name exists, GetProperty returns Nothing.
                        oProperty = GetType(LanriVex.cFeedChemicalComponent).GetProperty(oKey.Name)
                        If oProperty IsNot Nothing Then
                            ' The cell receives the property value as an Object, with no scaling,
                            ' unlike the lignin entry in the General routine.
                            grdFeedsImported.Rows(iRow).Cells(iColumnIndex).Value = oProperty.GetValue(oChemicalComp, Nothing)
                            CalculateDifferenceInPercent(iRow)
                        End If
                        ' The search stops at the first key whose text matches, even when no value
                        ' property was found for it, so a later key with the same text is never
                        ' tried.
                        Exit For
                    End If
                Next
            Next
            ' Set only after every row has been checked against every key of the group.
            bReturnValue = True
        Catch ex As Exception
            ' Exceptions from reflection, from the string conversions or from the cell write all
            ' end the pass here, and the result stays False.
            Me.moException.HandleException(ex)
        Finally
            ' Same pattern as the General routine: the Finally assignment covers both outcomes.
            DisplayChemcicalComponentValues_Group = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Each wrapper below only fixes the key prefix for the shared group routine; here only keys
    ''' named IDS_ are considered.
    ''' </summary>
    Private Function DisplayChemcicalComponentValues_IDS(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "IDS")
    End Function

    Private Function DisplayChemcicalComponentValues_Rates(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' Only keys named Rates_ are considered, and each is paired with the
        ' cFeedChemicalComponent property of the same name.
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "Rates")
    End Function

    Private Function DisplayChemcicalComponentValues_AA(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' Only keys named AA_ are considered; a row whose name matches none of them keeps its
        ' current cell value.
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "AA")
    End Function

    Private Function DisplayChemcicalComponentValues_Minerals(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' The prefix is the singular "Mineral", so keys must be named Mineral_; a key named
        ' Minerals_ would not match.
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "Mineral")
    End Function

    Private Function DisplayChemcicalComponentValues_Vitamins(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' The prefix is "Vit", so keys named Vit_ match, while keys named Vitamin_ do not, because
        ' an underscore must follow the prefix directly.
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "Vit")
    End Function

    Private Function DisplayChemcicalComponentValues_BioAvails(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' Only keys named BioAvails_ are considered, with the same name pairing as the other
        ' groups.
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "BioAvails")
    End Function

    Private Function DisplayChemcicalComponentValues_FAT(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' Uses reflection over the FAT_ keys, so a row gets a value only when its name matches one
        ' specific key, unlike the FAT branch of the General routine, which fills every FAT row
        ' with FAT_EE.
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "FAT")
    End Function

    Private Function DisplayChemcicalComponentValues_IDFAs(iColumnIndex As Integer, oChemicalComp As LanriVex.cFeedChemicalComponent) As Boolean
        ' The prefix is the singular "IDFA", so only keys named IDFA_ match.
        Return DisplayChemcicalComponentValues_Group(iColumnIndex, oChemicalComp, "IDFA")
    End Function

#End Region


End Class
