' Keeps a shared catalogue of chemical components split into fourteen group collections, plus one
' DataTable that lists every component name with a visibility flag. Each public group property
' hands back its cached collection, or calls that group's builder while the field is still
' Nothing. AddChemicalComponentsToGeneralGroup fills a collection entry by entry, records each
' entry's position in cChemicalCompEnum, and appends a matching table row through
' AddRowIntoDatatable, which creates the table on first use. ResetChemicalComponents,
' ChemicalComponents and GetNoOfChemicalComponents all run the same fourteen builder calls. All
' state is Shared, so every caller in the process sees the same collections, flags and table.
#Region "Imports"

Option Strict On

Imports System.Data
Imports PriroZo
Imports System.Collections.ObjectModel

Imports TORTANO.cTranslation

#End Region 'Imports

Partial Public Class cChemicalComponent

#Region "Variable Declarations"

    ''' <summary>
    ''' Ceiling given to components that skip the cNutrientsMaxLimits lookup. In the General group
    ''' these are TDN and Urea. It is a Single literal (the trailing ! marks the type) equal to one
    ''' hundred million.
    ''' </summary>
    Private Const DEFAULTMAXNUTLIMIT As Single = 100000000.0!


#Region "Objects"

    ''' <summary>
    ''' One shared handler receives every exception caught in this class. Failures are reported
    ''' through it and are not rethrown, so callers see only a Nothing or zero result.
    ''' </summary>
    Private Shared moException As New cException

    ''' <summary>
    ''' Per-group caches. Each group property returns one of these once it is set. Until then the
    ''' property returns whatever that group's builder returns.
    ''' </summary>
    Private Shared muaChemCompDetails_General As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_PRT As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_CHO As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_FAT As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_AA As ObjectModel.Collection(Of ChemicalComponentDetails)


    Private Shared muaChemCompDetails_Min As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_Vit As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_Rates As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_IDs_CHO_PRT As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_IDs_FAs As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_Additives As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_BioAvails As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_Optimize As ObjectModel.Collection(Of ChemicalComponentDetails)
    Private Shared muaChemCompDetails_Mycotoxin As ObjectModel.Collection(Of ChemicalComponentDetails)


    ''' <summary>
    ''' One shared table that gathers a row per component across all groups. It stays Nothing until
    ''' AddRowIntoDatatable first calls CreateDataTableStructure.
    ''' </summary>
    Private Shared moDT_ChemicalComponents As DataTable = Nothing

#End Region 'Objects

#Region "Booleans"

    ''' <summary>
    ''' Per-group flags. In this code AddChemicalComponentsToGeneralGroup sets
    ''' mbChemCompDetails_General to True only after all of its entries are added, and
    ''' ResetChemicalComponents sets the listed flags back to False.
    ''' </summary>
    Private Shared mbGetChemCompDetails_Min As Boolean = False
    Private Shared mbChemCompDetails_General As Boolean = False
    Private Shared mbChemCompDetails_PRT As Boolean = False
    Private Shared mbChemCompDetails_CHO As Boolean = False
    Private Shared mbChemCompDetails_FAT As Boolean = False
    Private Shared mbChemCompDetails_AA As Boolean = False
    Private Shared mbChemCompDetails_Min As Boolean = False
    Private Shared mbChemCompDetails_Vit As Boolean = False
    Private Shared mbChemCompDetails_Rates As Boolean = False
    Private Shared mbChemCompDetails_IDs_CHO_PRT As Boolean = False
    Private Shared mbChemCompDetails_IDs_FAs As Boolean = False
    Private Shared mbChemCompDetails_Additives As Boolean = False
    Private Shared mbChemCompDetails_BioAvails As Boolean = False
    Private Shared mbChemCompDetails_Optimize As Boolean = False
    Private Shared mbChemCompDetails_Mycotoxin As Boolean = False


#End Region 'Booleans

#End Region 'Variable Declarations

#Region "Properties"

    ''' <summary>
    ''' Lazy accessor. When the cache field is Nothing, the builder's return value goes straight to
    ''' the caller. The other group properties below follow the same pattern, each with its own
    ''' field and builder.
    ''' </summary>
    Public Shared ReadOnly Property General_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_General Is Nothing Then
                Return GetComponentsFromGeneralGroup()
            Else
                Return muaChemCompDetails_General
            End If
        End Get
    End Property

    Public Shared ReadOnly Property PROTINE_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_PRT Is Nothing Then
                Return GetComponentsFromProtineGroup()
            Else
                Return muaChemCompDetails_PRT
            End If
        End Get
    End Property

    Public Shared ReadOnly Property CHO_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_CHO Is Nothing Then
                Return GetComponentsFromCHOGroup()
            Else
                Return muaChemCompDetails_CHO
            End If
        End Get
    End Property

    Public Shared ReadOnly Property FAT_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_FAT Is Nothing Then
                Return GetComponentsFromFATGroup()
            Else
                Return muaChemCompDetails_FAT
            End If
        End Get
    End Property

    Public Shared ReadOnly Property AA_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_AA Is Nothing Then
                Return GetComponentsFromAAGroup()
            Else
                Return muaChemCompDetails_AA
            End If
        End Get
    End Property

    Public Shared ReadOnly Property MINERAL_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_Min Is Nothing Then
                Return GetComponentsFromMinGroup()
            Else
                Return muaChemCompDetails_Min
            End If
        End Get
    End Property

    Public Shared ReadOnly Property VITAMINES_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_Vit Is Nothing Then
                Return GetComponentsFromVitaminesGroup()
            Else
                Return muaChemCompDetails_Vit
            End If
        End Get
    End Property

    Public Shared ReadOnly Property Rates_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_Rates Is Nothing Then
                Return GetComponentsFromRatesGroup()
            Else
                Return muaChemCompDetails_Rates
            End If
        End Get
    End Property

    Public Shared ReadOnly Property IDs_FAs_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_IDs_FAs Is Nothing Then
                Return GetComponentsFromIDs_FAsGroup()
            Else
                Return muaChemCompDetails_IDs_FAs
            End If
        End Get
    End Property

    Public Shared ReadOnly Property IDs_CHO_PRT_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_IDs_CHO_PRT Is Nothing Then
                Return GetComponentsFromIDs_CHO_PRTGroup()
            Else
                Return muaChemCompDetails_IDs_CHO_PRT
            End If
        End Get
    End Property

    Public Shared ReadOnly Property Additives_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_Additives Is Nothing Then
                Return GetComponentsFromAdditiveGroup()
            Else
                Return muaChemCompDetails_Additives
            End If
        End Get
    End Property

    Public Shared ReadOnly Property BioAvails_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_BioAvails Is Nothing Then
                Return GetComponentsFromBioAvailsGroup()
            Else
                Return muaChemCompDetails_BioAvails
            End If
        End Get
    End Property

    Public Shared ReadOnly Property Optimize_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_Optimize Is Nothing Then
                Return GetComponentsFromOptimizeGroup()
            Else
                Return muaChemCompDetails_Optimize
            End If
        End Get
    End Property

    Public Shared ReadOnly Property Mycotoxin_ChemicalComponents() As ObjectModel.Collection(Of ChemicalComponentDetails)
        Get
            If muaChemCompDetails_Mycotoxin Is Nothing Then
                Return GetComponentsFromMycotoxinGroup()
            Else
                Return muaChemCompDetails_Mycotoxin
            End If
        End Get
    End Property

    ''' <summary>
    ''' Not cached. Every read reruns all fourteen builders and sums their counts, so use it
    ''' sparingly in loops.
    ''' </summary>
    Public Shared ReadOnly Property NoOfFeedChemicalComponents() As Integer
        Get
            Return GetNoOfChemicalComponents()
        End Get
    End Property

    ''' <summary>
    ''' The builders run only while the table field is Nothing. Once any row has created the table,
    ''' later reads return it as is without calling a builder.
    ''' </summary>
    Public Shared ReadOnly Property ChemicalComponents() As DataTable
        Get
            ' The fourteen calls are the same set, in the same order, as in
            ' ResetChemicalComponents and GetNoOfChemicalComponents. A new group must be added to
            ' all three lists.
            If moDT_ChemicalComponents Is Nothing Then
                GetComponentsFromAAGroup()
                GetComponentsFromAdditiveGroup()
                GetComponentsFromBioAvailsGroup()
                GetComponentsFromCHOGroup()
                GetComponentsFromFATGroup()
                GetComponentsFromGeneralGroup()
                GetComponentsFromIDs_CHO_PRTGroup()
                GetComponentsFromIDs_FAsGroup()
                GetComponentsFromMinGroup()
                GetComponentsFromOptimizeGroup()
                GetComponentsFromProtineGroup()
                GetComponentsFromRatesGroup()
                GetComponentsFromVitaminesGroup()
                GetComponentsFromMycotoxinGroup()
            End If
            Return moDT_ChemicalComponents
        End Get
    End Property
    ''' <summary>
    ''' Reading this property has side effects. It clears the group flags and then reruns every
    ''' builder before returning the shared table.
    ''' </summary>
    Public Shared ReadOnly Property ResetChemicalComponents() As DataTable
        Get
            ' This line clears mbGetChemCompDetails_Min. mbChemCompDetails_Min is not among the
            ' flags set to False here.
            mbGetChemCompDetails_Min = False
            mbChemCompDetails_General = False
            mbChemCompDetails_PRT = False
            mbChemCompDetails_CHO = False
            mbChemCompDetails_FAT = False
            mbChemCompDetails_AA = False
            mbChemCompDetails_Vit = False
            mbChemCompDetails_Rates = False
            mbChemCompDetails_IDs_CHO_PRT = False
            mbChemCompDetails_IDs_FAs = False
            mbChemCompDetails_Additives = False
            mbChemCompDetails_BioAvails = False
            mbChemCompDetails_Optimize = False
            mbChemCompDetails_Mycotoxin = False
            ' The builders run only after all the flags above are cleared.
            GetComponentsFromAAGroup()
            GetComponentsFromAdditiveGroup()
            GetComponentsFromBioAvailsGroup()
            GetComponentsFromCHOGroup()
            GetComponentsFromFATGroup()
            GetComponentsFromGeneralGroup()
            GetComponentsFromIDs_CHO_PRTGroup()
            GetComponentsFromIDs_FAsGroup()
            GetComponentsFromMinGroup()
            GetComponentsFromOptimizeGroup()
            GetComponentsFromProtineGroup()
            GetComponentsFromRatesGroup()
            GetComponentsFromVitaminesGroup()
            GetComponentsFromMycotoxinGroup()

            Return moDT_ChemicalComponents
        End Get
    End Property

#End Region 'Properties

#Region "Methods"

#Region "General Methods"

    ''' <summary>
    ''' Builds the two-column layout once. A second call does nothing while the table exists. No
    ''' Return statement sets the Boolean result.
    ''' </summary>
    Private Shared Function CreateDataTableStructure() As Boolean
        Try
            If moDT_ChemicalComponents Is Nothing Then
                moDT_ChemicalComponents = New DataTable
                ' Column order matters: AddRowIntoDatatable writes by position, the name to index
                ' 0 and the visibility string to index 1. Both columns hold strings.
                moDT_ChemicalComponents.Columns.Add("ChemicalComponent", System.Type.GetType("System.String"))
                moDT_ChemicalComponents.Columns.Add("IsVisible", System.Type.GetType("System.String"))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Sums the entry counts of all fourteen group collections after asking each builder to run.
    ''' </summary>
    Private Shared Function GetNoOfChemicalComponents() As Integer

        Dim iNoOfUsedNutNutChemCompsInThisGroup As Integer = 0

        Try
            ' The builders run first so the count reads current collections and not whatever was
            ' cached earlier.
            GetComponentsFromAAGroup()
            GetComponentsFromAdditiveGroup()
            GetComponentsFromBioAvailsGroup()
            GetComponentsFromCHOGroup()
            GetComponentsFromFATGroup()
            GetComponentsFromGeneralGroup()
            GetComponentsFromIDs_CHO_PRTGroup()
            GetComponentsFromIDs_FAsGroup()
            GetComponentsFromMinGroup()
            GetComponentsFromOptimizeGroup()
            GetComponentsFromProtineGroup()
            GetComponentsFromRatesGroup()
            GetComponentsFromVitaminesGroup()
            GetComponentsFromMycotoxinGroup()

            ' Every one of the fourteen fields must be non-Nothing here. If any one is Nothing,
            ' .Count throws and the catch below turns the whole total into 0. For example, 24
            ' General entries plus 13 other full groups still yield 0 when one group failed.
            iNoOfUsedNutNutChemCompsInThisGroup = muaChemCompDetails_AA.Count + _
                                    muaChemCompDetails_Additives.Count + _
                                    muaChemCompDetails_BioAvails.Count + _
                                    muaChemCompDetails_CHO.Count + _
                                    muaChemCompDetails_FAT.Count + _
                                    muaChemCompDetails_General.Count + _
                                    muaChemCompDetails_IDs_CHO_PRT.Count + _
                                    muaChemCompDetails_IDs_FAs.Count + _
                                    muaChemCompDetails_Min.Count + _
                                    muaChemCompDetails_Optimize.Count + _
                                    muaChemCompDetails_PRT.Count + _
                                    muaChemCompDetails_Rates.Count + _
                                    muaChemCompDetails_Vit.Count + _
                                    muaChemCompDetails_Mycotoxin.Count

        Catch ex As Exception
            ' Reset so that a partial sum is never returned on failure.
            iNoOfUsedNutNutChemCompsInThisGroup = 0
            moException.HandleException(ex)
        Finally

            ' The result is assigned in Finally through the function name, so the method returns
            ' the computed total or the 0 set in the catch.
            GetNoOfChemicalComponents = iNoOfUsedNutNutChemCompsInThisGroup

        End Try

    End Function
    ''' <summary>
    ''' Appends one row holding a component name and its visibility string. It creates the shared
    ''' table on first use, so the builders can call it without any setup.
    ''' </summary>
    Private Shared Sub AddRowIntoDatatable(ByVal sChemicalComponentName As String, ByVal sIsVisible As String)
        Dim oRow As DataRow = Nothing
        Try
            ' Lazy creation. This is the only place in this code that calls
            ' CreateDataTableStructure.
            If moDT_ChemicalComponents Is Nothing Then
                CreateDataTableStructure()
            End If

            oRow = moDT_ChemicalComponents.NewRow

            With oRow

                ' Positional writes that depend on the column order set in
                ' CreateDataTableStructure.
                .Item(0) = sChemicalComponentName
                .Item(1) = sIsVisible

            End With

            ' If this or an earlier step throws, the handler reports it and the row is not added.
            ' The caller is not told, so the table and the group collection can end up with
            ' different lengths.
            moDT_ChemicalComponents.Rows.Add(oRow)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oRow = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Builds the General group's collection of 24 entries, in a fixed order, and adds one table
    ''' row per entry as it goes. On success it sets mbChemCompDetails_General and returns the
    ''' collection. On any exception it returns Nothing.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToGeneralGroup() As ObjectModel.Collection(Of ChemicalComponentDetails)
        ' A single instance is created before the Try and reused for every entry. Each block
        ' overwrites only the fields it assigns, so a field a block skips keeps the value from the
        ' block before it.
        Dim uChemComp As ChemicalComponentDetails = New ChemicalComponentDetails

        Dim uChemCompDetails As ObjectModel.Collection(Of ChemicalComponentDetails) = Nothing
        Try

            ' The group ID is looked up once from the General group key through GetLangString,
            ' then stamped on every entry below.
            Dim sGroupID As String = GetLangString(CStr(cChemicalCompGroupIDs.General))

            ' A fresh collection on each call. This method writes no shared collection field
            ' itself.
            uChemCompDetails = New ObjectModel.Collection(Of ChemicalComponentDetails)


            uChemComp.ComponentName = cConstantsChemcalComponents.General_DM
            uChemComp.ComponentMetricUnit = "(%)"
            uChemComp.ComponentEnglishUnit = "(%)"
            uChemComp.IncludeInReport = True
            uChemComp.ShowOnInterface = True
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "DM"
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            ' The index is taken from Count before Add, so it equals the position the entry is
            ' about to get. DM gets 0, Conc 1, Forage 2, Density 3, and so on up to FPN at 23.
            ' Reordering these blocks changes every later index stored in cChemicalCompEnum.
            cChemicalCompEnum.General_DM = uChemCompDetails.Count
            ' The table row is added after the collection entry. If the Add throws, the catch runs
            ' and no row is written for this entry.
            uChemCompDetails.Add(uChemComp)
            ' Every General entry is written with visibility "Y". The name comes from the same
            ' cConstantsChemcalComponents constant as ComponentName, so each row matches its entry
            ' by name.
            AddRowIntoDatatable(cConstantsChemcalComponents.General_DM, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Conc
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Conc"
            ' IncludeInReport is True for only two entries in this group, DM and CP_NPN. Every
            ' other block sets it to False explicitly.
            uChemComp.IncludeInReport = False
            cChemicalCompEnum.General_Conc = uChemCompDetails.Count
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Conc, "Y")

            ' ComponentEnglishUnit is not assigned in this block, so Forage keeps "(%DM)" from the
            ' Conc entry above.
            uChemComp.ComponentName = cConstantsChemcalComponents.General_Forage
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.IncludeInReport = False
            uChemComp.ComponentNameFormDB = "Forage"
            cChemicalCompEnum.General_Forage = uChemCompDetails.Count
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Forage, "Y")

            ' The English unit here is written without the parentheses used by the other entries.
            uChemComp.ComponentName = cConstantsChemcalComponents.General_Density
            uChemComp.ComponentMetricUnit = "(kg/cu.m)"
            uChemComp.ComponentEnglishUnit = "lbs/cubic foot"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Density"
            cChemicalCompEnum.General_Density = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Density, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_NEl_3X
            uChemComp.ComponentMetricUnit = "(Mcal/Kg)"
            uChemComp.ComponentEnglishUnit = "(Mcal/lb)"
            uChemComp.GroupID = sGroupID
            ' ComponentNameFormDB is the key given to cNutrientsMaxLimits.GetMaxLimit. It can
            ' differ from the display constant: here it is "NELMcallb", and later UNDF uses
            ' "iNDF".
            uChemComp.ComponentNameFormDB = "NELMcallb"
            cChemicalCompEnum.General_NEl_3X = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_NEl_3X, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Vegetable_Fat
            uChemComp.ComponentMetricUnit = "(%EE)"
            uChemComp.ComponentEnglishUnit = "(%EE)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Vegetable_Fat"
            cChemicalCompEnum.General_Vegetable_Fat = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Vegetable_Fat, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Animal_Protein
            uChemComp.ComponentMetricUnit = "(%CP)"
            uChemComp.ComponentEnglishUnit = "(%CP)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Animal_Protein"
            cChemicalCompEnum.General_Animal_Protein = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Animal_Protein, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Inputted_NEg
            uChemComp.ComponentMetricUnit = "(Mcal/Kg)"
            uChemComp.ComponentEnglishUnit = "(Mcal/lb)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "NEGMcallb"
            cChemicalCompEnum.General_Inputted_NEg = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Inputted_NEg, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Inputted_NEm
            uChemComp.ComponentMetricUnit = "(Mcal/Kg)"
            uChemComp.ComponentEnglishUnit = "(Mcal/lb)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "NEMMcallb"
            cChemicalCompEnum.General_Inputted_NEm = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Inputted_NEm, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Inputted_TDN
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "TDN"
            cChemicalCompEnum.General_Inputted_TDN = uChemCompDetails.Count
            ' Unlike most entries, TDN takes the fixed default ceiling and skips the GetMaxLimit
            ' lookup. Urea below does the same.
            uChemComp.MaxLimit = DEFAULTMAXNUTLIMIT
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Inputted_TDN, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Salt
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Salt"
            cChemicalCompEnum.General_Salt = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Salt, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_TSI
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "TSI"
            cChemicalCompEnum.General_TSI = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_TSI, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Gosypol
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Gosypol"
            cChemicalCompEnum.General_Gosypol = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Gosypol, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Urea
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Urea"
            cChemicalCompEnum.General_Urea = uChemCompDetails.Count
            uChemComp.MaxLimit = DEFAULTMAXNUTLIMIT
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Urea, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_CP_NPN
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "CP_NPN"
            cChemicalCompEnum.General_CP_NPN = uChemCompDetails.Count
            ' In this block the limit is read before the report flag is set. The order does not
            ' matter, because GetMaxLimit depends only on ComponentNameFormDB.
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemComp.IncludeInReport = True
            uChemComp.ShowOnInterface = True
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_CP_NPN, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_UNDF
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "iNDF"
            cChemicalCompEnum.General_UNDF = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_UNDF, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_DNDF_X
            uChemComp.ComponentMetricUnit = "(%aNDFom)"
            uChemComp.ComponentEnglishUnit = "(%aNDFom)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "dNDF_x"
            cChemicalCompEnum.General_DNDF_X = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_DNDF_X, "Y")


            ' The metric and English units are written as "(%Startch)". The DB key names a 2-hour
            ' reading, and the next block's key names a 7-hour one.
            uChemComp.ComponentName = cConstantsChemcalComponents.General_dStarch2
            uChemComp.ComponentMetricUnit = "(%Startch)"
            uChemComp.ComponentEnglishUnit = "(%Startch)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "rSTRD_IV_2hr_4mm"
            cChemicalCompEnum.General_dStarch2 = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_dStarch2, "Y")


            uChemComp.ComponentName = cConstantsChemcalComponents.General_dStarch7
            uChemComp.ComponentMetricUnit = "(%Startch)"
            uChemComp.ComponentEnglishUnit = "(%Startch)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "rSTRD_IV_7hr_4mm"
            cChemicalCompEnum.General_dStarch7 = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_dStarch7, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours
            uChemComp.ComponentMetricUnit = "(%aNDFom)"
            uChemComp.ComponentEnglishUnit = "(%aNDFom)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "dNDF_In_Vitro_Hours"
            cChemicalCompEnum.General_dNDF_In_Vitro_Hours = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours, "Y")


            uChemComp.ComponentName = cConstantsChemcalComponents.General_Calibrate_Starch
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Calibrate_Starch"
            cChemicalCompEnum.General_Calibrate_Starch = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Calibrate_Starch, "Y")

            uChemComp.ComponentName = cConstantsChemcalComponents.General_Calibrate_Fiber
            uChemComp.ComponentMetricUnit = "(%DM)"
            uChemComp.ComponentEnglishUnit = "(%DM)"
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "Calibrate_Fiber"
            cChemicalCompEnum.General_Calibrate_Fiber = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_Calibrate_Fiber, "Y")


            uChemComp.ComponentName = cConstantsChemcalComponents.General_GPN
            ' GPN and FPN both set their units to empty strings, so no unit text is kept from the
            ' previous entry.
            uChemComp.ComponentMetricUnit = ""
            uChemComp.ComponentEnglishUnit = ""
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "GPN"
            cChemicalCompEnum.General_GPN = uChemCompDetails.Count
            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)
            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_GPN, "Y")


            uChemComp.ComponentName = cConstantsChemcalComponents.General_FPN
            uChemComp.ComponentMetricUnit = ""
            uChemComp.ComponentEnglishUnit = ""
            uChemComp.GroupID = sGroupID
            uChemComp.ComponentNameFormDB = "FPN"
            cChemicalCompEnum.General_FPN = uChemCompDetails.Count

            uChemComp.IncludeInReport = False
            uChemComp.ShowOnInterface = True
            uChemComp.MaxLimit = cNutrientsMaxLimits.GetMaxLimit(uChemComp.ComponentNameFormDB)

            uChemCompDetails.Add(uChemComp)
            AddRowIntoDatatable(cConstantsChemcalComponents.General_FPN, "Y")

            ' Set only after all 24 entries and rows are added. An exception anywhere above leaves
            ' the flag at its previous value.
            mbChemCompDetails_General = True

        Catch ex As Exception
            ' Rows already added to the shared table stay there after a failure, even though the
            ' collection holding the matching entries is discarded.
            moException.HandleException(ex)
            ' Callers get Nothing, not a partial collection. A later .Count on it, as in
            ' GetNoOfChemicalComponents, then throws.
            uChemCompDetails = Nothing
        Finally

            ' The result is assigned in Finally through the function name, so it returns the full
            ' collection on success or Nothing after an exception.
            AddChemicalComponentsToGeneralGroup = uChemCompDetails

        End Try
    End Function

#End Region 'General Methods

#End Region 'Methods
End Class
