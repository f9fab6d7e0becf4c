Option Strict Off
Option Explicit On

Imports PriroZo.cGeneralUtilities
Imports PriroZo.cTextHandlerNet
Imports LanriVex.cCowOperations
Imports DBModifyNet.cDBExportData
Imports LanriVex.cDataBaseUtilities
Imports System.Data.SqlClient


Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when every carbohydrate value of the feed is at or below its MaxLimit in
    ''' CHO_ChemicalComponents. The feed is passed ByRef but only read, since none of these check
    ''' functions assigns the parameter.
    ''' </summary>
    Private Function CheckCHOComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        ' The Try opens before any assignment, so a throw from the very first property read or
        ' table lookup still reaches the Catch and the function ends with False rather than an
        ' unset result. If oFeedChemicalComponent is Nothing, the first property access raises a
        ' NullReferenceException and takes that same path.
        Try
            ' This preset is overwritten by the first comparison.
            CheckCHOComponentValue = True
            ' The test is <=, so a value equal to its limit passes. For example, with a MaxLimit
            ' of 40, a value of 40 passes and 40.1 fails. There is no lower bound, so zero and
            ' negative values always pass this test.
            If oFeedChemicalComponent.CHO_Acetic <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Acetic).MaxLimit Then
                ' This branch agrees with the True preset just above it, so the result changes
                ' only when the Else runs.
                CheckCHOComponentValue = True
            Else
                ' Only this Else records a failure. Without it, the True preset would survive a
                ' CHO_Acetic value above its limit, and every later block would then run as if
                ' Acetic had passed.
                CheckCHOComponentValue = False
            End If
            ' Each later block runs only while the result is still True. The first value over its
            ' limit fixes the result at False, and the remaining limits are never looked up. The
            ' block order does not change the outcome. It only decides which lookups run before a
            ' failure and which exceptions can be reached.
            If CheckCHOComponentValue Then
                ' CHO_ADF is the second test and is reached only when CHO_Acetic passed. A feed
                ' already failed on Acetic therefore never reaches this lookup, and it can't throw
                ' here.
                If oFeedChemicalComponent.CHO_ADF <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_ADF).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    ' Example: with CHO_Acetic at 2 against a limit of 5 and CHO_ADF at 42 against
                    ' a limit of 40, the first block sets True and this Else sets False. The ASH
                    ' through Sugar blocks are then all skipped, so the function returns False
                    ' after two lookups.
                    CheckCHOComponentValue = False
                End If
            End If
            ' Inside its own body, the function name written without an argument list reads the
            ' function's return variable; it does not call the function again. Adding an argument
            ' here would turn the guard into a recursive call.
            If CheckCHOComponentValue Then
                ' Each comparison reads one property of the passed feed and one entry of the CHO
                ' table. This function assigns nothing to either, so repeated calls with an
                ' unchanged feed and table give the same answer.
                If oFeedChemicalComponent.CHO_ASH <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_ASH).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                ' Butyric, Lactic, Propionic and Other_OAs each have their own enum member and
                ' limit, and none is summed with the others. Example: with limits of 5 on each and
                ' values of 4 on each, all four pass although their total is 16.
                If oFeedChemicalComponent.CHO_Butyric <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Butyric).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                If oFeedChemicalComponent.CHO_Lactic <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Lactic).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                ' CHO_NDF is capped only by its own table entry. Nothing here relates it to
                ' CHO_ADF, so a feed whose ADF is higher than its NDF still passes if each stays
                ' under its own MaxLimit.
                If oFeedChemicalComponent.CHO_NDF <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_NDF).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                If oFeedChemicalComponent.CHO_NFC <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_NFC).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                If oFeedChemicalComponent.CHO_Other_OAs <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Other_OAs).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                ' CHO_peNDF has a limit separate from CHO_NDF, and no test compares the two
                ' values. A peNDF above NDF passes as long as each is at or under its own
                ' MaxLimit.
                If oFeedChemicalComponent.CHO_peNDF <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_peNDF).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                If oFeedChemicalComponent.CHO_Propionic <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Propionic).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                ' CHO_Soluble_Fiber is tested on its own entry, separate from CHO_NFC, CHO_Starch
                ' and CHO_Sugar. These values are never combined into a total that is checked.
                If oFeedChemicalComponent.CHO_Soluble_Fiber <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Soluble_Fiber).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If

            ' A new carbohydrate field needs its own guarded block like these. The property and
            ' the cChemicalCompEnum member used as the index must name the same component, or the
            ' value is compared against another component's limit.
            If CheckCHOComponentValue Then
                If oFeedChemicalComponent.CHO_Starch <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Starch).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
            If CheckCHOComponentValue Then
                ' CHO_Sugar is the thirteenth and last comparison. When it runs, every earlier
                ' test has passed, so its outcome alone is what the function returns.
                If oFeedChemicalComponent.CHO_Sugar <= LanriVex.cChemicalComponent.CHO_ChemicalComponents(LanriVex.cChemicalCompEnum.CHO_Sugar).MaxLimit Then
                    CheckCHOComponentValue = True
                Else
                    CheckCHOComponentValue = False
                End If
            End If
        Catch ex As Exception
            ' If reading a value or looking up a limit throws, the exception goes to moException
            ' and the function returns False, so an unchecked feed is not within limits.
            CheckCHOComponentValue = False
            ' HandleException runs after the result has already been set to False. The Finally
            ' below is empty, so nothing reassigns the result afterwards. If HandleException
            ' returns, the caller receives False; if it throws, that exception leaves the function
            ' instead.
            moException.HandleException(ex)
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Returns True only when every fat value of the feed is at or below its MaxLimit in
    ''' FAT_ChemicalComponents. Equal values pass. A value over its limit stops all later checks and
    ''' returns False.
    ''' </summary>
    Private Function CheckFATComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        ' The structure matches the carbohydrate check and runs seventeen fat comparisons. With
        ' the Try opened first, a feed that is Nothing throws on its first property read and ends
        ' in the Catch with False.
        Try
            ' Overwritten by the first comparison.
            CheckFATComponentValue = True
            ' Limits here are read from FAT_ChemicalComponents, indexed by the FAT_ members of
            ' cChemicalCompEnum. The CHO, IDs_CHO_PRT and IDs_FAs groups each read their own table
            ' with their own enum members.
            If oFeedChemicalComponent.FAT_C12_0 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C12_0).MaxLimit Then
                CheckFATComponentValue = True
            Else
                ' This Else is the only way the first fat test can fail. Dropping it would leave
                ' the True preset in place for a FAT_C12_0 value above its limit.
                CheckFATComponentValue = False
            End If
            ' Same chaining as the carbohydrate check. Once the result is False, no further fat
            ' limits are looked up.
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_C14_0 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C14_0).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                ' FAT_C16_0 and FAT_C16_1 are separate properties with separate enum members, so
                ' each value is held to its own MaxLimit.
                If oFeedChemicalComponent.FAT_C16_0 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C16_0).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_C16_1 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C16_1).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_C18_0 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C18_0).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                ' Cis and trans C18:1 are capped independently. A feed at its limit on
                ' FAT_C18_1_Cis passes this block even if its trans value is also at its limit,
                ' since no sum of the two is tested.
                If oFeedChemicalComponent.FAT_C18_1_Cis <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C18_1_Cis).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_C18_1_Trans <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C18_1_Trans).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_C18_2 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C18_2).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_C18_3 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C18_3).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                ' FAT_EE is compared on its own here. FAT_TFA_EE further down uses a different
                ' entry, so a feed must pass both limits.
                If oFeedChemicalComponent.FAT_EE <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_EE).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_EPA <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_EPA).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_Glycerol <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_Glycerol).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_Other_Lipid <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_Other_Lipid).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                ' FAT_TFA_DM and FAT_TFA_EE are compared here and again at the end of
                ' CheckIDs_CHO_PRTComponentValue, against the same FAT_ChemicalComponents entries.
                ' A feed over either limit therefore fails both functions.
                If oFeedChemicalComponent.FAT_TFA_DM <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_TFA_DM).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                If oFeedChemicalComponent.FAT_TFA_EE <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_TFA_EE).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                ' Example: with all thirteen earlier fat values at or under their limits and
                ' FAT_C18_4 over its limit, this block sets False, and the FAT_DPA limit below is
                ' never read.
                If oFeedChemicalComponent.FAT_C18_4 <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_C18_4).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
            If CheckFATComponentValue Then
                ' FAT_DPA is the last fat test. When every earlier test has passed, its outcome
                ' becomes the function's result.
                If oFeedChemicalComponent.FAT_DPA <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_DPA).MaxLimit Then
                    CheckFATComponentValue = True
                Else
                    CheckFATComponentValue = False
                End If
            End If
        Catch ex As Exception
            ' A throw on any fat check returns False.
            CheckFATComponentValue = False
            ' The empty Finally adds nothing. The False set just above is the returned value
            ' whenever HandleException comes back normally.
            moException.HandleException(ex)
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Returns True only when every value checked here is at or below its MaxLimit. Equal values
    ''' pass, and values below zero are not rejected. The first failure ends the chain with False.
    ''' </summary>
    Private Function CheckIDs_CHO_PRTComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        ' Fifteen comparisons run here: eight carbohydrate fractions, then five protein fractions,
        ' then two fat values. With the Try opened first, a feed that is Nothing throws on its
        ' first property read and returns False through the Catch.
        Try
            ' Overwritten by the first comparison.
            CheckIDs_CHO_PRTComponentValue = True
            ' These limits come from IDs_CHO_PRT_ChemicalComponents, looked up by the IDS_ members
            ' of cChemicalCompEnum.
            If oFeedChemicalComponent.IDS_CHO_A1_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_A1_ID).MaxLimit Then
                CheckIDs_CHO_PRTComponentValue = True
            Else
                ' Example: with IDS_CHO_A1_ID at 0.9 against a limit of 0.8, this Else sets False,
                ' and none of the remaining fourteen comparisons run.
                CheckIDs_CHO_PRTComponentValue = False
            End If
            ' Runs only while every earlier value in this function has passed. The same applies to
            ' each block below.
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_CHO_A2_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_A2_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_CHO_A3_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_A3_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_CHO_A4_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_A4_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                ' B1, B2 and B3 are separate enum members, so each carbohydrate fraction has its
                ' own MaxLimit even though all are compared the same way.
                If oFeedChemicalComponent.IDS_CHO_B1_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_B1_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_CHO_B2_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_B2_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_CHO_B3_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_B3_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                ' IDS_CHO_C_ID closes the carbohydrate part of the chain. The next block moves on
                ' to the protein fractions.
                If oFeedChemicalComponent.IDS_CHO_C_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_CHO_C_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                ' The protein fractions are indexed by the IDS_PRT_ enum members but read the same
                ' IDs_CHO_PRT_ChemicalComponents table as the carbohydrate entries above.
                If oFeedChemicalComponent.IDS_PRT_A_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_PRT_A_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_PRT_B1_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_PRT_B1_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_PRT_B2_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_PRT_B2_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_PRT_B3_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_PRT_B3_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                If oFeedChemicalComponent.IDS_PRT_C_ID <= LanriVex.cChemicalComponent.IDs_CHO_PRT_ChemicalComponents(LanriVex.cChemicalCompEnum.IDS_PRT_C_ID).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                ' This block and the next read FAT_ChemicalComponents with FAT_ enum members
                ' rather than the IDs_CHO_PRT table. The result of this function therefore also
                ' depends on the fat table's FAT_TFA_DM and FAT_TFA_EE limits.
                If oFeedChemicalComponent.FAT_TFA_DM <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_TFA_DM).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
            If CheckIDs_CHO_PRTComponentValue Then
                ' If this fat-table lookup throws, the exception goes to the Catch. The function
                ' then returns False even when every IDS_ value above was within its limit.
                If oFeedChemicalComponent.FAT_TFA_EE <= LanriVex.cChemicalComponent.FAT_ChemicalComponents(LanriVex.cChemicalCompEnum.FAT_TFA_EE).MaxLimit Then
                    CheckIDs_CHO_PRTComponentValue = True
                Else
                    CheckIDs_CHO_PRTComponentValue = False
                End If
            End If
        Catch ex As Exception
            ' A handled exception returns False.
            CheckIDs_CHO_PRTComponentValue = False
            ' The False is set before HandleException is called, so it is in place whether or not
            ' the handler throws. The caller sees it only if the handler returns.
            moException.HandleException(ex)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns True only when every IDFA value of the feed is at or below its MaxLimit in
    ''' IDs_FAs_ChemicalComponents. Equal values pass, and the first value over its limit makes the
    ''' result False with no further lookups.
    ''' </summary>
    Private Function CheckIDs_FAComponentValue(ByRef oFeedChemicalComponent As LanriVex.cFeedChemicalComponent) As Boolean
        ' Every limit in this function comes from IDs_FAs_ChemicalComponents, indexed by IDFA_
        ' members of cChemicalCompEnum. A feed that is Nothing throws on the first property read,
        ' and the Catch returns False.
        Try
            ' Unlike the other checks, this preset is False.
            CheckIDs_FAComponentValue = False

            ' This comparison always assigns the result, replacing the preset whenever it
            ' completes.
            If oFeedChemicalComponent.IDFA_FAT <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_FAT).MaxLimit Then
                ' Only this assignment turns the False preset into True. The chain below can keep
                ' True or move the result to False, but never back from False to True.
                CheckIDs_FAComponentValue = True
            Else
                ' Example: with IDFA_FAT at 6 against a limit of 5, this Else leaves the result
                ' False, and every remaining IDFA block is skipped.
                CheckIDs_FAComponentValue = False
            End If
            ' Later blocks run only while the result is True. As in the other groups, block order
            ' affects which lookups happen, not the final answer.
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C12_0 <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C12_0).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                ' IDFA_Adj_Factor is capped only from above, like the acid values around it, so a
                ' zero or negative factor passes this test.
                If oFeedChemicalComponent.IDFA_Adj_Factor <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_Adj_Factor).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_Ash <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_Ash).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C14_0 <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C14_0).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                ' Each chain-length value here is compared against its IDFA_ entry, never against
                ' the matching FAT_ entry that CheckFATComponentValue uses.
                If oFeedChemicalComponent.IDFA_C16_0 <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C16_0).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C16_1 <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C16_1).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C18_0 <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C18_0).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C18_1_Cis <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C18_1_Cis).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C18_1_Trans <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C18_1_Trans).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C18_2 <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C18_2).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C18_3 <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C18_3).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_FAT <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_FAT).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                ' IDFA_Lipolysis_Rate is held to its own entry in this table, not to any of the
                ' Rates_ limits used by CheckRatesComponentValue.
                If oFeedChemicalComponent.IDFA_Lipolysis_Rate <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_Lipolysis_Rate).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                ' IDFA_OtherLipid_ID is a property separate from FAT_Other_Lipid, and only the
                ' IDs_FAs limit applies to it here.
                If oFeedChemicalComponent.IDFA_OtherLipid_ID <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_OtherLipid_ID).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_C18_4_ID <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_C18_4_ID).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                ' The _ID entries for C18_4, DHA, DPA and EPA are enum members distinct from
                ' FAT_C18_4, FAT_DPA and FAT_EPA, so the fat-table limits for those acids play no
                ' part in this function.
                If oFeedChemicalComponent.IDFA_DHA_ID <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_DHA_ID).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                If oFeedChemicalComponent.IDFA_DPA_ID <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_DPA_ID).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
            If CheckIDs_FAComponentValue Then
                ' IDFA_EPA_ID is the final test. When it is reached, its outcome is what the
                ' function returns.
                If oFeedChemicalComponent.IDFA_EPA_ID <= LanriVex.cChemicalComponent.IDs_FAs_ChemicalComponents(LanriVex.cChemicalCompEnum.IDFA_EPA_ID).MaxLimit Then
                    CheckIDs_FAComponentValue = True
                Else
                    CheckIDs_FAComponentValue = False
                End If
            End If
        Catch ex As Exception
            ' A handled exception returns False.
            CheckIDs_FAComponentValue = False
            ' With the Finally empty, this False is the returned value whenever HandleException
            ' returns normally.
            moException.HandleException(ex)
        Finally

        End Try
    End Function

End Class
