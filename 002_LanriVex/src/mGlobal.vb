Option Strict Off
Option Explicit On
Public Module mGlobal

    Public Enum Units
        Metric_Label = 1
        English_Label = 2
    End Enum

    Public Enum ConverionFor
        ForOther = 0
        ForVit_NEL = 1
        ForPrice = 2
        ForLength = 3
        ForWeight = 4
    End Enum

    Public Enum SourceForFeed
        FromMasterFeedbank = 0
        FromFeedLibrary = 1
        FromFeedList = 2
    End Enum

    ''' <summary>
    ''' XML and XF1 keep the values of JalnoVan's FileFormatType, which is assigned from this.
    ''' </summary>
    Public Enum ImportExportData
        XML = 0
        XF1 = 1
        XMLAsFed = 2
        BMXML = 3
        TAGS = 4
    End Enum

    ''' <summary>
    ''' The order is the order of the price-unit combos, whose SelectedIndex is passed as this.
    ''' </summary>
    Public Enum PricingUnit
        Unit_PerLb = 0
        Unit_Per100Lb = 1
        Unit_PerTon = 2
        Unit_PerKg = 3
        Unit_Per100Kg = 4
        Unit_PerTonne = 5
    End Enum

    ''' <summary>
    ''' Any value other than InFeedName and InSourceID searches both columns.
    ''' </summary>
    Public Enum SearchInColumn
        InFeedName = 0
        InSourceID = 1
        None = 2
    End Enum

    Public Enum IncludeFeedBank
        InCludeAll = 0
    End Enum

    ''' <summary>
    ''' Language ids of the messages the classes name rather than number.
    ''' </summary>
    Public Enum StringID
        Failure_CompositeDeletion = 314
        Failure_AddComposite = 315
        Failure_AddfeedInComposite = 316
        Failure_GetComposites = 317
        Failure_Composite_Save = 318
    End Enum

    Public Enum BelvaTecDllLabels
        Feedbank_Should_Be_Provided_A20 = 319
        There_Was_Error_While_Getting_Details_o22 = 320
        There_Was_Error_While_Saving_Feedank_Det_e24 = 321
        There_Was_Error_While_Deleting_the_Feedb27 = 322
        FeedBank_Name_Needs_to_be_Provided_fo28 = 323
        There_Was_Error_While_Deleting_the_Feedb29 = 324
        Error_getting_User_Feedbank_Properti30 = 325
        User_Feedbank_File_Does_not_Exists31 = 326
        The_Feedbank_Already_Exists50 = 327
        There_Was_Error_While_Creating_the_Feedba52 = 328
        Master_FeedbankStr = 329
        Master_Feedbank_Not_Exists_s133 = 330
    End Enum

    Public Enum Numbers
        InvalidData = 10
        GetDefaultSettingsFailed = 42
        AddDefaultSettingsFailed = 43
        SaveDefaultSettingsFailed = 44
    End Enum

    Public Enum cChemicalCompGroupIDs
        General = 28
    End Enum

    Public Const m_InvalidRecordinFeedlist As Integer = 331
    Public Const m_CheckFeedlist As Integer = 332
    Public Const m_DataCollectionFailed As Integer = 333
    Public Const m_NotExistsOn As Integer = 334
    Public Const m_PleaseVerify As Integer = 335
    Public Const m_ErrorGettingFeeds As Integer = 336
    Public Const m_FailedToDeleteFeed As Integer = 337
    Public Const skMSG_Deleting As Integer = 338
    Public Const m_provideValidFileNamePath As Integer = 339

    'Name of the master feedbank in the user log
    Public gsMasterFeedbank As String = "Master Feedbank"
    Public gsUserFeedbankPassword As String = "<USER_FEEDBANK_PASSWORD>"
    Public gsLibraryFeedbankPassword As String = "<LIBRARY_FEEDBANK_PASSWORD>"
    'Set by the application at start-up
    Public gnFeedbankVersion As Integer = 0

    Public Function GetLangString(ByVal sLangID As String) As String
        Return cLangInitialize.GetLangString(sLangID)
    End Function

    ''' <summary>
    ''' Quoted, comma-separated values of one column, for an SQL IN ( ) list.
    ''' </summary>
    Public Function GetInQueryString(ByVal oDataTable As DataTable, ByVal sColumnName As String) As String
        Dim sValues As New List(Of String)
        For Each oRow As DataRow In oDataTable.Rows
            sValues.Add("'" & ("" & oRow.Item(sColumnName)).Replace("'", "''") & "'")
        Next
        Return String.Join(",", sValues)
    End Function

    ''' <summary>
    ''' Imported price to a per-1000 kg (metric) or per-2000 lb (English) price, by the same table
    ''' as cImportExportComposites.ConvertPriceForComposite.
    ''' </summary>
    Public Function ConvertPrice(ByVal nPrice As Single, ByVal uPricingUnit As PricingUnit) As Single
        Dim oComposites As New cImportExportComposites
        oComposites.PricingUnit = uPricingUnit
        Return oComposites.ConvertPriceForComposite(nPrice)
    End Function

End Module
