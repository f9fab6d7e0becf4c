' Reads composite feed records from one of three sources and checks each one against the master
' feed bank, and writes composites back out in several formats. The three sources are XML with
' either of two root elements, an XML layout rooted at Transaction, and XF1 files read through
' moImportXF1. Callers first set the write-only properties: the file path, the import or export
' type, the pricing unit and similar settings. They then call ReadFile, which parses the file into
' moxCompositeList or the XF1 reader and validates each record into a fresh moMasterComposites.
' ImportComposites and ExportComposites pick their worker routine from muSourceOfImportExport.
' Mill assignment, mismatched feeds and per-composite import flags are held in shared arrays and
' collections that are read and written through indexed properties.
Imports System.Xml
Imports System.Collections.ObjectModel
Imports PriroZo.cGlobalGen
Imports System.Data
Imports ZenroMex.cComposite_Native
Imports ZenroMex.cComposite_CompPrices
Imports JalnoVan.cIngPrice
Imports ZenroMex.cFeed_Native
Imports ZenroMex.cMill_Native

Partial Public Class cImportExportComposites

#Region "XML Composite Tag Constants"
    ''' <summary>
    ''' Default log file name. The LogFileName property writes msLogFileName and does not change
    ''' this constant.
    ''' </summary>
    Private Const msDefaultLogFile As String = "ImpExpComposite.log"

    ''' <summary>
    ''' Element names for the plain XML layout. ReadFile looks up this root only when the TAGS root
    ''' is absent. Composite and feed nodes reuse Name, Mill_ID, Source_ID and Source, so the same
    ''' tag text means different fields depending on the parent element.
    ''' </summary>
    Private Const msComposite_List As String = "JALNENEX.FBM.Composites"
    Private Const msComposite_Composite As String = "Composite"
    Private Const msComposite_CompName As String = "Name"
    Private Const msComposite_CompMillID As String = "Mill_ID"
    Private Const msComposite_CompSourceID As String = "Source_ID"
    Private Const msComposite_TAG_ID As String = "Tag_ID"
    Private Const msComposite_CompSource As String = "Source"
    Private Const msComposite_CompPrice As String = "Working_Price"
    Private Const msComposite_CompIWP As String = "Independent_Working_Price"
    Private Const msComposite_CompositeFeeds As String = "Feeds"
    Private Const msComposite_CompFeed As String = "Feed"
    Private Const msComposite_CompFeedName As String = "Name"
    Private Const msComposite_CompFeedMillID As String = "Mill_ID"
    Private Const msComposite_CompFeedSourceID As String = "Source_ID"
    Private Const msComposite_CompFeedSource As String = "Source"
    Private Const msComposite_CompFeedDMPercent As String = "DM_Per"
    ''' <summary>
    ''' The plain layout stores a feed amount (AF_amount) next to DM_Per, while the TAGS layout
    ''' stores a second percentage (AF_Per) instead.
    ''' </summary>
    Private Const msComposite_CompFeedAsFedAmount As String = "AF_amount"

    Private Const msComposite_IsComposite As String = "IsComposite"

    ''' <summary>
    ''' Two-character record codes. Each is exactly miComposite_CodeLength (2) characters long.
    ''' </summary>
    Private Const msComposite_StartCode As String = "FS"
    Private Const msComposite_EndCode As String = "EF"
    Private Const msComposite_FeedCode As String = "FI"

    ''' <summary>
    ''' Fixed field widths in characters, for example 20 for a composite name, 9 for a price and 2
    ''' for the feed count. A value longer than its width cannot fit in its field.
    ''' </summary>
    Private Const miComposite_CodeLength As Integer = 2
    Private Const miComposite_SourceLength As Integer = 12
    Private Const miComposite_MillIDLength As Integer = 12
    Private Const miComposite_SourceIDLength As Integer = 7
    Private Const miComposite_CompNameLength As Integer = 20
    Private Const miComposite_CompIWPLength As Integer = 1
    Private Const miComposite_CompPriceLength As Integer = 9
    Private Const miComposite_NoOfFeedsLength As Integer = 2
    Private Const miComposite_FeedCodeLength As Integer = 2
    Private Const miComposite_FeedSpourceIDLength As Integer = 7
    Private Const miComposite_DMPercentLength As Integer = 7

    ''' <summary>
    ''' Element names for the layout handled as BMXML. ReadFile requires the root to be named
    ''' Transaction and takes the composite list from its ProductCommunications child.
    ''' ProductCommunication.ProductHeader is a single element name that contains a dot, not a path.
    ''' </summary>
    Private Const msComposite_ListFirstBM As String = "Transaction"
    Private Const msComposite_ListAllBM As String = "ProductCommunications"
    Private Const msComposite_List1BM As String = "ProductCommunication"
    Private Const msComposite_CompositeBM As String = "ProductCommunication.ProductHeader"
    Private Const msComposite_CompNameBM As String = "Description"
    Private Const msComposite_CompMillIDBM As String = "PlantCode"
    Private Const msComposite_CompSourceIDBM As String = "CentralArticleCode"
    Private Const msComposite_CompPriceBM As String = "ProductPrice"
    ''' <summary>
    ''' TotalWeight and Weight appear together with a feed Percentage, so feed shares in this layout
    ''' can come from either a weight or a percentage.
    ''' </summary>
    Private Const msComposite_CompTotalWeightBM As String = "TotalWeight"
    Private Const msComposite_CompFeedWeightBM As String = "Weight"
    Private Const msComposite_CompositeFeedsBM As String = "BillOfMaterials"
    Private Const msComposite_CompFeedBM As String = "Material"
    Private Const msComposite_CompFeedNameBM As String = "MaterialDescription"
    Private Const msComposite_CompFeedMillIDBM As String = "Mill_ID"
    Private Const msComposite_CompFeedSourceIDBM As String = "CentralArticleCode"
    Private Const msComposite_CompFeedAsFedPercentBM As String = "Percentage"

    'BM Control on XML
    '<ProductCommunication.TransactionControl>
    '</ProductCommunication.TransactionControl>

    Private Const msCompositeTAGS_List As String = "JALNENEX_Cattle_Composites"
    ''' <summary>
    ''' Element names for the TAGS XML layout. ReadFile tries this root before the older one, and
    ''' ExportTAGSDataToXML is the export routine for this type.
    ''' </summary>
    Private Const msCompositeTAGS_Composite As String = "Composite"
    Private Const msCompositeTAGS_CompName As String = "Name"
    Private Const msCompositeTAGS_CompMillID As String = "Mill_ID"
    Private Const msCompositeTAGS_CompSourceID As String = "Source_ID"
    Private Const msCompositeTAGS_TAG_ID As String = "Tag_ID"
    Private Const msCompositeTAGS_Product_type As String = "Product_type"
    Private Const msCompositeTAGS_CompSource As String = "Source"
    Private Const msCompositeTAGS_CompPrice As String = "Working_Price"
    Private Const msCompositeTAGS_CompIWP As String = "Independent_Working_Price"
    Private Const msCompositeTAGS_CompositeFeeds As String = "Feeds"
    Private Const msCompositeTAGS_CompFeed As String = "Feed"
    Private Const msCompositeTAGS_CompFeedName As String = "Name"
    Private Const msCompositeTAGS_CompFeedMillID As String = "Mill_ID"
    Private Const msCompositeTAGS_CompFeedSourceID As String = "Source_ID"
    Private Const msCompositeTAGS_CompFeedSource As String = "Source"
    Private Const msCompositeTAGS_CompFeedDMPercent As String = "DM_Per"
    Private Const msCompositeTAGS_CompFeedAFPercent As String = "AF_Per"
    ''' <summary>
    ''' Marks a feed entry inside a composite as itself being a composite, so a composite can list
    ''' another composite among its feeds.
    ''' </summary>
    Private Const msCompositeTAGS_CompFeedIsComposite As String = "IsComposite"

    ''' <summary>
    ''' Generic names for a named value entry: its name, its unit and its value.
    ''' </summary>
    Private Const msCompositeTAGS_Name As String = "Name"
    Private Const msCompositeTAGS_Unit As String = "unit"
    Private Const msCompositeTAGS_Value As String = "Value"

    ''' <summary>
    ''' One constant per component tag in the TAGS layout. Adding a new component means adding a
    ''' constant here under the same naming pattern.
    ''' </summary>
    Private Const msCompositeTAGS_DM As String = "DM" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Amprolium_AF As String = "Amprolium_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Aureomycin_AF As String = "Aureomycin_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Bambermycin_AF As String = "Bambermycin_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Beta_Agonist_AF As String = "Beta_Agonist_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Beta_Carotene As String = "Beta_Carotene" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Carotene_AF As String = "Carotene_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_DHA_AF As String = "DHA_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_EDDI_AF As String = "EDDI_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Enzymes_AF As String = "Enzymes_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_EPA_AF As String = "EPA_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Fenbendazole_AF As String = "Fenbendazole_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Flavor_AF As String = "Flavor_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Gosypol_AF As String = "Gosypol_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Molybdenum_AF As String = "Molybdenum_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Neomycin_Base_AF As String = "Neomycin_Base_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Rumatel_AF As String = "Rumatel_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Salinomycin_AF As String = "Salinomycin_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Tilmicosin_AF As String = "Tilmicosin_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Toxin_Binders_AF As String = "Toxin_Binders_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_TSI_AF As String = "TSI_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Tylosin_AF As String = "Tylosin_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Virginiamycin_AF As String = "Virginiamycin_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Yeast_AF As String = "Yeast_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Zilpaterol_AF As String = "Zilpaterol_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Zinc_Bacitracin_AF As String = "Zinc_Bacitracin_AF" '3 aug 2012	(to add new trace element)
    Private Const msCompositeTAGS_Chromium_AF As String = "Chromium_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Biotin_AF As String = "Biotin_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Niacin_AF As String = "Niacin_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Choline_AF As String = "Choline_AF" '5 Jan 2013
    Private Const msCompositeTAGS_CP_NPN_AF As String = "CP_NPN_AF" '5 Jan 2013
    Private Const msCompositeTAGS_BMD_AF As String = "BMD_AF" '5 Jan 2013
    Private Const msCompositeTAGS_FolicAcid_AF As String = "FolicAcid_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Laidlomycin_AF As String = "Laidlomycin_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Menadione_AF As String = "Menadione_AF" '5 Jan 2013
    Private Const msCompositeTAGS_PantothenicAcid_AF As String = "PantothenicAcid_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Poloxalene_AF As String = "Poloxalene_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Pyridoxine_AF As String = "Pyridoxine_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Ractopamine_AF As String = "Ractopamine_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Riboflavin_AF As String = "Riboflavin_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Sulfamethazine_AF As String = "Sulfamethazine_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Vit_B12_AF As String = "Vit_B12_AF" '5 Jan 2013
    Private Const msCompositeTAGS_Vit_C_AF As String = "Vit_C_AF" '5 Jan 2013
    Private Const msCompositeTAGS_ADF_AF As String = "ADF_AF" '28 May 2013
    Private Const msCompositeTAGS_CP_AF As String = "CP_AF" '28 May 2013
    Private Const msCompositeTAGS_EE_AF As String = "EE_AF" '28 May 2013
    Private Const msCompositeTAGS_Starch_AF As String = "Starch_AF" '28 May 2013
    Private Const msCompositeTAGS_Sugar_AF As String = "Sugar_AF" '28 May 2013
    Private Const msCompositeTAGS_Ca_AF As String = "Ca_AF" '28 May 2013
    Private Const msCompositeTAGS_Chlortetracycline_AF As String = "Chlortetracycline_AF" '28 May 2013
    Private Const msCompositeTAGS_Cl_AF As String = "Cl_AF" '28 May 2013
    Private Const msCompositeTAGS_Co_AF As String = "Co_AF" '28 May 2013
    Private Const msCompositeTAGS_Cu_AF As String = "Cu_AF" '28 May 2013
    Private Const msCompositeTAGS_Decoquinate_AF As String = "Decoquinate_AF" '28 May 2013
    Private Const msCompositeTAGS_Fe_AF As String = "Fe_AF" '28 May 2013
    Private Const msCompositeTAGS_I_AF As String = "I_AF" '28 May 2013
    Private Const msCompositeTAGS_K_AF As String = "K_AF" '28 May 2013
    Private Const msCompositeTAGS_Lasalocid_AF As String = "Lasalocid_AF" '28 May 2013
    Private Const msCompositeTAGS_Mg_AF As String = "Mg_AF" '28 May 2013
    Private Const msCompositeTAGS_Mn_AF As String = "Mn_AF" '28 May 2013
    Private Const msCompositeTAGS_Monensin_AF As String = "Monensin_AF" '28 May 2013
    Private Const msCompositeTAGS_Na_AF As String = "Na_AF" '28 May 2013
    Private Const msCompositeTAGS_Oxytetracyline_AF As String = "Oxytetracyline_AF" '28 May 2013
    Private Const msCompositeTAGS_P_AF As String = "P_AF" '28 May 2013
    Private Const msCompositeTAGS_S_AF As String = "S_AF" '28 May 2013
    Private Const msCompositeTAGS_Se_AF As String = "Se_AF" '28 May 2013
    Private Const msCompositeTAGS_VitA_AF As String = "VitA_AF" '28 May 2013
    Private Const msCompositeTAGS_VitD_AF As String = "VitD_AF" '28 May 2013
    Private Const msCompositeTAGS_VitE_AF As String = "VitE_AF" '28 May 2013
    Private Const msCompositeTAGS_Zn_AF As String = "Zn_AF" '28 May 2013
    Private Const msCompositeTAGS_Diflubenzuron_AF As String = "Diflubenzuron_AF" '10 jun 2013
    Private Const msCompositeTAGS_Methoprene_AF As String = "Methoprene_AF" '10 jun 2013
    Private Const msCompositeTAGS_MGA_AF As String = "MGA_AF" '10 jun 2013
    Private Const msCompositeTAGS_Salt_AF As String = "Salt_AF" '10 jun 2013
    Private Const msCompositeTAGS_Tetrachlorvinphos_AF As String = "Rabon_AF" '10 jun 2013    'Tag name now changed to Rabon AF from Tetrachlorvinphos AF
    Private Const msCompositeTAGS_Thiamine_AF As String = "Thiamine_AF" '10 jun 2013
#End Region

#Region "Private variables"

    Private moException As PriroZo.cException
    Private moGlobalGen As PriroZo.cGlobalGen
    ''' <summary>
    ''' Composite collection built by ReadFile. It is replaced by a new instance on every successful
    ''' read and exposed through MasterComposites.
    ''' </summary>
    Private moMasterComposites As cComposite_Master
    ''' <summary>
    ''' Selects the format for both reading and writing. TypeOfImport and TypeOfExport both set it,
    ''' so the value set last wins.
    ''' </summary>
    Private muSourceOfImportExport As mGlobal.ImportExportData
    ''' <summary>
    ''' Set by ReadFile and ExportComposites just before ValidateFile is called, marking whether the
    ''' current run is an import or an export.
    ''' </summary>
    Private muValidateFileFor As ValidateFileFor
    ''' <summary>
    ''' Child nodes of the composite list element found by ReadFile. Each entry is passed in turn to
    ''' the per-composite validation routine.
    ''' </summary>
    Private moxCompositeList As XmlNodeList
    Private moMill As cMill
    ''' <summary>
    ''' Created only the first time ReadFile reaches validation with this field still Nothing. Later
    ''' reads add to the same collection and do not clear it.
    ''' </summary>
    Private mColCompositeToFetch As Collection(Of CompositeDetails)
    ''' <summary>
    ''' These arrays are indexed by composite position. ImportComposite writes into
    ''' mbImportComposites without resizing it, so the array must already cover that index.
    ''' </summary>
    Private muComposites() As ErrorType
    Private mbImportComposites() As Boolean
    Private mbIsCompositeSaved() As Boolean
    ''' <summary>
    ''' Declared WithEvents, so handlers in this class can react to events it raises. It is created
    ''' together with mColCompositeToFetch in ReadFile.
    ''' </summary>
    Private WithEvents moMisMatchFeedsInComposites As cFeed_Master
    Private miCompIndex() As Integer
    ''' <summary>
    ''' Master feed index chosen for each mismatched feed, indexed by the position of that feed and
    ''' read and written through MasterFeedIndexAssignedToMisMatchFeed.
    ''' </summary>
    Private miMasterFeedIndex() As Integer
    Private msAvailableMillIDS() As String
    ''' <summary>
    ''' Pairs of composite index and feed index with the mill IDs that can be assigned to them.
    ''' AvailableMillsToAssign searches this collection.
    ''' </summary>
    Private mColFeedWithNoMill As Collection(Of FeedsWithBlankMill)
    Private mbBlnakMillPresnet As Boolean
    Private moLogDtls As cLogDetails
    Private moImportedComposites As cComposite_Master
    ''' <summary>
    ''' XF1 reader. ReadFile loops over its NoOfFormulas and reads FormulaCode for each formula it
    ''' reports.
    ''' </summary>
    Private WithEvents moImportXF1 As JalnoVan.cFormulaImportExport
    ''' <summary>
    ''' Feed table taken from moMasterFeeds after GetFeedDetails, for the XF1 and BMXML paths only.
    ''' </summary>
    Private moFeedDetails As System.Data.DataTable
    Private muPricingUnit As mGlobal.PricingUnit
    Private moIngPrice As JalnoVan.cIngPrice
    ''' <summary>
    ''' Has a single Int32 column, ParentCompIndex. It is created once, and on later XML or BMXML
    ''' reads only its rows are cleared.
    ''' </summary>
    Private moDT_CompositeData As System.Data.DataTable
    Private miImpCompIndex As Integer '16Feb2017
#End Region
#Region "Properties"

    ''' <summary>
    ''' Default indexed property. It scans every entry in mColFeedWithNoMill and does not stop at
    ''' the first match, so with duplicate (0, 2) pairs the last entry's sAvailableMills is
    ''' returned. It returns an empty string when no entry matches, and throws if the collection is
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property AvailableMillsToAssign(ByVal iCompIndex As Integer, ByVal iFeedIndex As Integer) As String
        Get
            Dim sReturn As String
            Dim iCnt As Integer = 0
            sReturn = ""
            For iCnt = 0 To mColFeedWithNoMill.Count - 1
                If iCompIndex = mColFeedWithNoMill(iCnt).iCompIndex And iFeedIndex = mColFeedWithNoMill(iCnt).iFeedIndex Then
                    sReturn = mColFeedWithNoMill(iCnt).sAvailableMills
                End If
            Next
            Return sReturn
        End Get
    End Property

    Public WriteOnly Property SelectedMillID() As String
        Set(ByVal value As String)
            msSelectedMillID = value
        End Set
    End Property


    Public WriteOnly Property PriceFileToRead() As String
        Set(ByVal Value As String)
            msPriceFileToRead = Value
        End Set
    End Property


    Public WriteOnly Property PricingUnit() As mGlobal.PricingUnit
        Set(ByVal Value As mGlobal.PricingUnit)
            muPricingUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' FileToExport and FileToImport both write msFileToImportExport, so only one path is held at a
    ''' time.
    ''' </summary>
    Public WriteOnly Property FileToExport() As String
        Set(ByVal Value As String)
            msFileToImportExport = Value
        End Set
    End Property

    ''' <summary>
    ''' Same field as TypeOfImport. The two names only make the intent clearer at the call site.
    ''' </summary>
    Public WriteOnly Property TypeOfExport() As mGlobal.ImportExportData
        Set(ByVal Value As mGlobal.ImportExportData)
            muSourceOfImportExport = Value
        End Set
    End Property

    Public WriteOnly Property FileToImport() As String
        Set(ByVal Value As String)
            msFileToImportExport = Value
        End Set
    End Property


    Public WriteOnly Property ExportIngAsPercent() As Boolean
        Set(ByVal Value As Boolean)
            mbExportIngAsPerct = Value
        End Set
    End Property

    Public WriteOnly Property TypeOfImport() As mGlobal.ImportExportData
        Set(ByVal Value As mGlobal.ImportExportData)
            muSourceOfImportExport = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Returns the live collection object, not a copy. Setting it replaces the collection that
    ''' later routines use, but the next successful ReadFile replaces it again.
    ''' </summary>
    Public Property MasterComposites() As cComposite_Master
        Get
            MasterComposites = moMasterComposites
        End Get
        Set(ByVal Value As cComposite_Master)
            moMasterComposites = Value
        End Set
    End Property

    Public WriteOnly Property LogFileName() As String
        Set(ByVal Value As String)
            msLogFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Marks whether the composite at iCompIndex should be imported. Throws if mbImportComposites
    ''' is Nothing or shorter than iCompIndex + 1.
    ''' </summary>
    Public WriteOnly Property ImportComposite(ByVal iCompIndex As Integer) As Boolean
        Set(ByVal value As Boolean)
            Me.mbImportComposites(iCompIndex) = value
        End Set
    End Property

    Public ReadOnly Property MisMatchFeedsInComposites() As cFeed_Master
        Get
            MisMatchFeedsInComposites = Me.moMisMatchFeedsInComposites
        End Get
    End Property


    ''' <summary>
    ''' Getter and setter both index miMasterFeedIndex directly, so the array must be sized for
    ''' every mismatched feed before they are used.
    ''' </summary>
    Public Property MasterFeedIndexAssignedToMisMatchFeed(ByVal iFeedIndex As Integer) As Integer
        Get
            Return miMasterFeedIndex(iFeedIndex)
        End Get
        Set(ByVal value As Integer)
            miMasterFeedIndex(iFeedIndex) = value
        End Set
    End Property


    Public ReadOnly Property ImportedComposites() As cComposite_Master
        Get
            Return moImportedComposites
        End Get
    End Property


    Public ReadOnly Property IsFeedsWithBlankMillArePresent() As Boolean
        Get
            Return Me.mbShowMissingMills
        End Get
    End Property

    '29 Jul 2019
    Public WriteOnly Property ImportWorkingPrice As Boolean
        Set(value As Boolean)
            mbImportWorkingPrice = value
        End Set
    End Property
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised with status text: message 131 after a successful export, message 311 plus the formula
    ''' code for each XF1 formula during ReadFile, and an empty string at the end of ReadFile.
    ''' </summary>
    Public Event DisplayStatus As DisplayStatusEventHandler
#End Region
#Region "Methods"

    ''' <summary>
    ''' Any exception from the log viewer is passed to moException and is not rethrown to the
    ''' caller.
    ''' </summary>
    Public Sub ShowLogFile()

        Try

            moLogDtls.ShowLogFile()

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub


    ''' <summary>
    ''' Dispatches on muSourceOfImportExport. XF1 goes to ImportDataFromXF1, and XML, BMXML and
    ''' XMLAsFed all go to ImportDataFromXML. Any other type, TAGS included, returns False without
    ''' setting msErrorMessage. An exception yields False and message 132. The result is assigned in
    ''' Finally so that both paths return bReturn.
    ''' </summary>
    Public Function ImportComposites() As Boolean
        Dim bReturn As Boolean = False
        Try
            If muSourceOfImportExport = mGlobal.ImportExportData.XF1 Then
                bReturn = Me.ImportDataFromXF1()
            ElseIf muSourceOfImportExport = mGlobal.ImportExportData.XML Or muSourceOfImportExport = mGlobal.ImportExportData.BMXML Or muSourceOfImportExport = mGlobal.ImportExportData.XMLAsFed Then
                bReturn = Me.ImportDataFromXML()
            End If

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
            msErrorMessage = mGlobal.GetLangString(132)
        Finally
            ImportComposites = bReturn
        End Try
    End Function


    Public Function ExportComposites() As Boolean
        Dim bReturn As Boolean = False
        Try

            ' Marks this run as an export before ValidateFile is called, in the same way ReadFile
            ' marks an import.
            muValidateFileFor = ValidateFileFor.ForExport

            If Me.ValidateFile = True Then

                ' Only XF1, XML and TAGS have an export routine here, so BMXML and XMLAsFed end
                ' with False.
                If muSourceOfImportExport = mGlobal.ImportExportData.XF1 Then
                    bReturn = ExportDataToXF1()
                ElseIf muSourceOfImportExport = mGlobal.ImportExportData.XML Then
                    bReturn = Me.ExportDataToXML
                ElseIf muSourceOfImportExport = mGlobal.ImportExportData.TAGS Then
                    bReturn = Me.ExportTAGSDataToXML
                End If
            End If
            ' The status event is raised only on success. A failed validation leaves bReturn False
            ' and raises nothing here.
            If bReturn = True Then
                RaiseEvent DisplayStatus(mGlobal.GetLangString(131))
            End If
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
            ' An exception overrides any message set earlier with message 130.
            msErrorMessage = mGlobal.GetLangString(130)
        Finally
            ExportComposites = bReturn
        End Try
    End Function

    ''' <summary>
    ''' Validates the file, finds the list of composite records for the current format, and then
    ''' validates each record into a new moMasterComposites against the master feed bank. It returns
    ''' False when the list is missing or empty, when a record fails validation, or when an
    ''' exception occurs, setting msErrorMessage in the last three cases.
    ''' </summary>
    Public Function ReadFile() As Boolean
        Dim bReturn As Boolean = False
        Dim xmlDoc As New System.Xml.XmlDocument
        Dim oXmlNode, oXmlNodeChild, oXmlNodeGrandChild As XmlNode
        Dim icnt As Integer = 0

        Dim oMasterCompositeCollection As cComposite_Master = Nothing
        Dim oXmlNodeList As XmlNodeList = Nothing
        Dim sError As String = ""

        Try

            muValidateFileFor = ValidateFileFor.ForImport

            If Me.ValidateFile = True Then

                ' XML and XMLAsFed share the same parsing path and differ only in later handling.
                If muSourceOfImportExport = mGlobal.ImportExportData.XML Or muSourceOfImportExport = mGlobal.ImportExportData.XMLAsFed Then
                    ' With no resolver, Load does not fetch external DTDs or entities referenced
                    ' by the file.
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.Load(msFileToImportExport)

                    If xmlDoc Is Nothing = False Then
                        ' Cleared first so a list left from an earlier file is never reused when
                        ' this file lacks a known root.
                        moxCompositeList = Nothing
                        Try
                            ' The TAGS root element is tried first. The older
                            ' JALNENEX.FBM.Composites root is looked up only when the TAGS root is
                            ' missing, so a file with both uses the TAGS list.
                            oXmlNodeGrandChild = xmlDoc.SelectSingleNode(msCompositeTAGS_List)
                        Catch ex As Exception
                            moException.HandleException(ex)
                        End Try
                        If oXmlNodeGrandChild Is Nothing = True Then
                            Try
                                ' SelectSingleNode with a bare name, called on the document,
                                ' matches only a root element of exactly that name.
                                oXmlNodeGrandChild = xmlDoc.SelectSingleNode(msComposite_List)
                            Catch ex As Exception
                                moException.HandleException(ex)
                            End Try
                        End If

                        If oXmlNodeGrandChild Is Nothing = False Then
                            ' ChildNodes also includes comment nodes, and each of them is passed
                            ' to ValidateAndAddComposite like an element.
                            moxCompositeList = oXmlNodeGrandChild.ChildNodes
                        End If

                        If moxCompositeList Is Nothing = False Then
                            ' A root element with no children counts as a failed read.
                            If moxCompositeList.Count > 0 Then
                                bReturn = True
                            Else
                                bReturn = False
                            End If
                        Else
                            bReturn = False
                        End If

                    Else
                        bReturn = False
                    End If
                ElseIf muSourceOfImportExport = mGlobal.ImportExportData.XF1 Then
                    ' XF1 parsing is done entirely by ReadXF1File, which makes the formulas
                    ' available through moImportXF1.
                    bReturn = Me.ReadXF1File()
                ElseIf muSourceOfImportExport = mGlobal.ImportExportData.BMXML Then
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.Load(msFileToImportExport)
                    If xmlDoc Is Nothing = False Then
                        moxCompositeList = Nothing

                        Try
                            ' The BMXML root must be named Transaction. Any other root leaves
                            ' oXmlNodeList as Nothing, and the read fails.
                            oXmlNodeGrandChild = xmlDoc.SelectSingleNode(msComposite_ListFirstBM)
                        Catch ex As Exception
                            moException.HandleException(ex)
                        End Try


                        If oXmlNodeGrandChild Is Nothing = False Then
                            oXmlNodeList = oXmlNodeGrandChild.ChildNodes
                        End If
                        If Not oXmlNodeList Is Nothing Then
                            If oXmlNodeList.Count > 0 Then
                                ' Every child is checked. If Transaction has two
                                ' ProductCommunications children, the second one's children are
                                ' used.
                                For i = 0 To oXmlNodeList.Count - 1
                                    If oXmlNodeList.Item(i).Name = msComposite_ListAllBM Then
                                        moxCompositeList = oXmlNodeList.Item(i).ChildNodes
                                    End If
                                Next

                                ' bReturn becomes True only when one of Transaction's children was
                                ' named ProductCommunications.
                                bReturn = moxCompositeList IsNot Nothing
                            Else
                                bReturn = False
                            End If
                        Else
                            bReturn = False
                        End If
                    Else
                        bReturn = False
                    End If
                End If
                If bReturn = True Then
                    ' From here the work is shared by all three formats: mills are loaded, a new
                    ' master is created, and the master feed bank is loaded.
                    GetMlls()
                    ' A new master on every read means composites from an earlier read are not
                    ' carried into this one.
                    moMasterComposites = New cComposite_Master
                    If Me.mColCompositeToFetch Is Nothing Then
                        Me.mColCompositeToFetch = New Collection(Of CompositeDetails)
                        moMisMatchFeedsInComposites = New cFeed_Master
                    End If
                    ' These two settings must be made before GetFeedDetails: feeds are taken from
                    ' the master feed bank and chemical components are not loaded.
                    moMasterFeeds.IsChemicalComponentRequired = False
                    moMasterFeeds.SourceToGetFeeds = mGlobal.SourceForFeed.FromMasterFeedbank
                    moMasterFeeds.GetFeedDetails()
                    If muSourceOfImportExport = mGlobal.ImportExportData.XML Or muSourceOfImportExport = mGlobal.ImportExportData.XMLAsFed Then
                        ' The data table's column is kept and only its rows are emptied, so each
                        ' read starts with no ParentCompIndex rows.
                        If Me.moDT_CompositeData IsNot Nothing Then
                            Me.moDT_CompositeData.Rows.Clear()
                        Else
                            Me.moDT_CompositeData = New DataTable
                            moDT_CompositeData.Columns.Add("ParentCompIndex", System.Type.GetType("System.Int32"))
                        End If
                        ' One connection is opened for the whole loop instead of one per
                        ' composite.
                        If cInit.Database.OpenConnection = True Then
                            ' The loop stops at the first composite that fails, setting message
                            ' 134 followed by the file path. Later composites are not checked.
                            For icnt = 0 To moxCompositeList.Count - 1
                                If ValidateAndAddComposite(moxCompositeList(icnt)) = True Then
                                    bReturn = True
                                Else
                                    bReturn = False
                                    msErrorMessage = mGlobal.GetLangString(134) + msFileToImportExport
                                    Exit For
                                End If
                            Next
                            cInit.Database.CloseConnection()
                        End If
                    ElseIf muSourceOfImportExport = mGlobal.ImportExportData.XF1 Then
                        If cInit.Database.OpenConnection = True Then
                            moFeedDetails = moMasterFeeds.FeedsDataTable
                            ' Each formula is announced through DisplayStatus before it is
                            ' validated. For example, formula code 0042 shows message 311 followed
                            ' by 0042.
                            For icnt = 0 To Me.moImportXF1.NoOfFormulas - 1
                                RaiseEvent DisplayStatus(mGlobal.GetLangString(311) & Me.moImportXF1.FormulaCode(icnt))
                                ValidateAndAddCompositeFromXF1(icnt)
                            Next

                            ' Set to True after the loop whatever each formula produced, so a
                            ' successful XF1 read depends only on the connection and the earlier
                            ' parse.
                            bReturn = True
                            cInit.Database.CloseConnection()
                        End If

                        'Importing .xml file which is exported from BestMix Software
                    ElseIf muSourceOfImportExport = mGlobal.ImportExportData.BMXML Then
                        If Me.moDT_CompositeData IsNot Nothing Then
                            Me.moDT_CompositeData.Rows.Clear()
                        Else
                            Me.moDT_CompositeData = New DataTable
                            moDT_CompositeData.Columns.Add("ParentCompIndex", System.Type.GetType("System.Int32"))
                        End If
                        If cInit.Database.OpenConnection = True Then
                            ' Try/Finally closes the connection even if validation throws. The
                            ' exception then reaches the outer Catch and becomes message 124.
                            Try
                            moFeedDetails = moMasterFeeds.FeedsDataTable
                            For icnt = 0 To moxCompositeList.Count - 1
                                If ValidateAndAddBestMixComposite(moxCompositeList(icnt)) = True Then
                                    bReturn = True
                                Else
                                    bReturn = False
                                    ' Any detail left by ValidateAndAddBestMixComposite is kept
                                    ' and appended, giving message 134, then the path, then " - ",
                                    ' then the detail.
                                    If msErrorMessage <> "" Then
                                        sError = msErrorMessage
                                        msErrorMessage = mGlobal.GetLangString(134) + msFileToImportExport + " - " + sError
                                    Else
                                        msErrorMessage = mGlobal.GetLangString(134) + msFileToImportExport
                                    End If
                                    Exit For
                                End If
                            Next
                            Finally
                                cInit.Database.CloseConnection()
                            End Try
                        End If
                    End If
                    ' An empty status clears the display after any of the three branches, whether
                    ' or not validation succeeded.
                    RaiseEvent DisplayStatus("") '16Jun2017
                Else
                    ' Reached when validation passed but no composite list or formulas were found.
                    msErrorMessage = mGlobal.GetLangString(134) + msFileToImportExport
                End If
            End If
        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
            ' Covers Load failures such as a missing file or malformed XML. These replace any
            ' earlier message with message 124 followed by the path.
            msErrorMessage = mGlobal.GetLangString(124) + msFileToImportExport
        Finally

            oXmlNodeGrandChild = Nothing
            xmlDoc = Nothing
            ' The result is assigned in Finally, so it is returned on every path.
            ReadFile = bReturn
        End Try
    End Function

#End Region

End Class
