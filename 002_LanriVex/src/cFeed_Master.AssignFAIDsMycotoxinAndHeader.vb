' Copies one feed's data between DataRows and the feed's chemical-component record, in both
' directions. Two readers fill the fatty-acid ID fields and the mycotoxin fields of
' FeedChemicalComponent(index) from a row. Two writers copy a feed's header fields, and then its
' whole component set, into rows for the header and Data1 tables. GetDefaultProductType caches the
' default product type in msDefaultProductType, and the header writer falls back on that value.
' Each method returns True on success, and False after handing any exception to moException.
Option Strict Off
Option Explicit On

Imports PriroZo.mCommonGlobals
Imports CPC.Convert
Imports CPC.Parsing
Imports Microsoft.VisualBasic.FileIO
Imports TORTANO.ExportSolutionExportSolutionData
Imports JalnoVan.EISAPI
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Partial Public Class cFeed_Master
    Inherits cFeed

#Region " Private Functions "

    ''' <summary>
    ''' Fills the fatty-acid ID fields of the feed at iIndex from one row of the source table.
    ''' AssignDataTo_Data1 later writes these same fields back out, so values set here reach the
    ''' Data1 row unchanged.
    ''' </summary>
    Private Function AssignChemicalComponents_FAIDs(ByVal oDataRow As DataRow, ByVal iIndex As Integer) As Boolean

        Try

            With Me.FeedChemicalComponent(iIndex)


                ' With no row, no field changes and the function still returns True. Only an
                ' exception makes it return False.
                If oDataRow Is Nothing = False Then

                    ' Concatenating with "" turns the cell into text before CSng1 converts it, so
                    ' a DBNull cell reaches CSng1 as an empty string rather than as DBNull.
                    .IDFA_C12_0 = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C12_0))
                    .IDFA_C14_0 = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C14_0))
                    .IDFA_C16_0 = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C16_0))
                    .IDFA_C16_1 = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C16_1))
                    .IDFA_C18_0 = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C18_0))
                    .IDFA_C18_1_Cis = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C18_1_Cis))
                    .IDFA_C18_1_Trans = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C18_1_Trans))
                    .IDFA_C18_2 = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C18_2))
                    .IDFA_C18_3 = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C18_3))
                    .IDFA_FAT = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_Fat_ID))
                    .IDFA_Lipolysis_Rate = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_Lipolysis_Rate))
                    .IDFA_OtherLipid_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_Other_Lipid))
                    .IDFA_Adj_Factor = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_Adj_Factor))
                    ' Ash is read only when feeds come from the master feedbank. For any other
                    ' source IDFA_Ash keeps whatever value it already held, which
                    ' AssignDataTo_Data1 still writes out.
                    If muSourceToGetFeeds = SourceForFeed.FromMasterFeedbank Then .IDFA_Ash = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_Ash))

                    ' The C18:4 column stands in for all four newer IDs. If it exists but DHA, EPA
                    ' or DPA does not, Item throws, the catch runs, and the function returns False
                    ' with the earlier fields already set.
                    If oDataRow.Table.Columns.Contains(msIDFAT_C18_4_ID) = True Then
                        .IDFA_C18_4_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_C18_4_ID))
                        .IDFA_DHA_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_DHA_ID))
                        .IDFA_EPA_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_EPA_ID))
                        .IDFA_DPA_ID = moGlobalGen.CSng1("" & oDataRow.Item(msIDFAT_DPA_ID))
                    Else
                        ' Zeroing the four fields for older tables stops values from a previous
                        ' load of this index from carrying over.
                        .IDFA_C18_4_ID = 0
                        .IDFA_DHA_ID = 0
                        .IDFA_EPA_ID = 0
                        .IDFA_DPA_ID = 0
                    End If

                End If
            End With

            AssignChemicalComponents_FAIDs = True

        Catch ex As Exception
            ' The message is set before the exception is handled, so msErrorMessage already holds
            ' it when HandleException runs.
            msErrorMessage = GetLangString(97)
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Fills the mycotoxin fields of the feed at iIndex from a row of the third feed table, using
    ''' the same text-then-CSng1 conversion as the fatty-acid reader. A missing row leaves the
    ''' fields untouched and returns True. A missing column throws, sets the mycotoxin error message
    ''' and returns False, with the fields before it already assigned.
    ''' </summary>
    Private Function AssignChemicalComponents_Mycotoxin(ByVal oDataFeed3Row As DataRow, ByVal iIndex As Integer) As Boolean
        Dim fVal As Single = 0.0

        Try

            If oDataFeed3Row Is Nothing = False Then
                With Me.FeedChemicalComponent(iIndex)
                    .Mycotoxin_Aflatoxin_B1 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Aflatoxin_B1))
                    .Mycotoxin_Aflatoxin_B2 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Aflatoxin_B2))
                    .Mycotoxin_Aflatoxin_G1 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Aflatoxin_G1))
                    .Mycotoxin_Aflatoxin_G2 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Aflatoxin_G2))
                    .Mycotoxin_Citrinin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Citrinin))
                    .Mycotoxin_DON_15_Acetyl = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_DON_15_Acetyl))
                    .Mycotoxin_DON_3_Acetyl = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_DON_3_Acetyl))
                    .Mycotoxin_Ergot = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Ergot))
                    .Mycotoxin_Fumonisin_B1 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Fumonisin_B1))
                    .Mycotoxin_Fumonisin_B2 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Fumonisin_B2))
                    .Mycotoxin_Fumonisin_B3 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Fumonisin_B3))
                    .Mycotoxin_Mold = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Mold))
                    .Mycotoxin_Ochratoxin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Ochratoxin))
                    .Mycotoxin_Patulin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Patulin))
                    .Mycotoxin_Slaframine = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Slaframine))
                    .Mycotoxin_T2 = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_T2))
                    .Mycotoxin_Vomitoxin = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Vomitoxin))
                    .Mycotoxin_Zearalenone = moGlobalGen.CSng1("" & oDataFeed3Row.Item(msMycotoxin_Zearalenone))
                End With
            End If

            AssignChemicalComponents_Mycotoxin = True
        Catch ex As Exception
            msErrorMessage = GetLangString(218)
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Find the Current Default Product Type in the PT table.
    ''' </summary>
    ''' <returns>Current Default Product Type in the PT table.</returns>
    ''' <remarks></remarks>
    Private Function GetDefaultProductType() As String
        Dim oPT As cProductTypes
        Dim i As Integer
        Dim sProdType As String = ""

        Try
            ' GetProductTypes(True) must succeed before the list is scanned. If it fails,
            ' msDefaultProductType keeps its earlier value.
            oPT = New cProductTypes()
            If oPT.GetProductTypes(True) = True Then
                ' The first product type flagged as default wins. If none is flagged,
                ' msDefaultProductType is left unchanged.
                For i = 0 To oPT.NoOfProductTypes - 1
                    'Find Default Product Type
                    If oPT.IsProductTypeSetAsDefault(i) = True Then
                        ' The result goes into msDefaultProductType, which AssignDataTo_Header
                        ' uses for feeds with an empty product type. This method must therefore
                        ' run before any header rows are built.
                        msDefaultProductType = oPT(i)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' An exception here is swallowed without reaching moException, and
            ' msDefaultProductType keeps whatever it held before the failure.
            sProdType = ""
        Finally
            GetDefaultProductType = sProdType

        End Try
    End Function
    ''' <summary>
    ''' Assign feed Items to Header Table(Activities Table).
    ''' </summary>
    ''' <param name="oDataRow">DataRow to be added to table in which data is to be assigned.</param>
    ''' <param name="iFeedIndex">Index of feed in feed collection.</param>
    ''' <returns><b>True</b> if Data successfully added to DataRow.<br/><b>False</b> in case of Error.</returns>
    ''' <remarks></remarks>
    Private Function AssignDataTo_Header(ByRef oDataRow As DataRow, ByVal iFeedIndex As Integer) As Boolean

        Try

            ' The default property returns the feed's name. The name, mill ID and source ID are
            ' trimmed here but written untrimmed by AssignDataTo_Data1.
            oDataRow.Item(msFeedName) = Me(iFeedIndex).Trim()


            oDataRow.Item(msMill_ID) = Me.FeedMillID(iFeedIndex).Trim()
            oDataRow.Item(msSourceID) = Me.FeedSourceID(iFeedIndex).Trim()
            oDataRow.Item(msFeedType) = Me.FeedType(iFeedIndex)

            ' The SQL Server branch fills missing last-edit and price dates with Now. The other
            ' branch copies LastEditedOn unchecked and writes it for a missing price date too, the
            ' date the feed grids show for a feed with none.
            If cInit.Database.DatabaseType = DataSourceType.SQLServer Then
                ''''''''''''''''''
                'SQL-Server code
                '''''''''''''''''''
                If Not IsDBNull(Me.LastEditedOn(iFeedIndex)) And Me.LastEditedOn(iFeedIndex) <> #12:00:00 AM# Then
                    oDataRow.Item(msLastUpdateDate) = Me.LastEditedOn(iFeedIndex)
                Else
                    oDataRow.Item(msLastUpdateDate) = Now
                End If

                If Not IsDBNull(Me.PriceLastEditedOn(iFeedIndex)) And Me.PriceLastEditedOn(iFeedIndex) <> #12:00:00 AM# Then
                    oDataRow.Item(msPriceLastUpdateDate) = Me.PriceLastEditedOn(iFeedIndex)
                Else
                    oDataRow.Item(msPriceLastUpdateDate) = Now
                End If

                If Not IsDBNull(Me.SampleSubmissionDate(iFeedIndex)) Then
                    ' #12:00:00 AM# is the Date literal for 1/1/0001 midnight, the value an unset
                    ' Date holds. Such a date is treated the same as DBNull.
                    If (Me.SampleSubmissionDate(iFeedIndex) <> #12:00:00 AM#) Then

                        oDataRow.Item(msSampleSubmissionDate) = Me.SampleSubmissionDate(iFeedIndex)
                    Else
                        ' The placeholder date goes in as short-date text in the current culture's
                        ' format, not as a Date value as the create-date placeholder is.
                        oDataRow.Item(msSampleSubmissionDate) = DateTime.Parse("1/1/1900").ToShortDateString()
                    End If
                Else
                    oDataRow.Item(msSampleSubmissionDate) = DateTime.Parse("1/1/1900").ToShortDateString()
                End If

            Else
                ''''''''''''''''''''
                'v2SQL Server code
                ''''''''''''''''''''
                oDataRow.Item(msLastUpdateDate) = Me.LastEditedOn(iFeedIndex)
                If Not IsDBNull(Me.PriceLastEditedOn(iFeedIndex)) And Me.PriceLastEditedOn(iFeedIndex) <> #12:00:00 AM# Then
                    oDataRow.Item(msPriceLastUpdateDate) = Me.PriceLastEditedOn(iFeedIndex)
                Else
                    oDataRow.Item(msPriceLastUpdateDate) = Me.LastEditedOn(iFeedIndex)
                End If

                If Not IsDBNull(Me.SampleSubmissionDate(iFeedIndex)) Then
                    If (Me.SampleSubmissionDate(iFeedIndex) <> #12:00:00 AM#) Then

                        oDataRow.Item(msSampleSubmissionDate) = Me.SampleSubmissionDate(iFeedIndex)
                    Else
                        oDataRow.Item(msSampleSubmissionDate) = DateTime.Parse("1/1/1900").ToShortDateString()
                    End If
                Else
                    oDataRow.Item(msSampleSubmissionDate) = DateTime.Parse("1/1/1900").ToShortDateString()
                End If

            End If


            ' The header always records the user logged in now as editor, whoever edited the feed
            ' before.
            oDataRow.Item(msEditedBy) = cInit.CurrentLoggedInUser
            ' The leading space makes the note at least one character long. An empty note becomes
            ' " ", and a non-empty note is stored with that space in front.
            oDataRow.Item(msFeedNote) = Microsoft.VisualBasic.Space(1) & Me.FeedNote(iFeedIndex)

            ' The weighted-price flag is read directly from the muaMasterFeeds array, not through
            ' a feed property, so iFeedIndex must also be valid for that array.
            oDataRow.Item(msFeedIWP) = muaMasterFeeds(iFeedIndex).bIsWeightedPriceofFeed

            ' Prices are stored in metric units. The price is copied as is when the program runs
            ' in metric or conversion is switched off; otherwise it is converted with the price
            ' conversion. For example, with imperial units and mbSkipUnitConversion False,
            ' ConvertValueToMetricUnit does the conversion.
            If cProgramSettings.CurrentUnit = Units.Metric_Label Or mbSkipUnitConversion = True Then
                oDataRow.Item(msFeedPrice) = Me.FeedPrice(iFeedIndex)
            Else
                oDataRow.Item(msFeedPrice) = ConvertValueToMetricUnit(Me.FeedPrice(iFeedIndex), ConverionFor.ForPrice)
            End If

            ' The unlockable column is filled from IsFeedLockedForEditing as it stands.
            oDataRow.Item(msFeedUnlockable) = Me.IsFeedLockedForEditing(iFeedIndex)
            ' Composite feeds are always stored as not purchased, written as the text "False", and
            ' keep their own nutrient-spec display flag. Every other feed takes its purchased flag
            ' and has nutrient-spec display set to False.
            If Me.FeedType(iFeedIndex) = "Composite" Then
                oDataRow.Item(msFeedPurchased) = "False"
                oDataRow.Item(msDisplayNutrientSpecs) = Me.DisplayNutrientsSpecs(iFeedIndex)
            Else
                oDataRow.Item(msFeedPurchased) = Me.IsFeedPurchased(iFeedIndex)
                oDataRow.Item(msDisplayNutrientSpecs) = False
            End If

            oDataRow.Item(msFeedLab) = Me.FeedLab(iFeedIndex).Trim()
            oDataRow.Item(msFeedLabSampleID) = Me.FeedLabSampleID(iFeedIndex).Trim()

            ' An empty or Nothing password is stored as a single space, so the column never
            ' receives an empty string from this method.
            If Me.FeedPassword(iFeedIndex) & "" <> "" Then
                oDataRow.Item(msFeedPWD) = Me.FeedPassword(iFeedIndex)
            Else
                oDataRow.Item(msFeedPWD) = " "
            End If

            ' An empty AMTSID or JALNENEX name is written as the text "NONE" rather than left
            ' blank.
            If Me.AMTSID(iFeedIndex) <> "" Then
                oDataRow.Item(msFeedJALNENEX_ID) = Me.AMTSID(iFeedIndex) & ""
            Else
                oDataRow.Item(msFeedJALNENEX_ID) = "NONE"
            End If
            If Me.JALNENEX_Name(iFeedIndex) <> "" Then
                oDataRow.Item(msJALNENEX_Name) = Me.JALNENEX_Name(iFeedIndex) & ""
            Else
                oDataRow.Item(msJALNENEX_Name) = "NONE"
            End If
            If cInit.Database.DatabaseType = DataSourceType.SQLServer Then

                ''''''''''''''''''
                'SQL-Server code
                '''''''''''''''''''
                If Not IsDBNull(Me.JALNENEX_CreateDate(iFeedIndex)) And Me.JALNENEX_CreateDate(iFeedIndex) <> #12:00:00 AM# Then

                    oDataRow.Item(msJALNENEX_CreateDate) = Me.JALNENEX_CreateDate(iFeedIndex)
                Else
                    ' In the SQL Server branch a missing or zero create date becomes 1/1/1900 as a
                    ' Date value, overwriting whatever the row held.
                    oDataRow.Item(msJALNENEX_CreateDate) = DateTime.Parse("1/1/1900")
                End If
            Else
                ''''''''''''''''''''
                'v2SQL Server code
                ''''''''''''''''''''
                If Not IsDBNull(Me.JALNENEX_CreateDate(iFeedIndex)) Then
                    ' A create date whose text matches one of these zero-date forms leaves the
                    ' column as it was, and a new feed's empty column gets 1/1/1900. The comparison
                    ' is on CStr output, so it follows the current culture's date format.
                    If CStr(Me.JALNENEX_CreateDate(iFeedIndex)) <> "12:00:00 AM" And CStr(Me.JALNENEX_CreateDate(iFeedIndex)) <> "12/30/1899" And CStr(Me.JALNENEX_CreateDate(iFeedIndex)) <> "01/01/0001" And CStr(Me.JALNENEX_CreateDate(iFeedIndex)) <> "1/1/0001" And CStr(Me.JALNENEX_CreateDate(iFeedIndex)) <> "0:00:00" And CStr(Me.JALNENEX_CreateDate(iFeedIndex)) <> "00:00:00" Then

                        oDataRow.Item(msJALNENEX_CreateDate) = Me.JALNENEX_CreateDate(iFeedIndex)
                    ElseIf IsDBNull(oDataRow.Item(msJALNENEX_CreateDate)) Then
                        oDataRow.Item(msJALNENEX_CreateDate) = DateTime.Parse("1/1/1900")
                    End If
                Else
                    ' A DBNull create date always overwrites the column with 1/1/1900, unlike a
                    ' zero date, which keeps an existing value.
                    oDataRow.Item(msJALNENEX_CreateDate) = DateTime.Parse("1/1/1900")
                End If

            End If
            ' The column test is made on moFeed_Header, not on oDataRow's own table. The row
            ' passed in is taken to have the same columns, or the five writes below throw and the
            ' method returns False.
            If moFeed_Header.Columns.Contains(msTAG_ID) Then

                oDataRow.Item(msTAG_ID) = Me.TAG_ID(iFeedIndex)
                oDataRow.Item(msALT_ID_1) = Me.ALT_ID_1(iFeedIndex)
                oDataRow.Item(msALT_ID_2) = Me.ALT_ID_2(iFeedIndex)
                oDataRow.Item(msALT_ID_3) = Me.ALT_ID_3(iFeedIndex)
                oDataRow.Item(msALT_ID_4) = Me.ALT_ID_4(iFeedIndex)
            End If
            ' An empty product type is replaced in the feed itself as well as in the row, so the
            ' default persists on the feed after this call.
            If Me.ProductType(iFeedIndex) = "" Then
                Me.ProductType(iFeedIndex) = msDefaultProductType
            End If
            oDataRow.Item(msProduct_Type) = Me.ProductType(iFeedIndex)
            ' Alt_ID always receives the fixed text "ALTID". The row also records FdIndex, so the
            ' caller can map the row back to its position in the feed collection.
            oDataRow.Item("Alt_ID") = "ALTID"

            'ADD FEED INDEX TO DATAROW.
            oDataRow.Item("FdIndex") = iFeedIndex

            ' Any exception leaves the row partly filled with the fields written before the
            ' failure, and the function returns False.
            AssignDataTo_Header = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes every chemical-component value of the feed at iFeedIndex into one Data1 row,
    ''' including the fatty-acid IDs filled by AssignChemicalComponents_FAIDs. A missing column or a
    ''' failed conversion throws, leaving the row partly filled and the result False.
    ''' </summary>
    Private Function AssignDataTo_Data1(ByRef oDataRow As DataRow, ByVal iFeedIndex As Integer) As Boolean

        Try

            oDataRow.Item(msFeedName) = Me(iFeedIndex)
            oDataRow.Item(msMill_ID) = Me.FeedMillID(iFeedIndex)
            oDataRow.Item(msSourceID) = Me.FeedSourceID(iFeedIndex)

            With Me.FeedChemicalComponent(iFeedIndex)
                oDataRow.Item(msGeneral_Conc) = .General_Conc
                oDataRow.Item(msGeneral_Density) = .General_Density
                oDataRow.Item(msGeneral_DM) = .General_DM
                oDataRow.Item(msGeneral_Forage) = .General_Forage
                oDataRow.Item(msProtine_ADIP) = .Protine_ADIP
                oDataRow.Item(msProtine_CP) = .Protine_CP
                ' Column and property names do not always match. NDIP takes Protine_NDIPCP, NPN
                ' takes Protine_NH3, Lignin takes CHO_Lignin_DM, and the PROT columns take the PRT
                ' properties.
                oDataRow.Item(msProtine_NDIP) = .Protine_NDIPCP
                oDataRow.Item(msProtine_NPN) = .Protine_NH3
                oDataRow.Item(msProtine_SP) = .Protine_SP
                oDataRow.Item(msCHO_Acetic) = .CHO_Acetic
                oDataRow.Item(msCHO_ADF) = .CHO_ADF
                oDataRow.Item(msCHO_ASH) = .CHO_ASH
                oDataRow.Item(msCHO_Butyric) = .CHO_Butyric
                oDataRow.Item(msCHO_Lactic) = .CHO_Lactic
                oDataRow.Item(msCHO_Lignin) = .CHO_Lignin_DM
                oDataRow.Item(msCHO_NDF) = .CHO_NDF
                oDataRow.Item(msCHO_Other_OAs) = .CHO_Other_OAs
                oDataRow.Item(msCHO_peNDF) = .CHO_peNDF
                oDataRow.Item(msCHO_Propionic) = .CHO_Propionic
                oDataRow.Item(msCHO_Starch) = .CHO_Starch
                oDataRow.Item(msCHO_Sugar) = .CHO_Sugar
                oDataRow.Item(msCHO_Soluble_Fiber) = .CHO_Soluble_Fiber
                oDataRow.Item(msFAT_C12_0) = .FAT_C12_0
                oDataRow.Item(msFAT_C14_0) = .FAT_C14_0
                oDataRow.Item(msFAT_C16_0) = .FAT_C16_0
                oDataRow.Item(msFAT_C16_1) = .FAT_C16_1
                oDataRow.Item(msFAT_C18_0) = .FAT_C18_0
                oDataRow.Item(msFAT_C18_1_Trans) = .FAT_C18_1_Trans
                oDataRow.Item(msFAT_C18_1_Cis) = .FAT_C18_1_Cis
                oDataRow.Item(msFAT_C18_2) = .FAT_C18_2
                oDataRow.Item(msFAT_C18_3) = .FAT_C18_3
                oDataRow.Item(msFAT_EE) = .FAT_EE
                oDataRow.Item(msFAT_Glycerol) = .FAT_Glycerol
                oDataRow.Item(msFAT_Other_Lipid) = .FAT_Other_Lipid
                oDataRow.Item(msFAT_TFA_EE) = .FAT_TFA_EE
                oDataRow.Item(msFAT_TFA_DM) = .FAT_TFA_DM
                oDataRow.Item(msFAT_C18_4) = .FAT_C18_4
                oDataRow.Item(msFAT_DPA) = .FAT_DPA
                oDataRow.Item(msRates_CHO_A1_kd) = .Rates_CHO_A1_kd
                oDataRow.Item(msRates_CHO_A2_kd) = .Rates_CHO_A2_kd
                oDataRow.Item(msRates_CHO_A3_kd) = .Rates_CHO_A3_kd
                oDataRow.Item(msRates_CHO_A4_kd) = .Rates_CHO_A4_kd
                oDataRow.Item(msRates_CHO_B1_kd) = .Rates_CHO_B1_kd
                oDataRow.Item(msRates_CHO_B2_kd) = .Rates_CHO_B2_kd
                oDataRow.Item(msRates_CHO_B3_kd) = .Rates_CHO_B3_kd
                oDataRow.Item(msRates_CHO_C_kd) = .Rates_CHO_C_kd
                oDataRow.Item(msRates_PROT_A_kd) = .Rates_PRT_A_kd
                oDataRow.Item(msRates_PROT_B1_kd) = .Rates_PRT_B1_kd
                oDataRow.Item(msRates_PROT_B2_kd) = .Rates_PRT_B2_kd
                oDataRow.Item(msRates_PROT_B3_kd) = .Rates_PRT_B3_kd
                oDataRow.Item(msRates_PROT_C_kd) = .Rates_PRT_C_kd
                oDataRow.Item(msIDS_CHO_A1_ID) = .IDS_CHO_A1_ID
                oDataRow.Item(msIDS_CHO_A2_ID) = .IDS_CHO_A2_ID
                oDataRow.Item(msIDS_CHO_A3_ID) = .IDS_CHO_A3_ID
                oDataRow.Item(msIDS_CHO_A4_ID) = .IDS_CHO_A4_ID
                oDataRow.Item(msIDS_CHO_B1_ID) = .IDS_CHO_B1_ID
                oDataRow.Item(msIDS_CHO_B2_ID) = .IDS_CHO_B2_ID
                oDataRow.Item(msIDS_CHO_B3_ID) = .IDS_CHO_B3_ID
                oDataRow.Item(msIDS_CHO_C_ID) = .IDS_CHO_C_ID
                oDataRow.Item(msIDS_PROT_A_ID) = .IDS_PRT_A_ID
                oDataRow.Item(msIDS_PROT_B1_ID) = .IDS_PRT_B1_ID
                oDataRow.Item(msIDS_PROT_B2_ID) = .IDS_PRT_B2_ID
                oDataRow.Item(msIDS_PROT_B3_ID) = .IDS_PRT_B3_ID
                oDataRow.Item(msIDS_PROT_C_ID) = .IDS_PRT_C_ID
                oDataRow.Item(msIDFAT_C12_0) = .IDFA_C12_0
                oDataRow.Item(msIDFAT_C14_0) = .IDFA_C14_0
                oDataRow.Item(msIDFAT_C16_0) = .IDFA_C16_0
                oDataRow.Item(msIDFAT_C16_1) = .IDFA_C16_1
                oDataRow.Item(msIDFAT_C18_0) = .IDFA_C18_0
                oDataRow.Item(msIDFAT_C18_1_Cis) = .IDFA_C18_1_Cis
                oDataRow.Item(msIDFAT_C18_1_Trans) = .IDFA_C18_1_Trans
                oDataRow.Item(msIDFAT_C18_2) = .IDFA_C18_2
                oDataRow.Item(msIDFAT_C18_3) = .IDFA_C18_3
                oDataRow.Item(msIDFAT_Fat_ID) = .IDFA_FAT
                oDataRow.Item(msIDFAT_Lipolysis_Rate) = .IDFA_Lipolysis_Rate
                oDataRow.Item(msIDFAT_Other_Lipid) = .IDFA_OtherLipid_ID
                oDataRow.Item(msIDFAT_Adj_Factor) = .IDFA_Adj_Factor
                ' Ash and the four newer fatty-acid IDs are always written. Their values are those
                ' AssignChemicalComponents_FAIDs set, or zeroed, or left in place for non-feedbank
                ' sources.
                oDataRow.Item(msIDFAT_Ash) = .IDFA_Ash
                oDataRow.Item(msIDFAT_C18_4_ID) = .IDFA_C18_4_ID
                oDataRow.Item(msIDFAT_DHA_ID) = .IDFA_DHA_ID
                oDataRow.Item(msIDFAT_EPA_ID) = .IDFA_EPA_ID
                oDataRow.Item(msIDFAT_DPA_ID) = .IDFA_DPA_ID

                'ADD FEED INDEX TO DATAROW.
                oDataRow.Item("FeedIndex") = iFeedIndex
            End With

            ' Data1 rows carry the index in a column named FeedIndex, while header rows use
            ' FdIndex, so code that joins the two must use each table's own name.
            AssignDataTo_Data1 = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function
#End Region

End Class
