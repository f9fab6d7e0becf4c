' Copies one feed's mycotoxin values into a data row, and estimates a feed's digestion rate by
' running a Vensim optimization over hour and dNDF readings. The rate path writes two data files
' to the working directory. It then loads a model and settings files from the application
' directory and runs the optimizer. Finally it reads the fitted kd back from the run file and
' scales it by 100. The MasterFeeds structure pairs a feed's details with flags marking which
' groups of its values were changed, plus index, date and purchase fields.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO

Partial Public Class cFeed_Master
    Inherits cFeed

    ''' <summary>
    ''' Per-feed record that pairs the FeedDetails with one changed-flag per value group (general,
    ''' protein, fat, minerals, mycotoxins and so on), plus index, date and purchase fields.
    ''' </summary>
    Private Structure MasterFeeds
        Dim uFeed As cFeed.FeedDetails
        Dim bIsWeightedPriceofFeed As Boolean
        Dim bIsFeedEdited As Boolean
        Dim bIsNewFeed As Boolean
        Dim iFeedIndex As Integer
        Dim bIsGeneralValueChanged As Boolean
        Dim bIsProtineValueChanged As Boolean
        Dim bIsFATValueChanged As Boolean
        Dim bIsAdditivesValueChanged As Boolean
        Dim bIsBioAvailValueChanged As Boolean
        Dim bIsAAValueChanged As Boolean
        Dim bIsOptimizeValueChanged As Boolean
        Dim bIsCHOValueChanged As Boolean
        Dim bIsRatesValueChanged As Boolean
        Dim bIsIDsValueChanged As Boolean
        Dim bIsIDFAsValueChanged As Boolean
        Dim bIsMineralValueChanged As Boolean
        Dim bIsVitamineValueChanged As Boolean
        Dim bIsMycotoxinValueChanged As Boolean
        Dim dtFeedDate As Date

        Dim iCopiedFeedIndex As Integer
        Dim bIsFeedPurchased As Boolean

    End Structure

    ''' <summary>
    ''' Copies all 18 mycotoxin fields of FeedChemicalComponent(iIndex) into the matching columns of
    ''' oDataRow. An out-of-range index or a missing column lands in the Catch, which sets a
    ''' localized error message and hands the exception to moException.
    ''' </summary>
    Private Function UpdateChemicalComponents_Mycotoxin(ByRef oDataRow As DataRow, ByVal iIndex As Integer) As Boolean
        ' Starts as False so that any exception leaves the result False; only a complete copy
        ' reaches the True assignment.
        UpdateChemicalComponents_Mycotoxin = False
        Try
            With FeedChemicalComponent(iIndex)
                oDataRow.Item(msMycotoxin_Aflatoxin_B1) = .Mycotoxin_Aflatoxin_B1
                oDataRow.Item(msMycotoxin_Aflatoxin_B2) = .Mycotoxin_Aflatoxin_B2
                oDataRow.Item(msMycotoxin_Aflatoxin_G1) = .Mycotoxin_Aflatoxin_G1
                oDataRow.Item(msMycotoxin_Aflatoxin_G2) = .Mycotoxin_Aflatoxin_G2
                oDataRow.Item(msMycotoxin_Citrinin) = .Mycotoxin_Citrinin
                oDataRow.Item(msMycotoxin_DON_15_Acetyl) = .Mycotoxin_DON_15_Acetyl
                oDataRow.Item(msMycotoxin_DON_3_Acetyl) = .Mycotoxin_DON_3_Acetyl
                oDataRow.Item(msMycotoxin_Ergot) = .Mycotoxin_Ergot
                oDataRow.Item(msMycotoxin_Fumonisin_B1) = .Mycotoxin_Fumonisin_B1
                oDataRow.Item(msMycotoxin_Fumonisin_B2) = .Mycotoxin_Fumonisin_B2
                oDataRow.Item(msMycotoxin_Fumonisin_B3) = .Mycotoxin_Fumonisin_B3
                oDataRow.Item(msMycotoxin_Mold) = .Mycotoxin_Mold
                oDataRow.Item(msMycotoxin_Ochratoxin) = .Mycotoxin_Ochratoxin
                oDataRow.Item(msMycotoxin_Patulin) = .Mycotoxin_Patulin
                oDataRow.Item(msMycotoxin_Slaframine) = .Mycotoxin_Slaframine
                oDataRow.Item(msMycotoxin_T2) = .Mycotoxin_T2
                oDataRow.Item(msMycotoxin_Vomitoxin) = .Mycotoxin_Vomitoxin
                oDataRow.Item(msMycotoxin_Zearalenone) = .Mycotoxin_Zearalenone
            End With
            UpdateChemicalComponents_Mycotoxin = True
        Catch ex As Exception
            msErrorMessage = GetLangString(217)
            moException.HandleException(ex)
        End Try
    End Function

    '*******************************************************************************************
    'PURPOSE: v3.1.0.41 Compute Kd value of feed based on Raffrenato's paper using VENSIM
    'PARAMETERS: aNDF by Hour
    'RETURNS:  kd (rate)
    '*******************************************************************************************

    Private Function Compute_CHO_B3_kd_Vensim(ByVal oHours As System.Collections.Generic.List(Of Single), ByVal odNDFs As System.Collections.Generic.List(Of Single)) As Single

        Dim retval As Long                                    ' for return code from sub calls
        Dim nvpoints As Long                                  ' number of actual values returned
        Dim siNDF As Single
        Dim sVN_Response As String                            ' response from VENSIM command
        Dim sFilePrefix As String
        Dim oFile As System.IO.FileStream = Nothing
        Dim oWriter As System.IO.StreamWriter = Nothing
        Dim j As Integer = 0
        Dim sModelFile As String
        Dim sOptimizeFile As String
        Dim sPayOffFile As String
        Dim sRunNameFile As String
        ' Arrays hold 501 elements, but each GET_DATA call below passes element 1 and a limit of
        ' 100 points.
        Dim values(500) As Single
        Dim times(500) As Single
        Dim kd As Single

        Try
            retval = vensim_set_parent_window(0, 923857, 98923)

            ' With an empty hour list, neither data file is rewritten, so any file left in the
            ' working directory by an earlier call stays as it was.
            If oHours.Count > 0 Then
                sVN_Response = sVN_Response & odNDFs.Item(odNDFs.Count - 1)

                ' Relative path, so the file lands in the current working directory, not the
                ' application directory. Each line is hour, tab, dNDF, so 24.4 and 0.4567 give
                ' "24", a tab and "0.457". odNDFs needs at least as many items as oHours, or the
                ' index error is caught below.
                oFile = New FileStream("dNDF_Values.dat", FileMode.Create)
                If Not (oFile Is Nothing) Then
                    oWriter = New StreamWriter(oFile, System.Text.Encoding.UTF8)
                    If Not (oWriter Is Nothing) Then
                        For j = 0 To oHours.Count - 1
                            oWriter.WriteLine(Format(oHours.Item(j), "0") & Chr(9) & Format(odNDFs.Item(j), "0.000"))
                        Next
                        oWriter.Close()
                        oWriter = Nothing
                    End If
                    oFile.Close()
                    oFile = Nothing
                End If
                ' Writes one line per hour, each repeating the last dNDF value: three hours ending
                ' at 0.21 give three lines of "0.210". FileMode.Create truncates any existing
                ' file.
                oFile = New FileStream("iNDF_1r.dat", FileMode.Create)
                If Not (oFile Is Nothing) Then
                    oWriter = New StreamWriter(oFile, System.Text.Encoding.UTF8)
                    If Not (oWriter Is Nothing) Then
                        For j = 0 To oHours.Count - 1
                            oWriter.WriteLine(Format(odNDFs.Item(odNDFs.Count - 1), "0.000"))
                        Next
                        oWriter.Close()
                        oWriter = Nothing
                    End If
                    oFile.Close()
                    oFile = Nothing
                End If
            End If
            ' All four model, optimization, payoff and run files are expected beside the
            ' executable.
            sModelFile = My.Application.Info.DirectoryPath & "\Raffrenato Rate Calculator.vmf"
            sOptimizeFile = My.Application.Info.DirectoryPath & "\Opt Setting 1 rate.voc"
            sPayOffFile = My.Application.Info.DirectoryPath & "\Opt Setting 1 rate.vpd"
            sRunNameFile = My.Application.Info.DirectoryPath & "\Ratecalc1.vdf"

            ' Order matters: the model is loaded, the optimization, payoff and run-name settings
            ' are applied and old runs are cleared before RUN_OPTIMIZE starts.
            retval = VENSIM_COMMAND("SPECIAL>LOADMODEL|" & sModelFile)
            retval = vensim_be_quiet(1)
            retval = VENSIM_COMMAND("SIMULATE>OPTPARM|" & sOptimizeFile)
            retval = VENSIM_COMMAND("SIMULATE>PAYOFF|" & sPayOffFile)
            retval = VENSIM_COMMAND("SIMULATE>RUNNAME|" & sRunNameFile)
            retval = VENSIM_COMMAND("SPECIAL>CLEARRUNS|")

            retval = VENSIM_COMMAND("MENU>RUN_OPTIMIZE|O")

            ' Each call overwrites values(1), so only the first time point of each variable is
            ' kept. kd is read last because later reads would replace it.
            nvpoints = VENSIM_GET_DATA(sRunNameFile, "Lag 1r", "time", values(1), times(1), 100)
            Dim sLag As Single = values(1)
            nvpoints = VENSIM_GET_DATA(sRunNameFile, "iNDF 1r", "time", values(1), times(1), 100)
            Dim siNDF_1r As Single = values(1)
            nvpoints = VENSIM_GET_DATA(sRunNameFile, "kd", "time", values(1), times(1), 100)
            kd = values(1)
            ' Scales the fitted rate by 100, so 0.045 becomes 4.5.
            kd = kd * 100


        Catch ex As Exception
            ' After any failure, kd keeps whatever it held, which is 0 if the failure came before
            ' kd was assigned.
            msErrorMessage = GetLangString(236)
            moException.HandleException(ex)
        Finally
            ' The result is assigned in Finally, so the caller always gets a value, even after an
            ' exception.
            Compute_CHO_B3_kd_Vensim = kd
            ' Closes streams left open when writing failed midway. Errors while closing go to the
            ' handler and are not rethrown.
            Try
                If Not (oWriter Is Nothing) Then oWriter.Close()
                If Not (oFile Is Nothing) Then oFile.Close()
            Catch exClose As Exception
                moException.HandleException(exClose)
            End Try
        End Try
    End Function

#Region "public variables"

    'Master Feeds Screen Events
    Public Delegate Sub DisplayMessageEventHandler(ByVal sMessage As String)

#End Region

End Class
