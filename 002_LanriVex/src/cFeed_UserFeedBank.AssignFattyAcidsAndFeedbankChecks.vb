' Copies amino-acid, fatty-acid and mycotoxin values from a feed DataRow into the chemical
' component at a given index. It also finds a user feedbank by name, or the default one, and makes
' sure a feedbank database has a Mill_ID column. Each loader reads columns through the name fields
' and converts every value with moGlobalGen.CSng1. A loader returns True unless an exception is
' caught, in which case it sets msErrorMessage and passes the exception to moException.
' ValidateUserFeedbank probes the feeds table for MILL_ID; only when that probe fails does it add
' the column with six ALTER statements and fill it with the mill that GetDefaultMill finds.
Option Strict Off
Option Explicit On

Imports PriroZo.mCommonGlobals

Partial Public Class cFeed_UserFeedBank
    Inherits cFeed



    ''' <summary>
    ''' Loads the thirteen amino-acid columns of oDataRow into the component at iFeedChemIndex and
    ''' reports success as a Boolean.
    ''' </summary>
    Private Function AssignChemicalComponents_AmioAcids(ByVal oDataRow As System.Data.DataRow, ByVal iFeedChemIndex As Integer) As Boolean

        ' Stays False only if an exception is thrown; every path that ends without one reaches the
        ' True assignment below.
        AssignChemicalComponents_AmioAcids = False
        Try
            ' A Nothing row skips all assignments yet still returns True, so callers cannot tell
            ' an empty row from a loaded one by the result.
            If Not oDataRow Is Nothing Then
                Dim oFeedChemicalComponent As cFeedChemicalComponent = FeedChemicalComponent(iFeedChemIndex)

                ' Prefixing "" makes the VB concatenation turn a DBNull field into an empty string
                ' before CSng1 converts it. A column name that is missing from the row's table
                ' throws and goes to the Catch.
                oFeedChemicalComponent.AA_ARG = moGlobalGen.CSng1("" & oDataRow(msAA_ARG))
                oFeedChemicalComponent.AA_HIS = moGlobalGen.CSng1("" & oDataRow(msAA_HIS))
                oFeedChemicalComponent.AA_ILE = moGlobalGen.CSng1("" & oDataRow(msAA_ILE))
                oFeedChemicalComponent.AA_LEU = moGlobalGen.CSng1("" & oDataRow(msAA_LEU))
                oFeedChemicalComponent.AA_LYS = moGlobalGen.CSng1("" & oDataRow(msAA_LYS))
                oFeedChemicalComponent.AA_MET = moGlobalGen.CSng1("" & oDataRow(msAA_MET))
                oFeedChemicalComponent.AA_PHE = moGlobalGen.CSng1("" & oDataRow(msAA_PHE))
                oFeedChemicalComponent.AA_THR = moGlobalGen.CSng1("" & oDataRow(msAA_THR))
                oFeedChemicalComponent.AA_TRP = moGlobalGen.CSng1("" & oDataRow(msAA_TRP))
                oFeedChemicalComponent.AA_VAL = moGlobalGen.CSng1("" & oDataRow(msAA_VAL))
                oFeedChemicalComponent.AA_Leucine = moGlobalGen.CSng1("" & oDataRow(msAA_Leucine))
                oFeedChemicalComponent.AA_Isoleucine = moGlobalGen.CSng1("" & oDataRow(msAA_IsoLeucine))
                oFeedChemicalComponent.AA_Valine = moGlobalGen.CSng1("" & oDataRow(msAA_Valine))

                ' Clears only the local reference; the component itself stays in the collection
                ' with its new values.
                oFeedChemicalComponent = Nothing
            End If

            ' Set after the If so that both a loaded row and a Nothing row count as success.
            AssignChemicalComponents_AmioAcids = True
        Catch oEx As Exception
            ' The message joins two language strings, and the second one is shared with the
            ' fatty-acid loader.
            msErrorMessage = GetLangString(109) & GetLangString(174)
            moException.HandleException(oEx)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Loads the fatty-acid columns of oDataRow into the component at iIndex, using the same
    ''' pattern and return rule as the amino-acid loader.
    ''' </summary>
    Private Function AssignChemicalComponents_FAIDs(ByVal oDataRow As System.Data.DataRow, ByVal iIndex As Integer) As Boolean

        AssignChemicalComponents_FAIDs = False
        Try
            If Not oDataRow Is Nothing Then
                Dim oFeedChemicalComponent As cFeedChemicalComponent = FeedChemicalComponent(iIndex)

                oFeedChemicalComponent.IDFA_C12_0 = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C12_0))
                oFeedChemicalComponent.IDFA_C14_0 = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C14_0))
                oFeedChemicalComponent.IDFA_C16_0 = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C16_0))
                oFeedChemicalComponent.IDFA_C16_1 = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C16_1))

                oFeedChemicalComponent.IDFA_C18_0 = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C18_0))
                oFeedChemicalComponent.IDFA_C18_1_Cis = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C18_1_Cis))
                oFeedChemicalComponent.IDFA_C18_1_Trans = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C18_1_Trans))
                oFeedChemicalComponent.IDFA_C18_2 = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C18_2))
                oFeedChemicalComponent.IDFA_C18_3 = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C18_3))

                ' These four columns map to property names that differ from their column field
                ' names (for example msIDFAT_Other_Lipid feeds IDFA_OtherLipid_ID), so both sides
                ' must be checked when either is renamed.
                oFeedChemicalComponent.IDFA_FAT = moGlobalGen.CSng1("" & oDataRow(msIDFAT_Fat_ID))
                oFeedChemicalComponent.IDFA_Lipolysis_Rate = moGlobalGen.CSng1("" & oDataRow(msIDFAT_Lipolysis_Rate))
                oFeedChemicalComponent.IDFA_OtherLipid_ID = moGlobalGen.CSng1("" & oDataRow(msIDFAT_Other_Lipid))
                oFeedChemicalComponent.IDFA_Adj_Factor = moGlobalGen.CSng1("" & oDataRow(msIDFAT_Adj_Factor))

                ' The C18_4, DHA, EPA and DPA fields are read only when the C18_4 column exists.
                ' When it is absent, those four properties keep whatever values they already held,
                ' and rows from tables without that column still load.
                If oDataRow.Table.Columns.Contains(msIDFAT_C18_4_ID) Then

                    oFeedChemicalComponent.IDFA_C18_4_ID = moGlobalGen.CSng1("" & oDataRow(msIDFAT_C18_4_ID))

                    oFeedChemicalComponent.IDFA_DHA_ID = moGlobalGen.CSng1("" & oDataRow(msIDFAT_DHA_ID))
                    oFeedChemicalComponent.IDFA_EPA_ID = moGlobalGen.CSng1("" & oDataRow(msIDFAT_EPA_ID))
                    oFeedChemicalComponent.IDFA_DPA_ID = moGlobalGen.CSng1("" & oDataRow(msIDFAT_DPA_ID))

                End If

                oFeedChemicalComponent = Nothing
            End If

            ' Reached both for a loaded row and for a Nothing row.
            AssignChemicalComponents_FAIDs = True
        Catch oEx As Exception
            msErrorMessage = GetLangString(110) & GetLangString(174)
            moException.HandleException(oEx)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Loads the eighteen mycotoxin columns of oDataFeed_II into the component at iIndex and
    ''' returns True unless an exception is caught.
    ''' </summary>
    Private Function AssignChemicalComponents_Mycotoxin(ByVal oDataFeed_II As System.Data.DataRow, ByVal iIndex As Integer) As Boolean

        AssignChemicalComponents_Mycotoxin = False
        Dim iValue As Single = 0
        Try
            If Not oDataFeed_II Is Nothing Then
                Dim oFeedChemicalComponent As cFeedChemicalComponent = FeedChemicalComponent(iIndex)

                ' Each value goes through "" & field so that DBNull becomes an empty string before
                ' CSng1 converts it.
                oFeedChemicalComponent.Mycotoxin_Aflatoxin_B1 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Aflatoxin_B1))
                oFeedChemicalComponent.Mycotoxin_Aflatoxin_B2 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Aflatoxin_B2))
                oFeedChemicalComponent.Mycotoxin_Aflatoxin_G1 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Aflatoxin_G1))
                oFeedChemicalComponent.Mycotoxin_Aflatoxin_G2 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Aflatoxin_G2))
                oFeedChemicalComponent.Mycotoxin_Citrinin = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Citrinin))
                oFeedChemicalComponent.Mycotoxin_DON_15_Acetyl = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_DON_15_Acetyl))
                oFeedChemicalComponent.Mycotoxin_DON_3_Acetyl = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_DON_3_Acetyl))
                oFeedChemicalComponent.Mycotoxin_Ergot = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Ergot))
                oFeedChemicalComponent.Mycotoxin_Fumonisin_B1 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Fumonisin_B1))
                oFeedChemicalComponent.Mycotoxin_Fumonisin_B2 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Fumonisin_B2))
                oFeedChemicalComponent.Mycotoxin_Fumonisin_B3 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Fumonisin_B3))
                oFeedChemicalComponent.Mycotoxin_Mold = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Mold))
                oFeedChemicalComponent.Mycotoxin_Ochratoxin = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Ochratoxin))
                oFeedChemicalComponent.Mycotoxin_Patulin = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Patulin))
                oFeedChemicalComponent.Mycotoxin_Slaframine = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Slaframine))
                oFeedChemicalComponent.Mycotoxin_T2 = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_T2))
                oFeedChemicalComponent.Mycotoxin_Vomitoxin = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Vomitoxin))
                oFeedChemicalComponent.Mycotoxin_Zearalenone = moGlobalGen.CSng1("" & oDataFeed_II(msMycotoxin_Zearalenone))

                oFeedChemicalComponent = Nothing
            End If

            AssignChemicalComponents_Mycotoxin = True
        Catch oEx As Exception
            ' Unlike the other two loaders, this one sets a single language string with no suffix.
            msErrorMessage = GetLangString(218)
            moException.HandleException(oEx)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns a cFeedbank whose details are loaded for sFeedbankName, or for the default feedbank
    ''' when the name is blank. It returns Nothing on failure, with msErrorMessage explaining why.
    ''' </summary>
    Private Function GetUserFeedbankPath(ByVal sFeedbankName As String) As cFeedbank

        GetUserFeedbankPath = Nothing
        Dim oFeedbank As cFeedbank = Nothing
        Dim bGetDefaultFeedbank As Boolean = False

        Try
            oFeedbank = New cFeedbank
            With oFeedbank
                ' A name of only spaces counts as blank. For example, "  " sets
                ' bGetDefaultFeedbank to True. A Nothing name throws at Trim and ends in the
                ' Catch.
                If sFeedbankName.Trim <> "" Then
                    bGetDefaultFeedbank = False
                Else
                    bGetDefaultFeedbank = True
                End If
                .FeedbankNamtToGet = sFeedbankName
                ' The name is assigned before GetFeedBanksDetails is called, so the lookup can use
                ' it whenever the default flag is False.
                If .GetFeedBanksDetails(bGetDefaultFeedbank) Then
                    GetUserFeedbankPath = oFeedbank
                Else
                    ' The feedbank's own error text is kept, and the local reference is cleared so
                    ' that the Finally block returns Nothing.
                    msErrorMessage = .ErrorMessage
                    oFeedbank = Nothing
                End If
            End With

        Catch oEx As Exception
            ' Names the feedbank in the message by appending it after a space.
            msErrorMessage = GetLangString(172) & Space(1) & sFeedbankName
            oFeedbank = Nothing
            moException.HandleException(oEx)
        Finally
            ' Runs on every path and overrides the earlier assignment. oFeedbank holds the loaded
            ' object only on success and is Nothing after either failure branch.
            GetUserFeedbankPath = oFeedbank
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the feeds table already has MILL_ID, or when the column was added and
    ''' filled without an error being reported.
    ''' </summary>
    Private Function ValidateUserFeedbank(ByVal oUserFeedbankDatabaseCon As PriroZo.cDatabase) As Boolean
        ValidateUserFeedbank = False

        Dim bIsValidateData As Boolean = False
        Dim sSQL As String = ""
        Dim oDatatable As DataTable = Nothing

        Try
            ' Starts as True so that only a failed probe leads to the schema changes below.
            bIsValidateData = True
            ' The condition 1<>1 is never true, so the query returns no rows and only tests
            ' whether MILL_ID can be selected.
            sSQL = "SELECT MILL_ID FROM " & msTable_Feeds & " WHERE 1<>1"
            With oUserFeedbankDatabaseCon
                Try
                    oDatatable = .GetDataTableUsingDataReader(sSQL, msTable_Feeds)
                    ' A Nothing table, or an exception caught just below, is taken to mean that
                    ' the column is absent.
                    If oDatatable Is Nothing Then
                        bIsValidateData = False
                    Else
                        ValidateUserFeedbank = True
                    End If
                Catch oEx As Exception
                    bIsValidateData = False
                    moException.HandleException(oEx)
                End Try

                ' The six ALTERs are chained on ErrorMsg being empty. For example, if the
                ' Feeds_Chemical ALTER sets ErrorMsg, the remaining four ALTERs and all of the
                ' UPDATEs are skipped, and the result stays False.
                If bIsValidateData = False Then
                    'Add MILL_ID column to all Feedbank tables
                    sSQL = "ALTER TABLE " & msTable_Feeds & " ADD COLUMN Mill_ID TEXT (255)"
                    .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    If .ErrorMsg = "" Then
                        sSQL = "ALTER TABLE Feeds_Chemical ADD COLUMN Mill_ID TEXT (255)"
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    End If
                    If .ErrorMsg = "" Then
                        sSQL = "ALTER TABLE Feeds_DefaultJalnenex ADD COLUMN Mill_ID TEXT (255)"
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    End If
                    If .ErrorMsg = "" Then
                        sSQL = "ALTER TABLE CompositeFeeds ADD COLUMN Mill_ID TEXT (255)"
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    End If
                    If .ErrorMsg = "" Then
                        sSQL = "ALTER TABLE CompositeFeeds_Chemical ADD COLUMN Mill_ID TEXT (255)"
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    End If
                    If .ErrorMsg = "" Then
                        sSQL = "ALTER TABLE CompositeFeeds_DefaultJalnenex ADD COLUMN Mill_ID TEXT (255)"
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)
                    End If

                    'Update MILL_ID
                    If .ErrorMsg = "" Then
                        Dim sMill As String = ""

                        ' When no mill is marked as default, or the mill lookup throws, sMill is
                        ' "", and that value is what the UPDATEs write.
                        sMill = GetDefaultMill()

                        ' Each UPDATE has no WHERE clause, so every existing row in each table
                        ' gets the same Mill_ID.
                        sSQL = "UPDATE " & msTable_Feeds & " SET Mill_ID=" & moGlobalGen.QuotedString(sMill, False)
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                        sSQL = "UPDATE Feeds_Chemical SET Mill_ID=" & moGlobalGen.QuotedString(sMill, False)
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                        sSQL = "UPDATE Feeds_DefaultJalnenex SET Mill_ID=" & moGlobalGen.QuotedString(sMill, False)
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                        sSQL = "UPDATE CompositeFeeds SET Mill_ID=" & moGlobalGen.QuotedString(sMill, False)
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                        sSQL = "UPDATE CompositeFeeds_Chemical SET Mill_ID=" & moGlobalGen.QuotedString(sMill, False)
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                        sSQL = "UPDATE CompositeFeeds_DefaultJalnenex SET Mill_ID=" & moGlobalGen.QuotedString(sMill, False)
                        .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSQL)

                        ' ErrorMsg is checked again only after the last UPDATE, so this single
                        ' check decides the result for the whole update block.
                        If .ErrorMsg = "" Then
                            ValidateUserFeedbank = True
                        End If
                    End If

                End If
            End With

        Catch oEx As Exception
            ValidateUserFeedbank = False
            moException.HandleException(oEx)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Returns the first mill that is marked as default, or "" when there are none, when GetMills
    ''' fails, or when an exception is thrown.
    ''' </summary>
    Private Function GetDefaultMill() As String

        GetDefaultMill = ""
        Dim iLoop As Integer
        Dim oMill As cMill

        Try
            oMill = New cMill
            ' Mills are only scanned when GetMills(True) reports success; otherwise the result
            ' stays "".
            If oMill.GetMills(True) Then
                For iLoop = 0 To oMill.NoOfMills - 1
                    ' Exit For keeps the lowest-indexed default. For example, if mills 1 and 3 are
                    ' both marked, mill 1 is returned.
                    If oMill.IsMillSetAsDefault(iLoop) Then
                        GetDefaultMill = oMill(iLoop)
                        Exit For
                    End If
                Next iLoop
            End If
        Catch oEx As Exception
            ' The exception is not passed to moException, so a failure here shows up to callers
            ' only as an empty mill.
            GetDefaultMill = ""
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Passes the message to whatever handles DisplayMessage; when nothing is subscribed,
    ''' RaiseEvent does nothing.
    ''' </summary>
    Private Sub UpdateStatus(ByVal sMessage As String)
        RaiseEvent DisplayMessage(sMessage)
    End Sub

End Class
