' Builds the SQL text that inserts or updates one feed's header row in Feeds and its row in
' Feeds_Chemical_III, and loads feeds from one or more user feedbanks into the feed structure.
' Both SQL builders read the same per-feed indexed properties (name, source ID, mill ID, dates,
' prices) and use cCompany.CompanyId as the Source, so a header row and its chemical row share the
' same identifying values. The header builder also chooses a column set from mnFeedBankVersion.
' Loading first collects feeds from each feedbank named in moFeedBanksToGetFeeds, or from the
' default feedbank when none are listed, and only then copies them into the structure. Errors go
' to moException and surface as a False result.
Imports PriroZo
Imports System.Collections.ObjectModel

Partial Public Class cFeed_UserFeedBank
    Inherits cFeed

#Region "PRIVATE Variables Used"

    'Feeds from Feedbank 1, Feedbank 2 ... Feedbank N
#End Region


#Region "PROPERTIES & METHODS FOR USERFEEDBANKS CLASS - Structure and Functions"


#Region "FUNCTION Generating SQL Statements for User's Feedbanks CRUD Operations "
    ''' <summary>
    ''' Fills sFeedsChemicalCompIIISQL with an INSERT or UPDATE for the Feeds_Chemical_III row of
    ''' the feed at iFeedIndex. It returns True only when the text was built; on False the caller
    ''' should not run the string.
    ''' </summary>
    Private Function GenerateSQLFor_FeedChemicalComponentsIII(ByRef sFeedsChemicalCompIIISQL As String, _
                                                        ByVal iFeedIndex As Integer, ByVal bAdd As Boolean) As Boolean
        ' Start from failure so that any exception caught below leaves the function returning
        ' False.
        GenerateSQLFor_FeedChemicalComponentsIII = False
        Try
            Dim moFeedChemicalComp As cFeedChemicalComponent = FeedChemicalComponent(iFeedIndex)

            ' bAdd picks a new row (INSERT) or an existing row (UPDATE); the caller decides which
            ' applies.
            If bAdd Then
                ' Only the four identifying columns are written here, with CompanyId as Source, so
                ' the row matches the header row that GenerateSQLFor_Header writes with the same
                ' values.
                sFeedsChemicalCompIIISQL = "INSERT INTO Feeds_Chemical_III (FeedName," & _
                                            "Source,SourceID,Mill_ID) VALUES (" & _
                                            moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & "," & _
                                            moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                                            moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & "," & _
                                            moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False) & ")"
            Else
                ' The WHERE clause uses the same four current values as the SET, so those columns
                ' identify the row. The update reaches only a row that already holds exactly these
                ' values.
                sFeedsChemicalCompIIISQL = "UPDATE Feeds_Chemical_III Set " & _
                                " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", " & _
                                                                "SourceID = " & moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & ", " & _
                                                                "Mill_ID = " & moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False) & ", " & _
                                                                "FeedName= " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & " WHERE " & _
                                                                "Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " And " & _
                                                                " SourceID = " & moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & _
                                                                " And " & " FeedName = " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & _
                                                                " And " & " Mill_ID = " & moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False)
            End If
            moFeedChemicalComp = Nothing
            ' Reached only after the SQL string has been assigned.
            GenerateSQLFor_FeedChemicalComponentsIII = True
        Catch ex As Exception
            ' The exception is passed to the shared handler and not rethrown, so callers see only
            ' the False result.
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Fills sHeaderSQL with an INSERT or UPDATE for the feed's row in the Feeds table. It also
    ''' defaults any unset edit dates on the feed itself, so those defaults stay in memory after the
    ''' call. It returns True only when the string was built.
    ''' </summary>
    Private Function GenerateSQLFor_Header(ByRef sHeaderSQL As String, _
                                           ByVal iFeedIndex As Integer, _
                                           ByVal bAdd As Boolean) As Boolean
        GenerateSQLFor_Header = False
        ' Price is stored per metric ton, so under US units it is converted before it goes into
        ' the SQL.
        Dim nBasePrice As Single
        Dim moFeedBankSettings As cFeedbankSettings = Nothing
        Dim sLastUpdtDate As String = ""
        Dim sPriceLastUpdtDate As String = ""
        Dim sLabSubDate As String = ""
        Dim sJALNENEX_CreateDate As String = ""
        Try
            'first get the data from the feed 
            If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                ' Under metric units FeedPrice is already per metric ton and is used unchanged.
                nBasePrice = FeedPrice(iFeedIndex) 'metric tons
            Else 'US = customary units 
                nBasePrice = FeedPrice(iFeedIndex) 'short tons
                ' FeedPrice holds a per-short-ton value under US units, and
                ' ConvertValueToMetricUnit turns it into money per metric ton before storage.
                nBasePrice = ConvertValueToMetricUnit(nBasePrice, ConverionFor.ForPrice) 'this function gives money/metric ton
            End If
            ' DBNull, the time-only midnight value and 12/30/1899 are all treated as an unset
            ' date. Any of them is replaced with today's date and written back through the
            ' property.
            If IsDBNull(LastEditedOn(iFeedIndex)) Or LastEditedOn(iFeedIndex) = CDate("#12:00:00 AM#") _
                   Or LastEditedOn(iFeedIndex) = #12/30/1899# Then
                LastEditedOn(iFeedIndex) = Now.Date 'Last edited on default to the current date
            End If
            ' The same three unset markers are checked for the price date.
            If IsDBNull(PriceLastEditedOn(iFeedIndex)) Or _
                        PriceLastEditedOn(iFeedIndex) = CDate("#12:00:00 AM#") Or _
                        PriceLastEditedOn(iFeedIndex) = #12/30/1899# Then
                ' Because the block above has already replaced an unset LastEditedOn, this test
                ' normally passes and the price date inherits the feed's edit date.
                If Not (IsDBNull(LastEditedOn(iFeedIndex))) And LastEditedOn(iFeedIndex) <> CDate("#12:00:00 AM#") _
                                                     And LastEditedOn(iFeedIndex) <> #12/30/1899# Then
                    'If Feed was Created Before Price was Updated then Use this Feed Create (Last Updated) Date For
                    'Price Last Update Date Also
                    PriceLastEditedOn(iFeedIndex) = LastEditedOn(iFeedIndex)
                Else
                    ' Reached only if LastEditedOn still reads as unset after the default above.
                    PriceLastEditedOn(iFeedIndex) = Now.Date 'Price Last Edited on default to the current date
                End If
            End If

            'Grab Date and carefully format the date for USER FEEDBANK
            'Year-day-month patterns are written as MM/dd/yyyy, all others use the default date string
            Select Case System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                ' For year-day-month culture patterns, the dates are reformatted into
                ' month-day-year order instead of being left in the culture's default form.
                Case "yyyy/dd/MM", "yyyy-dd-MM", "yyyy/d/M", "yyyy-d-M", "yy/d/M", "yy-d-M", "yy/dd/MM", "yy-dd-MM"
                    ' In a .NET custom date format, "/" stands for the current culture's date
                    ' separator, so a culture whose pattern uses "-" gets hyphens here.
                    sLastUpdtDate = Format(Me.LastEditedOn(iFeedIndex), "MM/dd/yyyy")
                    sPriceLastUpdtDate = Format(PriceLastEditedOn(iFeedIndex), "MM/dd/yyyy")
                    sLabSubDate = Format(SampleSubmissionDate(iFeedIndex), "MM/dd/yyyy")
                    sJALNENEX_CreateDate = Format(JALNENEX_CreateDate(iFeedIndex), "MM/dd/yyyy")

                ' For these patterns the Date is assigned straight to a String. The implicit
                ' conversion follows the current culture, so the stored text keeps that culture's
                ' order.
                Case "MM/dd/yyyy", "MM-dd-yyyy" 'US format
                    'No issue, no need to calculate, as both are in same format
                    sLastUpdtDate = LastEditedOn(iFeedIndex)
                    sPriceLastUpdtDate = PriceLastEditedOn(iFeedIndex)
                    sLabSubDate = SampleSubmissionDate(iFeedIndex)
                    sJALNENEX_CreateDate = JALNENEX_CreateDate(iFeedIndex)

                ' Day-first patterns are also left in the culture's own order by the implicit
                ' conversion.
                Case "dd/MM/yyyy", "dd-MM-yyyy"
                    'No issue, no need to calculate, as both are in same format
                    sLastUpdtDate = LastEditedOn(iFeedIndex)
                    sPriceLastUpdtDate = PriceLastEditedOn(iFeedIndex)
                    sLabSubDate = SampleSubmissionDate(iFeedIndex)
                    sJALNENEX_CreateDate = JALNENEX_CreateDate(iFeedIndex)

                ' Year-month-day patterns are likewise passed through unchanged.
                Case "yyyy/MM/dd", "yyyy-MM-dd"
                    'No issue, no need to calculate, as both are in same format
                    sLastUpdtDate = LastEditedOn(iFeedIndex)
                    sPriceLastUpdtDate = PriceLastEditedOn(iFeedIndex)
                    sLabSubDate = SampleSubmissionDate(iFeedIndex)
                    sJALNENEX_CreateDate = JALNENEX_CreateDate(iFeedIndex)

                ' Any pattern not listed above also falls back to the culture-dependent implicit
                ' Date-to-String conversion.
                Case Else


                    sLastUpdtDate = LastEditedOn(iFeedIndex)
                    sPriceLastUpdtDate = PriceLastEditedOn(iFeedIndex)
                    sLabSubDate = SampleSubmissionDate(iFeedIndex)
                    sJALNENEX_CreateDate = JALNENEX_CreateDate(iFeedIndex)
            End Select


            ' This runs after the Select, so it overrides whatever string the Select produced for
            ' an unset JALNENEX date. LabSubmissionDate gets no such placeholder.
            If IsDBNull(JALNENEX_CreateDate(iFeedIndex)) Or _
                        JALNENEX_CreateDate(iFeedIndex) = CDate("#12:00:00 AM#") Or _
                        JALNENEX_CreateDate(iFeedIndex) = #12/30/1899# Then

                ' Whatever text the Select produced for an unset JALNENEX date is replaced with
                ' this fixed placeholder, so the column never receives the unset markers.
                sJALNENEX_CreateDate = "1/1/1900" 'Set to Default Date
            End If


            'Now generate the SQL

            If bAdd Then
                ' Feedbanks below version 12 have only the 18 original columns. Writing the newer
                ' lab, tag and JALNENEX columns to them would fail, so the version picks the
                ' column set.
                If mnFeedBankVersion < 12 Then
                    ' The column list and the VALUES list must stay in the same order and have the
                    ' same count (18). Source and FeedDataSource both take CompanyId, and
                    ' WorkingPrice is reset to the base price on every save. AvailableInMill is
                    ' always True, and Unlockable is the inverse of the locked flag. Boolean
                    ' values go in unquoted as the text True or False.
                    sHeaderSQL = " INSERT INTO Feeds (Source,SourceID,Mill_ID,FeedName,FeedType," & _
                                " LastUpdateDate,Price_LastUpdateDate,EditedBy,BasePrice,WorkingPrice,IndependentWorkingPrice," & _
                                " AvailableInMill,Density,FeedDataSource,Purchased,Unlockable,PWD,Notes) " & _
                    " VALUES (" & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                                  moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & "," & _
                                  moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False) & "," & _
                                  moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & "," & _
                                  moGlobalGen.QuotedString(FeedType(iFeedIndex), False) & "," & _
                                  moGlobalGen.QuotedString(sLastUpdtDate, False) & "," & _
                                  moGlobalGen.QuotedString(sPriceLastUpdtDate, False) & "," & _
                                  moGlobalGen.QuotedString(cInit.CurrentLoggedInUser, False) & "," & _
                                  moGlobalGen.QuotedString(CStr(nBasePrice), False) & "," & _
                                  moGlobalGen.QuotedString(CStr(nBasePrice), False) & "," & _
                                  CStr(muaUserFeedbanksFeeds(iFeedIndex).bIdFeedHasIndependentWkgPrice) & "," & _
                                  CStr(True) & "," & _
                                  moGlobalGen.QuotedString(CStr(FeedChemicalComponent(iFeedIndex).General_Density), False) & "," & _
                                  moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                                  CStr(IsFeedPurchased(iFeedIndex)) & "," & _
                                  CStr(Not (IsFeedLockedForEditing(iFeedIndex))) & "," & _
                                  moGlobalGen.QuotedString(Me.FeedPassword(iFeedIndex), False) & "," & _
                                  moGlobalGen.QuotedString(FeedNote(iFeedIndex), False) & ")"
                Else 'Version 12 Feedbank
                    ' Version 12 writes 31 columns in the same order as its VALUES list. Appending
                    ' "" to a value turns Nothing into an empty string before quoting.
                    ' JALNENEX_SourceID takes the AMTSID value. Display_Formula takes
                    ' DisplayNutrientsSpecs as unquoted text, and LabSubmissionDate takes the date
                    ' string prepared above, which has no unset-date placeholder.
                    sHeaderSQL = " INSERT INTO Feeds (Source,SourceID,Mill_ID,FeedName,FeedType," & _
                                            " LastUpdateDate,Price_LastUpdateDate,EditedBy,BasePrice,WorkingPrice,IndependentWorkingPrice," & _
                                            " AvailableInMill,Density,FeedDataSource,Purchased,Unlockable,PWD,Notes,Lab,LabSampleID,LabSubmissionDate," & _
                                             "TAG_ID, Alt_ID_1, Alt_ID_2, Alt_ID_3, Alt_ID_4, JALNENEX_SourceID, JALNENEX_Name, JALNENEX_CreateDate," & _
                                            "Display_Formula,Product_Type) " & _
                                            " VALUES (" & moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                                                              moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & "," & _
                                                              moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False) & "," & _
                                                              moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & "," & _
                                                              moGlobalGen.QuotedString(FeedType(iFeedIndex), False) & "," & _
                                                              moGlobalGen.QuotedString(sLastUpdtDate, False) & "," & _
                                                              moGlobalGen.QuotedString(sPriceLastUpdtDate, False) & "," & _
                                                              moGlobalGen.QuotedString(cInit.CurrentLoggedInUser, False) & "," & _
                                                              moGlobalGen.QuotedString(CStr(nBasePrice), False) & "," & _
                                                              moGlobalGen.QuotedString(CStr(nBasePrice), False) & "," & _
                                                              CStr(muaUserFeedbanksFeeds(iFeedIndex).bIdFeedHasIndependentWkgPrice) & "," & _
                                                              CStr(True) & "," & _
                                                              moGlobalGen.QuotedString(CStr(FeedChemicalComponent(iFeedIndex).General_Density), False) & "," & _
                                                              moGlobalGen.QuotedString(cCompany.CompanyId, False) & "," & _
                                                              CStr(IsFeedPurchased(iFeedIndex)) & "," & _
                                                              CStr(Not (IsFeedLockedForEditing(iFeedIndex))) & "," & _
                                                              moGlobalGen.QuotedString(FeedPassword(iFeedIndex), False) & "," & _
                                                              moGlobalGen.QuotedString(FeedNote(iFeedIndex), False) & "," & _
                                                              moGlobalGen.QuotedString(FeedLab(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(FeedLabSampleID(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(sLabSubDate & "", False) & "," & _
                                                              moGlobalGen.QuotedString(TAG_ID(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(ALT_ID_1(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(ALT_ID_2(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(ALT_ID_3(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(ALT_ID_4(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(AMTSID(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(JALNENEX_Name(iFeedIndex) & "", False) & "," & _
                                                              moGlobalGen.QuotedString(sJALNENEX_CreateDate & "", False) & "," & _
                                                              CStr(DisplayNutrientsSpecs(iFeedIndex)) & "," & _
                         moGlobalGen.QuotedString(ProductType(iFeedIndex) & "", False) & ")"
                End If
            Else
                ' Updates use the same version split as inserts, so the SET list never names a
                ' column that an older feedbank lacks.
                If mnFeedBankVersion < 12 Then
                    ' The SET list rewrites every header column, including the four key columns.
                    ' The WHERE clause matches on the same current Source, SourceID, FeedName and
                    ' Mill_ID, so only a row that already has those values is changed.
                    sHeaderSQL = " UPDATE Feeds Set " & " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", " & _
                                            " SourceID = " & moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & ", " & _
                                            " Mill_ID = " & moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False) & ", " & _
                                            "FeedName = " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & ", " & _
                                            " FeedType = " & moGlobalGen.QuotedString(FeedType(iFeedIndex), False) & ", " & _
                                            " BasePrice = " & moGlobalGen.QuotedString(CStr(nBasePrice), False) & ", " & _
                                            " WorkingPrice = " & moGlobalGen.QuotedString(CStr(nBasePrice), False) & ", " & _
                                            " IndependentWorkingPrice=" & CStr(muaUserFeedbanksFeeds(iFeedIndex).bIdFeedHasIndependentWkgPrice) & ", " & _
                                            " AvailableInMill = " & CStr(True) & ", " & _
                                            " LastUpdateDate = " & moGlobalGen.QuotedString(sLastUpdtDate, False) & ", " & _
                                            " Price_LastUpdateDate = " & moGlobalGen.QuotedString(sPriceLastUpdtDate, False) & ", " & _
                                            " EditedBy= " & moGlobalGen.QuotedString(cInit.CurrentLoggedInUser, False) & ", " & _
                                            " Density= " & moGlobalGen.QuotedString(CStr(FeedChemicalComponent(iFeedIndex).General_Density), False) & ", " & _
                                            " FeedDataSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", " & _
                                            " Purchased=" & CStr(IsFeedPurchased(iFeedIndex)) & ", " & _
                                            " Unlockable= " & CStr(Not (IsFeedLockedForEditing(iFeedIndex))) & ", " & _
                                            " PWD = " & moGlobalGen.QuotedString(Me.FeedPassword(iFeedIndex), False) & ", " & _
                                            "Notes = " & moGlobalGen.QuotedString(FeedNote(iFeedIndex), False) & " WHERE " & _
                                            "Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " And " & _
                                            " SourceID = " & moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & _
                                            " And " & _
                                            " FeedName = " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & _
                                            " And " & _
                                            " Mill_ID = " & moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False)
                Else 'version 12
                    ' This is the version 12 update: the original SET columns plus lab, tag,
                    ' alternate ID, JALNENEX, Display_Formula and Product_Type. It uses the same
                    ' four-column WHERE match as the older form.
                    sHeaderSQL = " UPDATE Feeds Set " & " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", " & _
                                        " SourceID = " & moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & ", " & _
                                            " Mill_ID = " & moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False) & ", " & _
                                            "FeedName = " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & ", " & _
                                            " FeedType = " & moGlobalGen.QuotedString(FeedType(iFeedIndex), False) & ", " & _
                                            " BasePrice = " & moGlobalGen.QuotedString(CStr(nBasePrice), False) & ", " & _
                                            " WorkingPrice = " & moGlobalGen.QuotedString(CStr(nBasePrice), False) & ", " & _
                                            " IndependentWorkingPrice=" & CStr(muaUserFeedbanksFeeds(iFeedIndex).bIdFeedHasIndependentWkgPrice) & ", " & _
                                            " AvailableInMill = " & CStr(True) & ", " & _
                                            " LastUpdateDate = " & moGlobalGen.QuotedString(sLastUpdtDate, False) & ", " & _
                                            " Price_LastUpdateDate = " & moGlobalGen.QuotedString(sPriceLastUpdtDate, False) & ", " & _
                                            " EditedBy= " & moGlobalGen.QuotedString(cInit.CurrentLoggedInUser, False) & ", " & _
                                            " Density= " & moGlobalGen.QuotedString(CStr(FeedChemicalComponent(iFeedIndex).General_Density), False) & ", " & _
                                            " FeedDataSource = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & ", " & _
                                            " Purchased=" & CStr(IsFeedPurchased(iFeedIndex)) & ", " & _
                                            " Unlockable= " & CStr(Not (IsFeedLockedForEditing(iFeedIndex))) & ", " & _
                                            " PWD = " & moGlobalGen.QuotedString(Me.FeedPassword(iFeedIndex), False) & ", " & _
                                            "Notes = " & moGlobalGen.QuotedString(FeedNote(iFeedIndex), False) & ", " & _
                                            "Lab = " & moGlobalGen.QuotedString(FeedLab(iFeedIndex) & "", False) & ", " & _
                                            "LabSampleID = " & moGlobalGen.QuotedString(FeedLabSampleID(iFeedIndex) & "", False) & ", " & _
                                            "LabSubmissionDate = " & moGlobalGen.QuotedString(sLabSubDate & "", False) & ", " & _
                                            "TAG_ID = " & moGlobalGen.QuotedString(TAG_ID(iFeedIndex), False) & ", " & _
                                            "Alt_ID_1=" & moGlobalGen.QuotedString(ALT_ID_1(iFeedIndex), False) & ", " & _
                                            "Alt_ID_2=" & moGlobalGen.QuotedString(ALT_ID_2(iFeedIndex), False) & ", " & _
                                            "Alt_ID_3=" & moGlobalGen.QuotedString(ALT_ID_3(iFeedIndex), False) & ", " & _
                                            "Alt_ID_4=" & moGlobalGen.QuotedString(ALT_ID_4(iFeedIndex), False) & ", " & _
                                            "JALNENEX_SourceID=" & moGlobalGen.QuotedString(AMTSID(iFeedIndex), False) & ", " & _
                                            "JALNENEX_Name=" & moGlobalGen.QuotedString(JALNENEX_Name(iFeedIndex), False) & ", " & _
                                            "JALNENEX_CreateDate=" & moGlobalGen.QuotedString(sJALNENEX_CreateDate, False) & ", " & _
                                            "Display_Formula= " & CStr(DisplayNutrientsSpecs(iFeedIndex)) & ", " & _
                                            "Product_Type=" & moGlobalGen.QuotedString(ProductType(iFeedIndex), False) & _
                                                                " WHERE " & _
                                            "Source = " & moGlobalGen.QuotedString(cCompany.CompanyId, False) & " And " & _
                                            " SourceID = " & moGlobalGen.QuotedString(FeedSourceID(iFeedIndex), False) & _
                                            " And " & _
                                            " FeedName = " & moGlobalGen.QuotedString(Me.FeedName(iFeedIndex), False) & _
                                            " And " & _
                                            " Mill_ID = " & moGlobalGen.QuotedString(FeedMillID(iFeedIndex), False)
                End If
            End If
            ' Success is flagged only after the SQL branch for the current version and mode has
            ' been assigned.
            GenerateSQLFor_Header = True
        Catch ex As Exception
            ' As in the chemical builder, the exception is handled here and reported only through
            ' the False result.
            moException.HandleException(ex)
        End Try
    End Function

#End Region


#Region "FUNCTIONS to bring Feeds from Selected UserFeed Banks & Assign to Structure"

    'get the feeds with criteria of model group match
    Private Function GetFeedsFromUserFeedbank() As Boolean
        ' Loads feeds from the feedbanks listed in moFeedBanksToGetFeeds, or from the default
        ' feedbank when the list is empty. It then copies them into the feed structure. It returns
        ' True only if every feedbank load and the final assignment succeed.
        GetFeedsFromUserFeedbank = False
        Dim sWhereClause As String = ""
        Dim nListIndex As Integer = 0
        Dim sSelSQL As String = ""
        Dim oUserFeedbank As cFeedbank = Nothing
        Try
            sWhereClause = " WHERE 1=1 "
            'If Any Feedbank name is supplied then get feeds from all those feedbanks 
            'Other wise, get feeds from the user's default feedbank 
            If moFeedBanksToGetFeeds.Rows.Count > 0 Then
                ' Each feedbank's result is combined in turn, so any failure leaves the load failed.
                ' A feedbank that cannot be resolved
                ' sets msErrorMessage, and the loop still goes on to the remaining rows.
                GetFeedsFromUserFeedbank = True
                ' Each row's Feedbank value names one feedbank. The rows are processed in table
                ' order.
                For nListIndex = 0 To moFeedBanksToGetFeeds.Rows.Count - 1
                    ' The row value is passed through CStr, so a DBNull cell would raise an
                    ' exception and be handled by the Catch below.
                    oUserFeedbank = GetUserFeedbankPath(CStr(moFeedBanksToGetFeeds.Rows(nListIndex).Item("Feedbank")))
                    If Not oUserFeedbank Is Nothing Then
                        ' VB's And does not short-circuit, so GetFeedsWithFeedTypeCriteria still
                        ' runs for later feedbanks after a failure. Once the result is False it
                        ' stays False. For example, results True, False, True give True, then
                        ' False, then False.
                        GetFeedsFromUserFeedbank = GetFeedsWithFeedTypeCriteria(oUserFeedbank) And GetFeedsFromUserFeedbank
                    Else
                        ' call a db error
                        GetFeedsFromUserFeedbank = False 'end the process due to the db error
                        ' The message is a localized string looked up by number. A later success
                        ' does not clear it, and the load result stays False.
                        msErrorMessage = GetLangString(202)
                    End If
                Next
            Else
                ' With no feedbanks listed, the empty name is passed to resolve the user's default
                ' feedbank, and its single load result becomes the function's result.
                oUserFeedbank = GetUserFeedbankPath("")
                GetFeedsFromUserFeedbank = GetFeedsWithFeedTypeCriteria(oUserFeedbank)
            End If

            'Once the feeds have been initialized, then we have the feed names
            If GetFeedsFromUserFeedbank Then
                'Assign Feeds from the user feedbank feeds to the Feeds structure
                GetFeedsFromUserFeedbank = AssignFeedFromUserFeedbankToStructure()
            End If
        Catch ex As Exception
            ' Any exception from resolving, loading or assigning reports the whole load as failed,
            ' even if some feedbanks were already read.
            GetFeedsFromUserFeedbank = False
            moException.HandleException(ex)
        End Try
    End Function

#End Region

#End Region 'END OF PROPERTIES & METHODS FOR USERFEEDBANKS CLASS - Structure, Finctions and Subs


End Class
