' Writes selected feeds to a comma-separated list file, converts between a starch digestion rate
' and its two- and seven-hour extents, estimates fiber digestion rates from lignin or from a curve
' passed to Compute_CHO_B3_kd_Vensim, and copies master-feedbank composites under a new mill,
' recursing into nested ones. The starch conversions read and write private mnVal_ and
' mnValCalculated_ fields, so inputs are set before the call and results read after it. Each
' method catches its own exceptions, hands them to moException and assigns its result in Finally,
' so failures surface as False or 0. Status events from helper objects reach DisplayMessage
' through UpdateStatus.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Collections.ObjectModel

Partial Public Class cFeed_Master
    Inherits cFeed

    Private muaMasterFeeds As New Collection(Of MasterFeeds)
    Public muarFeeds As New Collection(Of String)
    Public msFeedSearchString As String = ""
    ''' <summary>
    ''' Receives the localized failure text set by SaveFeedList and the two Vensim wrappers. None of
    ''' them clears it on success, so a caller should read it only after a call has failed.
    ''' </summary>
    Public msErrorMessage As String = ""
    ''' <summary>
    ''' Target path for SaveFeedList. If it is blank or only whitespace, that method returns False
    ''' without touching the disk or setting msErrorMessage.
    ''' </summary>
    Public msFileToSaveList As String = ""

    Public mbIsDataFetchedFromMasterFeedbank As Boolean = False

    'variables for vacant space
    Public msSelectClasuse As String = ""
    Public mlMaxCounter As Integer = 0
    Public msFeedListToGetFeeds As String = ""
    Public msFeedbankName As String = ""

    'to indicate whether / not to get chemical component values
    Public mbGetChemicalComponentValue As Boolean = True

    'to hold the composite data
    Public mbIsFeedAddedFromClass As Boolean = False
    'the values for composite need to go in if the user selected the feed as not saved composite
    Public mbSaveFeedAsComposite As Boolean = True

    'vairiables required for Composites from Studies and other
    Public mbMillIDFieldIsPresentInLibrary As Boolean = False

    Public mbUpdateCompositeForanyFeedChange As Boolean = True

    '**********************************************************************
    ' Imports MACSii Feeds
    '**********************************************************************
    Public mbSkipUnitConversion As Boolean = False
    Public mbImportOnlyFeedPrices As Boolean = False

    ''' <summary>
    ''' Shared by CalculateFeedComponentValues: mnVal_Starch and mnVal_CHO_B1_kd are the stored
    ''' values it reads, and the mnValCalculated_ fields receive the values it derives.
    ''' </summary>
    Dim mnVal_Starch As Single = 0
    Dim mnValCalculated_dStarch2 As Single = 0
    Dim mnValCalculated_CHO_B1_kd As Single = 0
    Dim mnValCalculated_dStarch7 As Single = 0
    Dim mnValCalculated_Starch As Single = 0
    Dim mnVal_CHO_B1_kd As Single = 0

    'To get default jalnenex of feed if user gets a feed (or more) from the feed bank
    Dim msFeedName_DefaultJalnenex As String = ""
    Dim msFeedSourceID_DefaultJalnenex As String = ""
    Dim msFeedMill_ID_DefaultJalnenex As String = ""

    Dim msDefaultProductType As String = ""


    ''' <summary>
    ''' Every method in this part sends caught exceptions to this handler and then returns its
    ''' failure value from Finally instead of rethrowing.
    ''' </summary>
    Dim moException As New PriroZo.cException
    Dim moGlobalGen As New PriroZo.cGlobalGen

    ''' <summary>
    ''' Creates empty instances of the mill ID and feed type tables used to get feeds, so neither is
    ''' Nothing after construction.
    ''' </summary>
    Public Sub New()

        moMillIDsToGetFeed = New DataTable
        moFeedTypesToGetFeed = New DataTable

    End Sub


    ''' <summary>
    ''' Does the same setup as the public constructor and also marks the feed as added from a class;
    ''' mbIsFeedAddedFromClass becomes True whatever Boolean is passed.
    ''' </summary>
    Friend Sub New(ByVal bDoNotchecjDuplicateFeed As Boolean)

        moMillIDsToGetFeed = New DataTable
        moFeedTypesToGetFeed = New DataTable

        mbIsFeedAddedFromClass = True

    End Sub

    ''' <summary>
    ''' Writes the rows of moSelectedFeedsToSaveInList to msFileToSaveList, one line per feed as
    ''' name,source ID,mill ID. Returns True only when a file was written. A blank path, a read-only
    ''' existing file, a missing or empty selection, a feed name containing a comma, or any I/O
    ''' exception gives False.
    ''' </summary>
    Public Function SaveFeedList() As Boolean

        Dim bStat_SaveList As Boolean = False
        Dim iFeedCounter As Integer = 0
        Dim moFile As FileStream = Nothing
        Dim sFeed_swFile As StreamWriter = Nothing
        Dim sbFeeds As System.Text.StringBuilder = Nothing
        Dim bValidFile As Boolean = False
        Dim bIsNewFile As Boolean = False

        Try
            ' The path check comes first, so a blank target skips all validation and writing.
            If Not msFileToSaveList.Trim = "" Then
                If File.Exists(msFileToSaveList) Then
                    ' Under Option Strict Off the masked attribute value converts to Boolean, so
                    ' any set ReadOnly bit rejects the file, and the message names the path.
                    If (File.GetAttributes(msFileToSaveList) _
                       And FileAttributes.ReadOnly) Then
                        msErrorMessage = GetLangString(48) & msFileToSaveList
                    Else
                        bValidFile = True
                        bIsNewFile = False
                    End If
                Else
                    bIsNewFile = True
                    bValidFile = True
                End If
                '
                If bValidFile Then
                    If Not moSelectedFeedsToSaveInList Is Nothing Then
                        If moSelectedFeedsToSaveInList.Rows.Count > 0 Then
                            ' Status starts as True here, and only the comma check below can turn
                            ' it back to False before anything is written.
                            bStat_SaveList = True
                            sbFeeds = New System.Text.StringBuilder
                            With moSelectedFeedsToSaveInList
                                For iFeedCounter = 0 To .Rows.Count - 1

                                    ' A comma in the name would make the line's three
                                    ' comma-separated fields ambiguous, so such a feed aborts the
                                    ' whole save; source and mill IDs are not checked. For
                                    ' example, a row with Hay, S1 and M2 becomes the line
                                    ' Hay,S1,M2.
                                    If Not ("" & .Rows(iFeedCounter)(msFeedName)).ToString.Contains(",") Then
                                        sbFeeds.Append(("" & .Rows(iFeedCounter)(msFeedName)))
                                        sbFeeds.Append("" & ("," & .Rows(iFeedCounter)(msSourceID)))
                                        sbFeeds.Append("" & ("," & .Rows(iFeedCounter)(msMill_ID)))
                                        sbFeeds.Append(vbNewLine)
                                    Else
                                        bStat_SaveList = False
                                        msErrorMessage = "" & .Rows(iFeedCounter)(msFeedName) & vbNewLine & GetLangString(214)
                                        Exit For


                                    End If
                                Next
                            End With
                            ' The file is replaced only after every line has been built, so a
                            ' rejected name leaves any existing list untouched.
                            If bStat_SaveList = True Then
                                If Not bIsNewFile Then
                                    ' Deleting and then creating replaces the old list entirely
                                    ' instead of appending to it.
                                    File.Delete(msFileToSaveList)
                                End If
                                moFile = File.Create(msFileToSaveList)
                                sFeed_swFile = New StreamWriter(moFile)
                                ' WriteLine adds one more line break after the last row's
                                ' vbNewLine, so the file ends with an empty line.
                                sFeed_swFile.WriteLine(sbFeeds.ToString)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            bStat_SaveList = False
            msErrorMessage = GetLangString(45)
            moException.HandleException(ex)
        Finally
            ' The writer is closed before the stream so its buffered text is flushed. The result
            ' is assigned here so every exit path, including the Catch, reports the status.
            If sFeed_swFile IsNot Nothing Then
                sFeed_swFile.Close()
                sFeed_swFile = Nothing
            End If
            If moFile IsNot Nothing Then
                moFile.Close()
                moFile = Nothing
            End If
            SaveFeedList = bStat_SaveList
        End Try
    End Function
    ''' <summary>
    ''' Keeps starch rate and extent values consistent. Based on which value changed (type 1 the
    ''' rate, 2 the two-hour extent, 3 the seven-hour extent, 4 the starch value), it recomputes the
    ''' others into the mnValCalculated_ fields under first-order decay. Returns True unless an
    ''' exception occurs, including for a type outside 1 to 4, which leaves every field unchanged.
    ''' </summary>
    Public Function CalculateFeedComponentValues(ByVal iChangedComponentType As Integer, _
                                                ByVal nChangedValue As Single) As Boolean

        Dim bStat_FeedCompValues As Boolean = False

        Try


            Select Case iChangedComponentType
                Case 1
                    ' Starch cancels out: exp(ln S - 2k/100)/S equals exp(-0.02k), so dStarch2 =
                    ' 100(1 - e^(-0.02k)) and the starch value only gates the calculation. For
                    ' example, k = 10 gives 100(1 - 0.8187) = 18.13 for two hours and 100(1 -
                    ' e^(-0.7)) = 50.34 for seven.
                    If mnVal_Starch > 0.0 And nChangedValue > 0.0 Then
                        'ValCalculated_dStarch2
                        mnValCalculated_dStarch2 = 100 - (Math.Exp(Math.Log(mnVal_Starch) - ((nChangedValue / 100) * 2)) / mnVal_Starch * 100)
                        'ValCalculated_dStarch7
                        mnValCalculated_dStarch7 = 100 - (Math.Exp(Math.Log(mnVal_Starch) - ((nChangedValue / 100) * 7)) / mnVal_Starch * 100)
                    Else
                        ' A zero or negative starch value or rate clears both outputs instead of
                        ' taking the log of a non-positive number.
                        mnValCalculated_dStarch2 = 0.0
                        mnValCalculated_dStarch7 = 0.0
                    End If

                Case 2
                    ' Inverts the two-hour formula: k = -ln(1 - d/100) / 2 * 100, which again does
                    ' not depend on starch. For example, d = 18.13 gives 0.2/2*100 = 10, and the
                    ' seven-hour value 50.34 follows. A d of 100 or more takes the log of zero or
                    ' a negative number, which yields an infinite or NaN value rather than an
                    ' exception.
                    If mnVal_Starch > 0.0 And nChangedValue > 0.0 Then
                        'ValCalculated_CHO_B1_kd 
                        mnValCalculated_CHO_B1_kd = (((Math.Log(mnVal_Starch) - Math.Log(((100 - nChangedValue) / 100) * mnVal_Starch)) / 2) * 100)
                        'ValCalculated_dStarch7
                        mnValCalculated_dStarch7 = 100 - (Math.Exp(Math.Log(mnVal_Starch) - ((mnValCalculated_CHO_B1_kd / 100) * 7)) / mnVal_Starch * 100)
                    Else
                        mnValCalculated_CHO_B1_kd = 0.0
                        mnValCalculated_dStarch7 = 0.0
                    End If
                Case 3

                    ' Applies the same inversion over seven hours: k = -ln(1 - d/100) / 7 * 100.
                    ' For example, d = 50.34 gives 0.7/7*100 = 10 and a two-hour value of 18.13.
                    If mnVal_Starch > 0.0 And nChangedValue > 0.0 Then
                        'ValCalculated_CHO_B1_kd 
                        mnValCalculated_CHO_B1_kd = (((Math.Log(mnVal_Starch) - Math.Log(((100 - nChangedValue) / 100) * mnVal_Starch)) / 7) * 100)
                        'dStarch2
                        mnValCalculated_dStarch2 = 100 - (Math.Exp(Math.Log(mnVal_Starch) - ((mnValCalculated_CHO_B1_kd / 100) * 2)) / mnVal_Starch * 100)
                    Else
                        mnValCalculated_CHO_B1_kd = 0.0
                        mnValCalculated_dStarch2 = 0.0
                    End If

                Case 4
                    ' Here the changed value is the starch value itself, and the stored rate
                    ' mnVal_CHO_B1_kd drives both extents. Because starch cancels, a positive
                    ' starch value only enables the recalculation, and the results match case 1
                    ' run with the stored rate.
                    If mnVal_CHO_B1_kd > 0.0 And nChangedValue > 0.0 Then
                        'dStarch2
                        mnValCalculated_dStarch2 = 100 - (Math.Exp(Math.Log(nChangedValue) - ((mnVal_CHO_B1_kd / 100) * 2)) / nChangedValue * 100)
                        'dStarch7
                        mnValCalculated_dStarch7 = 100 - (Math.Exp(Math.Log(nChangedValue) - ((mnVal_CHO_B1_kd / 100) * 7)) / nChangedValue * 100)
                    Else
                        mnValCalculated_dStarch2 = 0.0
                        mnValCalculated_dStarch7 = 0.0
                    End If

            End Select

            bStat_FeedCompValues = True
        Catch ex As Exception
            bStat_FeedCompValues = False
            moException.HandleException(ex)
        Finally
            CalculateFeedComponentValues = bStat_FeedCompValues
        End Try
    End Function

    ''' <summary>
    ''' Estimates a fiber digestion rate from lignin, a digested NDF percent and its in vitro hours,
    ''' using a lag chosen by the lab named in the program settings. Returns 0 when any input is not
    ''' positive, when the settings cannot be read or name none of the listed labs, or when an
    ''' exception occurs.
    ''' </summary>
    Public Function Calculate_CHO_B3_kd(ByVal nLignin As Single, _
                                        ByVal nNDF As Single, _
                                        ByVal ndNDF_x As Single, _
                                        ByVal nIn_Vitro_Hrs As Single) As Single
        Dim nInitial_Macro_Lab As Single = 0.0
        Dim nNDF_ash_pct As Single = 0.0
        Dim nProp_TrueNDR_Slw As Single = 0.0
        Dim nCalculated_CHO_B3_kd As Single = 0.0
        Dim sLabWorkedWith As String = ""
        Try


            ' Any non-positive input skips the settings lookup entirely and returns 0.
            If nLignin > 0 And _
                ndNDF_x > 0 And nIn_Vitro_Hrs > 0 And nNDF > 0 Then


                ' The lag starts at 0 and stays there when the settings fail or the lab matches
                ' none of the six types, which forces the zero result below.
                If cProgramSettings.GetProgramSettings() Then
                    sLabWorkedWith = cProgramSettings.LabWorkedWith
                    If sLabWorkedWith <> "" Then
                        'Set INITIAL_MACRO_LAB = DairyOne
                        If sLabWorkedWith = msLabType_DairyOne Then
                            nInitial_Macro_Lab = mnValue_DairyOne
                            'Set INITIAL_MACRO_LAB = 2.5
                        ElseIf sLabWorkedWith = msLabType_DairyLand Then
                            nInitial_Macro_Lab = mnValue_DairyLand
                        ElseIf sLabWorkedWith = msLabType_CVAS Then
                            nInitial_Macro_Lab = mnValue_CVAS
                            'Set INITIAL_MACRO_LAB = 3
                        ElseIf sLabWorkedWith = msLabType_Rock_River Then
                            nInitial_Macro_Lab = mnValue_Rock_River
                            'Set INITIAL_MACRO_LAB = 4

                        ElseIf sLabWorkedWith = msLabType_Other Then
                            nInitial_Macro_Lab = mnValue_Other
                        ElseIf sLabWorkedWith = msLabType_3RLab Then
                            nInitial_Macro_Lab = mnValue_3RLab


                        End If
                    End If

                End If


                ' Ash is taken as 2.4 times lignin, expressed as a fraction; lignin 5 gives 0.12.
                nNDF_ash_pct = nLignin * 2.4 / 100
                ' Share of the non-ash fiber left undigested. With 50 digested and ash 0.12: (1 -
                ' 0.5 - 0.12) / 0.88 = 0.4318.
                nProp_TrueNDR_Slw = (1 - (ndNDF_x / 100) - nNDF_ash_pct) / (1 - nNDF_ash_pct)
                ' exp(-|ln a - ln b|) is the smaller of a/b and b/a, where a = -ln(share) and b =
                ' hours minus lag, so the result never exceeds 100. Continuing the example with 30
                ' hours and a lag of 2: a = 0.8398, b = 28, and the result is 0.8398/28*100 = 3.0.
                ' A share of zero or less has no logarithm, so 0 is returned instead.
                If nProp_TrueNDR_Slw > 0 And nInitial_Macro_Lab > 0 Then
                    ' Convert from fraction to percent * 100
                    nCalculated_CHO_B3_kd = 1 / Math.Exp(Math.Abs(Math.Log(-Math.Log(nProp_TrueNDR_Slw)) - Math.Log(nIn_Vitro_Hrs - nInitial_Macro_Lab))) * 100
                Else
                    nCalculated_CHO_B3_kd = 0.0
                End If


            Else
                nCalculated_CHO_B3_kd = 0.0

            End If

        Catch ex As Exception

            nCalculated_CHO_B3_kd = 0.0
            moException.HandleException(ex)
        Finally

            Calculate_CHO_B3_kd = nCalculated_CHO_B3_kd
        End Try
    End Function

    ''' <summary>
    ''' Turns three digested NDF percents, at 30, 120 and 240 hours, into undigested fractions and
    ''' passes a five-point time curve to Compute_CHO_B3_kd_Vensim, whose result is returned. An
    ''' exception sets msErrorMessage and returns 0.
    ''' </summary>
    Public Function Compute_CHO_B3_kd_Vensim_Forage(ByVal ndNDF_30HR As Single, ByVal ndNDF_120HR As Single, ByVal ndNDF_240HR As Single) As Single

        Dim lstTime As List(Of Single) = Nothing      '     {0,    30,           120,       240,     500};
        Dim lstDigestability As List(Of Single) = Nothing

        Dim nMinDegradable As Single = 0

        Dim nCHO_B3_kd As Single = 0

        Try
            '    TypeDigestion1: NoLag ~~|
            'The values should be non-negative for undigested percentage and column one must be zero
            'The only criteria is that the time should be increasing from left to right

            ndNDF_30HR = 1 - ndNDF_30HR / 100
            ' Each percent becomes an undigested fraction; for example, 45 digested at 30 hours
            ' becomes 0.55. The parameters are ByVal, so the caller's values are unchanged.
            ndNDF_120HR = 1 - ndNDF_120HR / 100
            ndNDF_240HR = 1 - ndNDF_240HR / 100


            lstTime = New List(Of Single)
            lstDigestability = New List(Of Single)

            ' The 500-hour point reuses the smallest undigested fraction, so the curve ends at its
            ' lowest observed level even when the three inputs are not decreasing.
            nMinDegradable = Math.Min(ndNDF_30HR, Math.Min(ndNDF_120HR, ndNDF_240HR))

            ' Times and fractions are paired by position: 0 hours with 1.0 (nothing digested),
            ' then the three measurements, then the 500-hour floor. Both lists must stay the same
            ' length, with times increasing.
            lstTime.Add(0.0)
            lstTime.Add(30.0)
            lstTime.Add(120.0)
            lstTime.Add(240.0)
            lstTime.Add(500.0)     '    /* If the retention time gets big enough you get the start value.*/

            lstDigestability.Add(1.0)
            lstDigestability.Add(ndNDF_30HR)
            lstDigestability.Add(ndNDF_120HR)
            lstDigestability.Add(ndNDF_240HR)
            lstDigestability.Add(nMinDegradable)

            nCHO_B3_kd = Compute_CHO_B3_kd_Vensim(lstTime, lstDigestability)


        Catch ex As Exception
            msErrorMessage = GetLangString(230)
            moException.HandleException(ex)
        Finally
            Compute_CHO_B3_kd_Vensim_Forage = nCHO_B3_kd
        End Try
    End Function
    ''' <summary>
    ''' Works like the forage version but for measurements at 12, 72 and 120 hours, and reports its
    ''' own error text on failure.
    ''' </summary>
    Public Function Compute_CHO_B3_kd_Vensim_Conc(ByVal ndNDF_12HR As Single, ByVal ndNDF_72HR As Single, ByVal ndNDF_120HR As Single) As Single

        Dim lstTime As List(Of Single) = Nothing      '     {0,    12,           72,       120,     500};
        Dim lstDigestability As List(Of Single) = Nothing

        Dim nMinDegradable As Single = 0

        Dim nCHO_B3_kd As Single = 0

        Try
            '    TypeDigestion1: NoLag ~~|
            'The values should be non-negative for undigested percentage and column one must be zero
            'The only criteria is that the time should be increasing from left to right

            ndNDF_12HR = 1 - ndNDF_12HR / 100
            ndNDF_72HR = 1 - ndNDF_72HR / 100
            ndNDF_120HR = 1 - ndNDF_120HR / 100


            lstTime = New List(Of Single)
            lstDigestability = New List(Of Single)

            ' Sets the floor for the 500-hour point, as in the forage version.
            nMinDegradable = Math.Min(ndNDF_12HR, Math.Min(ndNDF_72HR, ndNDF_120HR))

            lstTime.Add(0.0)
            lstTime.Add(12.0)
            lstTime.Add(72.0)
            lstTime.Add(120.0)
            lstTime.Add(500.0)     '    /* If the retention time gets big enough you get the start value.*/

            lstDigestability.Add(1.0)
            lstDigestability.Add(ndNDF_12HR)
            lstDigestability.Add(ndNDF_72HR)
            lstDigestability.Add(ndNDF_120HR)
            lstDigestability.Add(nMinDegradable)

            nCHO_B3_kd = Compute_CHO_B3_kd_Vensim(lstTime, lstDigestability)

        Catch ex As Exception
            msErrorMessage = GetLangString(231)
            moException.HandleException(ex)
        Finally
            Compute_CHO_B3_kd_Vensim_Conc = nCHO_B3_kd
        End Try
    End Function

    ''' <summary>
    ''' Reads oDT_CompositeToGet and oDT_CompositesToAdd in step; row i of each describes a
    ''' composite to read and the name, mill and source to save it under. For each pair it loads the
    ''' existing composite, builds a copy that carries header values from moFeed_Header, copies the
    ''' feed lines (repointing them and recursing into nested composites when the mill differs),
    ''' recalculates and saves. Returns the result of the last save at this level, or False on an
    ''' exception.
    ''' </summary>
    Private Function SaveComposites(ByVal oDT_CompositeToGet As DataTable, _
                                            ByVal oDT_CompositesToAdd As DataTable, Optional ByVal bInsideComp As Boolean = False) As Boolean


        Dim bStat_Saving As Boolean = False
        Dim oNewComposite_Master_toSave As cComposite_Master = Nothing
        Dim oNewComposite_Master_toGet As cComposite_Master = Nothing
        Dim iCompositeIndex As Integer = 0
        Dim iNewCompositeIndex As Integer = 0
        Dim sCompositeName As String = ""
        Dim bAsFed As Boolean = False
        Dim iFeedCount As Integer = 0
        Dim iNewFeedIndex As Integer = 0
        Dim oDT_Composite_ToGet As DataTable = Nothing
        Dim oDT_Composites_ToAdd As DataTable = Nothing
        Dim iCount As Integer = 0
        Dim bGetComposites As Boolean = False
        Dim oMasterFeed As cFeed_Master = Nothing
        Dim oFoundFeedRows() As System.Data.DataRow = Nothing
        Dim oFoundCompositeSelectedRows() As System.Data.DataRow = Nothing
        Dim oFoundCompositeToAddRows() As System.Data.DataRow = Nothing
        Dim bGetFeeds As Boolean = False
        Dim oCurrentCompositeRow As DataRow = Nothing
        Dim iFeedIndex As Integer = 0

        Try

            ' Both tables are required. The to-add table must have at least as many rows as the
            ' to-get table, because iCount indexes it once for each to-get row.
            If Not oDT_CompositesToAdd Is Nothing And Not oDT_CompositeToGet Is Nothing Then

                For Each oCurrentCompositeRow In oDT_CompositeToGet.Rows
                    ' The clones swap schemas. oDT_Composite_ToGet takes the to-add layout and
                    ' holds the matching to-add row, while oDT_Composites_ToAdd takes the to-get
                    ' layout and holds the current row. Each iteration starts from fresh one-row
                    ' tables.
                    oDT_Composite_ToGet = oDT_CompositesToAdd.Clone
                    oDT_Composites_ToAdd = oDT_CompositeToGet.Clone
                    oDT_Composites_ToAdd.ImportRow(oCurrentCompositeRow)

                    oDT_Composite_ToGet.ImportRow(oDT_CompositesToAdd.Rows(iCount))
                    iFeedIndex = moGlobalGen.CInt1("" & oDT_CompositesToAdd.Rows(iCount)("FeedIndex"))

                    oNewComposite_Master_toGet = New cComposite_Master
                    oNewComposite_Master_toSave = New cComposite_Master


                    ' Column 4 of the to-get row is the add flag. With T, the saving object looks
                    ' up the new name, mill and source; otherwise it looks up the existing
                    ' composite. The reading object always looks up the existing composite.
                    If ("" & oCurrentCompositeRow(4)) = "T" Then
                        oNewComposite_Master_toSave.CompositeDataToGetComposites = oDT_Composite_ToGet
                        bGetComposites = True
                    Else
                        oNewComposite_Master_toSave.CompositeDataToGetComposites = oDT_Composites_ToAdd
                        bGetComposites = False
                    End If

                    oNewComposite_Master_toGet.CompositeDataToGetComposites = oDT_Composites_ToAdd

                    AddHandler oNewComposite_Master_toSave.ShowMessage, AddressOf UpdateStatus
                    oNewComposite_Master_toSave.GetComposites(False)


                    AddHandler oNewComposite_Master_toGet.ShowMessage, AddressOf UpdateStatus
                    oNewComposite_Master_toGet.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
                    oNewComposite_Master_toGet.IncludeCompositeWithinComposites = True
                    oNewComposite_Master_toGet.GetComposites(False)
                    ' Nothing is saved when the existing composite is not found in the master
                    ' feedbank. iCount still advances, so the two tables stay aligned.
                    If oNewComposite_Master_toGet.NoOfCompositesInMasterFeedbank > 0 Then
                        With oNewComposite_Master_toSave
                            .TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
                            .TotalCompositeAmount = cProgramSettings.DefaultBatchWeight

                            If bGetComposites Then
                                ' A new entry is created with the name from column 0, the mill ID
                                ' from column 1 and the source ID from column 2. The Else branch
                                ' writes the same three columns into an existing entry.
                                .AddComposite(iNewCompositeIndex, oDT_CompositesToAdd.Rows(iCount)(0).ToString.Trim, _
                                                        oDT_CompositesToAdd.Rows(iCount)(1).ToString.Trim, _
                                                        oDT_CompositesToAdd.Rows(iCount)(2).ToString.Trim)
                            Else
                                .CompositeName(iNewCompositeIndex) = oDT_CompositesToAdd.Rows(iCount)(0).ToString.Trim
                                .CompositeSourceID(iNewCompositeIndex) = oDT_CompositesToAdd.Rows(iCount)(2).ToString.Trim
                                .CompositeMillID(iNewCompositeIndex) = oDT_CompositesToAdd.Rows(iCount)(1).ToString.Trim
                            End If
                            .CalculationMode = cComposite_Master.CalculationAsPer.AsFed
                            ' Price, lock, working price flag and ids of a top level composite come
                            ' from the moFeed_Header row chosen by FeedIndex.
                            .CompositePrice(iNewCompositeIndex) = moGlobalGen.CSng1("" & moFeed_Header.Rows(iFeedIndex)(msFeedPrice))
                            .IsCompositeLocked(iNewCompositeIndex) = moGlobalGen.cBool1("" & moFeed_Header.Rows(iFeedIndex)(msFeedUnlockable))
                            .IsWorkingPriceSet(iNewCompositeIndex) = moGlobalGen.cBool1("" & moFeed_Header.Rows(iFeedIndex)(msFeedIWP))
                            If bInsideComp = False Then
                                .CompositeNotes(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msFeedNote))

                            Else
                                .CompositeNotes(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeNotes(iCompositeIndex)
                            End If
                            .CompositeTAG_ID(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msTAG_ID))
                            .CompositeALT_ID_1(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msALT_ID_1))
                            .CompositeALT_ID_2(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msALT_ID_2))
                            .CompositeALT_ID_3(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msALT_ID_3))
                            .CompositeALT_ID_4(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msALT_ID_4))
                            .CompositeProductType(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msProduct_Type))
                            .CompositeJALNENEXName(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msJALNENEX_Name))
                            .CompositeJALNENEXSourceID(iNewCompositeIndex) = CStr("" & moFeed_Header.Rows(iFeedIndex)(msFeedJALNENEX_ID))
                            .CompositeJALNENEXCreatedDate(iNewCompositeIndex) = moGlobalGen.cDate1("" & moFeed_Header.Rows(iFeedIndex)(msJALNENEX_CreateDate))
                            .CompositeDisplayNutrientSpecs(iNewCompositeIndex) = moGlobalGen.cBool1("" & moFeed_Header.Rows(iFeedIndex)(msDisplayNutrientSpecs))
                            ' A nested composite has no header row of its own; it keeps the values
                            ' of the composite it was copied from, as its notes do.
                            If bInsideComp = True Then
                                .CompositePrice(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositePrice(iCompositeIndex)
                                .IsCompositeLocked(iNewCompositeIndex) = oNewComposite_Master_toGet.IsCompositeLocked(iCompositeIndex)
                                .IsWorkingPriceSet(iNewCompositeIndex) = oNewComposite_Master_toGet.IsWorkingPriceSet(iCompositeIndex)
                                .CompositeTAG_ID(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeTAG_ID(iCompositeIndex)
                                .CompositeALT_ID_1(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeALT_ID_1(iCompositeIndex)
                                .CompositeALT_ID_2(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeALT_ID_2(iCompositeIndex)
                                .CompositeALT_ID_3(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeALT_ID_3(iCompositeIndex)
                                .CompositeALT_ID_4(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeALT_ID_4(iCompositeIndex)
                                .CompositeProductType(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeProductType(iCompositeIndex)
                                .CompositeJALNENEXName(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeJALNENEXName(iCompositeIndex)
                                .CompositeJALNENEXSourceID(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeJALNENEXSourceID(iCompositeIndex)
                                .CompositeJALNENEXCreatedDate(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeJALNENEXCreatedDate(iCompositeIndex)
                                .CompositeDisplayNutrientSpecs(iNewCompositeIndex) = oNewComposite_Master_toGet.CompositeDisplayNutrientSpecs(iCompositeIndex)
                            End If
                            ' A separate feed master loads, from the master feedbank, the details
                            ' of every feed in the composite being copied. It is later handed to
                            ' SaveFeedsInComposite.
                            oMasterFeed = New cFeed_Master
                            AddHandler oMasterFeed.DisplayMessage, AddressOf UpdateStatus
                            oMasterFeed.SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                            oMasterFeed.FeedsDataToGetFeeds = oNewComposite_Master_toGet.FeedsDataTableInComposite(iCompositeIndex)
                            oMasterFeed.GetFeedDetails()
                            ' Each feed line of the source composite is copied together with its
                            ' as-fed amount and its composite flag.
                            For iFeedCount = 0 To oNewComposite_Master_toGet.NoOfFeedsInComposites(iCompositeIndex) - 1
                                ' When the copy goes to a different mill, every feed is added
                                ' under the new mill ID and keeps its original source ID.
                                ' Otherwise each feed keeps its own mill ID.
                                If .CompositeMillID(iNewCompositeIndex) <> oNewComposite_Master_toGet.CompositeMillID(iCompositeIndex) Then
                                    .AddFeedInComposite(iNewCompositeIndex, iNewFeedIndex, _
                                        oNewComposite_Master_toGet.FeedDetails(iCompositeIndex)(iFeedCount).Trim, .CompositeMillID(iNewCompositeIndex), _
                                            oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedSourceID(iFeedCount).Trim)

                                    .FeedDetails(iNewCompositeIndex).FeedAmount_AsFed(iNewFeedIndex) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedAmount_AsFed(iFeedCount)
                                    .FeedDetails(iNewCompositeIndex).IsFeedAsComposite(iNewFeedIndex) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).IsFeedAsComposite(iFeedCount)

                                    ' WE NEED TO SEE WHETHER THE FEED IS A COMPOSITE.
                                    ' IF THE FEED IS A COMPOSITE , THEN GET ALL THE DETAIL OF THAT COMPOSITE AND ADD THE COMPOSITE TO OURS

                                    If oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).IsFeedAsComposite(iFeedCount) Then
                                        oDT_Composites_ToAdd = oDT_CompositesToAdd.Clone
                                        oDT_Composite_ToGet = oDT_CompositeToGet.Clone

                                        Dim drNewRowToAdd As DataRow = oDT_Composites_ToAdd.NewRow
                                        With drNewRowToAdd
                                            .Item(msFeedName) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex)(iFeedCount).Trim
                                            .Item(msSourceID) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedSourceID(iFeedCount).Trim
                                            .Item(msMill_ID) = oNewComposite_Master_toSave.CompositeMillID(iNewCompositeIndex).Trim
                                            .Item("FeedIndex") = iFeedIndex
                                            .Item("AddComposite") = "T"
                                        End With
                                        oDT_Composites_ToAdd.Rows.Add(drNewRowToAdd)

                                        drNewRowToAdd = oDT_Composite_ToGet.NewRow
                                        With drNewRowToAdd
                                            .Item(msFeedName) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex)(iFeedCount).Trim
                                            .Item(msSourceID) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedSourceID(iFeedCount).Trim
                                            .Item(msMill_ID) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedMillID(iFeedCount).Trim
                                            .Item("AddComposite") = "T"
                                        End With

                                        oDT_Composite_ToGet.Rows.Add(drNewRowToAdd)

                                        ' Nested composites are saved before the parent that
                                        ' contains them. The nested call's status does not change
                                        ' this level's return value.
                                        SaveComposites(oDT_Composite_ToGet, oDT_Composites_ToAdd, True)
                                    End If
                                Else


                                    .AddFeedInComposite(iNewCompositeIndex, iNewFeedIndex, _
                                        oNewComposite_Master_toGet.FeedDetails(iCompositeIndex)(iFeedCount).Trim, oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedMillID(iFeedCount).Trim, _
                                            oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedSourceID(iFeedCount).Trim)

                                    .FeedDetails(iNewCompositeIndex).FeedAmount_AsFed(iNewFeedIndex) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).FeedAmount_AsFed(iFeedCount)
                                    .FeedDetails(iNewCompositeIndex).IsFeedAsComposite(iNewFeedIndex) = oNewComposite_Master_toGet.FeedDetails(iCompositeIndex).IsFeedAsComposite(iFeedCount)

                                End If

                            Next
                            ' Feed details are saved only when the copy goes to a new mill, using
                            ' the feeds loaded above.
                            If .CompositeMillID(iNewCompositeIndex) <> oNewComposite_Master_toGet.CompositeMillID(iCompositeIndex) Then
                                SaveFeedsInComposite(oMasterFeed, iNewCompositeIndex, oNewComposite_Master_toSave)

                            End If
                        End With
                        ' The total is reset to the default batch weight and percents are computed
                        ' on a dry-matter basis. The values are then converted to as-fed and to
                        ' dry matter, in that order, before saving.
                        oNewComposite_Master_toSave.TotalCompositeAmount_FED = cProgramSettings.DefaultBatchWeight
                        oNewComposite_Master_toSave.CalculationMode = cComposite_Master.CalculationAsPer.AsDM
                        oNewComposite_Master_toSave.CalculatePercentValues()
                        oNewComposite_Master_toSave.DoConversion(cComposite_Master.CalculationAsPer.AsFed)
                        oNewComposite_Master_toSave.DoConversion(cComposite_Master.CalculationAsPer.AsDM)

                        ' Top-level copies are marked not to be saved as a feed; nested copies
                        ' clear that flag.
                        If bInsideComp = True Then
                            oNewComposite_Master_toSave.DoNotSaveCompositeAsFeed = False
                        Else
                            oNewComposite_Master_toSave.DoNotSaveCompositeAsFeed = True
                        End If
                        ' Overwritten on each iteration, so the return value reports only the last
                        ' composite saved at this level.
                        bStat_Saving = oNewComposite_Master_toSave.SaveComposites
                    End If
                    oNewComposite_Master_toSave = Nothing
                    oNewComposite_Master_toGet = Nothing
                    iCount = iCount + 1


                Next
            End If
        Catch ex As Exception
            bStat_Saving = False
            moException.HandleException(ex)

        Finally
            oDT_CompositesToAdd = Nothing
            oDT_CompositeToGet = Nothing
            oNewComposite_Master_toSave = Nothing
            oNewComposite_Master_toGet = Nothing
            SaveComposites = bStat_Saving

        End Try
    End Function

    ''' <summary>
    ''' Fills a twelve-column row. Columns 0 to 2 take source columns 0, 2 and 1 (the last two
    ''' swapped), and columns 3 to 5 repeat them. Columns 6 to 10 take the tag and the four
    ''' alternate IDs, and column 11 takes the product type. The same row object is returned, partly
    ''' filled if an exception stops the copy.
    ''' </summary>
    Private Function SetDataToNewRow(ByVal oNewRow As DataRow, _
                                    ByVal oDataRow As DataRow, _
                            ByVal sTAG_ID As String, ByVal sALT_ID_1 As String, _
                            ByVal sALT_ID_2 As String, ByVal sALT_ID_3 As String, _
                            ByVal sALT_ID_4 As String, _
                            ByVal sProductType As String) As DataRow

        Try



            oNewRow.Item(0) = oDataRow.Item(0)
            oNewRow.Item(1) = oDataRow.Item(2)
            oNewRow.Item(2) = oDataRow.Item(1)
            oNewRow.Item(3) = oDataRow.Item(0)
            oNewRow.Item(4) = oDataRow.Item(2)
            oNewRow.Item(5) = oDataRow.Item(1)

            oNewRow.Item(6) = sTAG_ID
            oNewRow.Item(7) = sALT_ID_1
            oNewRow.Item(8) = sALT_ID_2
            oNewRow.Item(9) = sALT_ID_3
            oNewRow.Item(10) = sALT_ID_4

            oNewRow.Item(11) = sProductType

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SetDataToNewRow = oNewRow
        End Try
    End Function

    ''' <summary>
    ''' Relays status text from the composite and feed objects created in SaveComposites to this
    ''' object's DisplayMessage listeners.
    ''' </summary>
    Private Sub UpdateStatus(ByVal sMessage As String)
        RaiseEvent DisplayMessage(sMessage)
    End Sub
End Class
