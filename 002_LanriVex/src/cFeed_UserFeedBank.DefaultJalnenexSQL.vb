Imports System.Windows.Forms
Imports BRASATEC.ApplicationSettings
Imports BRASATEC.AppSettings
Imports BRASATEC.cPublicConvert
Imports BRASATEC.moExImportExport
Imports BRASATEC.moExSecurity
Imports OBVOBEX.mGlobal

Partial Public Class cFeed_UserFeedBank
    Inherits cFeed

#Region " SQL Methods "

#Region " inserting Feed default info Mtehod"


    ''' <summary>
    ''' Builds one INSERT or UPDATE statement for Feeds_DefaultJalnenex covering the feed at iFeedIndex
    ''' and returns it through sDefaultAmtSQL. Returns True only when the whole statement was built.
    ''' On any exception it returns False, and sDefaultAmtSQL keeps whatever value the caller passed
    ''' in, because the assignment happens only after the full string is evaluated. Nothing is
    ''' executed here; the caller runs the statement.
    ''' </summary>
    Private Function GenerateSQLFor_DefaultJalnenex(ByRef sDefaultAmtSQL As String, ByVal iFeedIndex As Integer,
                                             ByVal bAdd As Boolean) As Boolean
        ' Starts as False and is set to True only as the last step of the Try block. Any exception
        ' while building either string therefore yields False.
        Dim bRetVal As Boolean
        ' Holds the 48 quoted amounts for the INSERT path, each followed by a comma except the
        ' last, which is followed by ")". The count is 6 pen defaults + 12 pen min/max values + 6
        ' more defaults + 4 range values for each of 6 groups (24) = 48. Both branches assign this
        ' string and sUpdateValues whatever bAdd is. So a failure while building the string that
        ' will not be used, such as a conversion that throws, still makes the method return False.
        Dim sInsertValues As String = ""
        ' Holds the SET assignments for the same 48 amounts plus the WHERE clause. The WHERE
        ' clause matches on Source, SourceID, FeedName and Mill_ID. Source comes from
        ' cCompany.CompanyId rather than from the feed index, so the row key combines a value read
        ' outside this feed with three values looked up by iFeedIndex. The string is appended
        ' directly after the "," that follows MaxCompAmt, so it must not start with its own comma.
        Dim sUpdateValues As String = ""
        ' The Try covers the lookup of the feed as well as the string building. If
        ' FeedChemicalComponent(iFeedIndex) or any of the key lookups throws, the method returns
        ' False. It also returns False if the lookup yields Nothing, because the first Optimize_
        ' property read then throws a NullReferenceException. The same holds if any property
        ' getter, conversion or QuotedString call fails. In none of these cases is a partial
        ' statement written to sDefaultAmtSQL.
        Try
            ' Supplies every amount written by this method through its Optimize_ properties. Each
            ' property is read once while building sInsertValues and again while building
            ' sUpdateValues. Only one of the two strings is used, selected by bAdd. The key values
            ' (source ID, mill ID and feed name) are not read from this object. They come from the
            ' class's indexed lookups with the same iFeedIndex.
            Dim oFeed As cFeedChemicalComponent
            ' The same iFeedIndex also selects FeedSourceId, FeedMillId and FeedName(iFeedIndex) below.
            ' All four lookups must refer to the same feed, or the amounts would be saved under
            ' another feed's key.
            oFeed = FeedChemicalComponent(iFeedIndex)


            ' Amounts are stored in metric whatever unit the user works in. In metric they are
            ' written as held on the feed; otherwise every value passes through
            ' ConvertValueToMetricUnit first. The two branches must list the same properties in
            ' the same order, or the two units would save different columns.
            If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                ' The order of this list is fixed by the INSERT column list that follows
                ' MinCompAmt and MaxCompAmt. It has six pens' default amounts, then their min/max
                ' pairs, then six more defaults. After those come Min, Max, SafeMin and SafeMax
                ' for each of LS, LG, DS, DG, GS and GG. The trailing ")" closes the VALUES
                ' clause, so nothing may be appended after this string.
                sInsertValues =
                    moGlobalGen.QuotedString(oFeed.Optimize_LDC_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LBC_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DC_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_RH_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GF_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DP_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LDC_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LDC_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LBC_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LBC_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DC_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DC_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_RH_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_RH_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GF_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GF_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DP_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DP_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LS_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LG_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DS_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DG_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GS_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GG_Default, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LS_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LS_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LS_Safe_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LS_Safe_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LG_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LG_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LG_Safe_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_LG_Safe_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_Ds_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DS_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DS_Safe_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DS_Safe_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DG_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DG_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DG_Safe_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_DG_Safe_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GS_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GS_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GS_Safe_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GS_Safe_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GG_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GG_Max, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GG_Safe_Min, False) & "," &
                    moGlobalGen.QuotedString(oFeed.Optimize_GG_Safe_Max, False) & ")"


                ' The UPDATE assigns columns by name, so this order does not matter. The
                ' safe-range assignments are grouped at the end here, unlike in the insert list.
                ' This string also carries the WHERE clause, so it must remain the last piece of
                ' the UPDATE statement. The final assignment has no trailing comma before WHERE.
                sUpdateValues = " LDC_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_LDC_Default, False) & ", " &
                                "LBC_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_LBC_Default, False) & ", " &
                                "DC_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_DC_Default, False) & ", " &
                                "RH_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_RH_Default, False) & ", " &
                                "GF_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_GF_Default, False) & ", " &
                                "DP_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_DP_Default, False) & ", " &
                                "LDC_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_LDC_Min, False) & ", " &
                                "LDC_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_LDC_Max, False) & ", " &
                                "LBC_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_LBC_Min, False) & ", " &
                                "LBC_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_LBC_Max, False) & ", " &
                                "DC_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_DC_Min, False) & ", " &
                                "DC_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_DC_Max, False) & ", " &
                                "RH_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_RH_Min, False) & ", " &
                                "RH_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_RH_Max, False) & ", " &
                                "GF_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_GF_Min, False) & ", " &
                                "GF_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_GF_Max, False) & ", " &
                                "DP_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_DP_Min, False) & ", " &
                                "DP_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_DP_Max, False) & ", " &
                                "LS_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_LS_Default, False) & ", " &
                                "LG_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_LG_Default, False) & ", " &
                                "DS_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_DS_Default, False) & ", " &
                                "DG_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_DG_Default, False) & ", " &
                                "GS_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_GS_Default, False) & ", " &
                                "GG_DefaultAmt= " & moGlobalGen.QuotedString(oFeed.Optimize_GG_Default, False) & ", " &
                                "LS_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_LS_Min, False) & ", " &
                                "LS_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_LS_Max, False) & ", " &
                                "LG_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_LG_Min, False) & ", " &
                                "LG_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_LG_Max, False) & ", " &
                                "DS_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_Ds_Min, False) & ", " &
                                "DS_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_DS_Max, False) & ", " &
                                "DG_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_DG_Min, False) & ", " &
                                "DG_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_DG_Max, False) & ", " &
                                "GS_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_GS_Min, False) & ", " &
                                "GS_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_GS_Max, False) & ", " &
                                "GG_Opt_Min= " & moGlobalGen.QuotedString(oFeed.Optimize_GG_Min, False) & ", " &
                                "GG_Opt_Max= " & moGlobalGen.QuotedString(oFeed.Optimize_GG_Max, False) & ", " &
                                 "LS_Opt_SafeMin = " & moGlobalGen.QuotedString(oFeed.Optimize_LS_Safe_Min, False) & ", " &
                                 "LS_Opt_SafeMax= " & moGlobalGen.QuotedString(oFeed.Optimize_LS_Safe_Max, False) & ", " &
                                         "LG_Opt_SafeMin= " & moGlobalGen.QuotedString(oFeed.Optimize_LG_Safe_Min, False) & ", " &
                                         "LG_Opt_SafeMax= " & moGlobalGen.QuotedString(oFeed.Optimize_LG_Safe_Max, False) & ", " &
                                         "DS_Opt_SafeMin= " & moGlobalGen.QuotedString(oFeed.Optimize_DS_Safe_Min, False) & ", " &
                                         "DS_Opt_SafeMax= " & moGlobalGen.QuotedString(oFeed.Optimize_DS_Safe_Max, False) & ", " &
                                         "DG_Opt_SafeMin= " & moGlobalGen.QuotedString(oFeed.Optimize_DG_Safe_Min, False) & ", " &
                                         "DG_Opt_SafeMax= " & moGlobalGen.QuotedString(oFeed.Optimize_DG_Safe_Max, False) & ", " &
                                         "GS_Opt_SafeMin= " & moGlobalGen.QuotedString(oFeed.Optimize_GS_Safe_Min, False) & ", " &
                                         "GS_Opt_SafeMax= " & moGlobalGen.QuotedString(oFeed.Optimize_GS_Safe_Max, False) & ", " &
                                         "GG_Opt_SafeMin= " & moGlobalGen.QuotedString(oFeed.Optimize_GG_Safe_Min, False) & ", " &
                                         "GG_Opt_SafeMax= " & moGlobalGen.QuotedString(oFeed.Optimize_GG_Safe_Max, False) &
                                " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " And  SourceID = " & _
                            moGlobalGen.QuotedString(FeedSourceId(iFeedIndex), False) & " And  FeedName = " & _
                            moGlobalGen.QuotedString(FeedName(iFeedIndex), False) & " And  Mill_ID = " & moGlobalGen.QuotedString(FeedMillId(iFeedIndex), False)
            Else
                ' Same 48 values and order as the metric branch, each converted with
                ' ConverionFor.ForOther before quoting. Any amount added to or removed from one
                ' branch has to be changed here too.
                sInsertValues =
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LDC_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LBC_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DC_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_RH_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GF_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DP_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LDC_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LDC_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LBC_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LBC_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DC_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DC_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_RH_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_RH_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GF_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GF_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DP_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DP_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Default, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Safe_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Safe_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Safe_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Safe_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_Ds_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Safe_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Safe_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Safe_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Safe_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Safe_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Safe_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Max, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Safe_Min, ConverionFor.ForOther), False) & "," &
                    moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Safe_Max, ConverionFor.ForOther), False) & ")"

                ' Same assignments and WHERE clause as the metric branch, with every amount
                ' converted first. The WHERE values are keys, not amounts, so they are not
                ' converted.
                sUpdateValues = " LDC_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LDC_Default, ConverionFor.ForOther), False) & ", " &
                                "LBC_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LBC_Default, ConverionFor.ForOther), False) & ", " &
                                "DC_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DC_Default, ConverionFor.ForOther), False) & ", " &
                                "RH_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_RH_Default, ConverionFor.ForOther), False) & ", " &
                                "GF_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GF_Default, ConverionFor.ForOther), False) & ", " &
                                "DP_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DP_Default, ConverionFor.ForOther), False) & ", " &
                                "LDC_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LDC_Min, ConverionFor.ForOther), False) & ", " &
                                "LDC_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LDC_Max, ConverionFor.ForOther), False) & ", " &
                                "LBC_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LBC_Min, ConverionFor.ForOther), False) & ", " &
                                "LBC_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LBC_Max, ConverionFor.ForOther), False) & ", " &
                                "DC_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DC_Min, ConverionFor.ForOther), False) & ", " &
                                "DC_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DC_Max, ConverionFor.ForOther), False) & ", " &
                                "RH_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_RH_Min, ConverionFor.ForOther), False) & ", " &
                                "RH_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_RH_Max, ConverionFor.ForOther), False) & ", " &
                                "GF_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GF_Min, ConverionFor.ForOther), False) & ", " &
                                "GF_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GF_Max, ConverionFor.ForOther), False) & ", " &
                                "DP_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DP_Min, ConverionFor.ForOther), False) & ", " &
                                "DP_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DP_Max, ConverionFor.ForOther), False) & ", " &
                                "LS_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Default, ConverionFor.ForOther), False) & ", " &
                                "LG_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Default, ConverionFor.ForOther), False) & ", " &
                                "DS_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Default, ConverionFor.ForOther), False) & ", " &
                                "DG_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Default, ConverionFor.ForOther), False) & ", " &
                                "GS_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Default, ConverionFor.ForOther), False) & ", " &
                                "GG_DefaultAmt= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Default, ConverionFor.ForOther), False) & ", " &
                                "LS_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Min, ConverionFor.ForOther), False) & ", " &
                                "LS_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Max, ConverionFor.ForOther), False) & ", " &
                                "LG_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Min, ConverionFor.ForOther), False) & ", " &
                                "LG_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Max, ConverionFor.ForOther), False) & ", " &
                                "DS_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_Ds_Min, ConverionFor.ForOther), False) & ", " &
                                "DS_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Max, ConverionFor.ForOther), False) & ", " &
                                "DG_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Min, ConverionFor.ForOther), False) & ", " &
                                "DG_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Max, ConverionFor.ForOther), False) & ", " &
                                "GS_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Min, ConverionFor.ForOther), False) & ", " &
                                "GS_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Max, ConverionFor.ForOther), False) & ", " &
                                "GG_Opt_Min= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Min, ConverionFor.ForOther), False) & ", " &
                                "GG_Opt_Max= " & moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Max, ConverionFor.ForOther), False) & ", " &
                                "LS_Opt_SafeMin = " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Safe_Min, ConverionFor.ForOther), False) & ", " &
                                "LS_Opt_SafeMax= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LS_Safe_Max, ConverionFor.ForOther), False) & ", " &
                                "LG_Opt_SafeMin= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Safe_Min, ConverionFor.ForOther), False) & ", " &
                                "LG_Opt_SafeMax= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_LG_Safe_Max, ConverionFor.ForOther), False) & ", " &
                                "DS_Opt_SafeMin= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Safe_Min, ConverionFor.ForOther), False) & ", " &
                                "DS_Opt_SafeMax= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DS_Safe_Max, ConverionFor.ForOther), False) & ", " &
                                "DG_Opt_SafeMin= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Safe_Min, ConverionFor.ForOther), False) & ", " &
                                "DG_Opt_SafeMax= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_DG_Safe_Max, ConverionFor.ForOther), False) & ", " &
                                "GS_Opt_SafeMin= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Safe_Min, ConverionFor.ForOther), False) & ", " &
                                "GS_Opt_SafeMax= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GS_Safe_Max, ConverionFor.ForOther), False) & ", " &
                                "GG_Opt_SafeMin= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Safe_Min, ConverionFor.ForOther), False) & ", " &
                                "GG_Opt_SafeMax= " &
                                moGlobalGen.QuotedString(ConvertValueToMetricUnit(oFeed.Optimize_GG_Safe_Max, ConverionFor.ForOther), False) &
                                " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " And  SourceID = " & _
                                moGlobalGen.QuotedString(FeedSourceId(iFeedIndex), False) & " And  FeedName = " & _
                                moGlobalGen.QuotedString(FeedName(iFeedIndex), False) & " And  Mill_ID = " & moGlobalGen.QuotedString(FeedMillId(iFeedIndex), False)
            End If


            ' Whether a row already exists is decided by the caller through bAdd; nothing here
            ' checks for it. Passing True for an existing key, or False for a missing one, is not
            ' detected by this method.
            If bAdd Then
                ' The column list and the VALUES list must stay in step. The first six values
                ' (company, source ID, mill ID, feed name, and two zeros) are written here. The
                ' remaining 48 come from sInsertValues, which also supplies the closing
                ' parenthesis. That gives 4 key values + 2 zeros + 48 amounts = 54 values for the
                ' 54 columns named. If one side gains or loses an entry, the statement either
                ' fails or stores amounts in the wrong columns.
                sDefaultAmtSQL = " INSERT INTO Feeds_DefaultJalnenex(  Source, SourceID,Mill_ID, FeedName, MinCompAmt, MaxCompAmt,  " &
                                 "LDC_DefaultAmt, LBC_DefaultAmt, DC_DefaultAmt, RH_DefaultAmt,  GF_DefaultAmt, " &
                                 "DP_DefaultAmt, LDC_Opt_Min, LDC_Opt_Max,   LBC_Opt_Min, LBC_Opt_Max,    DC_Opt_Min, " &
                                 "DC_Opt_Max,   RH_Opt_Min,  RH_Opt_Max,   GF_Opt_Min, GF_Opt_Max,  DP_Opt_Min, " &
                                 "DP_Opt_Max,  LS_DefaultAmt,LG_DefaultAmt,DS_DefaultAmt, DG_DefaultAmt,GS_DefaultAmt," &
                                 "GG_DefaultAmt, LS_Opt_Min, LS_Opt_Max, LS_Opt_SafeMin, LS_Opt_SafeMax  , " &
                                 "LG_Opt_Min, LG_Opt_Max, LG_Opt_SafeMin, LG_Opt_SafeMax ,  " &
                                 "DS_Opt_Min, DS_Opt_Max, DS_Opt_SafeMin, DS_Opt_SafeMax ,  " &
                                 "DG_Opt_Min, DG_Opt_Max, DG_Opt_SafeMin, DG_Opt_SafeMax ,  " &
                                 "GS_Opt_Min, GS_Opt_Max, GS_Opt_SafeMin, GS_Opt_SafeMax ,  " &
                                 "GG_Opt_Min, GG_Opt_Max, GG_Opt_SafeMin, GG_Opt_SafeMax )   " &
                                 "VALUES ( " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & moGlobalGen.QuotedString(FeedSourceId(iFeedIndex), False) & _
                                   "," & moGlobalGen.QuotedString(FeedMillId(iFeedIndex), False) & "," & moGlobalGen.QuotedString(FeedName(iFeedIndex), False) & "," & _
                                 moGlobalGen.QuotedString(0, False) & "," & moGlobalGen.QuotedString(0, False) & "," & _
                                 sInsertValues
            Else
                ' The four key columns are set to the same values the WHERE clause in
                ' sUpdateValues matches on, so they are written back unchanged. The "," before
                ' sUpdateValues joins MaxCompAmt to LDC_DefaultAmt, because sUpdateValues starts
                ' with a space rather than a comma.
                sDefaultAmtSQL = " UPDATE Feeds_DefaultJalnenex Set  Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & _
                                 ", SourceID= " & moGlobalGen.QuotedString(FeedSourceId(iFeedIndex), False) & _
                                 ", Mill_ID = " & moGlobalGen.QuotedString(FeedMillId(iFeedIndex), False) & _
                                 ", FeedName= " & moGlobalGen.QuotedString(FeedName(iFeedIndex), False) & _
                                 ", MinCompAmt= " & moGlobalGen.QuotedString(0, False) & _
                                 ", MaxCompAmt= " & moGlobalGen.QuotedString(0, False) & "," & _
                                 sUpdateValues


            End If
            ' Clears the local reference once both strings and the final statement have been
            ' built. The SQL text already holds the formatted values, so sDefaultAmtSQL does not
            ' depend on oFeed after this point. On the exception path this line is skipped, and
            ' the reference ends with the method.
            oFeed = Nothing
            ' Reached only after both the value strings and the final statement have been built.
            bRetVal = True
        Catch ex As Exception
            ' The exception is reported through moException and not rethrown. The caller learns of
            ' the failure only from the False return value.
            moException.HandleException(ex)
        Finally
            ' Set in Finally so the function result is assigned on both the success and the
            ' failure path.
            GenerateSQLFor_DefaultJalnenex = bRetVal
        End Try


    End Function

#End Region



#End Region

End Class
