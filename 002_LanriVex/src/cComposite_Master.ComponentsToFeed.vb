Option Strict Off
Option Explicit On


Partial Public Class cComposite_Master
    Inherits cComposite

    ''' <summary>
    ''' Copies every nutrient member of the blend at icompIndex into oFeedChemicalComponent, then
    ''' passes both to AssignOptimizeValuestoComposite. The parameter is ByRef, but this method
    ''' never assigns a new object to it. It only sets members, so the record the caller passed in
    ''' is the one that changes. No range, sum or cross-field check is made anywhere here; each
    ''' member is copied on its own.
    ''' </summary>
    Private Sub AssignChemicalComponentsToFeed(ByRef oFeedChemicalComponent As cFeedChemicalComponent, ByVal icompIndex As Integer)
        ' The Try covers every assignment and the final call. One failing conversion stops the
        ' copy at that field and skips everything after it, including
        ' AssignOptimizeValuestoComposite.
        Try
            ' The With expression is evaluated once, on entry, and every leading-dot member below
            ' reads from that one result. If CompositeChemicalComponent_DM cannot resolve
            ' icompIndex, the failure happens here, before any target member is touched, and
            ' control goes to the Catch.
            With CompositeChemicalComponent_DM(icompIndex)

                ' Every numeric block has this shape: the source member is turned into text with
                ' ToString and parsed by moGlobalGen.CSng1, and a NaN result is stored as 0. For
                ' example, a source of 12.5 becomes "12.5" and then 12.5, while a NaN result
                ' becomes 0. After this step, a stored 0 cannot tell a real zero from a value that
                ' yielded NaN.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Conc.ToString())) Then
                    ' The 0 written here is an Integer literal. Because Option Strict is Off, it
                    ' is converted to the type of General_Conc without a cast, so this branch
                    ' compiles whatever numeric type the record member has.
                    oFeedChemicalComponent.General_Conc = 0
                Else
                    ' CSng1 runs a second time here on the same text; the first result was used
                    ' only for the test. In each block the member name appears three times on the
                    ' source side and twice on the target side. All five must name the same field,
                    ' or one field ends up holding another's value.
                    oFeedChemicalComponent.General_Conc = moGlobalGen.CSng1(.General_Conc.ToString())
                End If

                ' Only NaN is caught by this test. Positive or negative infinity from CSng1 is not
                ' NaN and is stored unchanged. Negative numbers pass through too: a source of -0.5
                ' is stored as -0.5.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Density.ToString())) Then
                    ' Writing 0 replaces whatever General_Density held before the call; it does
                    ' not keep the earlier value. A record that held 0.95 from an earlier fill
                    ' ends up with 0 if the blend's density yields NaN this time.
                    oFeedChemicalComponent.General_Density = 0
                Else
                    ' With Option Strict Off, the CSng1 result goes into General_Density through
                    ' an implicit conversion. A mismatch between that result and the member's type
                    ' shows up only at run time, inside the Try.
                    oFeedChemicalComponent.General_Density = moGlobalGen.CSng1(.General_Density.ToString())
                End If

                ' If a source member is a reference type holding Nothing, its .ToString() call
                ' throws NullReferenceException before CSng1 runs. The Catch then ends the copy,
                ' with the earlier fields already written.
                If Single.IsNaN(moGlobalGen.CSng1(.General_DM.ToString())) Then
                    ' A NaN result is not an exception, so this branch raises nothing and the
                    ' Catch is not reached. The only trace of the failed parse is the 0 left in
                    ' General_DM.
                    oFeedChemicalComponent.General_DM = 0
                Else
                    ' If General_DM is numeric, ToString() with no argument formats it with the
                    ' current culture, so 0.88 may become "0,88" where the comma is the decimal
                    ' mark. Whether that text parses back to 0.88 or gives NaN depends on how
                    ' CSng1 reads it.
                    oFeedChemicalComponent.General_DM = moGlobalGen.CSng1(.General_DM.ToString())
                End If

                ' General_Forage is stored as a number like the rest; nothing here limits it to a
                ' range.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Forage.ToString())) Then
                    ' A NaN result costs one CSng1 call here, and any other result costs two: one
                    ' for the test and one for the Else. Across all the blocks in this method, the
                    ' parse work for good values is about doubled.
                    oFeedChemicalComponent.General_Forage = 0
                Else
                    ' A source of exactly 0 is not NaN, so it takes this Else branch and is stored
                    ' as the parsed value of "0". A real zero and a NaN therefore reach the same
                    ' stored number by different branches.
                    oFeedChemicalComponent.General_Forage = moGlobalGen.CSng1(.General_Forage.ToString())
                End If


                ' General_NEl_3X is handled like any other General_ member. No unit change or
                ' scaling happens here: 1.72 stays 1.72.
                If Single.IsNaN(moGlobalGen.CSng1(.General_NEl_3X.ToString())) Then
                    ' If reading General_NEl_3X throws, General_Conc through General_Forage are
                    ' already written. Every later member, including all of the Protine_, CHO_ and
                    ' FAT_ groups, is left as it was on entry.
                    oFeedChemicalComponent.General_NEl_3X = 0
                Else
                    oFeedChemicalComponent.General_NEl_3X = moGlobalGen.CSng1(.General_NEl_3X.ToString())
                End If

                ' Traced for a typical value: a source of 3.25 becomes the text "3.25", CSng1
                ' returns 3.25, IsNaN is False, and the Else stores 3.25 in
                ' General_Animal_Protein.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Animal_Protein.ToString())) Then
                    oFeedChemicalComponent.General_Animal_Protein = 0
                Else
                    oFeedChemicalComponent.General_Animal_Protein = moGlobalGen.CSng1(.General_Animal_Protein.ToString())
                End If


                ' General_dStarch2 and General_dStarch7 are two independent members. Neither is
                ' derived from CHO_Starch or from the other in this method.
                If Single.IsNaN(moGlobalGen.CSng1(.General_dStarch2.ToString())) Then
                    ' Only this member is set to 0 on NaN. The method keeps no count of how many
                    ' members fell back to 0, so a caller cannot learn from it how many fields
                    ' failed to parse.
                    oFeedChemicalComponent.General_dStarch2 = 0
                Else
                    oFeedChemicalComponent.General_dStarch2 = moGlobalGen.CSng1(.General_dStarch2.ToString())
                End If

                ' Editing this block, or adding another like it, affects only its own target
                ' member. No later block reads oFeedChemicalComponent before
                ' AssignOptimizeValuestoComposite runs.
                If Single.IsNaN(moGlobalGen.CSng1(.General_dStarch7.ToString())) Then
                    oFeedChemicalComponent.General_dStarch7 = 0
                Else
                    oFeedChemicalComponent.General_dStarch7 = moGlobalGen.CSng1(.General_dStarch7.ToString())
                End If

                ' General_Gosypol is the member name on both classes and is used with that
                ' spelling.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Gosypol.ToString())) Then
                    ' If reading .General_Gosypol throws, every General_ member above this one
                    ' already holds the blend's values. This member and all the ones after it keep
                    ' what the record held on entry.
                    oFeedChemicalComponent.General_Gosypol = 0
                Else
                    oFeedChemicalComponent.General_Gosypol = moGlobalGen.CSng1(.General_Gosypol.ToString())
                End If


                ' The three General_Inputted_ members (NEg, NEm, TDN) are copied as given. Nothing
                ' here recomputes them from other fields, so they can disagree with the
                ' composition members copied below.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Inputted_NEg.ToString())) Then
                    ' A NaN here leaves General_Inputted_NEg at 0. That 0 is what
                    ' AssignOptimizeValuestoComposite finds on the record at the end, unless that
                    ' call sets this member itself.
                    oFeedChemicalComponent.General_Inputted_NEg = 0
                Else
                    oFeedChemicalComponent.General_Inputted_NEg = moGlobalGen.CSng1(.General_Inputted_NEg.ToString())
                End If

                ' General_Inputted_NEm is tested on its own source text. A 0 stored for
                ' General_Inputted_NEg just above does not skip or alter this block.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Inputted_NEm.ToString())) Then
                    oFeedChemicalComponent.General_Inputted_NEm = 0
                Else
                    oFeedChemicalComponent.General_Inputted_NEm = moGlobalGen.CSng1(.General_Inputted_NEm.ToString())
                End If

                ' A source of 72.4 for General_Inputted_TDN is formatted, parsed back and stored
                ' as 72.4. Only a NaN from CSng1 sends it to the 0 branch.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Inputted_TDN.ToString())) Then
                    oFeedChemicalComponent.General_Inputted_TDN = 0
                Else
                    oFeedChemicalComponent.General_Inputted_TDN = moGlobalGen.CSng1(.General_Inputted_TDN.ToString())
                End If

                ' General_Salt is copied independently of Mineral_Sodium and Mineral_Chlorine;
                ' none of these adjusts the others here.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Salt.ToString())) Then
                    ' The NaN test runs on the CSng1 result as a Single. Any text that CSng1 maps
                    ' to an ordinary number rather than NaN is stored as that number, with no
                    ' further check on General_Salt.
                    oFeedChemicalComponent.General_Salt = 0
                Else
                    oFeedChemicalComponent.General_Salt = moGlobalGen.CSng1(.General_Salt.ToString())
                End If

                ' General_TSI gets 0 only when CSng1 returns NaN for its text. A source of 7
                ' passes the test and is stored as 7.
                If Single.IsNaN(moGlobalGen.CSng1(.General_TSI.ToString())) Then
                    oFeedChemicalComponent.General_TSI = 0
                Else
                    oFeedChemicalComponent.General_TSI = moGlobalGen.CSng1(.General_TSI.ToString())
                End If


                ' General_UNDF and Rates_uNDF_For_CHO_C are separate members copied by different
                ' rules. This one goes through the NaN test; the other is assigned directly.
                If Single.IsNaN(moGlobalGen.CSng1(.General_UNDF.ToString())) Then
                    oFeedChemicalComponent.General_UNDF = 0
                Else
                    oFeedChemicalComponent.General_UNDF = moGlobalGen.CSng1(.General_UNDF.ToString())
                End If

                ' General_CP_NPN and General_Urea are copied independently of each other and of
                ' Protine_CP; no check ties them together.
                If Single.IsNaN(moGlobalGen.CSng1(.General_CP_NPN.ToString())) Then
                    ' This block, like every other, counts on CSng1 returning NaN for text it
                    ' cannot read. If CSng1 throws instead, the Catch ends the copy here and the 0
                    ' branch is never used.
                    oFeedChemicalComponent.General_CP_NPN = 0
                Else
                    oFeedChemicalComponent.General_CP_NPN = moGlobalGen.CSng1(.General_CP_NPN.ToString())
                End If

                ' Both CSng1 calls for General_Urea read from the With target, which was evaluated
                ' once on entry. The test and the assignment therefore read the same blend object.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Urea.ToString())) Then
                    oFeedChemicalComponent.General_Urea = 0
                Else
                    oFeedChemicalComponent.General_Urea = moGlobalGen.CSng1(.General_Urea.ToString())
                End If

                ' General_Vegetable_Fat is copied on its own, with no link to FAT_EE or the
                ' fatty-acid members.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Vegetable_Fat.ToString())) Then
                    ' The record is changed in place, so this 0 is already in the caller's object
                    ' while the remaining blocks run. A throw further down does not undo it.
                    oFeedChemicalComponent.General_Vegetable_Fat = 0
                Else
                    oFeedChemicalComponent.General_Vegetable_Fat = moGlobalGen.CSng1(.General_Vegetable_Fat.ToString())
                End If

                ' General_DNDF_X and General_dNDF_In_Vitro_Hours are stored as plain Single
                ' values. A source of 48 arrives as 48, with no rounding or unit change.
                If Single.IsNaN(moGlobalGen.CSng1(.General_DNDF_X.ToString())) Then
                    ' Visual Basic member names are not case-sensitive, so writing General_dNDF_X
                    ' here would bind to the same member as General_DNDF_X. Only the
                    ' dNDF_In_Vitro_Hours member below is a separate name.
                    oFeedChemicalComponent.General_DNDF_X = 0
                Else
                    oFeedChemicalComponent.General_DNDF_X = moGlobalGen.CSng1(.General_DNDF_X.ToString())
                End If

                ' A source of 30.0 is formatted by ToString as "30", not "30.0", and parses back
                ' to 30. Losing the trailing zero in the text has no effect on the stored number.
                If Single.IsNaN(moGlobalGen.CSng1(.General_dNDF_In_Vitro_Hours.ToString())) Then
                    oFeedChemicalComponent.General_dNDF_In_Vitro_Hours = 0
                Else
                    oFeedChemicalComponent.General_dNDF_In_Vitro_Hours = moGlobalGen.CSng1(.General_dNDF_In_Vitro_Hours.ToString())
                End If

                ' The Calibrate_ members are copied like the measured members. A NaN turns into 0,
                ' not into a neutral value such as 1.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Calibrate_Starch.ToString())) Then
                    oFeedChemicalComponent.General_Calibrate_Starch = 0
                Else
                    oFeedChemicalComponent.General_Calibrate_Starch = moGlobalGen.CSng1(.General_Calibrate_Starch.ToString())
                End If

                ' General_Calibrate_Fiber is tested on its own text. A 0 stored for
                ' General_Calibrate_Starch above does not change how this block runs.
                If Single.IsNaN(moGlobalGen.CSng1(.General_Calibrate_Fiber.ToString())) Then
                    oFeedChemicalComponent.General_Calibrate_Fiber = 0
                Else
                    oFeedChemicalComponent.General_Calibrate_Fiber = moGlobalGen.CSng1(.General_Calibrate_Fiber.ToString())
                End If

                ' General_GPN and General_FPN are the last General_ members. If either throws, the
                ' whole Protine_ group and everything after it stay as they were on entry.
                If Single.IsNaN(moGlobalGen.CSng1(.General_GPN.ToString())) Then
                    oFeedChemicalComponent.General_GPN = 0
                Else
                    oFeedChemicalComponent.General_GPN = moGlobalGen.CSng1(.General_GPN.ToString())
                End If

                ' A General_FPN of 0.25 gives the text "0.25" and is stored as 0.25.
                If Single.IsNaN(moGlobalGen.CSng1(.General_FPN.ToString())) Then
                    oFeedChemicalComponent.General_FPN = 0
                Else
                    oFeedChemicalComponent.General_FPN = moGlobalGen.CSng1(.General_FPN.ToString())
                End If


                ' These member names use the Protine_ spelling on both sides, so a search for
                ' Protein_ will not find this group. Each member is copied with the NaN-to-zero
                ' rule, with no check that the parts fit within Protine_CP.
                If Single.IsNaN(moGlobalGen.CSng1(.Protine_ADIP.ToString())) Then
                    oFeedChemicalComponent.Protine_ADIP = 0
                Else
                    oFeedChemicalComponent.Protine_ADIP = moGlobalGen.CSng1(.Protine_ADIP.ToString())
                End If

                ' Protine_CP is taken from the blend as given, not rebuilt from the protein
                ' members copied around it.
                If Single.IsNaN(moGlobalGen.CSng1(.Protine_CP.ToString())) Then
                    ' A NaN Protine_CP stores 0 while the other Protine_ members keep their parsed
                    ' values. The record can then hold, for instance, Protine_SP = 35 beside
                    ' Protine_CP = 0.
                    oFeedChemicalComponent.Protine_CP = 0
                Else
                    oFeedChemicalComponent.Protine_CP = moGlobalGen.CSng1(.Protine_CP.ToString())
                End If

                ' If CSng1 returns NaN for culture-formatted text such as "4,2", Protine_NDIPCP is
                ' stored as 0, even though the blend held a real value.
                If Single.IsNaN(moGlobalGen.CSng1(.Protine_NDIPCP.ToString())) Then
                    oFeedChemicalComponent.Protine_NDIPCP = 0
                Else
                    oFeedChemicalComponent.Protine_NDIPCP = moGlobalGen.CSng1(.Protine_NDIPCP.ToString())
                End If

                ' A Protine_NH3 of 0.5 is stored as 0.5. The block does not express it relative to
                ' Protine_CP or change it to another basis.
                If Single.IsNaN(moGlobalGen.CSng1(.Protine_NH3.ToString())) Then
                    oFeedChemicalComponent.Protine_NH3 = 0
                Else
                    oFeedChemicalComponent.Protine_NH3 = moGlobalGen.CSng1(.Protine_NH3.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Protine_SP.ToString())) Then
                    oFeedChemicalComponent.Protine_SP = 0
                Else
                    oFeedChemicalComponent.Protine_SP = moGlobalGen.CSng1(.Protine_SP.ToString())
                End If


                ' Protine_RUP is the last Protine_ block. A blend with a Protine_RUP of 40 and a
                ' Protine_CP of 18 passes both numbers on unchanged, because no ratio or share is
                ' formed here.
                If Single.IsNaN(moGlobalGen.CSng1(.Protine_RUP.ToString())) Then
                    oFeedChemicalComponent.Protine_RUP = 0
                Else
                    oFeedChemicalComponent.Protine_RUP = moGlobalGen.CSng1(.Protine_RUP.ToString())
                End If


                ' The CHO_ group is copied member by member and no total is formed. A blend whose
                ' parts add up to more than CHO_NFC or CHO_NDF is passed on as it is.
                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Acetic.ToString())) Then
                    oFeedChemicalComponent.CHO_Acetic = 0
                Else
                    oFeedChemicalComponent.CHO_Acetic = moGlobalGen.CSng1(.CHO_Acetic.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_ADF.ToString())) Then
                    oFeedChemicalComponent.CHO_ADF = 0
                Else
                    oFeedChemicalComponent.CHO_ADF = moGlobalGen.CSng1(.CHO_ADF.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_ASH.ToString())) Then
                    oFeedChemicalComponent.CHO_ASH = 0
                Else
                    oFeedChemicalComponent.CHO_ASH = moGlobalGen.CSng1(.CHO_ASH.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Butyric.ToString())) Then
                    oFeedChemicalComponent.CHO_Butyric = 0
                Else
                    oFeedChemicalComponent.CHO_Butyric = moGlobalGen.CSng1(.CHO_Butyric.ToString())
                End If

                ' A CHO_Lactic of 4.5 becomes the text "4.5", parses to 4.5 and is stored. The
                ' neighbouring CHO_Butyric and CHO_Lignin_DM blocks play no part in this test.
                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Lactic.ToString())) Then
                    oFeedChemicalComponent.CHO_Lactic = 0
                Else
                    oFeedChemicalComponent.CHO_Lactic = moGlobalGen.CSng1(.CHO_Lactic.ToString())
                End If

                ' The _DM ending is part of the member name on both sides. This block does not
                ' multiply or divide by General_DM or by any other member.
                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Lignin_DM.ToString())) Then
                    oFeedChemicalComponent.CHO_Lignin_DM = 0
                Else
                    oFeedChemicalComponent.CHO_Lignin_DM = moGlobalGen.CSng1(.CHO_Lignin_DM.ToString())
                End If

                ' If CHO_NDF parses to NaN, it is stored as 0. CHO_peNDF two blocks later can
                ' still receive a value such as 22 from the blend.
                If Single.IsNaN(moGlobalGen.CSng1(.CHO_NDF.ToString())) Then
                    oFeedChemicalComponent.CHO_NDF = 0
                Else
                    oFeedChemicalComponent.CHO_NDF = moGlobalGen.CSng1(.CHO_NDF.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Other_OAs.ToString())) Then
                    oFeedChemicalComponent.CHO_Other_OAs = 0
                Else
                    oFeedChemicalComponent.CHO_Other_OAs = moGlobalGen.CSng1(.CHO_Other_OAs.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_peNDF.ToString())) Then
                    oFeedChemicalComponent.CHO_peNDF = 0
                Else
                    oFeedChemicalComponent.CHO_peNDF = moGlobalGen.CSng1(.CHO_peNDF.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Propionic.ToString())) Then
                    oFeedChemicalComponent.CHO_Propionic = 0
                Else
                    oFeedChemicalComponent.CHO_Propionic = moGlobalGen.CSng1(.CHO_Propionic.ToString())
                End If

                ' CHO_Starch here and General_Calibrate_Starch earlier are separate members. A
                ' value of 28 here says nothing about the calibration member, and neither block
                ' reads the other.
                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Starch.ToString())) Then
                    oFeedChemicalComponent.CHO_Starch = 0
                Else
                    oFeedChemicalComponent.CHO_Starch = moGlobalGen.CSng1(.CHO_Starch.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Sugar.ToString())) Then
                    oFeedChemicalComponent.CHO_Sugar = 0
                Else
                    oFeedChemicalComponent.CHO_Sugar = moGlobalGen.CSng1(.CHO_Sugar.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.CHO_Soluble_Fiber.ToString())) Then
                    oFeedChemicalComponent.CHO_Soluble_Fiber = 0
                Else
                    oFeedChemicalComponent.CHO_Soluble_Fiber = moGlobalGen.CSng1(.CHO_Soluble_Fiber.ToString())
                End If

                ' CHO_NFC is copied from the source, not recomputed here from the other CHO_
                ' members.
                If Single.IsNaN(moGlobalGen.CSng1(.CHO_NFC.ToString())) Then
                    ' A NaN CHO_NFC becomes 0 even when CHO_Starch and CHO_Sugar above hold, say,
                    ' 28 and 5. The record then shows those parts beside a CHO_NFC of 0.
                    oFeedChemicalComponent.CHO_NFC = 0
                Else
                    oFeedChemicalComponent.CHO_NFC = moGlobalGen.CSng1(.CHO_NFC.ToString())
                End If

                ' The FAT_ fatty-acid members are copied one at a time. Nothing checks that C12_0
                ' through C18_4, DHA, EPA and DPA add up to FAT_TFA_EE or FAT_EE.
                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C12_0.ToString())) Then
                    ' The FAT_ member names end in suffixes such as C12_0, and the IDFA_ members
                    ' below use the same suffixes. FAT_C12_0 pairs by name with IDFA_C12_0, but
                    ' each is copied by its own block.
                    oFeedChemicalComponent.FAT_C12_0 = 0
                Else
                    oFeedChemicalComponent.FAT_C12_0 = moGlobalGen.CSng1(.FAT_C12_0.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C14_0.ToString())) Then
                    oFeedChemicalComponent.FAT_C14_0 = 0
                Else
                    oFeedChemicalComponent.FAT_C14_0 = moGlobalGen.CSng1(.FAT_C14_0.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C16_0.ToString())) Then
                    oFeedChemicalComponent.FAT_C16_0 = 0
                Else
                    oFeedChemicalComponent.FAT_C16_0 = moGlobalGen.CSng1(.FAT_C16_0.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C16_1.ToString())) Then
                    oFeedChemicalComponent.FAT_C16_1 = 0
                Else
                    oFeedChemicalComponent.FAT_C16_1 = moGlobalGen.CSng1(.FAT_C16_1.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C18_0.ToString())) Then
                    oFeedChemicalComponent.FAT_C18_0 = 0
                Else
                    oFeedChemicalComponent.FAT_C18_0 = moGlobalGen.CSng1(.FAT_C18_0.ToString())
                End If

                ' Here C18_1_Trans is copied before C18_1_Cis, while the IDFA_ group copies Cis
                ' first. No block reads the target, so the order has no effect.
                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C18_1_Trans.ToString())) Then
                    oFeedChemicalComponent.FAT_C18_1_Trans = 0
                Else
                    oFeedChemicalComponent.FAT_C18_1_Trans = moGlobalGen.CSng1(.FAT_C18_1_Trans.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C18_1_Cis.ToString())) Then
                    oFeedChemicalComponent.FAT_C18_1_Cis = 0
                Else
                    oFeedChemicalComponent.FAT_C18_1_Cis = moGlobalGen.CSng1(.FAT_C18_1_Cis.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C18_2.ToString())) Then
                    oFeedChemicalComponent.FAT_C18_2 = 0
                Else
                    oFeedChemicalComponent.FAT_C18_2 = moGlobalGen.CSng1(.FAT_C18_2.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C18_3.ToString())) Then
                    oFeedChemicalComponent.FAT_C18_3 = 0
                Else
                    oFeedChemicalComponent.FAT_C18_3 = moGlobalGen.CSng1(.FAT_C18_3.ToString())
                End If

                ' FAT_EE is taken from the blend as given; it is not recomputed from the
                ' fatty-acid members around it.
                If Single.IsNaN(moGlobalGen.CSng1(.FAT_EE.ToString())) Then
                    oFeedChemicalComponent.FAT_EE = 0
                Else
                    oFeedChemicalComponent.FAT_EE = moGlobalGen.CSng1(.FAT_EE.ToString())
                End If

                ' A throw while reading FAT_Glycerol leaves the General_, Protine_ and CHO_
                ' members and the FAT_ members before it written. FAT_Glycerol and everything
                ' after it are left unchanged.
                If Single.IsNaN(moGlobalGen.CSng1(.FAT_Glycerol.ToString())) Then
                    oFeedChemicalComponent.FAT_Glycerol = 0
                Else
                    oFeedChemicalComponent.FAT_Glycerol = moGlobalGen.CSng1(.FAT_Glycerol.ToString())
                End If

                ' FAT_Other_Lipid has an underscore between Other and Lipid, while
                ' IDFA_OtherLipid_ID further down has none. They are different members, and a
                ' search for one name will not find the other.
                If Single.IsNaN(moGlobalGen.CSng1(.FAT_Other_Lipid.ToString())) Then
                    oFeedChemicalComponent.FAT_Other_Lipid = 0
                Else
                    oFeedChemicalComponent.FAT_Other_Lipid = moGlobalGen.CSng1(.FAT_Other_Lipid.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_TFA_EE.ToString())) Then
                    oFeedChemicalComponent.FAT_TFA_EE = 0
                Else
                    oFeedChemicalComponent.FAT_TFA_EE = moGlobalGen.CSng1(.FAT_TFA_EE.ToString())
                End If

                ' FAT_DHA, FAT_EPA, FAT_C18_4 and FAT_DPA each have an IDFA_ member ending in _ID
                ' further down. The two sets are copied separately, and a value in one does not
                ' fill the other.
                If Single.IsNaN(moGlobalGen.CSng1(.FAT_DHA.ToString())) Then
                    oFeedChemicalComponent.FAT_DHA = 0
                Else
                    oFeedChemicalComponent.FAT_DHA = moGlobalGen.CSng1(.FAT_DHA.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_EPA.ToString())) Then
                    oFeedChemicalComponent.FAT_EPA = 0
                Else
                    oFeedChemicalComponent.FAT_EPA = moGlobalGen.CSng1(.FAT_EPA.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_C18_4.ToString())) Then
                    oFeedChemicalComponent.FAT_C18_4 = 0
                Else
                    oFeedChemicalComponent.FAT_C18_4 = moGlobalGen.CSng1(.FAT_C18_4.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.FAT_DPA.ToString())) Then
                    oFeedChemicalComponent.FAT_DPA = 0
                Else
                    oFeedChemicalComponent.FAT_DPA = moGlobalGen.CSng1(.FAT_DPA.ToString())
                End If

                ' The Rates_ kd members are copied with no bound. A zero or negative rate, such as
                ' -0.02, is stored as given; only NaN is replaced.
                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_A1_kd.ToString())) Then
                    ' Rates_CHO_A1_kd through Rates_CHO_C_kd are eight separate blocks, one for
                    ' each of A1 to A4, B1 to B3 and C. Each member is set to 0 only by its own
                    ' NaN.
                    oFeedChemicalComponent.Rates_CHO_A1_kd = 0
                Else
                    ' A rate of 0.15 is stored as 0.15. The Else does not divide by 100 or rescale
                    ' the value in any other way.
                    oFeedChemicalComponent.Rates_CHO_A1_kd = moGlobalGen.CSng1(.Rates_CHO_A1_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_A2_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_CHO_A2_kd = 0
                Else
                    oFeedChemicalComponent.Rates_CHO_A2_kd = moGlobalGen.CSng1(.Rates_CHO_A2_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_A3_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_CHO_A3_kd = 0
                Else
                    oFeedChemicalComponent.Rates_CHO_A3_kd = moGlobalGen.CSng1(.Rates_CHO_A3_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_A4_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_CHO_A4_kd = 0
                Else
                    oFeedChemicalComponent.Rates_CHO_A4_kd = moGlobalGen.CSng1(.Rates_CHO_A4_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_B1_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_CHO_B1_kd = 0
                Else
                    oFeedChemicalComponent.Rates_CHO_B1_kd = moGlobalGen.CSng1(.Rates_CHO_B1_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_B2_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_CHO_B2_kd = 0
                Else
                    oFeedChemicalComponent.Rates_CHO_B2_kd = moGlobalGen.CSng1(.Rates_CHO_B2_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_B3_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_CHO_B3_kd = 0
                Else
                    oFeedChemicalComponent.Rates_CHO_B3_kd = moGlobalGen.CSng1(.Rates_CHO_B3_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_CHO_C_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_CHO_C_kd = 0
                Else
                    oFeedChemicalComponent.Rates_CHO_C_kd = moGlobalGen.CSng1(.Rates_CHO_C_kd.ToString())
                End If


                ' The PRT_ rate members sit beside the CHO_ ones but are independent; no rate is
                ' copied from another.
                If Single.IsNaN(moGlobalGen.CSng1(.Rates_PRT_A_kd.ToString())) Then
                    ' Five Rates_PRT_ blocks follow, for A, B1, B2, B3 and C. There is no A1 to A4
                    ' split on this side.
                    oFeedChemicalComponent.Rates_PRT_A_kd = 0
                Else
                    oFeedChemicalComponent.Rates_PRT_A_kd = moGlobalGen.CSng1(.Rates_PRT_A_kd.ToString())
                End If

                ' A Rates_PRT_B1_kd of 0.12 is stored as 0.12. A source of 1.2 would be stored as
                ' 1.2, with no check on its size.
                If Single.IsNaN(moGlobalGen.CSng1(.Rates_PRT_B1_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_PRT_B1_kd = 0
                Else
                    oFeedChemicalComponent.Rates_PRT_B1_kd = moGlobalGen.CSng1(.Rates_PRT_B1_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_PRT_B2_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_PRT_B2_kd = 0
                Else
                    oFeedChemicalComponent.Rates_PRT_B2_kd = moGlobalGen.CSng1(.Rates_PRT_B2_kd.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_PRT_B3_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_PRT_B3_kd = 0
                Else
                    oFeedChemicalComponent.Rates_PRT_B3_kd = moGlobalGen.CSng1(.Rates_PRT_B3_kd.ToString())
                End If


                ' If Rates_PRT_C_kd throws, the direct assignments to Rates_uNDF_For_CHO_C and
                ' Rates_Use_UN_Ross below are skipped too, along with every block after them.
                If Single.IsNaN(moGlobalGen.CSng1(.Rates_PRT_C_kd.ToString())) Then
                    oFeedChemicalComponent.Rates_PRT_C_kd = 0
                Else
                    oFeedChemicalComponent.Rates_PRT_C_kd = moGlobalGen.CSng1(.Rates_PRT_C_kd.ToString())
                End If

                ' Rates_uNDF_For_CHO_C is assigned straight from the source, with no ToString, no
                ' CSng1 and no NaN test. If both members are Single, a NaN in the source reaches
                ' the record unchanged. With Option Strict Off, any type difference between the
                ' two members is converted implicitly at this assignment.
                oFeedChemicalComponent.Rates_uNDF_For_CHO_C = .Rates_uNDF_For_CHO_C


                ' The dNDF members for 12, 30, 120 and 240 HR come here, and 72HR comes after the
                ' Ross members. No block reads from oFeedChemicalComponent, so this order changes
                ' nothing.
                If Single.IsNaN(moGlobalGen.CSng1(.Rates_dNDF_12HR.ToString())) Then
                    ' A Rates_dNDF_12HR of 35 stays 35. The number in the member name is never
                    ' used in a calculation; it only tells the dNDF members apart.
                    oFeedChemicalComponent.Rates_dNDF_12HR = 0
                Else
                    oFeedChemicalComponent.Rates_dNDF_12HR = moGlobalGen.CSng1(.Rates_dNDF_12HR.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Rates_dNDF_30HR.ToString())) Then
                    oFeedChemicalComponent.Rates_dNDF_30HR = 0
                Else
                    oFeedChemicalComponent.Rates_dNDF_30HR = moGlobalGen.CSng1(.Rates_dNDF_30HR.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_dNDF_120HR.ToString())) Then
                    oFeedChemicalComponent.Rates_dNDF_120HR = 0
                Else
                    oFeedChemicalComponent.Rates_dNDF_120HR = moGlobalGen.CSng1(.Rates_dNDF_120HR.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_dNDF_240HR.ToString())) Then
                    oFeedChemicalComponent.Rates_dNDF_240HR = 0
                Else
                    oFeedChemicalComponent.Rates_dNDF_240HR = moGlobalGen.CSng1(.Rates_dNDF_240HR.ToString())
                End If

                ' Rates_Use_UN_Ross is also assigned directly, with no conversion or NaN test. It
                ' and Rates_uNDF_For_CHO_C are the only two members copied this way.
                oFeedChemicalComponent.Rates_Use_UN_Ross = .Rates_Use_UN_Ross

                ' Rates_RUN_Ross and Rates_IUN_Ross are stored whatever value Rates_Use_UN_Ross
                ' holds. Nothing in this method clears them or makes them depend on it.
                If Single.IsNaN(moGlobalGen.CSng1(.Rates_RUN_Ross.ToString())) Then
                    oFeedChemicalComponent.Rates_RUN_Ross = 0
                Else
                    oFeedChemicalComponent.Rates_RUN_Ross = moGlobalGen.CSng1(.Rates_RUN_Ross.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Rates_IUN_Ross.ToString())) Then
                    oFeedChemicalComponent.Rates_IUN_Ross = 0
                Else
                    oFeedChemicalComponent.Rates_IUN_Ross = moGlobalGen.CSng1(.Rates_IUN_Ross.ToString())
                End If

                ' Rates_dNDF_72HR is set apart from the other dNDF members only by position; it
                ' follows the same NaN-to-zero rule.
                If Single.IsNaN(moGlobalGen.CSng1(.Rates_dNDF_72HR.ToString())) Then
                    oFeedChemicalComponent.Rates_dNDF_72HR = 0
                Else
                    oFeedChemicalComponent.Rates_dNDF_72HR = moGlobalGen.CSng1(.Rates_dNDF_72HR.ToString())
                End If


                ' The IDS_ members use the same CHO_ and PRT_ letter set as the Rates_ kd members,
                ' one for each. Each side of a pair is copied independently, and one can be 0
                ' while the other holds a value.
                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_A1_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_A1_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_A1_ID = moGlobalGen.CSng1(.IDS_CHO_A1_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_A2_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_A2_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_A2_ID = moGlobalGen.CSng1(.IDS_CHO_A2_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_A3_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_A3_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_A3_ID = moGlobalGen.CSng1(.IDS_CHO_A3_ID.ToString())
                End If


                ' An IDS_CHO_A4_ID of 100 is stored as 100, and one of 0.9 is stored as 0.9. The
                ' code does not treat either as a percentage or fraction or convert between the
                ' two.
                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_A4_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_A4_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_A4_ID = moGlobalGen.CSng1(.IDS_CHO_A4_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_B1_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_B1_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_B1_ID = moGlobalGen.CSng1(.IDS_CHO_B1_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_B2_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_B2_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_B2_ID = moGlobalGen.CSng1(.IDS_CHO_B2_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_B3_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_B3_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_B3_ID = moGlobalGen.CSng1(.IDS_CHO_B3_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_CHO_C_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_CHO_C_ID = 0
                Else
                    oFeedChemicalComponent.IDS_CHO_C_ID = moGlobalGen.CSng1(.IDS_CHO_C_ID.ToString())
                End If


                ' If the conversion for any IDS_CHO_ member above throws, none of the IDS_PRT_ or
                ' IDFA_ members, or any later group, is written.
                If Single.IsNaN(moGlobalGen.CSng1(.IDS_PRT_A_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_PRT_A_ID = 0
                Else
                    oFeedChemicalComponent.IDS_PRT_A_ID = moGlobalGen.CSng1(.IDS_PRT_A_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_PRT_B1_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_PRT_B1_ID = 0
                Else
                    oFeedChemicalComponent.IDS_PRT_B1_ID = moGlobalGen.CSng1(.IDS_PRT_B1_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_PRT_B2_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_PRT_B2_ID = 0
                Else
                    oFeedChemicalComponent.IDS_PRT_B2_ID = moGlobalGen.CSng1(.IDS_PRT_B2_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_PRT_B3_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_PRT_B3_ID = 0
                Else
                    oFeedChemicalComponent.IDS_PRT_B3_ID = moGlobalGen.CSng1(.IDS_PRT_B3_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDS_PRT_C_ID.ToString())) Then
                    oFeedChemicalComponent.IDS_PRT_C_ID = 0
                Else
                    oFeedChemicalComponent.IDS_PRT_C_ID = moGlobalGen.CSng1(.IDS_PRT_C_ID.ToString())
                End If

                ' The IDFA_ members are copied with the same rule. IDFA_FAT, IDFA_Ash and
                ' IDFA_Lipolysis_Rate are not derived from the FAT_ or CHO_ASH members here.
                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C12_0.ToString())) Then
                    oFeedChemicalComponent.IDFA_C12_0 = 0
                Else
                    oFeedChemicalComponent.IDFA_C12_0 = moGlobalGen.CSng1(.IDFA_C12_0.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C14_0.ToString())) Then
                    oFeedChemicalComponent.IDFA_C14_0 = 0
                Else
                    oFeedChemicalComponent.IDFA_C14_0 = moGlobalGen.CSng1(.IDFA_C14_0.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C16_0.ToString())) Then
                    oFeedChemicalComponent.IDFA_C16_0 = 0
                Else
                    oFeedChemicalComponent.IDFA_C16_0 = moGlobalGen.CSng1(.IDFA_C16_0.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C16_1.ToString())) Then
                    oFeedChemicalComponent.IDFA_C16_1 = 0
                Else
                    oFeedChemicalComponent.IDFA_C16_1 = moGlobalGen.CSng1(.IDFA_C16_1.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C18_0.ToString())) Then
                    oFeedChemicalComponent.IDFA_C18_0 = 0
                Else
                    oFeedChemicalComponent.IDFA_C18_0 = moGlobalGen.CSng1(.IDFA_C18_0.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C18_1_Cis.ToString())) Then
                    oFeedChemicalComponent.IDFA_C18_1_Cis = 0
                Else
                    oFeedChemicalComponent.IDFA_C18_1_Cis = moGlobalGen.CSng1(.IDFA_C18_1_Cis.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C18_1_Trans.ToString())) Then
                    oFeedChemicalComponent.IDFA_C18_1_Trans = 0
                Else
                    oFeedChemicalComponent.IDFA_C18_1_Trans = moGlobalGen.CSng1(.IDFA_C18_1_Trans.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C18_2.ToString())) Then
                    oFeedChemicalComponent.IDFA_C18_2 = 0
                Else
                    oFeedChemicalComponent.IDFA_C18_2 = moGlobalGen.CSng1(.IDFA_C18_2.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C18_3.ToString())) Then
                    oFeedChemicalComponent.IDFA_C18_3 = 0
                Else
                    oFeedChemicalComponent.IDFA_C18_3 = moGlobalGen.CSng1(.IDFA_C18_3.ToString())
                End If

                ' IDFA_FAT is copied among the fatty-acid members but takes nothing from them. A
                ' value of 3.5 here stays 3.5 whatever IDFA_C18_3 holds.
                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_FAT.ToString())) Then
                    oFeedChemicalComponent.IDFA_FAT = 0
                Else
                    oFeedChemicalComponent.IDFA_FAT = moGlobalGen.CSng1(.IDFA_FAT.ToString())
                End If

                ' A source of 0.1 for IDFA_Lipolysis_Rate is stored as 0.1. No bound keeps this
                ' member within any range.
                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_Lipolysis_Rate.ToString())) Then
                    oFeedChemicalComponent.IDFA_Lipolysis_Rate = 0
                Else
                    oFeedChemicalComponent.IDFA_Lipolysis_Rate = moGlobalGen.CSng1(.IDFA_Lipolysis_Rate.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_OtherLipid_ID.ToString())) Then
                    oFeedChemicalComponent.IDFA_OtherLipid_ID = 0
                Else
                    oFeedChemicalComponent.IDFA_OtherLipid_ID = moGlobalGen.CSng1(.IDFA_OtherLipid_ID.ToString())
                End If

                ' A NaN IDFA_Adj_Factor is stored as 0 like every other field, not as 1. A factor
                ' that fails to parse therefore ends up as 0 in the record.
                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_Adj_Factor.ToString())) Then
                    oFeedChemicalComponent.IDFA_Adj_Factor = 0
                Else
                    oFeedChemicalComponent.IDFA_Adj_Factor = moGlobalGen.CSng1(.IDFA_Adj_Factor.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_Ash.ToString())) Then
                    oFeedChemicalComponent.IDFA_Ash = 0
                Else
                    oFeedChemicalComponent.IDFA_Ash = moGlobalGen.CSng1(.IDFA_Ash.ToString())
                End If

                ' These _ID members for C18_4, DHA, DPA and EPA match the FAT_ members above.
                ' Either side can be 0 while the other holds a value.
                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_C18_4_ID.ToString())) Then
                    oFeedChemicalComponent.IDFA_C18_4_ID = 0
                Else
                    oFeedChemicalComponent.IDFA_C18_4_ID = moGlobalGen.CSng1(.IDFA_C18_4_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_DHA_ID.ToString())) Then
                    oFeedChemicalComponent.IDFA_DHA_ID = 0
                Else
                    oFeedChemicalComponent.IDFA_DHA_ID = moGlobalGen.CSng1(.IDFA_DHA_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_DPA_ID.ToString())) Then
                    oFeedChemicalComponent.IDFA_DPA_ID = 0
                Else
                    oFeedChemicalComponent.IDFA_DPA_ID = moGlobalGen.CSng1(.IDFA_DPA_ID.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.IDFA_EPA_ID.ToString())) Then
                    oFeedChemicalComponent.IDFA_EPA_ID = 0
                Else
                    oFeedChemicalComponent.IDFA_EPA_ID = moGlobalGen.CSng1(.IDFA_EPA_ID.ToString())
                End If

                ' The Mineral_ members are copied one by one with no unit change: 0.65 stays 0.65.
                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Calcium.ToString())) Then
                    oFeedChemicalComponent.Mineral_Calcium = 0
                Else
                    oFeedChemicalComponent.Mineral_Calcium = moGlobalGen.CSng1(.Mineral_Calcium.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Chlorine.ToString())) Then
                    oFeedChemicalComponent.Mineral_Chlorine = 0
                Else
                    oFeedChemicalComponent.Mineral_Chlorine = moGlobalGen.CSng1(.Mineral_Chlorine.ToString())
                End If

                ' Mineral_Cobolt is the member name on both classes and is used with that
                ' spelling. A search for Cobalt finds Vit_Organic_Cobalt but not this member.
                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Cobolt.ToString())) Then
                    oFeedChemicalComponent.Mineral_Cobolt = 0
                Else
                    oFeedChemicalComponent.Mineral_Cobolt = moGlobalGen.CSng1(.Mineral_Cobolt.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Copper.ToString())) Then
                    oFeedChemicalComponent.Mineral_Copper = 0
                Else
                    oFeedChemicalComponent.Mineral_Copper = moGlobalGen.CSng1(.Mineral_Copper.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Iodine.ToString())) Then
                    oFeedChemicalComponent.Mineral_Iodine = 0
                Else
                    oFeedChemicalComponent.Mineral_Iodine = moGlobalGen.CSng1(.Mineral_Iodine.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Iron.ToString())) Then
                    oFeedChemicalComponent.Mineral_Iron = 0
                Else
                    oFeedChemicalComponent.Mineral_Iron = moGlobalGen.CSng1(.Mineral_Iron.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Magnesium.ToString())) Then
                    oFeedChemicalComponent.Mineral_Magnesium = 0
                Else
                    oFeedChemicalComponent.Mineral_Magnesium = moGlobalGen.CSng1(.Mineral_Magnesium.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Manganese.ToString())) Then
                    oFeedChemicalComponent.Mineral_Manganese = 0
                Else
                    oFeedChemicalComponent.Mineral_Manganese = moGlobalGen.CSng1(.Mineral_Manganese.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Phosphorus.ToString())) Then
                    oFeedChemicalComponent.Mineral_Phosphorus = 0
                Else
                    oFeedChemicalComponent.Mineral_Phosphorus = moGlobalGen.CSng1(.Mineral_Phosphorus.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Potassium.ToString())) Then
                    oFeedChemicalComponent.Mineral_Potassium = 0
                Else
                    oFeedChemicalComponent.Mineral_Potassium = moGlobalGen.CSng1(.Mineral_Potassium.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Selenium.ToString())) Then
                    oFeedChemicalComponent.Mineral_Selenium = 0
                Else
                    oFeedChemicalComponent.Mineral_Selenium = moGlobalGen.CSng1(.Mineral_Selenium.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Sodium.ToString())) Then
                    oFeedChemicalComponent.Mineral_Sodium = 0
                Else
                    oFeedChemicalComponent.Mineral_Sodium = moGlobalGen.CSng1(.Mineral_Sodium.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Sulfur.ToString())) Then
                    oFeedChemicalComponent.Mineral_Sulfur = 0
                Else
                    oFeedChemicalComponent.Mineral_Sulfur = moGlobalGen.CSng1(.Mineral_Sulfur.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Zinc.ToString())) Then
                    oFeedChemicalComponent.Mineral_Zinc = 0
                Else
                    oFeedChemicalComponent.Mineral_Zinc = moGlobalGen.CSng1(.Mineral_Zinc.ToString())
                End If

                ' Mineral_Molybdenum comes after Mineral_Zinc rather than in alphabetical order.
                ' Each block writes only its own member, so the order of the Mineral_ blocks does
                ' not change the result.
                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Molybdenum.ToString())) Then
                    oFeedChemicalComponent.Mineral_Molybdenum = 0
                Else
                    oFeedChemicalComponent.Mineral_Molybdenum = moGlobalGen.CSng1(.Mineral_Molybdenum.ToString())
                End If

                ' Mineral_Organic_Fe and Mineral_P_avail are separate members. They are not
                ' computed from Mineral_Iron or Mineral_Phosphorus in this method.
                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_Organic_Fe.ToString())) Then
                    oFeedChemicalComponent.Mineral_Organic_Fe = 0
                Else
                    oFeedChemicalComponent.Mineral_Organic_Fe = moGlobalGen.CSng1(.Mineral_Organic_Fe.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mineral_P_avail.ToString())) Then
                    oFeedChemicalComponent.Mineral_P_avail = 0
                Else
                    oFeedChemicalComponent.Mineral_P_avail = moGlobalGen.CSng1(.Mineral_P_avail.ToString())
                End If

                ' The short AA_ codes, ARG to VAL, and the longer names further down are separate
                ' members, each copied on its own.
                If Single.IsNaN(moGlobalGen.CSng1(.AA_ARG.ToString())) Then
                    oFeedChemicalComponent.AA_ARG = 0
                Else
                    oFeedChemicalComponent.AA_ARG = moGlobalGen.CSng1(.AA_ARG.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_HIS.ToString())) Then
                    oFeedChemicalComponent.AA_HIS = 0
                Else
                    oFeedChemicalComponent.AA_HIS = moGlobalGen.CSng1(.AA_HIS).ToString()
                End If

                ' An AA_ILE of 4.7 becomes the text "4.7", parses back to 4.7 and is stored.
                If Single.IsNaN(moGlobalGen.CSng1(.AA_ILE.ToString())) Then
                    oFeedChemicalComponent.AA_ILE = 0
                Else
                    oFeedChemicalComponent.AA_ILE = moGlobalGen.CSng1(.AA_ILE.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_LEU.ToString())) Then
                    oFeedChemicalComponent.AA_LEU = 0
                Else
                    oFeedChemicalComponent.AA_LEU = moGlobalGen.CSng1(.AA_LEU.ToString())
                End If

                ' If AA_LYS cannot be read, every group down to Mineral_P_avail and the members
                ' AA_ARG through AA_LEU are already written. AA_LYS and everything after it keep
                ' their values from before the call.
                If Single.IsNaN(moGlobalGen.CSng1(.AA_LYS.ToString())) Then
                    oFeedChemicalComponent.AA_LYS = 0
                Else
                    oFeedChemicalComponent.AA_LYS = moGlobalGen.CSng1(.AA_LYS.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_MET.ToString())) Then
                    oFeedChemicalComponent.AA_MET = 0
                Else
                    oFeedChemicalComponent.AA_MET = moGlobalGen.CSng1(.AA_MET.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_PHE.ToString())) Then
                    oFeedChemicalComponent.AA_PHE = 0
                Else
                    oFeedChemicalComponent.AA_PHE = moGlobalGen.CSng1(.AA_PHE.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_THR.ToString())) Then
                    oFeedChemicalComponent.AA_THR = 0
                Else
                    oFeedChemicalComponent.AA_THR = moGlobalGen.CSng1(.AA_THR.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_TRP.ToString())) Then
                    oFeedChemicalComponent.AA_TRP = 0
                Else
                    oFeedChemicalComponent.AA_TRP = moGlobalGen.CSng1(.AA_TRP.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_VAL.ToString())) Then
                    oFeedChemicalComponent.AA_VAL = 0
                Else
                    oFeedChemicalComponent.AA_VAL = moGlobalGen.CSng1(.AA_VAL.ToString())
                End If


                ' AA_Leucine, AA_Isoleucine and AA_Valine are copied separately from AA_LEU,
                ' AA_ILE and AA_VAL. Nothing here keeps each pair equal, so the record can hold
                ' different numbers in the two members of a pair.
                If Single.IsNaN(moGlobalGen.CSng1(.AA_Leucine.ToString())) Then
                    oFeedChemicalComponent.AA_Leucine = 0
                Else
                    oFeedChemicalComponent.AA_Leucine = moGlobalGen.CSng1(.AA_Leucine.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_Isoleucine.ToString())) Then
                    oFeedChemicalComponent.AA_Isoleucine = 0
                Else
                    oFeedChemicalComponent.AA_Isoleucine = moGlobalGen.CSng1(.AA_Isoleucine.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.AA_Valine.ToString())) Then
                    oFeedChemicalComponent.AA_Valine = 0
                Else
                    oFeedChemicalComponent.AA_Valine = moGlobalGen.CSng1(.AA_Valine.ToString())
                End If


                ' The BioAvails_ members are copied independently of the Mineral_ and Vit_
                ' members. A 0 here, whether a real zero or a NaN, leaves the matching content
                ' member unchanged.
                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_I.ToString())) Then
                    oFeedChemicalComponent.BioAvails_I = 0
                Else
                    oFeedChemicalComponent.BioAvails_I = moGlobalGen.CSng1(.BioAvails_I.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_P.ToString())) Then
                    oFeedChemicalComponent.BioAvails_P = 0
                Else
                    oFeedChemicalComponent.BioAvails_P = moGlobalGen.CSng1(.BioAvails_P.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_S.ToString())) Then
                    oFeedChemicalComponent.BioAvails_S = 0
                Else
                    oFeedChemicalComponent.BioAvails_S = moGlobalGen.CSng1(.BioAvails_S.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_K.ToString())) Then
                    oFeedChemicalComponent.BioAvails_K = 0
                Else
                    oFeedChemicalComponent.BioAvails_K = moGlobalGen.CSng1(.BioAvails_K.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_Mg.ToString())) Then
                    oFeedChemicalComponent.BioAvails_Mg = 0
                Else
                    oFeedChemicalComponent.BioAvails_Mg = moGlobalGen.CSng1(.BioAvails_Mg.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_MN.ToString())) Then
                    oFeedChemicalComponent.BioAvails_MN = 0
                Else
                    oFeedChemicalComponent.BioAvails_MN = moGlobalGen.CSng1(.BioAvails_MN.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_Na.ToString())) Then
                    oFeedChemicalComponent.BioAvails_Na = 0
                Else
                    oFeedChemicalComponent.BioAvails_Na = moGlobalGen.CSng1(.BioAvails_Na.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_Ca.ToString())) Then
                    oFeedChemicalComponent.BioAvails_Ca = 0
                Else
                    oFeedChemicalComponent.BioAvails_Ca = moGlobalGen.CSng1(.BioAvails_Ca.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_CL.ToString())) Then
                    oFeedChemicalComponent.BioAvails_CL = 0
                Else
                    oFeedChemicalComponent.BioAvails_CL = moGlobalGen.CSng1(.BioAvails_CL.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_CO.ToString())) Then
                    oFeedChemicalComponent.BioAvails_CO = 0
                Else
                    oFeedChemicalComponent.BioAvails_CO = moGlobalGen.CSng1(.BioAvails_CO.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_CU.ToString())) Then
                    oFeedChemicalComponent.BioAvails_CU = 0
                Else
                    oFeedChemicalComponent.BioAvails_CU = moGlobalGen.CSng1(.BioAvails_CU.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_FE.ToString())) Then
                    oFeedChemicalComponent.BioAvails_FE = 0
                Else
                    oFeedChemicalComponent.BioAvails_FE = moGlobalGen.CSng1(.BioAvails_FE.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_SE.ToString())) Then
                    oFeedChemicalComponent.BioAvails_SE = 0
                Else
                    oFeedChemicalComponent.BioAvails_SE = moGlobalGen.CSng1(.BioAvails_SE.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_ZN.ToString())) Then
                    oFeedChemicalComponent.BioAvails_ZN = 0
                Else
                    oFeedChemicalComponent.BioAvails_ZN = moGlobalGen.CSng1(.BioAvails_ZN.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_VIT_A.ToString())) Then
                    oFeedChemicalComponent.BioAvails_VIT_A = 0
                Else
                    oFeedChemicalComponent.BioAvails_VIT_A = moGlobalGen.CSng1(.BioAvails_VIT_A.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_VIT_D.ToString())) Then
                    oFeedChemicalComponent.BioAvails_VIT_D = 0
                Else
                    oFeedChemicalComponent.BioAvails_VIT_D = moGlobalGen.CSng1(.BioAvails_VIT_D.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_VIT_E.ToString())) Then
                    oFeedChemicalComponent.BioAvails_VIT_E = 0
                Else
                    oFeedChemicalComponent.BioAvails_VIT_E = moGlobalGen.CSng1(.BioAvails_VIT_E.ToString())
                End If

                ' BioAvails_INOUTTED_DCAD1 and BioAvails_INOUTTED_DCAD2 are the member names on
                ' both sides and are used with that spelling. Both are copied as given; neither is
                ' computed from the mineral members in this method.
                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_INOUTTED_DCAD1.ToString())) Then
                    oFeedChemicalComponent.BioAvails_INOUTTED_DCAD1 = 0
                Else
                    oFeedChemicalComponent.BioAvails_INOUTTED_DCAD1 = moGlobalGen.CSng1(.BioAvails_INOUTTED_DCAD1.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.BioAvails_INOUTTED_DCAD2.ToString())) Then
                    oFeedChemicalComponent.BioAvails_INOUTTED_DCAD2 = 0
                Else
                    oFeedChemicalComponent.BioAvails_INOUTTED_DCAD2 = moGlobalGen.CSng1(.BioAvails_INOUTTED_DCAD2.ToString())
                End If

                ' The ADDITIVES_ members are copied with the same NaN-to-zero rule. No dose limit
                ' is applied here, so the record gets whatever CSng1 parses.
                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Aureomycin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Aureomycin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Aureomycin = moGlobalGen.CSng1(.ADDITIVES_Aureomycin.ToString())
                End If

                ' ADDITIVES_Beta_Agonist is copied on its own. It is not a total of other
                ' ADDITIVES_ members in this method.
                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Beta_Agonist.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Beta_Agonist = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Beta_Agonist = moGlobalGen.CSng1(.ADDITIVES_Beta_Agonist.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Decoquinate.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Decoquinate = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Decoquinate = moGlobalGen.CSng1(.ADDITIVES_Decoquinate.ToString())
                End If

                ' A throw while reading this member leaves the Vit_ and Mycotoxin_ groups
                ' untouched, because they come after the ADDITIVES_ group in this method.
                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Chlortetracycline.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Chlortetracycline = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Chlortetracycline = moGlobalGen.CSng1(.ADDITIVES_Chlortetracycline.ToString())
                End If

                ' A source of 2.5 for this member is stored as 2.5. The block applies no unit
                ' conversion.
                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Enzymes.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Enzymes = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Enzymes = moGlobalGen.CSng1(.ADDITIVES_Enzymes.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Flavor.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Flavor = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Flavor = moGlobalGen.CSng1(.ADDITIVES_Flavor.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Lasalocid.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Lasalocid = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Lasalocid = moGlobalGen.CSng1(.ADDITIVES_Lasalocid.ToString())
                End If

                ' A source of 33 is formatted as "33", parsed to 33 and stored. The member is not
                ' scaled by General_DM or by any other member.
                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Monensin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Monensin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Monensin = moGlobalGen.CSng1(.ADDITIVES_Monensin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Oxytetracycline.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Oxytetracycline = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Oxytetracycline = moGlobalGen.CSng1(.ADDITIVES_Oxytetracycline.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Salinomycin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Salinomycin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Salinomycin = moGlobalGen.CSng1(.ADDITIVES_Salinomycin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Toxin_Binders.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Toxin_Binders = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Toxin_Binders = moGlobalGen.CSng1(.ADDITIVES_Toxin_Binders.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Virginiamycin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Virginiamycin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Virginiamycin = moGlobalGen.CSng1(.ADDITIVES_Virginiamycin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Yeast.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Yeast = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Yeast = moGlobalGen.CSng1(.ADDITIVES_Yeast.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Zinc_Bacitracin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Zinc_Bacitracin = moGlobalGen.CSng1(.ADDITIVES_Zinc_Bacitracin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Amprolium.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Amprolium = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Amprolium = moGlobalGen.CSng1(.ADDITIVES_Amprolium.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Altosid.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Altosid = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Altosid = moGlobalGen.CSng1(.ADDITIVES_Altosid.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Bambermycin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Bambermycin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Bambermycin = moGlobalGen.CSng1(.ADDITIVES_Bambermycin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Clarifly.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Clarifly = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Clarifly = moGlobalGen.CSng1(.ADDITIVES_Clarifly.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_EDDI.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_EDDI = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_EDDI = moGlobalGen.CSng1(.ADDITIVES_EDDI.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Fenbendazole.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Fenbendazole = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Fenbendazole = moGlobalGen.CSng1(.ADDITIVES_Fenbendazole.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_MGA.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_MGA = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_MGA = moGlobalGen.CSng1(.ADDITIVES_MGA.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Neomycin_Base.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Neomycin_Base = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Neomycin_Base = moGlobalGen.CSng1(.ADDITIVES_Neomycin_Base.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Rabon.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Rabon = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Rabon = moGlobalGen.CSng1(.ADDITIVES_Rabon.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Rumatel.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Rumatel = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Rumatel = moGlobalGen.CSng1(.ADDITIVES_Rumatel.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Tilmicosin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Tilmicosin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Tilmicosin = moGlobalGen.CSng1(.ADDITIVES_Tilmicosin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Tylosin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Tylosin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Tylosin = moGlobalGen.CSng1(.ADDITIVES_Tylosin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Zilpaterol.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Zilpaterol = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Zilpaterol = moGlobalGen.CSng1(.ADDITIVES_Zilpaterol.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_BMD.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_BMD = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_BMD = moGlobalGen.CSng1(.ADDITIVES_BMD.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Sulfamethazine.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Sulfamethazine = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Sulfamethazine = moGlobalGen.CSng1(.ADDITIVES_Sulfamethazine.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Laidlomycin.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Laidlomycin = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Laidlomycin = moGlobalGen.CSng1(.ADDITIVES_Laidlomycin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Poloxalene.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Poloxalene = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Poloxalene = moGlobalGen.CSng1(.ADDITIVES_Poloxalene.ToString())
                End If

                ' This is the last ADDITIVES_ block. If it finishes without a throw, every
                ' ADDITIVES_ member holds either its parsed value or 0.
                If Single.IsNaN(moGlobalGen.CSng1(.ADDITIVES_Ractopamine.ToString())) Then
                    oFeedChemicalComponent.ADDITIVES_Ractopamine = 0
                Else
                    oFeedChemicalComponent.ADDITIVES_Ractopamine = moGlobalGen.CSng1(.ADDITIVES_Ractopamine.ToString())
                End If


                ' The Vit_ prefix also holds Chromium and the Organic_ minerals. They are copied
                ' apart from the Mineral_ members, so the record can hold both a Mineral_ and a
                ' Vit_Organic_ number for the same element.
                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Biotin.ToString())) Then
                    oFeedChemicalComponent.Vit_Biotin = 0
                Else
                    oFeedChemicalComponent.Vit_Biotin = moGlobalGen.CSng1(.Vit_Biotin.ToString())
                End If


                ' A Vit_Choline of 500 is formatted as "500" and stored as 500. Large values go
                ' through the same NaN test as small ones.
                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Choline.ToString())) Then
                    oFeedChemicalComponent.Vit_Choline = 0
                Else
                    oFeedChemicalComponent.Vit_Choline = moGlobalGen.CSng1(.Vit_Choline.ToString())
                End If


                ' Vit_Chromium and Vit_Organic_Chromium are filled by separate blocks. A NaN in
                ' one stores 0 only in that member.
                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Chromium.ToString())) Then
                    oFeedChemicalComponent.Vit_Chromium = 0
                Else
                    oFeedChemicalComponent.Vit_Chromium = moGlobalGen.CSng1(.Vit_Chromium.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Niacin.ToString())) Then
                    oFeedChemicalComponent.Vit_Niacin = 0
                Else
                    oFeedChemicalComponent.Vit_Niacin = moGlobalGen.CSng1(.Vit_Niacin.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Organic_Chromium.ToString())) Then
                    oFeedChemicalComponent.Vit_Organic_Chromium = 0
                Else
                    oFeedChemicalComponent.Vit_Organic_Chromium = moGlobalGen.CSng1(.Vit_Organic_Chromium.ToString())
                End If


                ' Vit_Organic_Cobalt is read from the blend on its own. It is not used to fill
                ' Mineral_Cobolt or BioAvails_CO, and each of the three is set only by its own
                ' block.
                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Organic_Cobalt.ToString())) Then
                    oFeedChemicalComponent.Vit_Organic_Cobalt = 0
                Else
                    oFeedChemicalComponent.Vit_Organic_Cobalt = moGlobalGen.CSng1(.Vit_Organic_Cobalt.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Organic_Copper.ToString())) Then
                    oFeedChemicalComponent.Vit_Organic_Copper = 0
                Else
                    oFeedChemicalComponent.Vit_Organic_Copper = moGlobalGen.CSng1(.Vit_Organic_Copper.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Organic_Manganese.ToString())) Then
                    oFeedChemicalComponent.Vit_Organic_Manganese = 0
                Else
                    oFeedChemicalComponent.Vit_Organic_Manganese = moGlobalGen.CSng1(.Vit_Organic_Manganese.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Organic_Selenium.ToString())) Then
                    oFeedChemicalComponent.Vit_Organic_Selenium = 0
                Else
                    oFeedChemicalComponent.Vit_Organic_Selenium = moGlobalGen.CSng1(.Vit_Organic_Selenium.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Organic_Zinc.ToString())) Then
                    oFeedChemicalComponent.Vit_Organic_Zinc = 0
                Else
                    oFeedChemicalComponent.Vit_Organic_Zinc = moGlobalGen.CSng1(.Vit_Organic_Zinc.ToString())
                End If


                ' Vit_Vitamin_E and Vit_Natural_Vit_E are separate members, and so are
                ' Vit_Beta_Carotene and Vit_Carotene. Neither member of a pair is derived from the
                ' other.
                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Vitamin_A.ToString())) Then
                    oFeedChemicalComponent.Vit_Vitamin_A = 0
                Else
                    oFeedChemicalComponent.Vit_Vitamin_A = moGlobalGen.CSng1(.Vit_Vitamin_A.ToString())
                End If


                ' A Vit_Vitamin_D of 25000 is formatted as "25000", parsed and stored as 25000. A
                ' Single holds this whole number exactly, so no rounding occurs.
                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Vitamin_D.ToString())) Then
                    oFeedChemicalComponent.Vit_Vitamin_D = 0
                Else
                    oFeedChemicalComponent.Vit_Vitamin_D = moGlobalGen.CSng1(.Vit_Vitamin_D.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Vitamin_E.ToString())) Then
                    oFeedChemicalComponent.Vit_Vitamin_E = 0
                Else
                    oFeedChemicalComponent.Vit_Vitamin_E = moGlobalGen.CSng1(.Vit_Vitamin_E.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Beta_Carotene.ToString())) Then
                    oFeedChemicalComponent.Vit_Beta_Carotene = 0
                Else
                    oFeedChemicalComponent.Vit_Beta_Carotene = moGlobalGen.CSng1(.Vit_Beta_Carotene.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Carotene.ToString())) Then
                    oFeedChemicalComponent.Vit_Carotene = 0
                Else
                    oFeedChemicalComponent.Vit_Carotene = moGlobalGen.CSng1(.Vit_Carotene.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Natural_Vit_E.ToString())) Then
                    oFeedChemicalComponent.Vit_Natural_Vit_E = 0
                Else
                    oFeedChemicalComponent.Vit_Natural_Vit_E = moGlobalGen.CSng1(.Vit_Natural_Vit_E.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Thiamine.ToString())) Then
                    oFeedChemicalComponent.Vit_Thiamine = 0
                Else
                    oFeedChemicalComponent.Vit_Thiamine = moGlobalGen.CSng1(.Vit_Thiamine.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Menadione.ToString())) Then
                    oFeedChemicalComponent.Vit_Menadione = 0
                Else
                    oFeedChemicalComponent.Vit_Menadione = moGlobalGen.CSng1(.Vit_Menadione.ToString())
                End If


                ' The doubled prefix in Vit_Vit_C, and in Vit_Vit_B12 below, is part of the member
                ' name on both sides and is used as it stands.
                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Vit_C.ToString())) Then
                    oFeedChemicalComponent.Vit_Vit_C = 0
                Else
                    oFeedChemicalComponent.Vit_Vit_C = moGlobalGen.CSng1(.Vit_Vit_C.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Riboflavin.ToString())) Then
                    oFeedChemicalComponent.Vit_Riboflavin = 0
                Else
                    oFeedChemicalComponent.Vit_Riboflavin = moGlobalGen.CSng1(.Vit_Riboflavin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Vit_PantothenicAcid.ToString())) Then
                    oFeedChemicalComponent.Vit_PantothenicAcid = 0
                Else
                    oFeedChemicalComponent.Vit_PantothenicAcid = moGlobalGen.CSng1(.Vit_PantothenicAcid.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Pyridoxine.ToString())) Then
                    oFeedChemicalComponent.Vit_Pyridoxine = 0
                Else
                    oFeedChemicalComponent.Vit_Pyridoxine = moGlobalGen.CSng1(.Vit_Pyridoxine.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_FolicAcid.ToString())) Then
                    oFeedChemicalComponent.Vit_FolicAcid = 0
                Else
                    oFeedChemicalComponent.Vit_FolicAcid = moGlobalGen.CSng1(.Vit_FolicAcid.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Vit_Vit_B12.ToString())) Then
                    oFeedChemicalComponent.Vit_Vit_B12 = 0
                Else
                    oFeedChemicalComponent.Vit_Vit_B12 = moGlobalGen.CSng1(.Vit_Vit_B12.ToString())
                End If


                ' The Mycotoxin_ members are copied with the same rule, and no limit or warning
                ' applies here. A high reading passes straight to the record, and a NaN becomes 0,
                ' the same as a reading of zero.
                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_B1.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_B1 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_B1 = moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_B1.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_B2.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_B2 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_B2 = moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_B2.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_G1.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_G1 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_G1 = moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_G1.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_G2.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_G2 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Aflatoxin_G2 = moGlobalGen.CSng1(.Mycotoxin_Aflatoxin_G2.ToString())
                End If

                ' A very large reading such as 1E+20 is formatted by ToString in exponent form.
                ' Whether CSng1 parses that text back or returns NaN decides whether the record
                ' gets the reading or 0.
                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Citrinin.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Citrinin = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Citrinin = moGlobalGen.CSng1(.Mycotoxin_Citrinin.ToString())
                End If


                ' The two DON acetyl members and Mycotoxin_Vomitoxin are separate members; none is
                ' summed into another here.
                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_DON_15_Acetyl.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_DON_15_Acetyl = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_DON_15_Acetyl = moGlobalGen.CSng1(.Mycotoxin_DON_15_Acetyl.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_DON_3_Acetyl.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_DON_3_Acetyl = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_DON_3_Acetyl = moGlobalGen.CSng1(.Mycotoxin_DON_3_Acetyl.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Ergot.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Ergot = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Ergot = moGlobalGen.CSng1(.Mycotoxin_Ergot.ToString())
                End If


                ' Fumonisin B1, B2 and B3 are stored as three members with no total formed.
                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Fumonisin_B1.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Fumonisin_B1 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Fumonisin_B1 = moGlobalGen.CSng1(.Mycotoxin_Fumonisin_B1.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Fumonisin_B2.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Fumonisin_B2 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Fumonisin_B2 = moGlobalGen.CSng1(.Mycotoxin_Fumonisin_B2.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Fumonisin_B3.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Fumonisin_B3 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Fumonisin_B3 = moGlobalGen.CSng1(.Mycotoxin_Fumonisin_B3.ToString())
                End If


                ' A Mycotoxin_Mold source of 10000 is stored as 10000. Like its neighbours, it is
                ' tested only for NaN.
                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Mold.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Mold = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Mold = moGlobalGen.CSng1(.Mycotoxin_Mold.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Ochratoxin.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Ochratoxin = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Ochratoxin = moGlobalGen.CSng1(.Mycotoxin_Ochratoxin.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Patulin.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Patulin = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Patulin = moGlobalGen.CSng1(.Mycotoxin_Patulin.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Slaframine.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Slaframine = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Slaframine = moGlobalGen.CSng1(.Mycotoxin_Slaframine.ToString())
                End If


                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_T2.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_T2 = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_T2 = moGlobalGen.CSng1(.Mycotoxin_T2.ToString())
                End If

                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Vomitoxin.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Vomitoxin = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Vomitoxin = moGlobalGen.CSng1(.Mycotoxin_Vomitoxin.ToString())
                End If


                ' This is the last member copied before AssignOptimizeValuestoComposite. A throw
                ' here leaves every earlier member written and skips that call.
                If Single.IsNaN(moGlobalGen.CSng1(.Mycotoxin_Zearalenone.ToString())) Then
                    oFeedChemicalComponent.Mycotoxin_Zearalenone = 0
                Else
                    oFeedChemicalComponent.Mycotoxin_Zearalenone = moGlobalGen.CSng1(.Mycotoxin_Zearalenone.ToString())
                End If

                ' This runs only after every member above has been written, and only if none of
                ' them threw. It writes last, so any member it sets on oFeedChemicalComponent
                ' replaces the value copied above. Its source is fetched again through
                ' CompositeChemicalComponent_DM(icompIndex) rather than taken from the With
                ' target.
                AssignOptimizeValuestoComposite(oFeedChemicalComponent, CompositeChemicalComponent_DM(icompIndex))

            End With

        Catch ex As Exception
            ' This method does not rethrow. If an exception occurs mid-copy, members before the
            ' failing one hold the blend's values and the rest keep what the record held before.
            ' AssignOptimizeValuestoComposite does not run, and the caller gets no return value
            ' that signals the partial copy.
            moException.HandleException(ex)
        End Try
    End Sub

End Class
