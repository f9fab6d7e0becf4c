' Imports lab feed-analysis files into an in-memory list of feeds, then copies the values a user
' selects into one feed of a master feed bank. LoadAnalysisFile picks a reader by extension: a DOM
' walk over Feed elements for the legacy format, or a two-pass read of Standard_XML_Data that
' first counts each Sample_Data's children and then streams every element. Both readers map file
' codes onto the component catalog through IsValidChemicalComponent and rescale some values with
' CalculateCompValues_FeedAnalysisFarm, using readings captured earlier in the same feed. Callers
' read feeds through indexed properties, flag values through TransferValues, and call
' TransferValuesToMasterFeed once MasterFeeds is assigned.
Imports PriroZo
Imports System.Xml
Imports System.Collections.ObjectModel
Public Class cImportFeedAnalysis
    ''' <summary>
    ''' Error handler used by every Catch block in the class. It is created by
    ''' InitializeCommonObjects from the constructor, so it exists before any other method can run.
    ''' </summary>
    Private moException As PriroZo.cException = Nothing
    ''' <summary>
    ''' Conversion helper behind CSng1, CDate1/cDate1 and QuotedString. Nearly every read,
    ''' conversion and transfer step goes through it, including the ImportedChemicalComponentValue
    ''' getter, so it must exist before any load.
    ''' </summary>
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    ''' <summary>
    ''' Target feed bank for TransferValuesToMasterFeed, set from outside through MasterFeeds. It is
    ''' declared WithEvents, so its DisplayMessage events are passed on by
    ''' moMasterFeeds_DisplayMessage at the end of the class.
    ''' </summary>
    Private WithEvents moMasterFeeds As cFeed_Master = Nothing
    ''' <summary>
    ''' Catalog component count, read once in the constructor from
    ''' cChemicalComponent.NoOfFeedChemicalComponents.
    ''' </summary>
    Private miNoOfChemcialComponents As Integer = 0
    ''' <summary>
    ''' Text of the last failure. Methods write it only when something goes wrong and nothing clears
    ''' it. After a successful call it may still hold an earlier message, so read it only after a
    ''' method has returned False.
    ''' </summary>
    Private msErrorMessage As String = ""
    ''' <summary>
    ''' Path of the file to read. LoadAnalysisFile takes the extension from it, and both validators
    ''' test it for blank and for existence.
    ''' </summary>
    Private msFileToImport As String = ""
    ''' <summary>
    ''' Declared WithEvents so that, once assigned, its ImportFeedData event reaches this class's
    ''' listeners as DisplayMessage through moImportData_ImportFeedData.
    ''' </summary>
    Private WithEvents moImportData As cImportExportFeeds = Nothing

    ''' <summary>
    ''' Feeds read from the last loaded file, in file order. A feed's position in this list is the
    ''' iFeedIndex that every indexed property and TransferValuesToMasterFeed take. ImportedFeeds is
    ''' a structure, so reading an item gives a copy, and any change to its own fields must be
    ''' stored back by index.
    ''' </summary>
    Private muColImpoterdFeeds As New Collection(Of ImportedFeeds)
    ''' <summary>
    ''' One start and end record per component group, filled once by GetDefaultChemComponets. The
    ''' mi..._Index fields below hold each group's position in this list.
    ''' </summary>
    Private muColComponentDetails As New Collection(Of ComponentDetails)

    ''' <summary>
    ''' Flat list of placeholder entries, one per catalog component, laid out group by group in the
    ''' order GetDefaultChemComponets walks. It is filled only while empty, so the group ranges are
    ''' computed once per instance and reused by later loads.
    ''' </summary>
    Private moColComponentCollection As New Collection(Of ChemComponents)


    ''' <summary>
    ''' Position of each group's ComponentDetails record in muColComponentDetails.
    ''' GetDefaultChemComponets assigns them and the matching AssignFeedAnalysisValues_ method reads
    ''' them.
    ''' </summary>
    Private miGeneral_Index, miPRT_Index, miCHO_Index, miFAT_Index, miAA_Index, miIDS_PRT_Index, miIDS_FA_Index, miRATES_Index As Integer
    ''' <summary>
    ''' The remaining group positions, assigned in the same pass through GetDefaultChemComponets.
    ''' </summary>
    Private miAdditives_Index, miBioAvails_Index, miMinerals_Index, miVitamines_Index, miOprtimzes_Index, miMycotoxin_Index As Integer
    ''' <summary>
    ''' Display table with the single column ChemicalComp. Each row is a catalog name, a space and a
    ''' unit, for example "Lignin (%DM)". Every load clears it, and a row is added only the first
    ''' time a name-unit pair appears in any feed of the file.
    ''' </summary>
    Private moChemicalComponents As System.Data.DataTable = Nothing
    ''' <summary>
    ''' Recalculated CP of the feed being read. It is kept so that a later NH3 element can be scaled
    ''' when only SP_CP, not SP, was given. It is reset per feed.
    ''' </summary>
    Private mnCP_Value As Single = 0

    ' To store (required) component values from import file (ther are used to clculate other components)
    Private mnCompValue_SP As Single = 0
    ''' <summary>
    ''' Each mnCompValue_ field holds one reading of the feed being read. A reading is captured when
    ''' its element is met and is read by CalculateCompValues_FeedAnalysisFarm or by the checks that
    ''' come later in the same feed. Zero means not seen, and several checks treat 0 as absent.
    ''' </summary>
    Private mnCompValue_SP_CP As Single = 0
    Private mnCompValue_aNDFom As Single = 0
    ''' <summary>
    ''' NDF value used to choose among aNDFom, aNDF and NDF. Once a positive value is stored, later
    ''' aNDF and NDF elements of the same feed keep their own codes instead of becoming NDF_OM.
    ''' </summary>
    Private mnCompValue_NDF As Single = 0
    ''' <summary>
    ''' Fat readings. A TFA value is divided by FAT_EE, or by FAT_AH when FAT_EE is 0, so one of
    ''' them must come before TFA in the same feed for the rescale to happen.
    ''' </summary>
    Private mnCompValue_FAT_EE As Single = 0
    Private mnCompValue_FAT_AH As Single = 0

    ''' <summary>
    ''' Positive TFA value, stored only when a fat reading was already captured. In the standard
    ''' reader a non-zero value makes the feed get an extra TFA_DM entry when it ends.
    ''' </summary>
    Private mnCompValue_TFA_DM As Single = 0
    ''' <summary>
    ''' Lignin readings captured by the standard reader from its LIGNIN and LIGNIN_NDF elements. The
    ''' later cross-calculation in CalculateCompValues_NDF_Lignin works from the stored entries, not
    ''' from these fields.
    ''' </summary>
    Private mnCompValue_Lignin_DM As Single = 0
    Private mnCompValue_Lignin_NDF As Single = 0
    ''' <summary>
    ''' Two-hour and seven-hour starch readings. A non-zero value stops a 2mm element from standing
    ''' in for the 4mm code, so the first value kept decides which reading is used.
    ''' </summary>
    Private mnCompValue_dStarch2 As Single = 0
    Private mnCompValue_dStarch7 As Single = 0
    ''' <summary>
    ''' Sugar reading. When Use_Sugar_WSC is on, a non-zero value here makes a later SUGAR_ESC
    ''' element be dropped.
    ''' </summary>
    Private mnCompValue_Sugar_ESC As Single = 0

    ''' <summary>
    ''' Position in the current feed's component list of the entry already made for the two-hour
    ''' starch code. A second reading overwrites that entry instead of adding a duplicate, and 0
    ''' means no entry yet.
    ''' </summary>
    Private miIndexdStarch2 As Integer = 0 ' Used in LoadAnalysisDataForStandardFormat()
    ''' <summary>
    ''' Same role as miIndexdStarch2, for the seven-hour starch code.
    ''' </summary>
    Private miIndexdStarch7 As Integer = 0 ' Used in LoadAnalysisDataForStandardFormat()

    ''' <summary>
    ''' Scratch string, used only by ImportedChemicalComponentValue for the comma-culture
    ''' conversion.
    ''' </summary>
    Private sComponentValue As String
    ''' <summary>
    ''' Lab names that the Lab_Name element keeps as given. Any other name is stored as
    ''' msConst_Lab_Other.
    ''' </summary>
    Private Const msConst_Lab_Dairy_One As String = "Dairy One"
    Private Const msConst_Lab_DairyLand As String = "DairyLand"
    Private Const msConst_Lab_CVAS As String = "CVAS"
    Private Const msConst_Lab_Rock_River As String = "Rock River"
    Private Const msConst_Lab_3rlab As String = "3rlab"
    Private Const msConst_Lab_Other As String = "Other"
#Region " Structures "
    ''' <summary>
    ''' Index range of one component group inside moColComponentCollection. StartColIndex is the
    ''' first entry and EndRowIndex is one past the last, so an empty group has two equal values.
    ''' </summary>
    Private Structure ComponentDetails
        Public StartColIndex As Integer
        Public EndRowIndex As Integer
    End Structure
    ''' <summary>
    ''' One imported feed. Being a structure, it is copied on every read from muColImpoterdFeeds.
    ''' ColChemComponents is a reference, though, so entries added through a copy are also seen by
    ''' the stored item.
    ''' </summary>
    Private Structure ImportedFeeds
        Public iFeedIndex As Integer
        Public sFeedName As String
        Public sDesc_1 As String
        Public sLab As String
        Public sLabSampleID As String
        ''' <summary>
        ''' Date part only. Only the standard reader sets it, and legacy feeds keep the Date
        ''' default.
        ''' </summary>
        Public dtSubmissionDate As Date
        Public bNDFPresent As Boolean    ' Used to handle value of NDF (only we calculate NDF for one Lab (3rlab)
        Public bLigninDMPresent As Boolean   '  Rock river)
        ''' <summary>
        ''' Components of this feed in the order they were added. Each entry's iIndex equals its
        ''' position at the time it was added.
        ''' </summary>
        Public ColChemComponents As Collection(Of ChemComponents)
    End Structure

    ''' <summary>
    ''' One component value of a feed, with its catalog identity and its transfer flag.
    ''' </summary>
    Private Structure ChemComponents
        ''' <summary>
        ''' Position in the feed's list when the entry was added. SetTransferValue matches on this
        ''' together with sGroupName.
        ''' </summary>
        Public iIndex As Integer
        ''' <summary>
        ''' Catalog group ID returned by IsValidChemicalComponent.
        ''' </summary>
        Public sGroupName As String
        Public sUnit As String
        ''' <summary>
        ''' Display name that the AssignFeedAnalysisValues_ methods compare with
        ''' cConstantsChemcalComponents. It is usually the catalog name, but the standard reader may
        ''' keep an element-derived name here for NDF and lignin entries.
        ''' </summary>
        Public sChemicalComponentName As String
        Public nChemicalComponentValue As Single
        ''' <summary>
        ''' Set through TransferValues. Only entries holding True are copied to the master feed.
        ''' </summary>
        Public bTransferValue As Boolean
        ''' <summary>
        ''' File code after renaming, for example NDF_OM for an aNDFom element.
        ''' CalculateCompValues_NDF_Lignin selects entries by this code.
        ''' </summary>
        Public sChemicalComponentDBName As String
    End Structure
#End Region
#Region " Events "
    ''' <summary>
    ''' Status text for the UI. LoadAnalysisFile raises it with an empty string when it finishes
    ''' without an exception, and the two handlers at the end relay messages from moImportData and
    ''' moMasterFeeds.
    ''' </summary>
    Public Event DisplayMessage(ByVal sMessage As String)
#End Region
#Region " Properties "
    ''' <summary>
    ''' Set this before calling LoadAnalysisFile. Its extension decides which reader runs.
    ''' </summary>
    Public Property FileToImport() As String
        Get
            FileToImport = msFileToImport
        End Get
        Set(ByVal Value As String)
            msFileToImport = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the last failure text only; see msErrorMessage for why it can be stale after a
    ''' success.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property
    ''' <summary>
    ''' After a failed validation the previous file's feeds are still counted, because each reader
    ''' clears the list only after the new file has passed its first checks.
    ''' </summary>
    Public ReadOnly Property NoOfImportedFeeds() As Integer
        Get
            NoOfImportedFeeds = muColImpoterdFeeds.Count
        End Get
    End Property
    ''' <summary>
    ''' Assign this before any transfer. The getter returns whatever was set, and assigning hooks
    ''' the bank's DisplayMessage event through WithEvents.
    ''' </summary>
    Public Property MasterFeeds() As cFeed_Master
        Get
            If moMasterFeeds Is Nothing Then

            End If
            MasterFeeds = moMasterFeeds
        End Get
        Set(ByVal oValue As cFeed_Master)
            moMasterFeeds = oValue
        End Set
    End Property
    ''' <summary>
    ''' Default indexed setter: obj(feed, compIndex, group) = True marks one component of one feed
    ''' for transfer. The feed structure is copied out, changed by SetTransferValue and stored back
    ''' at the same index.
    ''' </summary>
    Default Public WriteOnly Property TransferValues(ByVal iFeedIndex As Integer, ByVal iChemCompIndex As Integer, ByVal sGroup As String) As Boolean
        Set(ByVal bValue As Boolean)
            ' Throws if iFeedIndex is outside 0 to NoOfImportedFeeds - 1, and the exception
            ' reaches the caller because there is no handler here.
            Dim uImportedFeed As ImportedFeeds = muColImpoterdFeeds(iFeedIndex)
            SetTransferValue(uImportedFeed, iChemCompIndex, sGroup, bValue)
            ' Writing the copy back keeps the stored item in step. The component list is a shared
            ' reference, so the flag SetTransferValue changed is already visible through it.
            muColImpoterdFeeds(iFeedIndex) = uImportedFeed
        End Set
    End Property
    ''' <summary>
    ''' Feed name at a 0-based position. It comes from FarmName in the legacy format and from the
    ''' Name element in the standard format.
    ''' </summary>
    Public ReadOnly Property ImportedAnalysisFeed(ByVal iFeedIndex As Integer) As String
        Get
            ImportedAnalysisFeed = muColImpoterdFeeds(iFeedIndex).sFeedName
        End Get
    End Property
    ''' <summary>
    ''' Only the standard reader fills Desc_1, so legacy feeds return Nothing.
    ''' </summary>
    Public ReadOnly Property ImportedAnalysisFeedDesc_1(ByVal iFeedIndex As Integer) As String
        Get
            ImportedAnalysisFeedDesc_1 = muColImpoterdFeeds(iFeedIndex).sDesc_1
        End Get
    End Property
    ''' <summary>
    ''' Either one of the known lab constants or msConst_Lab_Other. It is not set for legacy feeds.
    ''' </summary>
    Public ReadOnly Property ImportedAnalysisFeedLab(ByVal iFeedIndex As Integer) As String
        Get
            ImportedAnalysisFeedLab = muColImpoterdFeeds(iFeedIndex).sLab
        End Get
    End Property
    Public ReadOnly Property ImportedAnalysisFeedLabSampleID(ByVal iFeedIndex As Integer) As String
        Get
            ImportedAnalysisFeedLabSampleID = muColImpoterdFeeds(iFeedIndex).sLabSampleID
        End Get
    End Property
    ''' <summary>
    ''' Date part of the parsed datearrived or Date_Printed value, or the Date default for legacy
    ''' feeds.
    ''' </summary>
    Public ReadOnly Property ImportedAnalysisSampleSubmissionDate(ByVal iFeedIndex As Integer) As Date
        Get
            ImportedAnalysisSampleSubmissionDate = muColImpoterdFeeds(iFeedIndex).dtSubmissionDate
        End Get
    End Property
    ''' <summary>
    ''' Both indices are 0-based positions, and iChemicalCompIndex runs up to
    ''' NoOfChemicalComponenets(iFeedIndex) - 1.
    ''' </summary>
    Public ReadOnly Property ImportedChemicalComponent(ByVal iFeedIndex As Integer, ByVal iChemicalCompIndex As Integer) As String
        Get
            ImportedChemicalComponent = muColImpoterdFeeds.Item(iFeedIndex).ColChemComponents.Item(iChemicalCompIndex).sChemicalComponentName
        End Get
    End Property
    ''' <summary>
    ''' Group ID from the catalog. Pass it with the same position to TransferValues, which matches
    ''' on both.
    ''' </summary>
    Public ReadOnly Property ImportedChemicalComponentGroup(ByVal iFeedIndex As Integer, ByVal iChemicalCompIndex As Integer) As String
        Get
            ImportedChemicalComponentGroup = muColImpoterdFeeds.Item(iFeedIndex).ColChemComponents.Item(iChemicalCompIndex).sGroupName
        End Get
    End Property
    ' Condition added to load double type value in chemical component collection that loads from Xml file, 
    ' based on current culture numbers are store with "." or ",". 

    ' Before assigning value to GUI, value is converted to culture specific number string, e.g.:
    ' current Culture = "en-US", and string is "36.60". Then Double value is calculated as 36.60. Same will be with any other culture than C
    ' i.e. string is "36,60". Then Double value is calculated as 3660. If string only contained "36" then double value is calculated
    ' as 36 for other (than en--US culture).

    ' Hence to handle such situation we are making number culture specific before conversion. It is applicable for both CSng and CDbl conversion function.

    Public ReadOnly Property ImportedChemicalComponentValue(ByVal iFeedIndex As Integer, ByVal iChemicalCompIndex As Integer) As Single
        Get
            Dim nComponentValue As Single

            ' With a comma separator the stored Single is turned into a string, any point is
            ' replaced by a comma, and the string is parsed again with CSng1. With a point
            ' separator the stored value is returned as it is. Any other separator matches no
            ' Case, and the getter returns 0.
            Select Case System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                Case "."
                    nComponentValue = muColImpoterdFeeds.Item(iFeedIndex).ColChemComponents.Item(iChemicalCompIndex).nChemicalComponentValue

                Case ","
                    sComponentValue = muColImpoterdFeeds.Item(iFeedIndex).ColChemComponents.Item(iChemicalCompIndex).nChemicalComponentValue
                    sComponentValue = sComponentValue.Replace(".", ",")
                    nComponentValue = moGlobalGen.CSng1(sComponentValue)
            End Select
            Return (nComponentValue)
        End Get
    End Property
    ''' <summary>
    ''' Counts every entry of the feed, including the TFA_DM, NDF_OM and lignin entries the readers
    ''' add on their own.
    ''' </summary>
    Public ReadOnly Property NoOfChemicalComponenets(ByVal iFeedIndex As Integer) As Integer
        Get
            NoOfChemicalComponenets = muColImpoterdFeeds.Item(iFeedIndex).ColChemComponents.Count
        End Get
    End Property
    Public ReadOnly Property ImportedChemicalComponentUnit(ByVal iFeedIndex As Integer, ByVal iChemicalCompIndex As Integer) As String
        Get
            ImportedChemicalComponentUnit = muColImpoterdFeeds.Item(iFeedIndex).ColChemComponents.Item(iChemicalCompIndex).sUnit
        End Get
    End Property

    ''' <summary>
    ''' Returns the live table object, so each load clears and refills whatever a bound view shows.
    ''' </summary>
    Public ReadOnly Property ImportedChemicalComponentsDataTable() As Data.DataTable
        Get
            ImportedChemicalComponentsDataTable = moChemicalComponents

        End Get
    End Property
#End Region
#Region " Methods "
    Public Sub New()
        MyBase.New()
        moChemicalComponents = New System.Data.DataTable
        ' The single text column is the only field written to any row, through dr.Item(0).
        moChemicalComponents.Columns.Add("ChemicalComp")
        miNoOfChemcialComponents = cChemicalComponent.NoOfFeedChemicalComponents

        ' Must run in the constructor, because every Catch block uses moException and most
        ' conversions use moGlobalGen.
        InitializeCommonObjects()

    End Sub
    ''' <summary>
    ''' Loads the file named by FileToImport into the imported feed list and the display table. An
    ''' .xml file is read as Standard_XML_Data; any other file must be an .jalnenex_fa export with root
    ''' JALNENEX_Cattle_Feeds. Returns False and sets ErrorMessage when the name is blank, the file is
    ''' missing, the extension or root is wrong, or reading fails.
    ''' </summary>
    Public Function LoadAnalysisFile() As Boolean
        Dim bReturnValue As Boolean = False
        Dim iFeedLoop As Integer = 0
        Dim iLoop As Integer = 0
        Dim uImportedFeed As ImportedFeeds
        Dim uChemComp As ChemComponents
        Dim oAnalysisXML As XmlDocument = New XmlDocument
        Dim oMainNode As XmlNode = Nothing
        Dim oFeedNode As XmlNode = Nothing
        Dim oNode As XmlNode = Nothing
        Dim sFeedName As String = ""
        Dim bFeedAlreadyPresent As Boolean = False
        Dim sGroupName As String = ""
        Dim sUnit As String = ""
        Dim sChemicalComp As String = ""
        Dim dr As DataRow = Nothing
        Dim drs() As DataRow = Nothing
        Dim sChemCompName As String = ""
        Dim sValue As String = ""
        Dim bIsStandardXMLFile As Boolean = False
        Dim sFileExten As String = ""
        Dim sChemComponentCode As String = ""
        Dim nCompImportedValue As Single = 0
        Dim nCompRecalculatedValue As Single = 0
        Dim sDesc_1 As String = ""
        Dim sLab As String = ""


        Try

            ' The display table is emptied on every call, even when validation then fails. The
            ' feed list keeps the previous file's feeds until a reader clears it.
            moChemicalComponents.Rows.Clear()

            If msFileToImport <> "" Then
                ' GetExtension returns the extension with its dot, for example ".xml". A name
                ' without an extension gives an empty string and goes down the legacy branch. A
                ' blank path skips this block and also goes legacy, where ValidteFile reports the
                ' blank name.
                sFileExten = System.IO.Path.GetExtension(msFileToImport)
                ' Only the spellings ".xml" and ".XML" take the standard path. Any other extension
                ' goes to the legacy validator, which accepts only .jalnenex_fa or .JALNENEX_FA.
                If sFileExten = ".xml" Or sFileExten = ".XML" Then
                    bIsStandardXMLFile = True
                Else
                    bIsStandardXMLFile = False
                End If
            End If

            ' The standard path validates first and parses second. A validation failure leaves its
            ' message in msErrorMessage and returns False.
            If bIsStandardXMLFile Then
                If ValidateFileForStandardFormat() Then
                    ' LoadAnalysisDataForStandardFormat clears the feed list itself and runs the
                    ' NDF and lignin pass at its end.
                    If LoadAnalysisDataForStandardFormat() Then
                        bReturnValue = True
                    End If
                Else
                    bReturnValue = False
                End If
            Else
                ' When file is selected and button pressed
                If ValidteFile() Then
                    ' The list is cleared only after ValidteFile passed, so a rejected file leaves
                    ' the earlier import in place.
                    muColImpoterdFeeds.Clear()
                    ' Group ranges are built on the first load only. Later loads reuse them.
                    If moColComponentCollection.Count = 0 Then
                        GetDefaultChemComponets(moColComponentCollection)
                    End If
                    ' With no resolver, XmlDocument does not fetch external DTDs or entities named
                    ' in the file.
                    oAnalysisXML.XmlResolver = Nothing
                    oAnalysisXML.Load(msFileToImport)
                    If (oAnalysisXML IsNot Nothing) Then
                        ' A bare element name in SelectSingleNode matches only the document
                        ' element, so any other root falls through to the format error below.
                        oMainNode = oAnalysisXML.SelectSingleNode("JALNENEX_Cattle_Feeds")
                        If (oMainNode IsNot Nothing) Then
                            ' Only child elements named Feed are read. Other children of the root
                            ' are passed over.
                            For iLoop = 0 To (oMainNode.ChildNodes.Count - 1)
                                oFeedNode = oMainNode.ChildNodes(iLoop)
                                If oFeedNode.Name = "Feed" Then
                                    ' The farm name is the feed key. An empty FarmName element
                                    ' makes GetSpecificNodeValue log an exception and return an
                                    ' empty name, and a missing one also gives an empty name.
                                    sFeedName = GetSpecificNodeValue(oFeedNode, "FarmName")
                                    ' sDesc_1 is never assigned in this branch and stays empty. VB
                                    ' string equality treats it as equal to the Nothing stored in
                                    ' legacy feeds, so a repeated FarmName is skipped and the
                                    ' first feed of that name is kept.
                                    If Not IsFeedPresent(sFeedName, sDesc_1) Then
                                        ' Captured readings belong to one feed. Clearing them
                                        ' keeps a previous feed's SP, CP, fat or NDF values out of
                                        ' this feed's calculations, and also clears the starch
                                        ' positions.
                                        ResetCapturedValues()
                                        ' Resetting the structure drops every field left from the
                                        ' previous feed. Lab, sample ID and date are never filled
                                        ' in this format.
                                        uImportedFeed = Nothing
                                        With uImportedFeed
                                            .sFeedName = sFeedName
                                            ' The feed index equals the position the feed will
                                            ' take when it is appended below.
                                            .iFeedIndex = muColImpoterdFeeds.Count
                                            .ColChemComponents = New Collection(Of ChemComponents)
                                            ' Every child element of Feed, FarmName included, is
                                            ' tried as a component. Codes the catalog does not
                                            ' know are dropped when IsValidChemicalComponent
                                            ' returns False.
                                            For iFeedLoop = 0 To (oFeedNode.ChildNodes.Count - 1)
                                                sChemComponentCode = (oFeedNode.ChildNodes(iFeedLoop).Name)
                                                If sChemComponentCode Is Nothing Then sChemComponentCode = ""
                                                ' To handle problem of number long defined in feed file.   (Replace "." with ",")
                                                Select Case System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                                                    Case "."
                                                        sValue = (oFeedNode.ChildNodes(iFeedLoop).InnerText)

                                                    ' Under a comma culture a file value such as 36.60
                                                    ' becomes 36,60, so that CSng1 reads thirty-six
                                                    ' point six rather than a larger number.
                                                    Case ","
                                                        sValue = oFeedNode.ChildNodes(iFeedLoop).InnerText.Replace(".", ",")
                                                End Select

                                                ' SP, SP_CP and NDF_OM are captured under their file
                                                ' names before any renaming; they are read later
                                                ' when NH3 and dNDF elements of the same feed are
                                                ' converted. The dNDF divisor, mnCompValue_aNDFom,
                                                ' is filled only from an element literally named
                                                ' NDF_OM, never from the aNDFom, aNDF or NDF
                                                ' elements renamed below.
                                                If sChemComponentCode = "SP" Then
                                                    mnCompValue_SP = moGlobalGen.CSng1(sValue)
                                                Else
                                                    If sChemComponentCode = "SP_CP" Then
                                                        mnCompValue_SP_CP = moGlobalGen.CSng1(sValue)
                                                    Else
                                                        If sChemComponentCode = "NDF_OM" Then
                                                            mnCompValue_aNDFom = moGlobalGen.CSng1(sValue)
                                                        End If
                                                    End If
                                                End If
                                                '
                                                'END: modification in jalnenex import file
                                                'Now value of Undegradable NDF is having two codes 
                                                '(1) uNDFDom_IV_12hr OR dNDF_12h
                                                '(2) uNDFDom_IV_30hr OR dNDF_30h
                                                '(3) uNDFDom_IV_72hr OR dNDF_72h
                                                '(4) uNDFDom_IV_120hr OR dNDF_120h
                                                '(5) uNDFDom_IV_240hr OR dNDF_240h
                                                'Jalnenex will only consider first code i.e. uNDFDom_IV_12hr, uNDFDom_IV_30hr, uNDFDom_IV_72hr
                                                ', uNDFDom_IV_120hr, uNDFDom_IV_240hr
                                                'therefore 
                                                'if "dNDF_12HR" or "uNDFDom_IV_12hr" is found then covert into "uNDFDom_IV_12hr"
                                                'if "dNDF_30HR" or "uNDFDom_IV_30hr" is found then covert into "uNDFDom_IV_30hr"
                                                'if "dNDF_72HR" or "uNDFDom_IV_72hr" is found then covert into "uNDFDom_IV_72hr"
                                                'if "dNDF_120HR" or "uNDFDom_IV_120hr" is found then covert into "uNDFDom_IV_120hr"
                                                'if "dNDF_240HR" or "uNDFDom_IV_240hr" is found then covert into "uNDFDom_IV_240hr"

                                                If sChemComponentCode = "uNDFDom_IV_12hr" Or sChemComponentCode = "dNDF_12HR" Then
                                                    ' The uNDFDom and dNDF spellings for each hour are
                                                    ' merged onto one NDFDom_IV code, so the catalog
                                                    ' lookup needs one name per hour. From here on this
                                                    ' reader carries only the merged code.
                                                    sChemComponentCode = "NDFDom_IV_12hr"
                                                Else
                                                    If sChemComponentCode = "uNDFDom_IV_30hr" Or sChemComponentCode = "dNDF_30HR" Then
                                                        sChemComponentCode = "NDFDom_IV_30hr"
                                                    Else
                                                        If sChemComponentCode = "uNDFDom_IV_72hr" Or sChemComponentCode = "dNDF_72HR" Then
                                                            sChemComponentCode = "NDFDom_IV_72hr"
                                                        Else
                                                            If sChemComponentCode = "uNDFDom_IV_120hr" Or sChemComponentCode = "dNDF_120HR" Then
                                                                sChemComponentCode = "NDFDom_IV_120hr"
                                                            Else
                                                                If sChemComponentCode = "uNDFDom_IV_240hr" Or sChemComponentCode = "dNDF_240HR" Then
                                                                    sChemComponentCode = "NDFDom_IV_240hr"
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                ' A positive aNDFom always becomes NDF_OM. aNDF and
                                                ' NDF do so only while no positive NDF value is
                                                ' stored for the feed. Example: NDF 42 then aNDFom
                                                ' 40 gives two NDF_OM entries, 42 and 40. aNDFom 40
                                                ' then NDF 42 leaves the second element under its
                                                ' own NDF code. An aNDFom of 0 or less keeps the
                                                ' aNDFom code.
                                                If sChemComponentCode = "aNDFom" Then
                                                    'Handle a issue for farm 9 at 20130703 
                                                    If moGlobalGen.CSng1(sValue) > 0 Then
                                                        sChemComponentCode = "NDF_OM"
                                                        mnCompValue_NDF = moGlobalGen.CSng1(sValue)
                                                    End If
                                                    '
                                                Else
                                                    If mnCompValue_NDF = 0 And sChemComponentCode = "aNDF" Then
                                                        If moGlobalGen.CSng1(sValue) > 0 Then
                                                            sChemComponentCode = "NDF_OM"
                                                            mnCompValue_NDF = moGlobalGen.CSng1(sValue)
                                                        End If
                                                    Else
                                                        If mnCompValue_NDF = 0 And sChemComponentCode = "NDF" Then
                                                            'Handle a issue for farm 9 at 20130703 
                                                            If moGlobalGen.CSng1(sValue) > 0 Then
                                                                sChemComponentCode = "NDF_OM"
                                                                mnCompValue_NDF = moGlobalGen.CSng1(sValue)
                                                            End If
                                                        End If
                                                    End If
                                                End If


                                                ' UCase makes the fat checks case-insensitive. The
                                                ' values are only captured here, and the fat entries
                                                ' themselves are added below like any other
                                                ' component.
                                                If UCase(sChemComponentCode) = "FAT_EE" Then
                                                    mnCompValue_FAT_EE = moGlobalGen.CSng1(sValue)
                                                End If

                                                If UCase(sChemComponentCode) = "FAT_AH" Then
                                                    mnCompValue_FAT_AH = moGlobalGen.CSng1(sValue)
                                                End If

                                                ' A TFA element is treated as the TFA_EE code from
                                                ' here on, which selects the fat rescale and the
                                                ' extra TFA_DM entry.
                                                If UCase(sChemComponentCode) = "TFA" Then
                                                    sChemComponentCode = "TFA_EE"
                                                End If
                                                ' IsValidChemicalComponent fills group, catalog unit
                                                ' and display name through its ByRef arguments. An
                                                ' unknown code skips the element entirely, with no
                                                ' row and no entry.
                                                If IsValidChemicalComponent(sChemComponentCode, sGroupName, sUnit, sChemicalComp) Then
                                                    dr = Nothing
                                                    ' Sometime problem cause because same chemical componets data present two time in
                                                    ' amt_xml file.
                                                    drs = moChemicalComponents.Select("ChemicalComp=" + moGlobalGen.QuotedString(sChemicalComp & Space(1) & sUnit, False))
                                                    If drs.Length = 0 Then
                                                        dr = moChemicalComponents.NewRow
                                                        dr.Item(0) = sChemicalComp & Space(1) & sUnit
                                                        moChemicalComponents.Rows.Add(dr)
                                                    End If

                                                    ' A positive TFA value makes two entries. A TFA_DM
                                                    ' entry with the raw value is added first, and the
                                                    ' TFA_EE entry below gets the fat-rescaled value.
                                                    ' Example: TFA 3 with FAT_EE 4 gives TFA_DM 3 and
                                                    ' TFA_EE 3 / 0.04 = 75.
                                                    If sChemComponentCode = "TFA_EE" Then
                                                        If moGlobalGen.CSng1(sValue) > 0 Then
                                                            ' mnCompValue_TFA_DM is stored only when a fat
                                                            ' reading came earlier in the feed. The TFA_DM entry
                                                            ' is added either way.
                                                            If mnCompValue_FAT_EE > 0 Or mnCompValue_FAT_AH > 0 Then
                                                                mnCompValue_TFA_DM = moGlobalGen.CSng1(sValue)
                                                            End If
                                                            uChemComp = Nothing
                                                            With uChemComp
                                                                .bTransferValue = False
                                                                .sUnit = sUnit
                                                                .sGroupName = sGroupName
                                                                .sChemicalComponentName = "TFA_DM"
                                                                .sChemicalComponentDBName = "TFA_DM"
                                                                ' Taking the count before Add gives the position the
                                                                ' entry is about to get.
                                                                .iIndex = uImportedFeed.ColChemComponents.Count

                                                                nCompImportedValue = moGlobalGen.CSng1(sValue)
                                                                .nChemicalComponentValue = nCompImportedValue
                                                            End With
                                                            uImportedFeed.ColChemComponents.Add(uChemComp)
                                                        End If
                                                    End If


                                                    uChemComp = Nothing
                                                    With uChemComp
                                                        .bTransferValue = False
                                                        .sUnit = sUnit
                                                        .sGroupName = sGroupName
                                                        .sChemicalComponentName = sChemicalComp
                                                        .sChemicalComponentDBName = sChemComponentCode
                                                        .iIndex = uImportedFeed.ColChemComponents.Count
                                                        ' An element with text has a child text node. An
                                                        ' empty element gets 0 and is not converted.
                                                        If oFeedNode.ChildNodes(iFeedLoop).HasChildNodes Then

                                                            nCompImportedValue = moGlobalGen.CSng1(sValue)
                                                            ' The display name selects the conversion rule in
                                                            ' CalculateCompValues_FeedAnalysisFarm and the code
                                                            ' passed is the renamed one. Vitamin, NH3, energy
                                                            ' and TFA_EE values can come back changed.
                                                            nCompRecalculatedValue = CalculateCompValues_FeedAnalysisFarm(sChemicalComp, sChemComponentCode, nCompImportedValue)
                                                            .nChemicalComponentValue = nCompRecalculatedValue

                                                            ' Storing CP here lets an NH3 element later in the
                                                            ' same feed use it when SP is missing, so CP has to
                                                            ' come before NH3 in the file.
                                                            If sChemicalComp = "CP" Then
                                                                mnCP_Value = nCompRecalculatedValue
                                                            End If
                                                        Else

                                                            .nChemicalComponentValue = 0
                                                        End If
                                                    End With
                                                    uImportedFeed.ColChemComponents.Add(uChemComp)
                                                End If

                                            Next
                                            ' The structure is copied into the list. Its component
                                            ' collection is shared, so the entries added above
                                            ' stay with the stored feed.
                                            muColImpoterdFeeds.Add(uImportedFeed)
                                        End With
                                    End If
                                End If


                            Next
                            ' Success means the root was found, even if no Feed element was read,
                            ' so NoOfImportedFeeds may be 0.
                            bReturnValue = True

                        Else
                            ' A file with the right extension but another root fails here with the
                            ' format message followed by the path.
                            msErrorMessage = GetLangString(180) & msFileToImport
                        End If
                    End If
                End If
            End If
            ' Clears the status text. It is skipped when an exception jumps to Catch.
            RaiseEvent DisplayMessage("")
        Catch ex As Exception
            bReturnValue = False
            ' Any load, parse or conversion error gives the same format message plus the path. The
            ' exception itself goes to the handler.
            msErrorMessage = GetLangString(180) & msFileToImport
            moException.HandleException(ex)
        Finally
            oMainNode = Nothing
            oAnalysisXML = Nothing
            LoadAnalysisFile = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies the flagged values of one imported feed into one feed of MasterFeeds, then the lab,
    ''' sample ID and date, marks that feed edited today and saves the bank. A master index of -1
    ''' means no target, returns False and sets no message. The result is the save result, so a
    ''' failed save returns False even though the values were already written into the master
    ''' object.
    ''' </summary>
    Public Function TransferValuesToMasterFeed(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = False
        Try
            If Not (iMasterFeedIndex = -1) Then
                bReturnValue = AssignFeedAnalysisValues(iMasterFeedIndex, iImportedFeedIndex)
                If bReturnValue Then
                    ' Lab, sample and date are copied only after every group transfer succeeded.
                    ' Legacy feeds carry unset lab and sample values and the Date default.
                    moMasterFeeds.FeedLab(iMasterFeedIndex) = muColImpoterdFeeds.Item(iImportedFeedIndex).sLab
                    moMasterFeeds.FeedLabSampleID(iMasterFeedIndex) = muColImpoterdFeeds.Item(iImportedFeedIndex).sLabSampleID
                    moMasterFeeds.SampleSubmissionDate(iMasterFeedIndex) = muColImpoterdFeeds.Item(iImportedFeedIndex).dtSubmissionDate

                    moMasterFeeds.IsFeedEdited(iMasterFeedIndex) = True
                    moMasterFeeds.LastEditedOn(iMasterFeedIndex) = Now.Date
                    ' The save covers all of moMasterFeeds, and its result becomes the return
                    ' value.
                    bReturnValue = moMasterFeeds.SaveFeedDetails

                End If
            End If
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
            ' Any exception, including an index outside either list, ends here with the
            ' transfer-failed message.
            msErrorMessage = GetLangString(181)
        Finally
            TransferValuesToMasterFeed = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Linear search for a stored feed with the same name and description. VB string equality
    ''' treats Nothing and "" as equal, so a stored feed without Desc_1 matches a lookup made with
    ''' an empty description.
    ''' </summary>
    Private Function IsFeedPresent(ByVal sFeedName As String, ByVal sDesc_1 As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim i As Integer = 0

        Try
            For i = 0 To (muColImpoterdFeeds.Count - 1)
                'If feed with same name and desc_1 then it is same feed
                If muColImpoterdFeeds.Item(i).sFeedName = sFeedName And muColImpoterdFeeds.Item(i).sDesc_1 = sDesc_1 Then
                    bReturnValue = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            IsFeedPresent = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Returns the text of the first child element with the given name, or an empty string when
    ''' none matches.
    ''' </summary>
    Private Function GetSpecificNodeValue(ByVal oXMLNode As XmlNode, ByVal sNodeNameToFind As String) As String
        Dim sReturnValue As String = ""
        Dim iLoop As Integer = 0
        Dim oNode As XmlNode

        Try
            For iLoop = 0 To (oXMLNode.ChildNodes.Count - 1)
                oNode = oXMLNode.ChildNodes(iLoop)
                If oNode.Name = sNodeNameToFind Then
                    ' An element with no content has no FirstChild, so this throws. The Catch then
                    ' logs the exception and the result is an empty string.
                    sReturnValue = oNode.FirstChild.Value
                    Exit For
                End If
            Next
        Catch ex As Exception
            sReturnValue = ""
            moException.HandleException(ex)
        Finally
            GetSpecificNodeValue = sReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Accepts only an existing file ending in .jalnenex_fa or .JALNENEX_FA. Otherwise it returns False and
    ''' leaves a blank-name, missing-file or wrong-format message.
    ''' </summary>
    Private Function ValidteFile() As Boolean
        Dim bReturnValue As Boolean = False
        Dim sChemAnalysisFileExt As String = ""
        Try
            ' The blank test trims, but File.Exists receives the untrimmed path.
            If Not msFileToImport.Trim = "" Then
                If System.IO.File.Exists(msFileToImport) Then
                    sChemAnalysisFileExt = System.IO.Path.GetExtension(msFileToImport.Trim())
                    ' Only these two exact spellings pass. A mixed-case extension fails with the
                    ' format message.
                    If sChemAnalysisFileExt <> ".jalnenex_fa" And sChemAnalysisFileExt <> ".JALNENEX_FA" Then
                        bReturnValue = False
                        msErrorMessage = GetLangString(180) & msFileToImport
                    Else
                        bReturnValue = True
                    End If
                Else
                    msErrorMessage = GetLangString(182) & msFileToImport
                End If
            Else
                msErrorMessage = GetLangString(127)
            End If
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(183)
            moException.HandleException(ex)
        Finally
            ValidteFile = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Looks a file code up in the component catalog and returns True on the first match, filling
    ''' group, unit and display name. Groups are searched in this order: general, protein, CHO, fat,
    ''' amino acids, IDs CHO/protein, IDs fatty acids, minerals, optimize, rates, vitamins,
    ''' additives, bioavails, mycotoxin. A code present in two groups resolves to the earlier one.
    ''' Both sides are trimmed and upper-cased before comparing.
    ''' </summary>
    Private Function IsValidChemicalComponent(ByVal sChemComName As String, _
                                              ByRef sGroupName As String, ByRef sUnit As String, _
                                              ByRef sChemicalCompName As String) As Boolean
        Dim bReturnValue As Boolean = False
        Dim iLoop As Integer = 0
        Dim sArray() As String
        Try
            ' The name argument is not cleared here and keeps the caller's value when nothing
            ' matches, so callers use it only when the result is True.
            sGroupName = ""
            sUnit = ""
            For iLoop = 0 To (cChemicalComponent.General_ChemicalComponents.Count - 1)
                ' Example: " ndf_om" matches a catalog code of NDF_OM.
                If sChemComName.Trim.ToUpper = cChemicalComponent.General_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                    sGroupName = cChemicalComponent.General_ChemicalComponents.Item(iLoop).GroupID
                    ' The unit follows the program-wide unit setting at load time. Rows already in
                    ' the display table keep the unit they were built with if the setting changes
                    ' later.
                    If cProgramSettings.CurrentUnit = Units.English_Label Then
                        sUnit = cChemicalComponent.General_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                    Else
                        sUnit = cChemicalComponent.General_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                    End If
                    sChemicalCompName = cChemicalComponent.General_ChemicalComponents.Item(iLoop).ComponentName
                    bReturnValue = True
                    Exit For
                End If
            Next
            'If feed analysis chemical component is not present in general then check in other groups..
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.PROTINE_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.PROTINE_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.PROTINE_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.PROTINE_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.PROTINE_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.PROTINE_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.CHO_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.CHO_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.CHO_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.CHO_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.CHO_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.CHO_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.FAT_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.FAT_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.FAT_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.FAT_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.FAT_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.FAT_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.AA_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.AA_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.AA_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.AA_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.AA_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.AA_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.MINERAL_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.MINERAL_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.MINERAL_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.MINERAL_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.MINERAL_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.MINERAL_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.Optimize_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.Optimize_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.Optimize_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.Optimize_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.Optimize_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.Optimize_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.Rates_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.Rates_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.Rates_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.Rates_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.Rates_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.Rates_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.VITAMINES_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.VITAMINES_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.VITAMINES_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.VITAMINES_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.VITAMINES_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.Additives_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.Additives_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.Additives_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.Additives_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.Additives_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.Additives_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If
            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.BioAvails_ChemicalComponents.Count - 1)
                    ' A code whose second underscore part is exactly BioAvai gets an "l" appended
                    ' before comparing, so Ca_BioAvai becomes Ca_BioAvail. Once changed, the
                    ' second part no longer equals BioAvai, so later passes of the loop append
                    ' nothing more. The change stays inside this call because the argument is
                    ' ByVal.
                    If InStr(sChemComName, "BioAvai") Then
                        sArray = sChemComName.Split("_")
                        If sArray IsNot Nothing Then
                            If UBound(sArray) > 0 Then
                                If sArray(1) = "BioAvai" Then
                                    sChemComName = sChemComName & "l"
                                End If
                            End If
                        End If
                    End If

                    If sChemComName.Trim.ToUpper = cChemicalComponent.BioAvails_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.BioAvails_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.BioAvails_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.BioAvails_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.BioAvails_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If

            If Not bReturnValue Then
                For iLoop = 0 To (cChemicalComponent.Mycotoxin_ChemicalComponents.Count - 1)
                    If sChemComName.Trim.ToUpper = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iLoop).ComponentNameFormDB.Trim.ToUpper Then
                        sGroupName = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iLoop).GroupID
                        If cProgramSettings.CurrentUnit = Units.English_Label Then
                            sUnit = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iLoop).ComponentEnglishUnit
                        Else
                            sUnit = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iLoop).ComponentMetricUnit
                        End If
                        sChemicalCompName = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iLoop).ComponentName
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            IsValidChemicalComponent = bReturnValue
        End Try


    End Function
    ''' <summary>
    ''' Fills the collection with one placeholder per catalog component, group by group. It records
    ''' each group's start and one-past-end position in muColComponentDetails, and stores that
    ''' record's position in the group's mi..._Index field. Example: with 20 general and 6 protein
    ''' components, the first two records are 0-20 and 20-26, and miGeneral_Index and miPRT_Index
    ''' are 0 and 1. Rates come before the IDs groups here, unlike the search order in
    ''' IsValidChemicalComponent; only the index fields tie each record to its group.
    ''' </summary>
    Private Sub GetDefaultChemComponets(ByRef oChemCompCollection As Collection(Of ChemComponents))
        Dim iLoop As Integer = 0
        Dim uChemComp As ChemComponents
        Dim uCompDetails As ComponentDetails
        Try
            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            ' Read before the record is added, so it is the position the record will take.
            miGeneral_Index = muColComponentDetails.Count
            If cChemicalComponent.General_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.General_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    ' Placeholders carry only their position inside the group and the group ID.
                    ' Names, units and values stay empty.
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.General_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miPRT_Index = muColComponentDetails.Count
            If cChemicalComponent.PROTINE_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.PROTINE_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.PROTINE_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miCHO_Index = muColComponentDetails.Count
            If cChemicalComponent.CHO_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.CHO_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.CHO_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miFAT_Index = muColComponentDetails.Count
            If cChemicalComponent.FAT_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.FAT_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.FAT_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miRATES_Index = muColComponentDetails.Count
            If cChemicalComponent.Rates_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.Rates_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.Rates_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miIDS_PRT_Index = muColComponentDetails.Count
            If cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.IDs_CHO_PRT_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miIDS_FA_Index = muColComponentDetails.Count
            If cChemicalComponent.IDs_FAs_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.IDs_FAs_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.IDs_FAs_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miAA_Index = muColComponentDetails.Count
            If cChemicalComponent.AA_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.AA_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.AA_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miVitamines_Index = muColComponentDetails.Count
            If cChemicalComponent.MINERAL_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.VITAMINES_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.VITAMINES_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miAdditives_Index = muColComponentDetails.Count
            If cChemicalComponent.Additives_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.Additives_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.Additives_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miBioAvails_Index = muColComponentDetails.Count
            If cChemicalComponent.BioAvails_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.BioAvails_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.BioAvails_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miMinerals_Index = muColComponentDetails.Count
            If cChemicalComponent.Optimize_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.MINERAL_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.MINERAL_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miOprtimzes_Index = muColComponentDetails.Count
            If cChemicalComponent.Optimize_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.Optimize_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.Optimize_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)

            ' Mycotoxin componets
            uCompDetails = Nothing
            uCompDetails.StartColIndex = oChemCompCollection.Count ' columns contain compinents of only one group 
            miMycotoxin_Index = muColComponentDetails.Count
            If cChemicalComponent.Mycotoxin_ChemicalComponents.Count > 0 Then
                For iLoop = 0 To (cChemicalComponent.Mycotoxin_ChemicalComponents.Count - 1)
                    uChemComp = Nothing
                    uChemComp.bTransferValue = False
                    uChemComp.iIndex = iLoop
                    uChemComp.sGroupName = cChemicalComponent.Mycotoxin_ChemicalComponents.Item(iLoop).GroupID
                    oChemCompCollection.Add(uChemComp)
                Next
            End If
            uCompDetails.EndRowIndex = oChemCompCollection.Count
            muColComponentDetails.Add(uCompDetails)
            '
        Catch ex As Exception
            moException.HandleException(ex) ' Handle general error
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Finds the first entry of the feed with the given group and iIndex and sets its transfer
    ''' flag. When nothing matches, the feed is left unchanged and no error is raised.
    ''' </summary>
    Private Sub SetTransferValue(ByRef uImportedFeed As ImportedFeeds, ByVal iChemCompIndex As Integer, ByVal sGroup As String, ByVal bvalue As Boolean)
        Dim iLoop As Integer = 0
        Dim uChemComp As ChemComponents
        Try
            For iLoop = 0 To (uImportedFeed.ColChemComponents.Count - 1)
                If uImportedFeed.ColChemComponents.Item(iLoop).sGroupName = sGroup And uImportedFeed.ColChemComponents.Item(iLoop).iIndex = iChemCompIndex Then
                    uChemComp = uImportedFeed.ColChemComponents.Item(iLoop)
                    uChemComp.bTransferValue = bvalue
                    ' ChemComponents is a structure, so Item returns a copy. Without this
                    ' write-back by position the new flag would be lost.
                    uImportedFeed.ColChemComponents.Item(iLoop) = uChemComp
                    Exit For
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Runs the group transfers in a fixed order and stops at the first one that returns False.
    ''' Groups that ran before the failure have already written into the master feed. Each group
    ''' method walks the feed's whole component list and copies only flagged entries whose display
    ''' name equals one of its constants. An entry is copied by every group whose constants include
    ''' its name.
    ''' </summary>
    Private Function AssignFeedAnalysisValues(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = False
        Try
            'Transfer constitutes values from Feed Analysis view to cFeed_Master
            bReturnValue = AssignFeedAnalysisValues_General(iMasterFeedIndex, iImportedFeedIndex)
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_Protine(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_CHO(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_FAT(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_Rates(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_IDS(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_IDFAs(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_AA(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_Vitamines(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_Additives(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_BioAvails(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_Minerals(iMasterFeedIndex, iImportedFeedIndex)
            End If
            If bReturnValue Then
                bReturnValue = AssignFeedAnalysisValues_Mycotoxin(iMasterFeedIndex, iImportedFeedIndex)
            End If

        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(175)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Marks the general group edited even when no general value is flagged, then copies flagged
    ''' entries by display name. The loop covers every entry of the feed, not only the group's
    ''' range, so the names alone decide what is written.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_General(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Try
            'Obtain the Col Indexes for General Feed Analysis group 
            uComponentDetails = muColComponentDetails.Item(miGeneral_Index) ' Variable to obtain properties of current component design, uCompenetDetails

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex

            ' The With block works on the result of FeedChemicalComponent for the master feed.
            ' Each matching Case writes one property of it.
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsGeneralGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.General_Conc
                                ' Each general value goes through CStr and CSng1, a round trip
                                ' through a string formatted for the current culture, before it is
                                ' assigned.
                                .General_Conc = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Density
                                .General_Density = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Forage
                                .General_Forage = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_DM
                                .General_DM = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Animal_Protein
                                .General_Animal_Protein = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_DNDF_X
                                .General_DNDF_X = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours
                                .General_dNDF_In_Vitro_Hours = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_dStarch2
                                .General_dStarch2 = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_dStarch7
                                .General_dStarch7 = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))

                            Case cConstantsChemcalComponents.General_Gosypol
                                .General_Gosypol = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Inputted_NEg
                                .General_Inputted_NEg = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Inputted_NEm
                                .General_Inputted_NEm = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Inputted_TDN
                                .General_Inputted_TDN = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Salt
                                .General_Salt = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_TSI
                                .General_TSI = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_UNDF
                                .General_UNDF = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Urea
                                .General_Urea = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Vegetable_Fat
                                .General_Vegetable_Fat = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_NEl_3X
                                .General_NEl_3X = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Calibrate_Starch
                                .General_Calibrate_Starch = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_Calibrate_Fiber
                                .General_Calibrate_Fiber = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_GPN
                                .General_GPN = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.General_FPN
                                .General_FPN = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        End Select
                    End If
                Next
            End With

        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(191)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_General = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Same pattern for protein values, and it flags IsProtineGroupEdited. NH3 arrives already
    ''' divided by SP, or by CP times SP_CP, in CalculateCompValues_FeedAnalysisFarm.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_Protine(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Try
            'Obtain the Col Indexes for Protine group 
            uComponentDetails = muColComponentDetails.Item(miPRT_Index) ' Variable to obtain properties of current component design, uCompenetDetails

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsProtineGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then

                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.Protine_ADIP
                                .Protine_ADIP = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.Protine_CP
                                .Protine_CP = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.Protine_NDIPCP
                                .Protine_NDIPCP = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.Protine_SP
                                .Protine_SP = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.Protine_NH3
                                .Protine_NH3 = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.Protine_RUP
                                .Protine_RUP = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(192)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_Protine = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies carbohydrate values, flagging IsCHOGroupEdited. Entries the standard reader left
    ''' under element-derived names such as aNDFom or Lignin(%DM) match a Case here only if that
    ''' name equals one of the constants.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_CHO(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single = 0
        Try
            'Obtain the Col Indexes for CHO group 
            uComponentDetails = muColComponentDetails.Item(miCHO_Index) ' Variable to obtain properties of current component design, uCompenetDetails

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsCHOGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        ' The stored Single is used directly, with no string round trip, unlike
                        ' the general and protein groups.
                        nCompValue = muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.CHO_Acetic
                                .CHO_Acetic = nCompValue
                            Case cConstantsChemcalComponents.CHO_ADF
                                .CHO_ADF = nCompValue
                            Case cConstantsChemcalComponents.CHO_ASH
                                .CHO_ASH = nCompValue
                            Case cConstantsChemcalComponents.CHO_Butyric
                                .CHO_Butyric = nCompValue
                            Case cConstantsChemcalComponents.CHO_Lactic
                                .CHO_Lactic = nCompValue
                            Case cConstantsChemcalComponents.CHO_Lignin_DM
                                .CHO_Lignin_DM = nCompValue
                            Case cConstantsChemcalComponents.CHO_NDF
                                .CHO_NDF = nCompValue
                            Case cConstantsChemcalComponents.CHO_NFC
                                .CHO_NFC = nCompValue
                            Case cConstantsChemcalComponents.CHO_Other_OAs
                                .CHO_Other_OAs = nCompValue
                            Case cConstantsChemcalComponents.CHO_peNDF
                                .CHO_peNDF = nCompValue
                            Case cConstantsChemcalComponents.CHO_Propionic
                                .CHO_Propionic = nCompValue
                            Case cConstantsChemcalComponents.CHO_Soluble_Fiber
                                .CHO_Soluble_Fiber = nCompValue
                            Case cConstantsChemcalComponents.CHO_Starch
                                .CHO_Starch = nCompValue
                            Case cConstantsChemcalComponents.CHO_Sugar
                                .CHO_Sugar = nCompValue
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(95)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_CHO = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies rate values, including the dNDF hour values read from the merged NDFDom_IV codes.
    ''' Each value is converted once through CStr and CSng1 before the Select.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_Rates(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single
        Try
            'Obtain the Col Indexes for Rates group 
            uComponentDetails = muColComponentDetails.Item(miRATES_Index) ' Variable to obtain properties of current component design, uCompenetDetails

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex

            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsRatesGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.Rates_CHO_A1_kd
                                .Rates_CHO_A1_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_CHO_A2_kd
                                .Rates_CHO_A2_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_CHO_A3_kd
                                .Rates_CHO_A3_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_CHO_A4_kd
                                .Rates_CHO_A4_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_CHO_B1_kd
                                .Rates_CHO_B1_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_CHO_B2_kd
                                .Rates_CHO_B2_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_CHO_B3_kd
                                .Rates_CHO_B3_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_CHO_C_kd
                                .Rates_CHO_C_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_PRT_A_kd
                                .Rates_PRT_A_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_PRT_B1_kd
                                .Rates_PRT_B1_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_PRT_B2_kd
                                .Rates_PRT_B2_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_PRT_B3_kd
                                .Rates_PRT_B3_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_PRT_C_kd
                                .Rates_PRT_C_kd = nCompValue
                            Case cConstantsChemcalComponents.Rates_dNDF_12HR
                                .Rates_dNDF_12HR = nCompValue
                            Case cConstantsChemcalComponents.Rates_dNDF_30HR
                                .Rates_dNDF_30HR = nCompValue
                            Case cConstantsChemcalComponents.Rates_dNDF_120HR
                                .Rates_dNDF_120HR = nCompValue
                            Case cConstantsChemcalComponents.Rates_dNDF_240HR
                                .Rates_dNDF_240HR = nCompValue
                            Case cConstantsChemcalComponents.Rates_RUN_Ross
                                .Rates_RUN_Ross = nCompValue
                            Case cConstantsChemcalComponents.Rates_IUN_Ross
                                .Rates_IUN_Ross = nCompValue
                            Case cConstantsChemcalComponents.Rates_dNDF_72HR
                                .Rates_dNDF_72HR = nCompValue
                        End Select
                    End If
                Next
            End With

        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(116)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_Rates = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies the IDS group's flagged values. The group record read here is the one at
    ''' miIDS_PRT_Index.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_IDS(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single

        Try
            'Obtain the Col Indexes for IDS PRT group 
            'Variable to obtain properties of current component design, uCompenetDetails
            uComponentDetails = muColComponentDetails.Item(miIDS_PRT_Index)

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsIDsGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.IDS_CHO_A1_ID
                                .IDS_CHO_A1_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_CHO_A2_ID
                                .IDS_CHO_A2_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_CHO_A3_ID
                                .IDS_CHO_A3_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_CHO_A4_ID
                                .IDS_CHO_A4_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_CHO_B1_ID
                                .IDS_CHO_B1_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_CHO_B2_ID
                                .IDS_CHO_B2_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_CHO_B3_ID
                                .IDS_CHO_B3_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_CHO_C_ID
                                .IDS_CHO_C_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_PRT_A_ID
                                .IDS_PRT_A_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_PRT_B1_ID
                                .IDS_PRT_B1_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_PRT_B2_ID
                                .IDS_PRT_B2_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_PRT_B3_ID
                                .IDS_PRT_B3_ID = nCompValue
                            Case cConstantsChemcalComponents.IDS_PRT_C_ID
                                .IDS_PRT_C_ID = nCompValue
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(113)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_IDS = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies flagged IDFA values into the master feed and flags IsIDFAsGroupEdited.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_IDFAs(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single
        Try
            'Obtain the Col Indexes for IDS FAs group 
            'Variable to obtain properties of current component design, uCompenetDetails
            uComponentDetails = muColComponentDetails.Item(miIDS_FA_Index)

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex

            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsIDFAsGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.IDFA_Adj_Factor
                                .IDFA_Adj_Factor = nCompValue
                            Case cConstantsChemcalComponents.IDFA_Ash
                                .IDFA_Ash = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C12_0
                                .IDFA_C12_0 = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C14_0
                                .IDFA_C14_0 = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C16_0
                                .IDFA_C16_0 = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C16_1
                                .IDFA_C16_1 = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C18_0
                                .IDFA_C18_0 = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C18_1_Cis
                                .IDFA_C18_1_Cis = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C18_1_Trans
                                .IDFA_C18_1_Trans = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C18_2
                                .IDFA_C18_2 = nCompValue
                            Case cConstantsChemcalComponents.IDFA_C18_3
                                .IDFA_C18_3 = nCompValue
                            Case cConstantsChemcalComponents.IDFA_FAT
                                .IDFA_FAT = nCompValue
                            Case cConstantsChemcalComponents.IDFA_Lipolysis_Rate
                                .IDFA_Lipolysis_Rate = nCompValue
                            Case cConstantsChemcalComponents.IDFA_OtherLipid_ID
                                .IDFA_OtherLipid_ID = nCompValue
                            ' The last four Cases convert the stored value again instead of using
                            ' nCompValue. The conversion is the same, so the value written is the
                            ' same.
                            Case cConstantsChemcalComponents.IDFA_C18_4_ID
                                .IDFA_C18_4_ID = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.IDFA_DHA_ID
                                .IDFA_DHA_ID = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.IDFA_DPA_ID
                                .IDFA_DPA_ID = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                            Case cConstantsChemcalComponents.IDFA_EPA_ID
                                .IDFA_EPA_ID = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        End Select
                    End If
                Next
            End With

        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(110)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_IDFAs = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies flagged amino-acid values, each converted once through CStr and CSng1.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_AA(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single

        Try
            'Obtain the Col Indexes for Amino Acids group
            'Variable to obtain properties of current component design, uCompenetDetails
            uComponentDetails = muColComponentDetails.Item(miAA_Index)

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex

            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsAAGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.AA_ARG
                                .AA_ARG = nCompValue
                            Case cConstantsChemcalComponents.AA_HIS
                                .AA_HIS = nCompValue
                            Case cConstantsChemcalComponents.AA_ILE
                                .AA_ILE = nCompValue
                            Case cConstantsChemcalComponents.AA_LEU
                                .AA_LEU = nCompValue
                            Case cConstantsChemcalComponents.AA_LYS
                                .AA_LYS = nCompValue
                            Case cConstantsChemcalComponents.AA_MET
                                .AA_MET = nCompValue
                            Case cConstantsChemcalComponents.AA_PHE
                                .AA_PHE = nCompValue
                            Case cConstantsChemcalComponents.AA_THR
                                .AA_THR = nCompValue
                            Case cConstantsChemcalComponents.AA_TRP
                                .AA_TRP = nCompValue
                            Case cConstantsChemcalComponents.AA_VAL
                                .AA_VAL = nCompValue
                            Case cConstantsChemcalComponents.AA_Leucine
                                .AA_Leucine = nCompValue
                            Case cConstantsChemcalComponents.AA_Isoleucine
                                .AA_Isoleucine = nCompValue
                            Case cConstantsChemcalComponents.AA_Valine
                                .AA_Valine = nCompValue
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(109)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_AA = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies fat values, among them TFA_EE already divided by the fat reading, and the raw TFA_DM
    ''' entry the readers add under the display name TFA_DM, if those names match FAT_TFA_EE and
    ''' FAT_TFA_DM.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_FAT(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single
        Try
            'Obtain the Col Indexes for Fatty Acids group
            'Variable to obtain properties of current component design, uCompenetDetails
            uComponentDetails = muColComponentDetails.Item(miFAT_Index)

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsFATGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.FAT_C12_0
                                .FAT_C12_0 = nCompValue
                            Case cConstantsChemcalComponents.FAT_C14_0
                                .FAT_C14_0 = nCompValue
                            Case cConstantsChemcalComponents.FAT_C16_0
                                .FAT_C16_0 = nCompValue
                            Case cConstantsChemcalComponents.FAT_C16_1
                                .FAT_C16_1 = nCompValue
                            Case cConstantsChemcalComponents.FAT_C18_0
                                .FAT_C18_0 = nCompValue
                            Case cConstantsChemcalComponents.FAT_C18_1_Cis
                                .FAT_C18_1_Cis = nCompValue
                            Case cConstantsChemcalComponents.FAT_C18_1_Trans
                                .FAT_C18_1_Trans = nCompValue
                            Case cConstantsChemcalComponents.FAT_C18_2
                                .FAT_C18_2 = nCompValue
                            Case cConstantsChemcalComponents.FAT_C18_3
                                .FAT_C18_3 = nCompValue
                            Case cConstantsChemcalComponents.FAT_EE
                                .FAT_EE = nCompValue
                            Case cConstantsChemcalComponents.FAT_Glycerol
                                .FAT_Glycerol = nCompValue
                            Case cConstantsChemcalComponents.FAT_Other_Lipid
                                .FAT_Other_Lipid = nCompValue
                            Case cConstantsChemcalComponents.FAT_TFA_DM
                                .FAT_TFA_DM = nCompValue
                            Case cConstantsChemcalComponents.FAT_TFA_EE
                                .FAT_TFA_EE = nCompValue
                            Case cConstantsChemcalComponents.FAT_EPA
                                .FAT_EPA = nCompValue
                            Case cConstantsChemcalComponents.FAT_DHA
                                .FAT_DHA = nCompValue
                            Case cConstantsChemcalComponents.FAT_C18_4
                                .FAT_C18_4 = nCompValue
                            Case cConstantsChemcalComponents.FAT_DPA
                                .FAT_DPA = nCompValue
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(104)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_FAT = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies flagged additive values after one CStr and CSng1 conversion each, and flags
    ''' IsAdditivesGroupEdited.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_Additives(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single
        Try
            'Obtain the Col Indexes for Additives group
            'Variable to obtain properties of current component design, uCompenetDetails
            uComponentDetails = muColComponentDetails.Item(miAdditives_Index)

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex

            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsAdditivesGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = moGlobalGen.CSng1(CStr(muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue))
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.ADDITIVES_Aureomycin
                                .ADDITIVES_Aureomycin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Beta_Agonist
                                .ADDITIVES_Beta_Agonist = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Chlortetracycline
                                .ADDITIVES_Chlortetracycline = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Decoquinate
                                .ADDITIVES_Decoquinate = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Enzymes
                                .ADDITIVES_Enzymes = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Flavor
                                .ADDITIVES_Flavor = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Lasalocid
                                .ADDITIVES_Lasalocid = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Monensin
                                .ADDITIVES_Monensin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Oxytetracycline
                                .ADDITIVES_Oxytetracycline = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Pigment
                                .ADDITIVES_Pigment = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Salinomycin
                                .ADDITIVES_Salinomycin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Toxin_Binders
                                .ADDITIVES_Toxin_Binders = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Virginiamycin
                                .ADDITIVES_Virginiamycin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Yeast
                                .ADDITIVES_Yeast = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Zinc_Bacitracin
                                .ADDITIVES_Zinc_Bacitracin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Altosid
                                .ADDITIVES_Altosid = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Amprolium
                                .ADDITIVES_Amprolium = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Bambermycin
                                .ADDITIVES_Bambermycin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Clarifly
                                .ADDITIVES_Clarifly = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Fenbendazole
                                .ADDITIVES_Fenbendazole = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_EDDI
                                .ADDITIVES_EDDI = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_MGA
                                .ADDITIVES_MGA = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Neomycin_Base
                                .ADDITIVES_Neomycin_Base = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Rabon
                                .ADDITIVES_Rabon = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Rumatel
                                .ADDITIVES_Rumatel = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Tilmicosin
                                .ADDITIVES_Tilmicosin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Tylosin
                                .ADDITIVES_Tylosin = nCompValue
                            Case cConstantsChemcalComponents.ADDITIVES_Zilpaterol
                                .ADDITIVES_Zilpaterol = nCompValue
                        End Select

                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(105)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_Additives = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies bioavailability values straight from the stored Single and flags
    ''' IsBioAvailsGroupEdited.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_BioAvails(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single

        Try
            'Obtain the Col Indexes for Bioavails group 
            uComponentDetails = muColComponentDetails.Item(miBioAvails_Index) ' Variable to obtain properties of current component design, uCompenetDetails

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsBioAvailsGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.BioAvails_Ca
                                .BioAvails_Ca = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_CL
                                .BioAvails_CL = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_CO
                                .BioAvails_CO = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_CU
                                .BioAvails_CU = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_FE
                                .BioAvails_FE = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_I
                                .BioAvails_I = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD1
                                .BioAvails_INOUTTED_DCAD1 = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_INOUTTED_DCAD2
                                .BioAvails_INOUTTED_DCAD2 = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_K
                                .BioAvails_K = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_Mg
                                .BioAvails_Mg = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_ms
                                .BioAvails_MN = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_Na
                                .BioAvails_Na = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_P
                                .BioAvails_P = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_S
                                .BioAvails_S = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_SE
                                .BioAvails_SE = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_VIT_A
                                .BioAvails_VIT_A = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_VIT_D
                                .BioAvails_VIT_D = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_VIT_E
                                .BioAvails_VIT_E = nCompValue
                            Case cConstantsChemcalComponents.BioAvails_ZN
                                .BioAvails_ZN = nCompValue
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(114)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_BioAvails = bReturnValue

        End Try
    End Function
    ''' <summary>
    ''' Copies vitamin values straight from the stored Single. Vitamin A and D arrive already
    ''' multiplied by 0.001 in CalculateCompValues_FeedAnalysisFarm.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_Vitamines(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True

        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single
        Try
            'Obtain the Col Indexes for Vitamines group
            'Variable to obtain properties of current component design, uCompenetDetails
            uComponentDetails = muColComponentDetails.Item(miVitamines_Index)

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex

            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsVitaminesGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.Vit_Biotin
                                .Vit_Biotin = nCompValue
                            Case cConstantsChemcalComponents.Vit_Choline
                                .Vit_Choline = nCompValue
                            Case cConstantsChemcalComponents.Vit_Chromium
                                .Vit_Chromium = nCompValue
                            Case cConstantsChemcalComponents.Vit_Niacin
                                .Vit_Niacin = nCompValue
                            Case cConstantsChemcalComponents.Vit_Organic_Chromium
                                .Vit_Organic_Chromium = nCompValue
                            Case cConstantsChemcalComponents.Vit_Organic_Cobalt
                                .Vit_Organic_Cobalt = nCompValue
                            Case cConstantsChemcalComponents.Vit_Organic_Manganese
                                .Vit_Organic_Manganese = nCompValue
                            Case cConstantsChemcalComponents.Vit_Organic_Copper
                                .Vit_Organic_Copper = nCompValue
                            ' Reading Vit_Organic_Selenium, Vit_Organic_Zinc
                            Case cConstantsChemcalComponents.Vit_Organic_Selenium
                                .Vit_Organic_Selenium = nCompValue
                            Case cConstantsChemcalComponents.Vit_Organic_Zinc
                                .Vit_Organic_Zinc = nCompValue
                            Case cConstantsChemcalComponents.Vit_Vitamin_A
                                .Vit_Vitamin_A = nCompValue
                            Case cConstantsChemcalComponents.Vit_Vitamin_D
                                .Vit_Vitamin_D = nCompValue
                            Case cConstantsChemcalComponents.Vit_Vitamin_E
                                .Vit_Vitamin_E = nCompValue
                            Case cConstantsChemcalComponents.Vit_Beta_Carotene
                                .Vit_Beta_Carotene = nCompValue
                            Case cConstantsChemcalComponents.Vit_Carotene
                                .Vit_Carotene = nCompValue
                            Case cConstantsChemcalComponents.Vit_Thiamine
                                .Vit_Thiamine = nCompValue
                            Case cConstantsChemcalComponents.Vit_Natural_Vit_E
                                .Vit_Natural_Vit_E = nCompValue

                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(100)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_Vitamines = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Copies flagged mineral values straight from the stored Single and flags
    ''' IsMineralGroupEdited.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_Minerals(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0
        Dim iCompEndIndex As Integer = 0
        Dim nCompValue As Single

        Try
            'Obtain the Col Indexes for Minerals group 
            uComponentDetails = muColComponentDetails.Item(miMinerals_Index) ' Variable to obtain properties of current component design, uCompenetDetails

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsMineralGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.Mineral_Calcium
                                .Mineral_Calcium = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Chlorine
                                .Mineral_Chlorine = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Cobolt
                                .Mineral_Cobolt = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Copper
                                .Mineral_Copper = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Iodine
                                .Mineral_Iodine = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Iron
                                .Mineral_Iron = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Magnesium
                                .Mineral_Magnesium = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Manganese
                                .Mineral_Manganese = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Phosphorus
                                .Mineral_Phosphorus = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Potassium
                                .Mineral_Potassium = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Selenium
                                .Mineral_Selenium = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Sodium
                                .Mineral_Sodium = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Sulfur
                                .Mineral_Sulfur = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Zinc
                                .Mineral_Zinc = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Molybdenum
                                .Mineral_Molybdenum = nCompValue
                            Case cConstantsChemcalComponents.Mineral_Organic_Fe
                                .Mineral_Organic_Fe = nCompValue
                            Case cConstantsChemcalComponents.Mineral_P_avail
                                .Mineral_P_avail = nCompValue
                        End Select
                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(101)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_Minerals = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Last group in the chain run by AssignFeedAnalysisValues. Its result, together with the
    ''' earlier ones, decides whether TransferValuesToMasterFeed saves.
    ''' </summary>
    Private Function AssignFeedAnalysisValues_Mycotoxin(ByVal iMasterFeedIndex As Integer, ByVal iImportedFeedIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = True
        Dim iLoop As Integer = 0
        Dim uComponentDetails As ComponentDetails
        Dim iCompStartIndex As Integer = 0 ' Used when col index of Mycotoxin group in mCol collection
        Dim iCompEndIndex As Integer = 0 ' Used when col index of Mycotoxin group in mCol collection
        Dim nCompValue As Single
        '
        Try
            'Obtain the Col Indexes for Mycotoxin group
            uComponentDetails = muColComponentDetails.Item(miMycotoxin_Index) ' Variable to obtain properties of current component design, uCompenetDetails

            iCompStartIndex = uComponentDetails.StartColIndex
            iCompEndIndex = uComponentDetails.EndRowIndex
            '
            With moMasterFeeds.FeedChemicalComponent(iMasterFeedIndex)
                moMasterFeeds.IsVitaminesGroupEdited(iMasterFeedIndex) = True
                For iLoop = 0 To (muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents.Count - 1)
                    If muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).bTransferValue Then
                        nCompValue = muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).nChemicalComponentValue
                        ' Mycotoxin componets
                        Select Case muColImpoterdFeeds.Item(iImportedFeedIndex).ColChemComponents(iLoop).sChemicalComponentName
                            Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B1
                                .Mycotoxin_Aflatoxin_B1 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_B2
                                .Mycotoxin_Aflatoxin_B2 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G1
                                .Mycotoxin_Aflatoxin_G1 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Aflatoxin_G2
                                .Mycotoxin_Aflatoxin_G2 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Citrinin
                                .Mycotoxin_Citrinin = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_DON_15_Acetyl
                                .Mycotoxin_DON_15_Acetyl = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_DON_3_Acetyl
                                .Mycotoxin_DON_3_Acetyl = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Ergot
                                .Mycotoxin_Ergot = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B1
                                .Mycotoxin_Fumonisin_B1 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B2
                                .Mycotoxin_Fumonisin_B2 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Fumonisin_B3
                                .Mycotoxin_Fumonisin_B3 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Mold
                                .Mycotoxin_Mold = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Ochratoxin
                                .Mycotoxin_Ochratoxin = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Patulin
                                .Mycotoxin_Patulin = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Slaframine
                                .Mycotoxin_Slaframine = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_T2
                                .Mycotoxin_T2 = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Vomitoxin
                                .Mycotoxin_Vomitoxin = nCompValue
                            Case cConstantsChemcalComponents.Mycotoxin_Zearalenone
                                .Mycotoxin_Zearalenone = nCompValue

                        End Select

                    End If
                Next
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(217)
            moException.HandleException(ex)
        Finally
            AssignFeedAnalysisValues_Mycotoxin = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Creates the two helpers every other method relies on. The constructor calls it.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New cException
        moGlobalGen = New cGlobalGen
    End Sub
    ''' <summary>
    ''' Clears the readings captured from one feed, so that the next feed starts from none.
    ''' </summary>
    Private Sub ResetCapturedValues()
        ' Called at each legacy Feed element and at each Sample_Data element. Clearing the starch
        ' positions matters. A position left from the previous feed would make this feed's first
        ' starch reading overwrite one of its own entries instead of adding a new one.
        mnCompValue_SP = 0
        mnCompValue_SP_CP = 0
        mnCompValue_aNDFom = 0
        mnCompValue_NDF = 0
        mnCompValue_FAT_EE = 0
        mnCompValue_FAT_AH = 0
        mnCompValue_TFA_DM = 0
        mnCompValue_Lignin_DM = 0
        mnCompValue_Lignin_NDF = 0
        mnCompValue_dStarch2 = 0
        mnCompValue_dStarch7 = 0
        mnCompValue_Sugar_ESC = 0
        mnCP_Value = 0
        miIndexdStarch2 = 0
        miIndexdStarch7 = 0
    End Sub
    Private Sub DestroyCommonObjects()
        moException = Nothing
        moGlobalGen = Nothing
        moMasterFeeds = Nothing
    End Sub
    ''' <summary>
    ''' Creates a new feed bank set to fetch feeds without chemical components from the master feed
    ''' bank, and loads it. On failure it copies the bank's own message. It replaces moMasterFeeds,
    ''' so a bank assigned through MasterFeeds is dropped.
    ''' </summary>
    Private Function GetMaterFeeds() As Boolean
        Dim bReturnValue As Boolean = False
        Try
            moMasterFeeds = New cFeed_Master
            With moMasterFeeds
                .IsChemicalComponentRequired = False
                .SourceToGetFeeds = SourceForFeed.FromMasterFeedbank
                bReturnValue = .GetFeedDetails
                If Not bReturnValue Then
                    msErrorMessage = .ErrorMessage
                End If
            End With
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(184)
            moException.HandleException(ex)
        Finally
            GetMaterFeeds = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Parses a date string into dtCheck and returns True, boxed as Object, when a usable date
    ''' results. CDate runs first under the current culture. If it throws, dtCheck keeps the value
    ''' the caller passed in. Three exact invariant formats are tried, in order, only when the
    ''' result is the Date default or the sentinel from CDate1: month/day/year, day/month/year, then
    ''' year-month-day. An ambiguous string whose first two parts are both 12 or less is read
    ''' month-first.
    ''' </summary>
    Private Function checkDate(ByVal sValue As String, ByRef dtCheck As DateTime) As Object
        Dim bIsValidDate As Boolean = False
        Dim dtParsed As DateTime
        Try
            dtCheck = CDate(sValue)
        Catch
        End Try

        Try
            ' Comparing with Nothing compares with the Date default value. A parse that produced
            ' any other real date skips the fallbacks and counts as valid.
            If dtCheck = Nothing Or dtCheck = moGlobalGen.CDate1("1/1/1900") Then
                If Date.TryParseExact(sValue, "MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtParsed) Then
                    dtCheck = dtParsed
                    If Not (dtCheck = Nothing) Then bIsValidDate = True
                End If
                If Not bIsValidDate Then
                    If Date.TryParseExact(sValue, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtParsed) Then
                        dtCheck = dtParsed
                        If Not (dtCheck = Nothing) Then bIsValidDate = True
                    End If
                    If Not bIsValidDate Then
                        If Date.TryParseExact(sValue, "yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtParsed) Then
                            dtCheck = dtParsed
                            If Not (dtCheck = Nothing) Then bIsValidDate = True
                        End If
                    End If
                End If
            Else
                bIsValidDate = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            checkDate = bIsValidDate
        End Try
    End Function
    ''' <summary>
    ''' Reads a Standard_XML_Data file in two passes. The XmlDocument pass checks the root and
    ''' stores the child node count of each Sample_Data in file order. The XmlTextReader pass then
    ''' walks every element and uses those counts to tell when a feed ends. Metadata elements fill
    ''' the current feed, and component elements are renamed, screened, captured and added. After
    ''' the stream, CalculateCompValues_NDF_Lignin adds derived NDF and lignin entries to every
    ''' stored feed.
    ''' </summary>
    Private Function LoadAnalysisDataForStandardFormat() As Boolean
        Dim bReturnValue As Boolean = False
        Dim moXMLTextReader As XmlTextReader = Nothing
        Dim sElementName As String = ""
        Dim sAttributeValue As String = ""
        Dim iFeedCnt As Integer = 0
        Dim iEntityCnt As Integer = 0
        Dim uImportedFeed As ImportedFeeds
        uImportedFeed = Nothing
        Dim uChemComp As ChemComponents
        uChemComp = Nothing
        ' Getting data from Xml file instead of Xml text reader
        Dim oAnalysisXML As XmlDocument = New XmlDocument
        Dim oMainNode As XmlNode = Nothing
        Dim sFeedName As String = ""
        Dim bFeedAlreadyPresent As Boolean = False
        Dim sGroupName As String = ""
        Dim sTFAGroupName As String = ""
        Dim sUnit As String = ""
        Dim sChemicalComp As String = ""
        Dim dr As DataRow = Nothing
        Dim drs() As DataRow = Nothing
        Dim sChemCompName As String = ""
        Dim sChemComponentCode As String = ""
        Dim bIsStandardXMLFile As Boolean = True
        Dim iFeedEntitiesCntArray() As Integer = Nothing
        Dim iImportedFeedCnt As Integer = 0
        Dim iArrayLength As Integer = 0
        Dim bChemComponentPresent As Boolean = False
        Dim nCompImportedValue As Single = 0
        Dim nCompRecalculatedValue As Single = 0
        Dim sDesc_1 As String = ""
        Dim sLab As String = ""
        Dim sLabSampleID As String = ""
        Dim sSubmissionDate As String = ""
        ' Sentinel date meaning no date parsed yet, used by the Date_Printed check and by
        ' checkDate. It is set once here and is not reset for each Sample_Data.
        Dim dtSubmissionDate As Date = moGlobalGen.cDate1("1/1/1900")

        Try
            'If File is selected
            If msFileToImport <> "" Then
                ' With no resolver, loading does not fetch external DTDs or entities named in the
                ' file.
                oAnalysisXML.XmlResolver = Nothing
                oAnalysisXML.Load(msFileToImport)
                'If selected file is standard xml format
                If (oAnalysisXML IsNot Nothing) Then
                    ' Only the document element is checked. Any other root sets the format message
                    ' and the method returns False.
                    oMainNode = oAnalysisXML.SelectSingleNode("Standard_XML_Data")
                    If Not oMainNode Is Nothing Then
                        ' Count no of feeds in file = No of sample data tags
                        If oMainNode.ChildNodes.Count > 0 Then
                            For iImportedFeedCnt = 0 To (oMainNode.ChildNodes.Count - 1)
                                ' Only Sample_Data children of the root are counted. The i-th
                                ' count belongs to the i-th stored feed, because iFeedCnt advances
                                ' by one each time a feed is stored.
                                If oMainNode.ChildNodes(iImportedFeedCnt).Name = "Sample_Data" Then
                                    ReDim Preserve iFeedEntitiesCntArray(iArrayLength)
                                    ' ChildNodes counts only direct children of the Sample_Data,
                                    ' while the reader below counts elements at every depth.
                                    iFeedEntitiesCntArray(iArrayLength) = oMainNode.ChildNodes(iImportedFeedCnt).ChildNodes.Count
                                    iArrayLength = iArrayLength + 1
                                End If
                            Next
                        End If
                        bIsStandardXMLFile = True
                    Else
                        bIsStandardXMLFile = False
                        msErrorMessage = GetLangString(180) & msFileToImport
                    End If
                Else
                    ' else file is not standard xml format
                    bIsStandardXMLFile = False
                    msErrorMessage = GetLangString(180) & msFileToImport
                End If
            Else
                bIsStandardXMLFile = False
            End If
            'If selected file is standard xml format
            If bIsStandardXMLFile Then
                ' The second pass streams the same path, and the resolver is cleared on the reader
                ' as well.
                moXMLTextReader = New Xml.XmlTextReader(msFileToImport)
                If moXMLTextReader IsNot Nothing Then
                    moXMLTextReader.XmlResolver = Nothing
                    ' Earlier feeds and the captured readings are cleared here, after the root
                    ' element was found; the readings are cleared again at each Sample_Data.
                    muColImpoterdFeeds.Clear()
                    moChemicalComponents.Rows.Clear()
                    mnCompValue_aNDFom = 0
                    mnCompValue_dStarch2 = 0
                    mnCompValue_dStarch7 = 0
                    mnCompValue_FAT_AH = 0
                    mnCompValue_FAT_EE = 0
                    mnCompValue_Lignin_DM = 0
                    mnCompValue_Lignin_NDF = 0
                    mnCompValue_NDF = 0
                    mnCompValue_SP = 0
                    mnCompValue_SP_CP = 0
                    mnCompValue_TFA_DM = 0
                    mnCP_Value = 0
                    mnCompValue_Sugar_ESC = 0

                    miIndexdStarch2 = 0 ' Initialized
                    miIndexdStarch7 = 0 ' Initialized

                    ' Group ranges are built only on the first load of this instance.
                    If moColComponentCollection.Count = 0 Then
                        GetDefaultChemComponets(moColComponentCollection)
                    End If
                    ' Only element nodes are handled. End tags, text and comments are read past.
                    Do While moXMLTextReader.Read
                        sElementName = ""
                        sAttributeValue = ""
                        sUnit = ""

                        If moXMLTextReader.NodeType = XmlNodeType.Element Then
                            sElementName = moXMLTextReader.Name
                            ' Values come from the Value attribute. The unit attribute is read
                            ' too, but it is replaced by the catalog unit whenever a component is
                            ' recognized.
                            sAttributeValue = moXMLTextReader.GetAttribute("Value")
                            sUnit = moXMLTextReader.GetAttribute("unit")
                            '
                            Select Case sElementName
                                ' Start Reading Feeds
                                Case "Standard_XML_Data" ' Do nothing since this is the START node
                                Case "Sample_Data"
                                    ' Each Sample_Data starts a fresh set of captured readings.
                                    ' The feed structure itself is rebuilt only at Name.
                                    ResetCapturedValues()

                                ' These metadata elements are counted but not stored.
                                Case "LabID", "Identifier", "Type", "datecompleted", "Desc_2", "Desc_3", "batch", "code", "account", "regression", "datesampled", _
                                "lastname", "firstname", "business"
                                    If iEntityCnt <= iFeedEntitiesCntArray(iFeedCnt) Then
                                        iEntityCnt = iEntityCnt + 1
                                    End If

                                ' The arrival date becomes the submission date. A value that does
                                ' not parse is neither stored nor counted.
                                Case "datearrived"
                                    If checkDate(sAttributeValue, dtSubmissionDate) Then
                                        uImportedFeed.dtSubmissionDate = dtSubmissionDate.Date
                                        If iEntityCnt < iFeedEntitiesCntArray(iFeedCnt) Then
                                            iEntityCnt = iEntityCnt + 1
                                        End If
                                    End If
                                ' Date_Printed is used only while dtSubmissionDate still holds the
                                ' sentinel, which means no date has parsed anywhere earlier in the
                                ' file.
                                Case "Date_Printed"
                                    If dtSubmissionDate = moGlobalGen.cDate1("1/1/1900") Then
                                        If checkDate(sAttributeValue, dtSubmissionDate) Then
                                            uImportedFeed.dtSubmissionDate = dtSubmissionDate.Date
                                            If iEntityCnt < iFeedEntitiesCntArray(iFeedCnt) Then
                                                iEntityCnt = iEntityCnt + 1
                                            End If
                                        End If
                                    End If
                                Case "Sample_No"
                                    ' The value is also kept in a local, because the Name element
                                    ' below rebuilds the structure and copies lab, sample ID and
                                    ' date from these locals. Those elements may therefore come
                                    ' before Name.
                                    sLabSampleID = sAttributeValue
                                    uImportedFeed.sLabSampleID = sLabSampleID
                                    If iEntityCnt < iFeedEntitiesCntArray(iFeedCnt) Then
                                        iEntityCnt = iEntityCnt + 1
                                    End If
                                Case "Lab_Name"
                                    sLab = sAttributeValue
                                    ' Lab names are matched exactly and case-sensitively, so a
                                    ' known name written in a different case is stored as Other.
                                    Select Case sLab
                                        Case msConst_Lab_Dairy_One, msConst_Lab_DairyLand, msConst_Lab_CVAS, msConst_Lab_Rock_River, msConst_Lab_3rlab
                                            uImportedFeed.sLab = sLab
                                        Case Else
                                            sLab = msConst_Lab_Other
                                            uImportedFeed.sLab = sLab
                                    End Select
                                    If iEntityCnt < iFeedEntitiesCntArray(iFeedCnt) Then
                                        iEntityCnt = iEntityCnt + 1
                                    End If
                                Case "Desc_1"
                                    ' Desc_1 is set only on the current structure and is not kept
                                    ' in a local for Name. If it comes before Name, the reset at
                                    ' Name drops it.
                                    sDesc_1 = sAttributeValue
                                    uImportedFeed.sDesc_1 = sDesc_1
                                    If iEntityCnt < iFeedEntitiesCntArray(iFeedCnt) Then
                                        iEntityCnt = iEntityCnt + 1
                                    End If
                                ' Name starts a feed. The duplicate check uses an empty
                                ' description. When IsFeedPresent returns True, the structure is
                                ' not rebuilt and later elements go on filling the current one.
                                Case "Name" ' Feed name tag in xml
                                    sFeedName = sAttributeValue
                                    sDesc_1 = ""
                                    If Not IsFeedPresent(sFeedName, sDesc_1) Then
                                        uImportedFeed = Nothing
                                        With uImportedFeed
                                            .sFeedName = sFeedName
                                            ' iFeedCnt is the number of feeds stored so far, so
                                            ' the index equals the list position this feed will
                                            ' take.
                                            .iFeedIndex = iFeedCnt
                                            .sLab = sLab
                                            .sLabSampleID = sLabSampleID
                                            .dtSubmissionDate = dtSubmissionDate.Date
                                            .ColChemComponents = New Collection(Of ChemComponents)
                                        End With
                                    End If
                                    If iEntityCnt < iFeedEntitiesCntArray(iFeedCnt) Then
                                        iEntityCnt = iEntityCnt + 1
                                    End If
                                Case Else
                                    ' Component elements are read and counted only after a Name
                                    ' has set sFeedName. Elements before Name are ignored.
                                    If sFeedName <> "" Then
                                        ' To handle load files pattern wise of different culture. It is implemented on reading of values tag
                                        Select Case System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                                            Case "."
                                                sAttributeValue = sAttributeValue

                                            Case ","
                                                sAttributeValue = sAttributeValue.Replace(".", ",")
                                        End Select
                                        sChemComponentCode = (sElementName)
                                        sChemCompName = (sElementName)

                                        bChemComponentPresent = True
                                        ' A DM value of 0 drops the element from the feed,
                                        ' although it still counts toward the feed's element
                                        ' total.
                                        If sChemComponentCode = "DM" And (moGlobalGen.CSng1(sAttributeValue)) = 0 Then
                                            bChemComponentPresent = False
                                        Else
                                            bChemComponentPresent = True
                                        End If

                                        If bChemComponentPresent Then
                                            ' Captured under the file's own code, before any
                                            ' renaming, exactly as in the legacy reader.
                                            If sChemComponentCode = "SP" Then
                                                mnCompValue_SP = moGlobalGen.CSng1(sAttributeValue)
                                            Else
                                                If sChemComponentCode = "SP_CP" Then
                                                    mnCompValue_SP_CP = moGlobalGen.CSng1(sAttributeValue)
                                                Else
                                                    If sChemComponentCode = "NDF_OM" Then
                                                        mnCompValue_aNDFom = moGlobalGen.CSng1(sAttributeValue)
                                                    End If
                                                End If
                                            End If
                                            'END: modification in jalnenex import file
                                            'Now value of Undegradable NDF is having two codes 
                                            '(1) uNDFDom_IV_12hr OR dNDF_12h
                                            '(2) uNDFDom_IV_30hr OR dNDF_30h
                                            '(3) uNDFDom_IV_72hr OR dNDF_72h
                                            '(4) uNDFDom_IV_120hr OR dNDF_120h
                                            '(5) uNDFDom_IV_240hr OR dNDF_240h
                                            'Jalnenex will only consider first code i.e. uNDFDom_IV_12hr, uNDFDom_IV_30hr, uNDFDom_IV_72hr
                                            ', uNDFDom_IV_120hr, uNDFDom_IV_240hr
                                            'therefore 
                                            'if "dNDF_12HR" or "uNDFDom_IV_12hr" is found then covert into "uNDFDom_IV_12hr"
                                            'if "dNDF_30HR" or "uNDFDom_IV_30hr" is found then covert into "uNDFDom_IV_30hr"
                                            'if "dNDF_72HR" or "uNDFDom_IV_72hr" is found then covert into "uNDFDom_IV_72hr"
                                            'if "dNDF_120HR" or "uNDFDom_IV_120hr" is found then covert into "uNDFDom_IV_120hr"
                                            'if "dNDF_240HR" or "uNDFDom_IV_240hr" is found then covert into "uNDFDom_IV_240hr"

                                            If sChemComponentCode = "uNDFDom_IV_12hr" Or sChemComponentCode = "dNDF_12HR" Then
                                                ' Merged hour codes, as in LoadAnalysisFile. This
                                                ' reader restores the element name before converting
                                                ' the value; see below.
                                                sChemComponentCode = "NDFDom_IV_12hr"
                                            Else
                                                If sChemComponentCode = "uNDFDom_IV_30hr" Or sChemComponentCode = "dNDF_30HR" Then
                                                    sChemComponentCode = "NDFDom_IV_30hr"
                                                Else
                                                    If sChemComponentCode = "uNDFDom_IV_72hr" Or sChemComponentCode = "dNDF_72HR" Then
                                                        sChemComponentCode = "NDFDom_IV_72hr"
                                                    Else
                                                        If sChemComponentCode = "uNDFDom_IV_120hr" Or sChemComponentCode = "dNDF_120HR" Then
                                                            sChemComponentCode = "NDFDom_IV_120hr"
                                                        Else
                                                            If sChemComponentCode = "uNDFDom_IV_240hr" Or sChemComponentCode = "dNDF_240HR" Then
                                                                sChemComponentCode = "NDFDom_IV_240hr"
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' Calibration and protein-fraction element names are
                                            ' mapped onto the catalog codes Calibrate_Starch,
                                            ' Calibrate_Fiber, GPN and FPN.
                                            If sChemComponentCode = "StarchCB" Then
                                                sChemComponentCode = "Calibrate_Starch"
                                            End If

                                            If sChemComponentCode = "NDFCB" Then
                                                sChemComponentCode = "Calibrate_Fiber"
                                            End If

                                            If sChemComponentCode = "GPNCB" Then
                                                sChemComponentCode = "GPN"
                                            End If

                                            If sChemComponentCode = "FPNCB" Then
                                                sChemComponentCode = "FPN"
                                            End If

                                            ' Same aNDFom precedence as the legacy reader. Here
                                            ' sChemCompName stays the element name, aNDFom or
                                            ' aNDF. For NDF it is set to "NDF" and bNDFPresent is
                                            ' raised, and CalculateCompValues_NDF_Lignin looks for
                                            ' both later.
                                            If sChemComponentCode = "aNDFom" Then
                                                If moGlobalGen.CSng1(sAttributeValue) > 0 Then
                                                    sChemComponentCode = "NDF_OM"
                                                    mnCompValue_NDF = moGlobalGen.CSng1(sAttributeValue)
                                                End If
                                            Else
                                                If mnCompValue_NDF = 0 And sChemComponentCode = "aNDF" Then
                                                    If moGlobalGen.CSng1(sAttributeValue) > 0 Then
                                                        sChemComponentCode = "NDF_OM"
                                                        mnCompValue_NDF = moGlobalGen.CSng1(sAttributeValue)
                                                    End If
                                                Else
                                                    If mnCompValue_NDF = 0 And sChemComponentCode = "NDF" Then
                                                        If moGlobalGen.CSng1(sAttributeValue) > 0 Then
                                                            sChemComponentCode = "NDF_OM"
                                                            sChemCompName = "NDF"
                                                            uImportedFeed.bNDFPresent = True
                                                            mnCompValue_NDF = moGlobalGen.CSng1(sAttributeValue)
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' Fat readings are captured here for the TFA_EE
                                            ' rescale that happens when a TFA element follows.
                                            If UCase(sChemComponentCode) = "FAT_EE" Then
                                                mnCompValue_FAT_EE = moGlobalGen.CSng1(sAttributeValue)
                                            End If

                                            If UCase(sChemComponentCode) = "FAT_AH" Then
                                                mnCompValue_FAT_AH = moGlobalGen.CSng1(sAttributeValue)
                                            End If

                                            If UCase(sChemComponentCode) = "TFA" Then
                                                sChemComponentCode = "TFA_EE"
                                            End If

                                            ' Both lignin elements become the Lignin_NDF code but
                                            ' keep different display names, Lignin and
                                            ' Lignin(%DM). The %DM one also raises
                                            ' bLigninDMPresent, so the later pass can pair it with
                                            ' the %NDF value. UCase makes the test
                                            ' case-insensitive.
                                            If UCase(sChemComponentCode) = "LIGNIN_NDF" Then
                                                sChemComponentCode = "Lignin_NDF"
                                                sChemCompName = "Lignin"
                                                mnCompValue_Lignin_NDF = moGlobalGen.CSng1(sAttributeValue)

                                            End If

                                            If UCase(sChemComponentCode) = "LIGNIN" Then
                                                sChemComponentCode = "Lignin_NDF"
                                                sChemCompName = "Lignin(%DM)"
                                                mnCompValue_Lignin_DM = moGlobalGen.CSng1(sAttributeValue)
                                                uImportedFeed.bLigninDMPresent = True

                                            End If

                                            ' Settings are reloaded for every component element,
                                            ' so the sugar choice follows the setting as currently
                                            ' stored.
                                            cFeedbankSettings.GetDefaultSettings()

                                            ' With Use_Sugar_WSC off, SUGAR_ESC is captured and
                                            ' SUGAR_WSC keeps its own code. With it on, SUGAR_WSC
                                            ' is renamed SUGAR_ESC, and a SUGAR_ESC element is
                                            ' kept only while no sugar value is captured. So WSC 5
                                            ' then ESC 4 keeps one entry of 5, while ESC 4 then
                                            ' WSC 5 keeps both as SUGAR_ESC.
                                            If cFeedbankSettings.Use_Sugar_WSC = False Then
                                                If UCase(sChemComponentCode) = "SUGAR_ESC" Then
                                                    mnCompValue_Sugar_ESC = moGlobalGen.CSng1(sAttributeValue)
                                                End If
                                            Else
                                                If UCase(sChemComponentCode) = "SUGAR_WSC" Then
                                                    sChemComponentCode = "SUGAR_ESC"
                                                    mnCompValue_Sugar_ESC = moGlobalGen.CSng1(sAttributeValue)
                                                Else
                                                    If UCase(sChemComponentCode) = "SUGAR_ESC" And mnCompValue_Sugar_ESC = 0 Then
                                                        sChemComponentCode = "SUGAR_ESC"
                                                        mnCompValue_Sugar_ESC = moGlobalGen.CSng1(sAttributeValue)
                                                    Else
                                                        If UCase(sChemComponentCode) = "SUGAR_ESC" Then
                                                            bChemComponentPresent = False
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' The 4mm reading is preferred. A 2mm element stands
                                            ' in for the 4mm code only while no two-hour value has
                                            ' been captured.
                                            If UCase(sChemComponentCode) = "RSTRD_IV_2HR_4MM" Then
                                                sChemComponentCode = "rSTRD_IV_2hr_4mm"
                                                mnCompValue_dStarch2 = moGlobalGen.CSng1(sAttributeValue)
                                            Else
                                                If mnCompValue_dStarch2 = 0 And UCase(sChemComponentCode) = "RSTRD_IV_2HR_2MM" Then
                                                    sChemComponentCode = "rSTRD_IV_2hr_4mm"
                                                    mnCompValue_dStarch2 = moGlobalGen.CSng1(sAttributeValue)
                                                End If
                                            End If

                                            ' Same preference for the seven-hour starch reading.
                                            If UCase(sChemComponentCode) = "RSTRD_IV_7HR_4MM" Then
                                                sChemComponentCode = "rSTRD_IV_7hr_4mm"
                                                mnCompValue_dStarch7 = moGlobalGen.CSng1(sAttributeValue)
                                            Else
                                                If mnCompValue_dStarch7 = 0 And UCase(sChemComponentCode) = "RSTRD_IV_7HR_2MM" Then
                                                    sChemComponentCode = "rSTRD_IV_7hr_4mm"
                                                    mnCompValue_dStarch7 = moGlobalGen.CSng1(sAttributeValue)
                                                End If
                                            End If

                                            ' On a match, the unit is replaced by the catalog unit
                                            ' for the current unit system.
                                            If IsValidChemicalComponent(sChemComponentCode, sGroupName, sUnit, sChemicalComp) Then
                                                drs = moChemicalComponents.Select("ChemicalComp=" + moGlobalGen.QuotedString(sChemicalComp & Space(1) & sUnit, False))
                                                If drs.Length = 0 Then
                                                    dr = moChemicalComponents.NewRow
                                                    dr.Item(0) = sChemicalComp & Space(1) & sUnit
                                                    moChemicalComponents.Rows.Add(dr)
                                                End If

                                                ' Stores the TFA value and remembers its group for
                                                ' the TFA_DM entry added when the feed ends. A fat
                                                ' reading must come before TFA for this to happen.
                                                If sChemComponentCode = "TFA_EE" Then
                                                    If moGlobalGen.CSng1(sAttributeValue) > 0 Then
                                                        If mnCompValue_FAT_EE > 0 Or mnCompValue_FAT_AH > 0 Then
                                                            mnCompValue_TFA_DM = moGlobalGen.CSng1(sAttributeValue)
                                                            sTFAGroupName = sGroupName
                                                        End If
                                                    End If
                                                End If

                                                uChemComp = Nothing
                                                ' When the feed already has an entry for this starch
                                                ' code at a position above 0, the new raw value
                                                ' overwrites it and no entry is added. Example:
                                                ' rSTRD_IV_2hr_2mm 30 then rSTRD_IV_2hr_4mm 35
                                                ' leaves one entry holding 35. The read-modify-write
                                                ' is needed because entries are structures.
                                                If sChemComponentCode = "rSTRD_IV_2hr_4mm" And miIndexdStarch2 > 0 Then
                                                    uChemComp = uImportedFeed.ColChemComponents.Item(miIndexdStarch2)
                                                    uChemComp.nChemicalComponentValue = moGlobalGen.CSng1(sAttributeValue)
                                                    uImportedFeed.ColChemComponents.Item(miIndexdStarch2) = uChemComp
                                                    bChemComponentPresent = False
                                                End If

                                                If sChemComponentCode = "rSTRD_IV_7hr_4mm" And miIndexdStarch7 > 0 Then
                                                    uChemComp = uImportedFeed.ColChemComponents.Item(miIndexdStarch7)
                                                    uChemComp.nChemicalComponentValue = moGlobalGen.CSng1(sAttributeValue)
                                                    uImportedFeed.ColChemComponents.Item(miIndexdStarch7) = uChemComp
                                                    bChemComponentPresent = False
                                                End If

                                                If bChemComponentPresent Then

                                                    ' When neither starch overwrite ran, uChemComp is
                                                    ' still the empty structure set just above, so every
                                                    ' field is filled here.
                                                    With uChemComp
                                                        .bTransferValue = False

                                                        ' For NDF_OM and Lignin_NDF entries whose catalog
                                                        ' name differs from the element-derived name, the
                                                        ' entry keeps that name (aNDFom, aNDF, NDF, Lignin
                                                        ' or Lignin(%DM)) and gets the unit (%DM).
                                                        ' CalculateCompValues_NDF_Lignin finds them by these
                                                        ' names and units.
                                                        If UCase(sChemComponentCode) = "LIGNIN_NDF" Or UCase(sChemComponentCode) = "NDF_OM" Then
                                                            If sChemicalComp <> sChemCompName Then
                                                                .sUnit = "(%DM)"
                                                            Else
                                                                .sUnit = sUnit
                                                            End If

                                                        Else
                                                            .sUnit = sUnit

                                                        End If

                                                        .sGroupName = sGroupName

                                                        If UCase(sChemComponentCode) = "LIGNIN_NDF" Or UCase(sChemComponentCode) = "NDF_OM" Then
                                                            If sChemicalComp <> sChemCompName Then
                                                                .sChemicalComponentName = sChemCompName
                                                            Else
                                                                .sChemicalComponentName = sChemicalComp
                                                            End If

                                                        Else
                                                            .sChemicalComponentName = sChemicalComp

                                                        End If

                                                        ' The renamed code is stored, so the later pass can
                                                        ' find NDF_OM and Lignin_NDF entries by code.
                                                        .sChemicalComponentDBName = sChemComponentCode
                                                        .iIndex = uImportedFeed.ColChemComponents.Count

                                                        ' Restores the element name before conversion, so
                                                        ' CalculateCompValues_FeedAnalysisFarm sees codes
                                                        ' such as dNDF_30HR. With NDF_OM 40 captured,
                                                        ' dNDF_30HR 12 becomes 100 - 12 / 40 × 100 = 70,
                                                        ' provided the catalog name matches Rates_dNDF_30HR.
                                                        ' The starch position checks below also test the
                                                        ' element name from here on.
                                                        sChemComponentCode = sElementName

                                                        nCompImportedValue = moGlobalGen.CSng1(sAttributeValue)
                                                        nCompRecalculatedValue = CalculateCompValues_FeedAnalysisFarm(sChemicalComp, sChemComponentCode, nCompImportedValue)
                                                        .nChemicalComponentValue = nCompRecalculatedValue

                                                        If sChemicalComp = "CP" Then
                                                            mnCP_Value = nCompRecalculatedValue
                                                        End If

                                                    End With
                                                    ' iIndex was just set to the count, so this adds the
                                                    ' entry.
                                                    If uChemComp.iIndex = uImportedFeed.ColChemComponents.Count Then uImportedFeed.ColChemComponents.Add(uChemComp)
                                                    ' A case-sensitive test on the element name. The
                                                    ' position is recorded only for rSTRD_IV_2hr_4mm and
                                                    ' rSTRD_IV_2hr_2mm spelled exactly that way.
                                                    If sChemComponentCode = "rSTRD_IV_2hr_4mm" Or sChemComponentCode = "rSTRD_IV_2hr_2mm" Then
                                                        miIndexdStarch2 = uImportedFeed.ColChemComponents.Count() - 1
                                                    End If
                                                    If sChemComponentCode = "rSTRD_IV_7hr_4mm" Or sChemComponentCode = "rSTRD_IV_7hr_2mm" Then
                                                        miIndexdStarch7 = uImportedFeed.ColChemComponents.Count() - 1
                                                    End If
                                                End If

                                            End If
                                        End If
                                        ' Counts this element. When the count has already reached
                                        ' this Sample_Data's stored child count, the element
                                        ' closes the feed instead of being counted. Example: with
                                        ' a stored count of 3, three counted elements raise
                                        ' iEntityCnt to 3, and a fourth component element met
                                        ' after Name is added above and then stores the feed.
                                        If iEntityCnt < iFeedEntitiesCntArray(iFeedCnt) Then
                                            iEntityCnt = iEntityCnt + 1
                                        Else
                                            ' A feed with a positive TFA reading and a fat value gets
                                            ' one TFA_DM entry in "(%DM)" holding that TFA value.
                                            If mnCompValue_TFA_DM > 0 Then
                                                uChemComp = Nothing
                                                With uChemComp
                                                    .bTransferValue = False
                                                    .sUnit = "(%DM)"
                                                    .sGroupName = sTFAGroupName
                                                    .sChemicalComponentName = "TFA_DM"
                                                    .sChemicalComponentDBName = "TFA_DM"
                                                    .iIndex = uImportedFeed.ColChemComponents.Count
                                                    nCompImportedValue = mnCompValue_TFA_DM
                                                    .nChemicalComponentValue = nCompImportedValue
                                                End With
                                                uImportedFeed.ColChemComponents.Add(uChemComp)
                                            End If
                                            ' The feed is appended only here. A Sample_Data whose
                                            ' count is never reached by a component element is not
                                            ' stored.
                                            muColImpoterdFeeds.Add(uImportedFeed)
                                            ' End of Reading Feeds
                                            iEntityCnt = 0
                                            ' Moves on to the next stored count. Clearing
                                            ' sFeedName makes component elements before the next
                                            ' Name be ignored.
                                            iFeedCnt = iFeedCnt + 1
                                            sFeedName = ""
                                        End If
                                    End If
                            End Select
                        End If
                    Loop
                    ' Runs once over every stored feed after the stream ends. Its Boolean result
                    ' is ignored, so a failure there reaches only the handler.
                    CalculateCompValues_NDF_Lignin()
                    bReturnValue = True
                End If
            End If
        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(180) & msFileToImport
            moException.HandleException(ex)
        Finally
            uImportedFeed = Nothing
            uChemComp = Nothing
            dr = Nothing
            drs = Nothing
            If Not oAnalysisXML Is Nothing Then
                oMainNode = Nothing
                oAnalysisXML = Nothing
            End If
            If Not moXMLTextReader Is Nothing Then
                ' Closing in Finally releases the file handle on every exit path, including
                ' exceptions.
                moXMLTextReader.Close()
                moXMLTextReader = Nothing

            End If
            LoadAnalysisDataForStandardFormat = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' For each feed, it first finds the aNDFom value (an NDF_OM entry named aNDFom) and the lignin
    ''' %NDF value (a Lignin_NDF entry whose unit is not (%DM)). A second pass then adds an NDF_OM
    ''' entry from a plain NDF value when aNDFom is missing, and reconciles lignin %DM with lignin
    ''' %NDF. The For bound is fixed when each loop starts, so entries appended here are not
    ''' revisited. It returns True once any feed is processed and False for an empty list.
    ''' </summary>
    Private Function CalculateCompValues_NDF_Lignin() As Boolean
        Dim bReturnValue As Boolean = False
        Dim iFeed As Integer = 0
        Dim iCompLoop As Integer = 0
        Dim nCompValue_aNDFom As Single = 0
        Dim nCompValue_NDF As Single = 0
        Dim sGroupName As String = ""
        Dim sUnit As String = ""
        Dim sName As String = ""
        Dim uChemComp As ChemComponents
        uChemComp = Nothing
        Dim uChemCompToAdd As ChemComponents
        uChemCompToAdd = Nothing

        Dim sChemicalComponentDBName As String = ""
        Dim nCompValue_Lignin_NDF As Single = 0
        Dim nCompValue_Lignin_DM As Single = 0
        Try
            For iFeed = 0 To (muColImpoterdFeeds.Count - 1)
                nCompValue_aNDFom = 0
                nCompValue_Lignin_NDF = 0
                For iCompLoop = 0 To (muColImpoterdFeeds(iFeed).ColChemComponents.Count - 1)
                    uChemComp = muColImpoterdFeeds(iFeed).ColChemComponents(iCompLoop)

                    ' The name and unit tests rely on the display names the standard reader sets.
                    ' Legacy entries carry catalog names and match only if those happen to be the
                    ' same.
                    If UCase(uChemComp.sChemicalComponentDBName) = "NDF_OM" And uChemComp.sChemicalComponentName = "aNDFom" Then
                        nCompValue_aNDFom = uChemComp.nChemicalComponentValue
                    End If
                    If UCase(uChemComp.sChemicalComponentDBName) = "LIGNIN_NDF" And uChemComp.sUnit <> "(%DM)" Then
                        nCompValue_Lignin_NDF = uChemComp.nChemicalComponentValue
                    End If
                Next

                bReturnValue = True

                For iCompLoop = 0 To (muColImpoterdFeeds(iFeed).ColChemComponents.Count - 1)
                    uChemComp = muColImpoterdFeeds(iFeed).ColChemComponents(iCompLoop)
                    ' A plain NDF entry stands in for aNDFom when none was found. Its value is
                    ' reused, and a second NDF_OM entry with the catalog name and unit is
                    ' appended. Example: NDF 42 and no aNDFom gives an extra NDF_OM entry of 42,
                    ' and 42 then becomes the lignin divisor. A lignin entry listed before the NDF
                    ' entry still sees aNDFom as 0.
                    If UCase(uChemComp.sChemicalComponentDBName) = "NDF_OM" And uChemComp.sChemicalComponentName = "NDF" And muColImpoterdFeeds(iFeed).bNDFPresent Then
                        If Not (nCompValue_aNDFom > 0) Then
                            nCompValue_aNDFom = uChemComp.nChemicalComponentValue
                            If IsValidChemicalComponent(uChemComp.sChemicalComponentDBName, sGroupName, sUnit, sName) Then
                                uChemCompToAdd = Nothing
                                With uChemCompToAdd
                                    .bTransferValue = False
                                    .sUnit = sUnit
                                    .sGroupName = sGroupName
                                    .sChemicalComponentName = sName
                                    .sChemicalComponentDBName = uChemComp.sChemicalComponentDBName
                                    .iIndex = muColImpoterdFeeds.Item(iFeed).ColChemComponents.Count
                                    .nChemicalComponentValue = nCompValue_aNDFom
                                End With
                                muColImpoterdFeeds.Item(iFeed).ColChemComponents.Add(uChemCompToAdd)
                            End If
                        End If
                    End If
                    ' With both lignin %NDF and aNDFom positive, the %DM value is recomputed, so 5
                    ' × 40 / 100 = 2. Otherwise lignin %NDF is derived from it, 2 / (40 / 100) =
                    ' 5, and appended as a new Lignin_NDF entry. With aNDFom at 0 the Single
                    ' division gives infinity or NaN rather than an error, and the aNDFom > 0 test
                    ' stops the append.
                    If UCase(uChemComp.sChemicalComponentDBName) = "LIGNIN_NDF" And UCase(uChemComp.sUnit) = "(%DM)" And muColImpoterdFeeds(iFeed).bLigninDMPresent Then
                        If nCompValue_Lignin_NDF > 0 And nCompValue_aNDFom > 0 Then
                            uChemComp.nChemicalComponentValue = nCompValue_Lignin_NDF * (nCompValue_aNDFom / 100)
                        Else
                            nCompValue_Lignin_NDF = uChemComp.nChemicalComponentValue / (nCompValue_aNDFom / 100)
                            If nCompValue_Lignin_NDF > 0 And nCompValue_aNDFom > 0 Then
                                If IsValidChemicalComponent(uChemComp.sChemicalComponentDBName, sGroupName, sUnit, sName) Then
                                    uChemCompToAdd = Nothing
                                    With uChemCompToAdd
                                        .bTransferValue = False
                                        .sUnit = sUnit
                                        .sGroupName = sGroupName
                                        .sChemicalComponentName = sName
                                        .sChemicalComponentDBName = uChemComp.sChemicalComponentDBName
                                        .iIndex = muColImpoterdFeeds.Item(iFeed).ColChemComponents.Count
                                        .nChemicalComponentValue = nCompValue_Lignin_NDF
                                    End With
                                    muColImpoterdFeeds.Item(iFeed).ColChemComponents.Add(uChemCompToAdd)
                                End If
                            End If
                        End If
                    End If
                    ' Writes the possibly changed copy back by position, because ChemComponents is
                    ' a structure.
                    muColImpoterdFeeds.Item(iFeed).ColChemComponents.Item(iCompLoop) = uChemComp
                Next
            Next

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            CalculateCompValues_NDF_Lignin = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Same checks as ValidteFile, for the .xml and .XML spellings. LoadAnalysisFile calls it only
    ''' for names already ending in one of these, so from there it fails only for a missing file or
    ''' an exception.
    ''' </summary>
    Private Function ValidateFileForStandardFormat() As Boolean
        Dim bReturnValue As Boolean = False
        Dim sChemAnalysisXMLFileExt As String = ""
        Try
            'If File is selected
            If Not msFileToImport.Trim = "" Then
                If System.IO.File.Exists(msFileToImport) Then
                    sChemAnalysisXMLFileExt = System.IO.Path.GetExtension(msFileToImport.Trim())
                    If sChemAnalysisXMLFileExt <> ".xml" And sChemAnalysisXMLFileExt <> ".XML" Then
                        'Check for standard xml file format
                        bReturnValue = False
                        msErrorMessage = GetLangString(180) & msFileToImport ' "File is not Standard Format XML File : " & msFileToImport
                    Else
                        bReturnValue = True
                    End If
                Else
                    'File does not exist
                    msErrorMessage = GetLangString(182) & msFileToImport ' "File : " & msFileToImport & " does not exist..."
                End If
            Else
                'File name is blank
                msErrorMessage = GetLangString(127) ' "Blank file name..."
            End If

        Catch ex As Exception
            bReturnValue = False
            msErrorMessage = GetLangString(183) ' "Error occured while validating imported file.."
            moException.HandleException(ex)
        Finally
            ValidateFileForStandardFormat = bReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Converts one imported value using the display name, the file code and readings captured
    ''' earlier in the same feed. Names without a rule pass through unchanged. An empty name gives
    ''' 0.
    ''' </summary>
    Private Function CalculateCompValues_FeedAnalysisFarm(ByVal sComponentName As String, ByVal sCompDBName As String, _
                                                          ByVal nImportedValue As Single) As Single
        Dim nReturnValue As Single = 0
        Dim dr() As DataRow = Nothing
        Dim nSPValue As Single = 0
        Dim nCP_ValueCalculated As Single = 0
        Try
            If sComponentName <> "" Then
                Select Case sComponentName
                    Case cConstantsChemcalComponents.Vit_Vitamin_A
                        ' Vitamin A and D are multiplied by 0.001, so 5000 becomes 5.
                        nReturnValue = nImportedValue * 0.001
                    Case cConstantsChemcalComponents.Vit_Vitamin_D
                        nReturnValue = nImportedValue * 0.001
                    Case cConstantsChemcalComponents.Protine_ADIP
                        nReturnValue = nImportedValue
                    Case cConstantsChemcalComponents.Protine_NDIPCP
                        nReturnValue = nImportedValue
                    ' NH3 is divided by SP taken as a fraction, so 4 with SP 40 gives 4 / 0.4 =
                    ' 10. Without SP, the feed's CP times SP_CP gives the divisor: CP 20 and SP_CP
                    ' 30 give 6, and 4 / 0.06 is about 66.7. With neither reading the result is 0.
                    Case cConstantsChemcalComponents.Protine_NH3
                        If mnCompValue_SP > 0 Then
                            nReturnValue = nImportedValue / (mnCompValue_SP / 100)
                        Else
                            If mnCompValue_SP_CP > 0 Then
                                nCP_ValueCalculated = mnCP_Value * mnCompValue_SP_CP / 100
                                nReturnValue = nImportedValue / (nCP_ValueCalculated / 100)
                            Else
                                nImportedValue = 0
                                nReturnValue = 0
                            End If
                        End If
                    ' Only the file spellings uNDFDom and dNDF are converted, as 100 minus their
                    ' percentage of NDF_OM, so 12 with NDF_OM 40 gives 70. With no NDF_OM captured
                    ' the result stays 0. Any other code, such as NDFDom_IV_12hr, keeps the
                    ' imported value.
                    Case cConstantsChemcalComponents.Rates_dNDF_12HR
                        If sCompDBName = "uNDFDom_IV_12hr" Or sCompDBName = "dNDF_12HR" Then
                            If (mnCompValue_aNDFom > 0) Then
                                nReturnValue = 100 - (nImportedValue / mnCompValue_aNDFom) * 100
                            End If
                        Else
                            nReturnValue = nImportedValue
                        End If
                    Case cConstantsChemcalComponents.Rates_dNDF_30HR
                        If sCompDBName = "uNDFDom_IV_30hr" Or sCompDBName = "dNDF_30HR" Then
                            If (mnCompValue_aNDFom > 0) Then
                                nReturnValue = 100 - (nImportedValue / mnCompValue_aNDFom) * 100

                            End If
                        Else
                            nReturnValue = nImportedValue
                        End If
                    Case cConstantsChemcalComponents.Rates_dNDF_72HR
                        If sCompDBName = "uNDFDom_IV_72hr" Or sCompDBName = "dNDF_72HR" Then
                            If mnCompValue_aNDFom > 0 Then
                                nReturnValue = 100 - (nImportedValue / mnCompValue_aNDFom) * 100
                            End If
                        Else
                            nReturnValue = nImportedValue
                        End If
                    Case cConstantsChemcalComponents.Rates_dNDF_120HR
                        If sCompDBName = "uNDFDom_IV_120hr" Or sCompDBName = "dNDF_120HR" Then
                            If (mnCompValue_aNDFom > 0) Then
                                nReturnValue = 100 - (nImportedValue / mnCompValue_aNDFom) * 100
                            End If
                        Else
                            nReturnValue = nImportedValue
                        End If
                    Case cConstantsChemcalComponents.Rates_dNDF_240HR
                        If sCompDBName = "uNDFDom_IV_240hr" Or sCompDBName = "dNDF_240HR" Then
                            If (mnCompValue_aNDFom > 0) Then
                                nReturnValue = 100 - (nImportedValue / mnCompValue_aNDFom) * 100
                            End If
                        Else
                            nReturnValue = nImportedValue
                        End If
                    ' These energy values are multiplied by 2.2046 when the program uses metric
                    ' units, so 1.6 becomes about 3.527. Under English units they pass through.
                    Case cConstantsChemcalComponents.General_NEl_3X, cConstantsChemcalComponents.General_Inputted_NEg, cConstantsChemcalComponents.General_Inputted_NEm
                        If cProgramSettings.CurrentUnit = Units.Metric_Label Then
                            nReturnValue = nImportedValue * 2.2046F
                        Else
                            nReturnValue = nImportedValue
                        End If
                    ' TFA_EE is divided by the fat reading taken as a fraction, FAT_EE first and
                    ' FAT_AH otherwise, so 3 with FAT_EE 4 gives 75. With no fat reading the
                    ' result is 0.
                    Case cConstantsChemcalComponents.FAT_TFA_EE
                        If mnCompValue_FAT_EE > 0 Then
                            nReturnValue = nImportedValue / (mnCompValue_FAT_EE / 100)
                        Else
                            If mnCompValue_FAT_AH > 0 Then
                                nReturnValue = nImportedValue / (mnCompValue_FAT_AH / 100)
                            End If
                        End If
                    ' Every other name keeps the imported value.
                    Case Else
                        nReturnValue = nImportedValue
                End Select
            End If
        Catch ex As Exception
            ' A failed conversion gives 0 after the exception is logged.
            nReturnValue = 0
            moException.HandleException(ex)
        Finally
            CalculateCompValues_FeedAnalysisFarm = nReturnValue
        End Try
    End Function
    ''' <summary>
    ''' Passes progress text from moImportData on to this class's listeners.
    ''' </summary>
    Private Sub moImportData_ImportFeedData(ByVal sFeed As String) Handles moImportData.ImportFeedData
        RaiseEvent DisplayMessage(sFeed)
    End Sub
    ''' <summary>
    ''' Passes the feed bank's messages on to this class's listeners.
    ''' </summary>
    Private Sub moMasterFeeds_DisplayMessage(ByVal sMessage As String) Handles moMasterFeeds.DisplayMessage
        RaiseEvent DisplayMessage(sMessage)
    End Sub
#End Region
End Class
