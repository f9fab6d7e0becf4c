' Builds the SQL text that stores one feed's default amounts and optimize bounds for a user
' feedbank composite in the CompositeFeeds_DefaultJalnenex table. The composite is picked by index
' from mColUserFeedbankComposites and the feed by index from that composite's oFeeds. The numeric
' values all come from the feed's FeedChemicalComponent object. The caller chooses between
' inserting a new row and updating the existing one, receives the statement through a ByRef string
' and runs it elsewhere, since nothing here touches the database. Failures are passed to
' moException and show up to the caller only as a False result.
Partial Public Class cComposite_UserFeedbank
  Inherits cComposite


  ''' <summary>
  ''' Returns True once sDefaultAmtSQL holds a complete INSERT (bAdd True) or UPDATE (bAdd False)
  ''' statement for feed iFeedIndex of composite iCompIndex. Both indexes must be valid for
  ''' mColUserFeedbankComposites and for that composite's oFeeds, or the lookups throw. On a throw
  ''' the whole concatenation is abandoned before the assignment, so sDefaultAmtSQL keeps whatever
  ''' the caller passed in. Callers must therefore check the Boolean before executing the string.
  ''' </summary>
  Private Function GenerateSQLFor_DefaultJalnenex(ByRef sDefaultAmtSQL As String, ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer, ByVal bAdd As Boolean) As Boolean

    ' Starts False and is set True only after the statement has been fully assigned. The Finally
    ' block copies it into the return value, so every exception path returns False.
    Dim bGenerateSQLFor_DefaultJalnenex As Boolean = False
    ' Holds the feed's chemical component so that the many Optimize_* reads below share a single
    ' collection lookup instead of repeating the index chain for each value.
    Dim oFeedChemicalComponent As cFeedChemicalComponent
    ' The Try covers the collection lookups, every property read and every CStr conversion, so a
    ' failure in any one of them stops the build and is reported rather than thrown to the caller.
    Try



      ' Resolves the component through the same two indexes that are used later for FeedSourceID,
      ' FeedName and FeedMillID. The identity columns and the numbers therefore describe the same
      ' feed. For example, iCompIndex 2 with iFeedIndex 0 reads feed 0 of composite 2 for both.
      oFeedChemicalComponent = Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedChemicalComponent(iFeedIndex)
      ' The caller decides which statement is built; nothing here checks whether the row exists.
      ' When bAdd is False and no row matches the WHERE clause, the UPDATE changes no rows. An
      ' INSERT for a key that is already stored depends on the table's own constraints.
      If bAdd Then
        ' The column list and the VALUES list both hold 58 entries: 8 identity columns, MinCompAmt
        ' and MaxCompAmt, 6 defaults, 12 Min/Max pairs, 6 more defaults, then 6 groups of Min,
        ' Max, SafeMin and SafeMax. They bind only by position, so a column added or moved in one
        ' list must be matched in the other. Source and FeedSource both take cCompany.CompanyId.
        ' MinCompAmt and MaxCompAmt are always written as 0. Every number goes through CStr, which
        ' formats with the current culture, and then through QuotedString. For example,
        ' Optimize_LDC_Default = 5 becomes "5" in the eleventh slot, LDC_DefaultAmt.
        sDefaultAmtSQL = " INSERT INTO " & "CompositeFeeds_DefaultJalnenex(" & " Source, SourceID, Mill_ID, CompositeName , FeedSource, FeedSourceID , FeedName, FeedMill_ID, " & "MinCompAmt, MaxCompAmt, " & " LDC_DefaultAmt, LBC_DefaultAmt, DC_DefaultAmt, RH_DefaultAmt, " & " GF_DefaultAmt, DP_DefaultAmt, LDC_Opt_Min, LDC_Opt_Max, " & " LBC_Opt_Min, LBC_Opt_Max, " & " DC_Opt_Min, DC_Opt_Max, " & " RH_Opt_Min,  RH_Opt_Max, GF_Opt_Min, GF_Opt_Max, " & " DP_Opt_Min, DP_Opt_Max, " & " LS_DefaultAmt,LG_DefaultAmt,DS_DefaultAmt, DG_DefaultAmt,GS_DefaultAmt,GG_DefaultAmt, LS_Opt_Min, LS_Opt_Max, LS_Opt_SafeMin, LS_Opt_SafeMax " & " , LG_Opt_Min, LG_Opt_Max, LG_Opt_SafeMin, LG_Opt_SafeMax " & ", DS_Opt_Min, DS_Opt_Max, DS_Opt_SafeMin, DS_Opt_SafeMax " & ", DG_Opt_Min, DG_Opt_Max, DG_Opt_SafeMin, DG_Opt_SafeMax " & ", GS_Opt_Min, GS_Opt_Max, GS_Opt_SafeMin, GS_Opt_SafeMax " & ", GG_Opt_Min, GG_Opt_Max, GG_Opt_SafeMin, GG_Opt_SafeMax )" & "  VALUES ( " & _
          Me.moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
          Me.moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex), False) & "," & _
          Me.moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex), False) & "," & _
          Me.moGlobalGen.QuotedString(Me.CompositeName(iCompIndex), False) & "," & _
          Me.moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
          Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & "," & _
          Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & "," & _
          Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(0), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(0), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LDC_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LBC_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DC_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_RH_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GF_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DP_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LDC_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LDC_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LBC_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LBC_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DC_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DC_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_RH_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_RH_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GF_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GF_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DP_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DP_Max), False) & "," & _
            Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Default), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Default), False) & "," & _
            Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Safe_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Safe_Max), False) & "," & _
            Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Safe_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Safe_Max), False) & "," & _
            Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_Ds_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Safe_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Safe_Max), False) & "," & _
             Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Safe_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Safe_Max), False) & "," & _
             Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Safe_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Safe_Max), False) & "," & _
             Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Max), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Safe_Min), False) & "," & _
          Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Safe_Max), False) & ")"
      Else
        ' Writes the same 58 values as the INSERT branch but binds them by column name, so the SET
        ' order can differ from the INSERT order without harm. The eight identity columns are set
        ' to the values that the WHERE clause also matches on, which leaves the row's key
        ' unchanged. All eight must match for the row to be updated. A new column has to be added
        ' to both branches, or inserted and updated rows will drift apart.
        sDefaultAmtSQL = " UPDATE " & "CompositeFeeds_DefaultJalnenex" & " SET " & " Source = " & Me.moGlobalGen.QuotedString(cCompany.CompanyId, False) & _
                ", SourceID= " & Me.moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex), False) & _
                ", Mill_ID =" & Me.moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex), False) & _
                ", CompositeName= " & Me.moGlobalGen.QuotedString(Me.CompositeName(iCompIndex), False) & _
                ", FeedSource = " & Me.moGlobalGen.QuotedString(cCompany.CompanyId, False) & _
                ", FeedSourceID= " & Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & _
                ", FeedName= " & Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & _
                ", FeedMill_ID= " & Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False) & _
            ", MinCompAmt= " & Me.moGlobalGen.QuotedString(CStr(0), False) & ", MaxCompAmt= " & Me.moGlobalGen.QuotedString(CStr(0), False) & _
            ", LDC_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LDC_Default), False) & _
            ", LBC_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LBC_Default), False) & _
            ", DC_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DC_Default), False) & _
            ", RH_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_RH_Default), False) & _
            ", GF_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GF_Default), False) & _
            ", DP_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DP_Default), False) & _
            ", LDC_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LDC_Min), False) & _
            ", LDC_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LDC_Max), False) & _
            ", LBC_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LBC_Min), False) & _
            ", LBC_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LBC_Max), False) & _
            ", DC_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DC_Min), False) & _
            ", DC_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DC_Max), False) & _
            ", RH_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_RH_Min), False) & _
            ", RH_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_RH_Max), False) & _
            ", GF_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GF_Min), False) & _
            ", GF_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GF_Max), False) & _
            ", DP_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DP_Min), False) & _
            ", DP_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DP_Max), False) & _
            ", LS_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Default), False) & _
            ", LG_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Default), False) & _
            ", DS_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Default), False) & _
            ", DG_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Default), False) & _
            ", GS_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Default), False) & _
            ", GG_DefaultAmt= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Default), False) & _
            ", LS_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Min), False) & _
            ", LS_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Max), False) & _
            ", LG_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Min), False) & _
            ", LG_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Max), False) & _
            ", DS_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_Ds_Min), False) & _
            ", DS_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Max), False) & _
            ", DG_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Min), False) & _
            ", DG_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Max), False) & _
            ", GS_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Min), False) & _
            ", GS_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Max), False) & _
            ", GG_Opt_Min= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Min), False) & _
            ", GG_Opt_Max= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Max), False) & _
            ", LS_Opt_SafeMin = " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Safe_Min), False) & _
            ", LS_Opt_SafeMax= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LS_Safe_Max), False) & _
            ", LG_Opt_SafeMin= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Safe_Min), False) & _
            ", LG_Opt_SafeMax= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_LG_Safe_Max), False) & _
            ", DS_Opt_SafeMin= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Safe_Min), False) & _
            ", DS_Opt_SafeMax= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DS_Safe_Max), False) & _
            ", DG_Opt_SafeMin= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Safe_Min), False) & _
            ", DG_Opt_SafeMax= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_DG_Safe_Max), False) & _
            ", GS_Opt_SafeMin= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Safe_Min), False) & _
            ", GS_Opt_SafeMax= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GS_Safe_Max), False) & _
            ", GG_Opt_SafeMin= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Safe_Min), False) & _
            ", GG_Opt_SafeMax= " & Me.moGlobalGen.QuotedString(CStr(oFeedChemicalComponent.Optimize_GG_Safe_Max), False) & _
            " WHERE Source = " & Me.moGlobalGen.QuotedString(cCompany.CompanyId, False) & _
            " AND  SourceID = " & Me.moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex), False) & _
            " AND  CompositeName = " & Me.moGlobalGen.QuotedString(Me.CompositeName(iCompIndex), False) & _
            " AND  Mill_ID = " & Me.moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex), False) & _
            " AND  FeedSource = " & Me.moGlobalGen.QuotedString(cCompany.CompanyId, False) & _
            " And  FeedSourceID = " & Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedSourceID(iFeedIndex), False) & _
            " AND  FeedName = " & Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedName(iFeedIndex), False) & _
            "AND FeedMill_ID= " & Me.moGlobalGen.QuotedString(Me.mColUserFeedbankComposites(iCompIndex).oFeeds.FeedMillID(iFeedIndex), False)
      End If
      ' Drops the local reference now that every value has been read. The component itself stays
      ' in the composite's feed collection.
      oFeedChemicalComponent = Nothing
      ' This line is reached only after sDefaultAmtSQL has been assigned, so True always means the
      ' string is a complete statement for the chosen branch.
      bGenerateSQLFor_DefaultJalnenex = True
    Catch ex As Exception
      ' The exception is handed to the shared handler and is not rethrown. The caller learns of
      ' the failure only through the False result, and sDefaultAmtSQL is left as it was on entry.
      Me.moException.HandleException(ex)
    Finally
      ' Runs on both the success path and the failure path and sets the result by assigning to the
      ' function name. The flag decides the outcome: True only if the build finished, otherwise
      ' the initial False.
      GenerateSQLFor_DefaultJalnenex = bGenerateSQLFor_DefaultJalnenex
    End Try
  End Function
End Class
