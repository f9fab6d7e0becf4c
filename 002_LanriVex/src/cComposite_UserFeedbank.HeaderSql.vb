Option Strict Off
Option Explicit On

Partial Public Class cComposite_UserFeedbank
    Inherits cComposite


    ''' <summary>
    ''' Builds one INSERT (bAdd True) or UPDATE (bAdd False) for the CompositeFeeds row of feed
    ''' iFeedIndex inside composite iCompIndex, and returns it through sHeaderSQL. Returns True only
    ''' when the whole string was built without an exception. On any exception it returns False, and
    ''' sHeaderSQL keeps the value the caller passed in, because the assignment happens only after
    ''' the full expression is built.
    ''' </summary>
    Private Function GenerateSQLFor_Header(ByRef sHeaderSQL As String, ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer, ByVal bAdd As Boolean) As Boolean
        ' Holds the metric feed price as a Single, which keeps about seven significant digits. The
        ' same value is written to both BasePrice and WorkingPrice in all four statements. CStr
        ' turns it into text using the current culture's decimal separator, so 12.5 becomes "12,5"
        ' under a culture that uses a comma.
        Dim nBasePrice As Single
        ' Starts as False and becomes True only on the last line of the Try block. The Finally
        ' block copies it into the function result, so an exception anywhere before that line
        ' returns False.
        Dim bRetVal As Boolean = False
        ' Read only by the two INSERT branches. Both UPDATE branches write a literal False for
        ' IsComposite and never look at this flag.
        Dim bIsFeedAsCompFlag As Boolean = False
        ' Filled by every arm of the Select Case, including Case Else, so it is always assigned
        ' before bAdd is tested. It goes into LastUpdateDate in all four statements.
        Dim sLastUpdateDate As String = ""
        ' Goes into Price_LastUpdateDate in all four statements, and is formatted the same way as
        ' sLastUpdateDate.
        Dim sLastPriceUpdateDate As String = ""
        ' Always formatted, but used only by the two version-12 statements, for the
        ' LabSubmissionDate column.
        Dim sLabSubDate As String = ""
        ' Also used only by the version-12 statements, for JALNENEX_CreateDate. Unlike
        ' sLabSubDate, it is quoted without vbNullString appended.
        Dim sJALNENEX_CreateDate As String = ""

        ' Every read below goes through mColUserFeedbankComposites.Item(iCompIndex). Collection(Of
        ' T).Item throws ArgumentOutOfRangeException when the index is below zero or not below
        ' Count, and a Nothing oFeeds throws NullReferenceException. Either one jumps straight to
        ' Catch, before sHeaderSQL is assigned.
        Try
            ' The metric price, the composite flag and the formatted date strings are set here
            ' for both the insert and the update.
                ' Prices are written in metric units. A price is taken as stored when the current
                ' unit is metric. Otherwise it is converted with ConvertValueToMetricUnit for
                ' price before it is used for both BasePrice and WorkingPrice.
                If cProgramSettings.CurrentUnit = mGlobal.Units.Metric_Label Then
                    ' Item returns a copy of the UserFeedbankComposites structure. oFeeds is a
                    ' reference field, though, so the copy points at the same cCompositeFeed
                    ' object, and the read sees that feed's live price.
                    nBasePrice = mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedPrice(iFeedIndex)
                Else
                    ' The raw stored price is read first, in the same way as in the metric branch.
                    ' The next line then overwrites it with the converted value.
                    nBasePrice = mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedPrice(iFeedIndex)
                    ' The conversion method is called on the same feed object that holds the
                    ' price. ConverionFor.ForPrice selects how the value is converted, and the
                    ' result replaces nBasePrice before any SQL is built.
                    nBasePrice = mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ConvertValueToMetricUnit(nBasePrice, ConverionFor.ForPrice)
                End If
                ' IsComposite records whether this ingredient is itself a composite feed.
                If mColUserFeedbankComposites.Item(iCompIndex).oFeeds.IsFeedAsComposite(iFeedIndex) Then
                    ' After this If/Else the flag always equals the result of IsFeedAsComposite
                    ' for this feed index, whatever value it held before.
                    bIsFeedAsCompFlag = True
                Else
                    ' This repeats the initial False explicitly, so the flag does not depend on
                    ' how it was declared.
                    bIsFeedAsCompFlag = False
                End If


                ' The first four pattern pairs put the year first and the day before the month, so
                ' CStr would write the date in year, day, month order. They get an explicit month,
                ' day, year format instead. Every other pattern, including the Case Else fallback,
                ' uses CStr and so keeps the current culture's own order. For example, 5 March
                ' under "yyyy/dd/MM" is written with 03 before 05. The "/" in the format string is
                ' the culture's date separator, so it may come out as "-".
                Select Case System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
                    ' The match is on the exact ShortDatePattern string, so each layout lists both
                    ' its slash and its hyphen spelling. A pattern such as "yyyy.dd.MM" matches
                    ' neither and falls through to Case Else.
                    Case "yyyy/dd/MM", "yyyy-dd-MM"
                        ' The VB Format function with "MM/dd/yyyy" always writes a two-digit month
                        ' and day and a four-digit year. The text therefore has a fixed width,
                        ' whichever of the two patterns matched.
                        sLastUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        ' Formatted with the same string as LastEditedOn, so the two edit dates in
                        ' one row always share the same layout.
                        sLastPriceUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        ' Formatted even when mnFeedBankVersion is below 12. In that case the
                        ' result is never placed in the statement.
                        sLabSubDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex), "MM/dd/yyyy")
                        ' Feeds the JALNENEX_CreateDate column in both the version-12 INSERT and
                        ' the version-12 UPDATE.
                        sJALNENEX_CreateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex), "MM/dd/yyyy")
                    ' This pattern has single-digit day and month, but the fixed format string
                    ' pads them. Day 5 of month 3 therefore becomes "03/05/" followed by the year,
                    ' not the unpadded culture form.
                    Case "yyyy/d/M", "yyyy-d-M"
                        ' Same explicit month-first format as the other year-first arms, so every
                        ' year-first culture writes identical text for the same date.
                        sLastUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        sLastPriceUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        sLabSubDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex), "MM/dd/yyyy")
                        sJALNENEX_CreateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex), "MM/dd/yyyy")
                    ' Two-digit-year patterns still produce a four-digit year, because the format
                    ' string uses "yyyy" and not the culture's "yy".
                    Case "yy/d/M", "yy-d-M"
                        ' Same padded month-first text as the "yyyy/d/M" arm, so the year width of
                        ' the culture pattern does not reach the SQL.
                        sLastUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        sLastPriceUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        sLabSubDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex), "MM/dd/yyyy")
                        sJALNENEX_CreateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex), "MM/dd/yyyy")
                    ' Two-digit-year, two-digit-day-and-month layout. As in the "yy/d/M" arm, the
                    ' output is the full month, day, four-digit year form.
                    Case "yy/dd/MM", "yy-dd-MM"
                        ' Identical statements to the other three year-first arms. A change to the
                        ' format string must be made in all four arms to keep them consistent.
                        sLastUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        sLastPriceUpdateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex), "MM/dd/yyyy")
                        sLabSubDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex), "MM/dd/yyyy")
                        sJALNENEX_CreateDate = Format(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex), "MM/dd/yyyy")
                    ' From this arm on, CStr is used. For a Date, CStr writes the culture's short
                    ' date, and adds the long time only when the time part is not midnight. A
                    ' value with a time of day therefore carries that time into the column text.
                    Case "MM/dd/yyyy", "MM-dd-yyyy"
                        ' Under a month-first culture, CStr gives the same month, day, year order
                        ' that the explicit Format arms produce, apart from any time part.
                        sLastUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex))
                        sLastPriceUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex))
                        sLabSubDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex))
                        sJALNENEX_CreateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex))
                    ' Day-first cultures keep their own order through CStr. Day 5 of month 3
                    ' becomes "05/03/" and the year, the reverse of the month-first text the
                    ' year-first arms write.
                    Case "dd/MM/yyyy", "dd-MM-yyyy"
                        ' The same date can therefore reach the LastUpdateDate column with day and
                        ' month in either order, depending on the culture of the machine that
                        ' saves it.
                        sLastUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex))
                        sLastPriceUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex))
                        sLabSubDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex))
                        sJALNENEX_CreateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex))
                    ' A year-first, month-before-day culture keeps its own order through CStr, so
                    ' day 5 of month 3 comes out as the year followed by "/03/05", with the
                    ' culture's separator.
                    Case "yyyy/MM/dd", "yyyy-MM-dd"
                        ' This arm does not swap the order like the year-first arms above, because
                        ' this pattern already puts the month before the day.
                        sLastUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex))
                        sLastPriceUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex))
                        sLabSubDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex))
                        sJALNENEX_CreateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex))
                    ' Any pattern not listed above lands here, for example one with "." separators
                    ' or an unpadded month-first layout. CStr then writes the date in that
                    ' culture's own short form.
                    Case Else
                        ' The same CStr rule applies, so a time part that is not midnight is
                        ' appended here as well.
                        sLastUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.LastEditedOn(iFeedIndex))
                        sLastPriceUpdateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.PriceLastEditedOn(iFeedIndex))
                        sLabSubDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.SampleSubmissionDate(iFeedIndex))
                        sJALNENEX_CreateDate = CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_CreateDate(iFeedIndex))
                End Select

                ' mnFeedBankVersion is declared with the value 0, which takes the shorter layout.
                ' A version of 11.9 still takes it, and 12.0 takes the longer one. The INSERT
                ' branches read the DM percentage from oFeeds.FeedPercentageValue_DM. Both UPDATE
                ' branches read it from the structure's own daFeedPercentageValue array, so the
                ' two can write different numbers for the same feed.
                If bAdd Then
                ' A feed bank version below 12 gets the shorter column set. Version 12 and above
                ' adds the lab, identifier and product columns. Any change to one branch's column
                ' order must be matched in its own VALUES list.
                If Me.mnFeedBankVersion < 12 Then
                    ' The column list and the VALUES list must stay in the same order; this branch
                    ' writes 22 columns. The IsComposite, Purchased and Unlockable Booleans are
                    ' concatenated without quoting, so they go in as the text True or False.
                    ' Unlockable is the inverse of IsCompositeLocked. FdIndex is always written as
                    ' 0. Source, FeedSource and FeedDataSource all take the company ID. Appending
                    ' vbNullString turns a Nothing string into an empty string before it is
                    ' quoted.
                    sHeaderSQL = " INSERT INTO CompositeFeeds (Source,SourceID,Mill_ID,CompositeName,FeedSource,FeedSourceID" & _
                                "," & "FeedName,FeedMill_ID,FeedType, LastUpdateDate,Price_LastUpdateDate,EditedBy,BasePrice,WorkingPrice,DMper" & _
                                ",FdIndex,IsComposite, FeedDataSource,Purchased,Unlockable,PWD,Notes)  VALUES " & _
                                "(" & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeName(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedType(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(sLastUpdateDate) & "," & _
                                moGlobalGen.QuotedString(sLastPriceUpdateDate) & "," & _
                                moGlobalGen.QuotedString(cInit.CurrentLoggedInUser) & "," & _
                                moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                moGlobalGen.QuotedString(CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedPercentageValue_DM(iFeedIndex))) & "," & _
                                moGlobalGen.QuotedString(CStr(0)) & "," & _
                                bIsFeedAsCompFlag & "," & _
                                moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                mColUserFeedbankComposites.Item(iCompIndex).oFeeds.IsFeedPurchased(iFeedIndex) & "," & _
                                CStr(Not Me.IsCompositeLocked(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(Me.CompositePasswordLable(iCompIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeNotes(iCompIndex) & vbNullString) & ")"



                ElseIf Me.mnFeedBankVersion >= 12 Then
                    ' The column list and the VALUES list must stay in the same order and have the
                    ' same count. This branch writes the 22 columns of the older layout plus 15
                    ' more: lab, sample ID and date, TAG_ID, Alt_ID_1 to Alt_ID_4, Product_Type,
                    ' the JALNENEX columns, Display_Formula, IndependentWorkingPrice and Density.
                    ' That makes 37 in all.
                    sHeaderSQL = " INSERT INTO CompositeFeeds (Source,SourceID,Mill_ID,CompositeName,FeedSource,FeedSourceID" & _
                                "," & "FeedName,FeedMill_ID,FeedType, LastUpdateDate,Price_LastUpdateDate,EditedBy,BasePrice,WorkingPrice,DMper" & _
                                ",FdIndex,IsComposite, FeedDataSource,Purchased,Unlockable,PWD,Notes,Lab,LabSampleID,LabSubmissionDate, TAG_ID, Alt_ID_1, Alt_ID_2, Alt_ID_3, Alt_ID_4, Product_Type,JALNENEX_Name,JALNENEX_SourceID,JALNENEX_CreateDate,Display_Formula,IndependentWorkingPrice,Density)  VALUES " & _
                                "(" & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeName(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedType(iFeedIndex)) & "," & _
                                moGlobalGen.QuotedString(sLastUpdateDate) & "," & _
                                moGlobalGen.QuotedString(sLastPriceUpdateDate) & "," & _
                                moGlobalGen.QuotedString(cInit.CurrentLoggedInUser) & "," & _
                                moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                moGlobalGen.QuotedString(CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedPercentageValue_DM(iFeedIndex))) & "," & _
                                moGlobalGen.QuotedString(CStr(0)) & "," & _
                                bIsFeedAsCompFlag & "," & _
                                moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                mColUserFeedbankComposites.Item(iCompIndex).oFeeds.IsFeedPurchased(iFeedIndex) & "," & _
                                CStr(Not Me.IsCompositeLocked(iCompIndex)) & "," & _
                                moGlobalGen.QuotedString(Me.CompositePasswordLable(iCompIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeNotes(iCompIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedLab(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedLabSampleID(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(sLabSubDate & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.TAG_ID(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_1(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_2(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_3(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_4(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(Me.CompositeProductType(iCompIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_Name(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.AMTSID(iFeedIndex) & vbNullString) & "," & _
                                moGlobalGen.QuotedString(sJALNENEX_CreateDate) & "," & _
                                mColUserFeedbankComposites.Item(iCompIndex).oFeeds.Display_Formula(iFeedIndex) & "," & _
                                mColUserFeedbankComposites.Item(iCompIndex).oFeeds.IWPCompositeFeed(iFeedIndex) & "," & _
                                moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.Density(iFeedIndex) & vbNullString) & ")"
                End If
            Else
                ' The update branch chooses its column set by the same version-12 threshold as the
                ' insert.
                If Me.mnFeedBankVersion < 12 Then
                    ' The row is matched on eight values: Source, SourceID, Mill_ID,
                    ' CompositeName, FeedSource, FeedSourceID, FeedName and FeedMill_ID. In the
                    ' WHERE clause, Mill_ID is compared with CompositeMillID, which the SET list
                    ' also assigns. IsComposite is always written as False and
                    ' AvailableInMill as True, whatever the feed holds.
                    sHeaderSQL = " UPDATE CompositeFeeds SET " & _
                                    " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                    " SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex)) & "," & _
                                    " Mill_ID  = " & moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex)) & ", compositeName = " & moGlobalGen.QuotedString(Me.CompositeName(iCompIndex)) & "," & _
                                    " FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                    " FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex)) & "," & _
                                    " FeedName = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex)) & "," & _
                                    " FeedMill_ID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex)) & "," & _
                                    " FeedType = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedType(iFeedIndex)) & "," & _
                                    " LastUpdateDate = " & moGlobalGen.QuotedString(sLastUpdateDate) & "," & _
                                    " Price_LastUpdateDate = " & moGlobalGen.QuotedString(sLastPriceUpdateDate) & "," & _
                                    " EditedBy= " & moGlobalGen.QuotedString(cInit.CurrentLoggedInUser) & "," & _
                                    " BasePrice = " & moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                    " WorkingPrice = " & moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                    " DMPer = " & moGlobalGen.QuotedString(CStr(mColUserFeedbankComposites.Item(iCompIndex).daFeedPercentageValue(iFeedIndex))) & ", FIndex =" & moGlobalGen.QuotedString(CStr(0)) & ", IsComposite=" & CStr(False) & "," & _
                                    " AvailableInMill = " & CStr(True) & "," & _
                                    " Density= " & moGlobalGen.QuotedString(CStr(0)) & "," & _
                                    " FeedDataSource = " & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                    " Purchased=" & CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.IsFeedPurchased(iFeedIndex)) & "," & _
                                    " Unlockable= " & CStr(Not Me.IsCompositeLocked(iCompIndex)) & ", " & _
                                    " PWD = " & moGlobalGen.QuotedString(Me.CompositePasswordLable(iCompIndex)) & ", Notes =" & moGlobalGen.QuotedString(Me.CompositeNotes(iCompIndex) & vbNullString) & _
                                   " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId) & _
                                    " AND  SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex)) & _
                                    " AND  Mill_ID = " & moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex)) & _
                                    " AND  CompositeName = " & moGlobalGen.QuotedString(Me.CompositeName(iCompIndex)) & _
                                    " AND  FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId) & _
                                    " And  FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex)) & _
                                    " AND  FeedName = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex)) & _
                                    "AND  FeedMill_ID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex))
                ElseIf Me.mnFeedBankVersion >= 12 Then
                    ' The SET list repeats the older layout and then adds the lab, identifier,
                    ' product, JALNENEX, Display_Formula, IndependentWorkingPrice and Density
                    ' columns. Display_Formula and IndependentWorkingPrice are concatenated
                    ' without quotes. The JALNENEX_SourceID column is filled from AMTSID here, as
                    ' it is in the insert.
                    sHeaderSQL = " UPDATE CompositeFeeds SET " & _
                                  " Source = " & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                  " SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex)) & "," & _
                                  " Mill_ID  = " & moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex)) & ", compositeName = " & moGlobalGen.QuotedString(Me.CompositeName(iCompIndex)) & "," & _
                                  " FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                  " FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex)) & "," & _
                                  " FeedName = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex)) & "," & _
                                  " FeedMill_ID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex)) & "," & _
                                   " FeedType = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedType(iFeedIndex)) & "," & _
                                  " LastUpdateDate = " & moGlobalGen.QuotedString(sLastUpdateDate) & "," & _
                                  " Price_LastUpdateDate = " & moGlobalGen.QuotedString(sLastPriceUpdateDate) & "," & _
                                  " EditedBy= " & moGlobalGen.QuotedString(cInit.CurrentLoggedInUser) & "," & _
                                  " BasePrice = " & moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                  " WorkingPrice = " & moGlobalGen.QuotedString(CStr(nBasePrice)) & "," & _
                                  " DMPer = " & moGlobalGen.QuotedString(CStr(mColUserFeedbankComposites.Item(iCompIndex).daFeedPercentageValue(iFeedIndex))) & ", FIndex =" & moGlobalGen.QuotedString(CStr(0)) & ", IsComposite=" & CStr(False) & "," & _
                                  " AvailableInMill = " & CStr(True) & "," & _
                                  " FeedDataSource = " & moGlobalGen.QuotedString(cCompany.CompanyId) & "," & _
                                  " Purchased=" & CStr(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.IsFeedPurchased(iFeedIndex)) & "," & _
                                  " Unlockable= " & CStr(Not Me.IsCompositeLocked(iCompIndex)) & ", " & _
                                  " PWD = " & moGlobalGen.QuotedString(Me.CompositePasswordLable(iCompIndex)) & ", Notes =" & moGlobalGen.QuotedString(Me.CompositeNotes(iCompIndex) & vbNullString) & "," & _
                                  " Lab = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedLab(iFeedIndex) & vbNullString) & ", " & _
                                  " LabSampleID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedLabSampleID(iFeedIndex) & vbNullString) & "," & _
                                  " LabSubmissionDate = " & moGlobalGen.QuotedString(sLabSubDate & vbNullString) & "," & _
                                  " TAG_ID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.TAG_ID(iFeedIndex) & vbNullString) & "," & _
                                  " Alt_ID_1=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_1(iFeedIndex) & vbNullString) & "," & _
                                  " Alt_ID_2=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_2(iFeedIndex) & vbNullString) & "," & _
                                  " Alt_ID_3=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_3(iFeedIndex) & vbNullString) & "," & _
                                  " Alt_ID_4=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.ALT_ID_4(iFeedIndex) & vbNullString) & "," & _
                                  " Product_Type=" & moGlobalGen.QuotedString(Me.CompositeProductType(iCompIndex) & vbNullString) & "," & _
                                  "JALNENEX_Name=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.JALNENEX_Name(iFeedIndex) & vbNullString) & "," & _
                                  "JALNENEX_SourceID=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.AMTSID(iFeedIndex) & vbNullString) & "," & _
                                  "JALNENEX_CreateDate=" & moGlobalGen.QuotedString(sJALNENEX_CreateDate) & "," & _
                                  "Display_Formula=" & mColUserFeedbankComposites.Item(iCompIndex).oFeeds.Display_Formula(iFeedIndex) & "," & _
                                  "IndependentWorkingPrice=" & mColUserFeedbankComposites.Item(iCompIndex).oFeeds.IWPCompositeFeed(iFeedIndex) & "," & _
                                  "Density=" & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.Density(iFeedIndex) & vbNullString) & _
                                  " WHERE Source = " & moGlobalGen.QuotedString(cCompany.CompanyId) & _
                                  " AND  SourceID = " & moGlobalGen.QuotedString(Me.CompositeSourceID(iCompIndex)) & _
                                  " AND  Mill_ID = " & moGlobalGen.QuotedString(Me.CompositeMillID(iCompIndex)) & _
                                  " AND  CompositeName = " & moGlobalGen.QuotedString(Me.CompositeName(iCompIndex)) & _
                                  " AND  FeedSource = " & moGlobalGen.QuotedString(cCompany.CompanyId) & _
                                  " And  FeedSourceID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedSourceID(iFeedIndex)) & _
                                  " AND  FeedName = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedName(iFeedIndex)) & _
                                  "AND  FeedMill_ID = " & moGlobalGen.QuotedString(mColUserFeedbankComposites.Item(iCompIndex).oFeeds.FeedMillID(iFeedIndex))
                End If


            End If

            ' Reached only when the statement text was fully built.
            bRetVal = True
        Catch ex As Exception
            ' The exception is passed on for handling and not rethrown, so callers must check the
            ' return value before using sHeaderSQL.
            moException.HandleException(ex)

        Finally
            ' Runs on both the success and the failure path, so the function always returns
            ' bRetVal.
            GenerateSQLFor_Header = bRetVal
        End Try
    End Function
End Class
