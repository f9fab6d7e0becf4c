' Builds the protein, carbohydrate and fat groups of chemical component metadata, each as a new
' Collection of ChemicalComponentDetails filled in a fixed order. For each entry, a function fills
' one reused ChemicalComponentDetails variable and records the entry's zero-based position in a
' shared field of cChemicalCompEnum. It then looks up the entry's maximum limit by database key
' through cNutrientsMaxLimits, adds the entry to the collection, and passes the same component
' constant to AddRowIntoDatatable with a Y/N flag. Positions count from zero inside each group's
' own collection, so a cChemicalCompEnum field only indexes the collection of its own group. A
' function sets its mbChemCompDetails flag only after its last entry is added. On any exception it
' returns Nothing and hands the error to moException.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.data.OleDb
Imports System.Windows.Forms.MessageBoxButtons
Imports System.Windows.Forms.MessageBoxIcon
Imports System.Windows.Forms.DialogResult

Imports PriroZo.General
Imports PriroZo.cException
Imports ZenroMex.generic

Partial Public Class cChemicalComponent

#Region "Class Variables"

#End Region

#Region "Protein"

#Region "Functions"

    ''' <summary>
    ''' Returns eight protein entries in this order: CP, SP, NH3, ADIP and NDIPCP, all shown on the
    ''' interface, then ADIP and NDIPCP again in %DM with report and interface turned off, and
    ''' finally RUP. Their positions run from 0 to 7.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToProtineGroup() As Collection(Of ChemicalComponentDetails)

        'Identifies the protine chemical components and their various properities. Each chemical component is added to the applications chemical component collection.

        Dim udtCCD As ChemicalComponentDetails

        ' Everything, including the language lookup, runs inside the Try. Any failure therefore
        ' makes the function return Nothing instead of a partly filled collection.
        Try

            ' GroupID holds this localized display text rather than a numeric id. Every protein
            ' entry carries the same string returned for this language key.
            Dim strGroupName As String = GetLangString(CStr(29))

            ' Assigning to the function name creates the return value before any entry is built.
            ' Its Count is read before each Add to derive that entry's position.
            AddChemicalComponentsToProtineGroup = New Collection(Of ChemicalComponentDetails)

            ' One variable is reused for every entry, so any field a block leaves unassigned keeps
            ' the value from the previous block. Each protein block assigns all eight fields used
            ' here, so nothing carries over in this group.
            With udtCCD

                .ComponentName = cConstantsChemcalComponents.Protine_CP
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "CP"
                ' Count is read before Add, so the field receives the zero-based slot this entry
                ' is about to take. CP gets 0 because the collection is still empty, SP gets 1,
                ' NH3 gets 2, and so on.
                cChemicalCompEnum.Protine_CP = AddChemicalComponentsToProtineGroup.Count
                .IncludeInReport = True
                .ShowOnInterface = True
                ' GetMaxLimit is keyed by ComponentNameFormDB, so that field must be assigned
                ' earlier in the block. If it were assigned later, the lookup would use the
                ' previous entry's database key.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                ' Add appends at index Count, the same value stored in the cChemicalCompEnum field
                ' a few lines above. This keeps the field and the entry's real position in step.
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                ' AddRowIntoDatatable receives the component constant and a flag. In every entry
                ' of this file the flag is "Y" where ShowOnInterface is True and "N" where it is
                ' False.
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_CP, "Y")

                .ComponentName = cConstantsChemcalComponents.Protine_SP
                .ComponentMetricUnit = "(%CP)"
                .ComponentEnglishUnit = "(%CP)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "SP_CP"
                cChemicalCompEnum.Protine_SP = AddChemicalComponentsToProtineGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                ' SP is expressed as a share of CP, and the next entry, NH3, as a share of SP. The
                ' units chain the protein fractions together rather than all referring to dry
                ' matter.
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_SP, "Y")

                .ComponentName = cConstantsChemcalComponents.Protine_NH3
                .ComponentMetricUnit = "(%SP)"
                .ComponentEnglishUnit = "(%SP)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "NH3CPE"
                cChemicalCompEnum.Protine_NH3 = AddChemicalComponentsToProtineGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_NH3, "Y")

                .ComponentName = cConstantsChemcalComponents.Protine_ADIP
                .ComponentMetricUnit = "(%CP)"
                .ComponentEnglishUnit = "(%CP)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "ADICP_CP"
                cChemicalCompEnum.Protine_ADIP = AddChemicalComponentsToProtineGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_ADIP, "Y")

                .ComponentName = cConstantsChemcalComponents.Protine_NDIPCP
                .ComponentMetricUnit = "(%CP)"
                .ComponentEnglishUnit = "(%CP)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "NDICP_CP"
                cChemicalCompEnum.Protine_NDIPCP = AddChemicalComponentsToProtineGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_NDIPCP, "Y")

                ' A second ADIP entry follows, measured in %DM with database key ADICP and hidden
                ' from both report and interface. It reuses the ComponentName of the %CP entry at
                ' slot 3.
                .ComponentName = cConstantsChemcalComponents.Protine_ADIP
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "ADICP"
                ' This overwrites the value 3 set for the %CP entry. After the function,
                ' Protine_ADIP is 5 and points at this hidden %DM entry, and no cChemicalCompEnum
                ' field set here points at slot 3.
                cChemicalCompEnum.Protine_ADIP = AddChemicalComponentsToProtineGroup.Count
                .ShowOnInterface = False
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                ' The same component constant goes to AddRowIntoDatatable a second time, now
                ' flagged "N" to match ShowOnInterface False.
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_ADIP, "N")

                .ComponentName = cConstantsChemcalComponents.Protine_NDIPCP
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "NDICP"
                ' As with ADIP, this overwrites the earlier value, replacing 4 with 6.
                ' Protine_NDIPCP ends on the hidden %DM entry keyed NDICP, not the %CP entry keyed
                ' NDICP_CP.
                cChemicalCompEnum.Protine_NDIPCP = AddChemicalComponentsToProtineGroup.Count
                .ShowOnInterface = False
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_NDIPCP, "N")

                .ComponentName = cConstantsChemcalComponents.Protine_RUP
                .ComponentMetricUnit = "(% DM)"
                .ComponentEnglishUnit = "(% DM)"
                .GroupID = strGroupName
                ' RUP is kept out of the report but stays on the interface, which is why its
                ' datatable flag is "Y" despite IncludeInReport False.
                .IncludeInReport = False
                .ComponentNameFormDB = "RUP"
                cChemicalCompEnum.Protine_RUP = AddChemicalComponentsToProtineGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToProtineGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.Protine_RUP, "Y")

            End With

            ' The flag is set only after all eight entries are added. An exception anywhere above
            ' leaves it at whatever value it held before the call.
            mbChemCompDetails_PRT = True

        Catch ex As Exception
            ' Callers get Nothing on failure. cChemicalCompEnum positions and datatable rows
            ' already written by earlier blocks are not undone.
            AddChemicalComponentsToProtineGroup = Nothing
            moException.HandleException(ex)
        End Try

    End Function

#End Region

#End Region

#Region "CHO"

#Region "Functions"
    ''' <summary>
    ''' Returns fourteen carbohydrate entries at positions 0 to 13: ADF, NDF, peNDF, lignin, ash,
    ''' NFC, lactic, acetic, propionic, butyric, other organic acids, sugar, starch and soluble
    ''' fiber. NFC and soluble fiber are the only entries hidden from the interface.
    ''' </summary>
    Private Shared Function AddChemicalComponentsToCHOGroup() As Collection(Of ChemicalComponentDetails)

        'Identifies the cho chemical components and their various properities. Each chemical component is added to the applications chemical component collection.

        Dim udtCCD As ChemicalComponentDetails
        Try

            ' Every entry in this group carries the localized text returned for this key as its
            ' GroupID.
            Dim strGroupName As String = GetLangString(CStr(30))

            AddChemicalComponentsToCHOGroup = New Collection(Of ChemicalComponentDetails)


            ' Several blocks here leave IncludeInReport unset and inherit it from the block
            ' before: ash, NFC, acetic, soluble fiber and others. ADF sets every field, so nothing
            ' leaks in from the variable's default state. Every earlier block that does set
            ' IncludeInReport sets it True, so all fourteen entries end up with it True.
            With udtCCD

                .ComponentName = cConstantsChemcalComponents.CHO_ADF
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .ComponentNameFormDB = "ADF"
                .GroupID = strGroupName
                .IncludeInReport = True
                ' ADF is the first entry, so its position is 0 and NDF below gets 1.
                cChemicalCompEnum.CHO_ADF = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_ADF, "Y")

                .ComponentName = cConstantsChemcalComponents.CHO_NDF
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                cChemicalCompEnum.CHO_NDF = AddChemicalComponentsToCHOGroup.Count
                .IncludeInReport = True
                ' NDF is stored under the database key NDF_OM, so its maximum limit is looked up
                ' under that key, not under "NDF".
                .ComponentNameFormDB = "NDF_OM"
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_NDF, "Y")

                .ComponentName = cConstantsChemcalComponents.CHO_peNDF
                .ComponentMetricUnit = "(%)"
                .ComponentEnglishUnit = "(%)"
                .GroupID = strGroupName
                .IncludeInReport = True
                ' peNDF uses a bare "(%)" unit, and its database key, peNDF_NDF, marks it as a
                ' share of NDF.
                .ComponentNameFormDB = "peNDF_NDF"
                cChemicalCompEnum.CHO_peNDF = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_peNDF, "Y")

                .ComponentName = cConstantsChemcalComponents.CHO_Lignin_DM
                ' Although the constant ends in _DM, this entry's unit and its database key,
                ' Lignin_NDF, both express lignin relative to the fiber fraction, not dry matter.
                .ComponentMetricUnit = "(%aNDFom)"
                .ComponentEnglishUnit = "(%aNDFom)"

                .ComponentNameFormDB = "Lignin_NDF"
                .GroupID = strGroupName
                cChemicalCompEnum.CHO_Lignin_DM = AddChemicalComponentsToCHOGroup.Count
                .IncludeInReport = True
                ' MaxLimit is set here before ShowOnInterface, which is harmless. The only order
                ' the lookup needs is that ComponentNameFormDB is already assigned above it.
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                .ShowOnInterface = True
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Lignin_DM, "Y")

                ' This block never assigns IncludeInReport, so ash keeps True from the lignin
                ' block.
                .ComponentName = cConstantsChemcalComponents.CHO_ASH
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "Ash"
                cChemicalCompEnum.CHO_ASH = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_ASH, "Y")

                ' NFC also skips IncludeInReport and keeps True from ash, while being the first
                ' carbohydrate entry hidden from the interface, with datatable flag "N".
                .ComponentName = cConstantsChemcalComponents.CHO_NFC
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "NFC"
                cChemicalCompEnum.CHO_NFC = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = False
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_NFC, "N")

                .ComponentName = cConstantsChemcalComponents.CHO_Lactic
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "Lactic"
                cChemicalCompEnum.CHO_Lactic = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Lactic, "Y")

                ' Acetic, propionic, butyric and other organic acids all omit IncludeInReport.
                ' Each inherits True, which traces back to the lactic block.
                .ComponentName = cConstantsChemcalComponents.CHO_Acetic
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "Acetic"
                cChemicalCompEnum.CHO_Acetic = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Acetic, "Y")

                .ComponentName = cConstantsChemcalComponents.CHO_Propionic
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "Propionic"
                cChemicalCompEnum.CHO_Propionic = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Propionic, "Y")

                .ComponentName = cConstantsChemcalComponents.CHO_Butyric
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "Butyric"
                cChemicalCompEnum.CHO_Butyric = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Butyric, "Y")


                .ComponentName = cConstantsChemcalComponents.CHO_Other_OAs
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                ' The database key OtherOAs drives both the limit lookup and the stored
                ' ComponentNameFormDB for this entry at position 10.
                .ComponentNameFormDB = "OtherOAs"
                cChemicalCompEnum.CHO_Other_OAs = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Other_OAs, "Y")

                .ComponentName = cConstantsChemcalComponents.CHO_Sugar
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "Sugar_ESC"
                cChemicalCompEnum.CHO_Sugar = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Sugar, "Y")

                .ComponentName = cConstantsChemcalComponents.CHO_Starch
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "Starch"
                cChemicalCompEnum.CHO_Starch = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Starch, "Y")

                ' Soluble fiber is the last entry at position 13. It is hidden from the interface
                ' with flag "N", and it inherits IncludeInReport True from the starch block.
                .ComponentName = cConstantsChemcalComponents.CHO_Soluble_Fiber
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "SolFiber"
                cChemicalCompEnum.CHO_Soluble_Fiber = AddChemicalComponentsToCHOGroup.Count
                .ShowOnInterface = False
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToCHOGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.CHO_Soluble_Fiber, "N")

            End With

            ' The flag is set only once all fourteen entries are in the collection. A failure
            ' earlier leaves it untouched.
            mbChemCompDetails_CHO = True

        Catch ex As Exception
            ' On failure the caller gets Nothing. Positions and datatable rows written before the
            ' exception stay in place.
            AddChemicalComponentsToCHOGroup = Nothing
            moException.HandleException(ex)
        End Try

    End Function

#End Region

#End Region

#Region "Fat"

#Region "Functions"

    ''' <summary>
    ''' Returns eighteen fat entries at positions 0 to 17: ether extract, total fatty acids twice,
    ''' glycerol, eleven individual fatty acid entries from C12:0 through C18:4 plus other fatty
    ''' acids, and finally DHA, EPA and DPA. Every entry is shown on the interface and flagged "Y".
    ''' </summary>
    Private Shared Function AddChemicalComponentsToFATGroup() As Collection(Of ChemicalComponentDetails)

        'Identifies the fat chemical components and their various properities. Each chemical component is added to the applications chemical component collection.

        Dim udtCCD As ChemicalComponentDetails
        Try

            ' GroupID for every fat entry is the localized text returned for this key.
            Dim strGroupName As String = GetLangString(CStr(31))

            AddChemicalComponentsToFATGroup = New Collection(Of ChemicalComponentDetails)

            With udtCCD

                ' Ether extract is the only fat entry with IncludeInReport True. Every later block
                ' sets it False explicitly, so nothing carries over from this one.
                .ComponentName = cConstantsChemcalComponents.FAT_EE
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = True
                .ComponentNameFormDB = "Fat_EE"
                cChemicalCompEnum.FAT_EE = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_EE, "Y")

                ' Total fatty acids appears twice under separate constants and database keys: here
                ' as a share of EE at position 1, and next as a share of DM at position 2.
                .ComponentName = cConstantsChemcalComponents.FAT_TFA_EE
                .ComponentMetricUnit = "(%EE)"
                .ComponentEnglishUnit = "(%EE)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "TFA_EE"
                cChemicalCompEnum.FAT_TFA_EE = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_TFA_EE, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_TFA_DM
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "TFA_DM"
                cChemicalCompEnum.FAT_TFA_DM = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_TFA_DM, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_Glycerol
                .ComponentMetricUnit = "(%DM)"
                .ComponentEnglishUnit = "(%DM)"
                .GroupID = strGroupName
                .IncludeInReport = False
                ' Glycerol is measured against dry matter like the total fatty acid entry above
                ' it. The entries from C12:0 onward switch to a share of total fatty acids.
                .ComponentNameFormDB = "Glycerol"
                cChemicalCompEnum.FAT_Glycerol = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_Glycerol, "Y")

                ' From here on, the individual fatty acids are expressed as a percentage of total
                ' fatty acids, with database keys ending in _TFA.
                .ComponentName = cConstantsChemcalComponents.FAT_C12_0
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "C120_TFA"
                cChemicalCompEnum.FAT_C12_0 = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C12_0, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_C14_0
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "C140_TFA"
                cChemicalCompEnum.FAT_C14_0 = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C14_0, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_C16_0
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "C160_TFA"
                cChemicalCompEnum.FAT_C16_0 = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C16_0, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_C16_1
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "C161_TFA"
                cChemicalCompEnum.FAT_C16_1 = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C16_1, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_C18_0
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "C180_TFA"
                cChemicalCompEnum.FAT_C18_0 = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C18_0, "Y")

                ' The trans C18:1 entry is looked up under database key C181_TFA and takes
                ' position 9.
                .ComponentName = cConstantsChemcalComponents.FAT_C18_1_Trans
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "C181_TFA"
                cChemicalCompEnum.FAT_C18_1_Trans = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C18_1_Trans, "Y")

                ' The cis C18:1 entry reuses database key C181_TFA from the trans entry. Both
                ' therefore get the MaxLimit returned for that single key and store the same
                ' ComponentNameFormDB, while keeping separate constants and positions 9 and 10.
                .ComponentName = cConstantsChemcalComponents.FAT_C18_1_Cis
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .ComponentNameFormDB = "C181_TFA"
                cChemicalCompEnum.FAT_C18_1_Cis = AddChemicalComponentsToFATGroup.Count
                .IncludeInReport = False
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C18_1_Cis, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_C18_2
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                .ComponentNameFormDB = "C182_TFA"
                cChemicalCompEnum.FAT_C18_2 = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C18_2, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_C18_3
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                ' The position is captured before IncludeInReport and ComponentNameFormDB are
                ' assigned. That order is harmless, because Count only changes at Add.
                cChemicalCompEnum.FAT_C18_3 = AddChemicalComponentsToFATGroup.Count
                .IncludeInReport = False
                .ComponentNameFormDB = "C183_TFA"
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C18_3, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_C18_4
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                .IncludeInReport = False
                ' The key for C18:4 is "C18_4" without a _TFA suffix, so its limit is looked up
                ' under that exact string.
                .ComponentNameFormDB = "C18_4"
                cChemicalCompEnum.FAT_C18_4 = AddChemicalComponentsToFATGroup.Count
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_C18_4, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_Other_Lipid
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                cChemicalCompEnum.FAT_Other_Lipid = AddChemicalComponentsToFATGroup.Count
                .IncludeInReport = False
                .ComponentNameFormDB = "OtherFA_TFA"
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_Other_Lipid, "Y")

                ' DHA, EPA and DPA take positions 15, 16 and 17. Their database keys are the bare
                ' acid names, unlike the _TFA keys of the earlier fatty acids.
                .ComponentName = cConstantsChemcalComponents.FAT_DHA
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                cChemicalCompEnum.FAT_DHA = AddChemicalComponentsToFATGroup.Count
                .IncludeInReport = False
                .ComponentNameFormDB = "DHA"
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_DHA, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_EPA
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                cChemicalCompEnum.FAT_EPA = AddChemicalComponentsToFATGroup.Count
                .IncludeInReport = False
                .ComponentNameFormDB = "EPA"
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_EPA, "Y")

                .ComponentName = cConstantsChemcalComponents.FAT_DPA
                .ComponentMetricUnit = "(%TFA)"
                .ComponentEnglishUnit = "(%TFA)"
                .GroupID = strGroupName
                cChemicalCompEnum.FAT_DPA = AddChemicalComponentsToFATGroup.Count
                .IncludeInReport = False
                .ComponentNameFormDB = "DPA"
                .ShowOnInterface = True
                .MaxLimit = cNutrientsMaxLimits.GetMaxLimit(.ComponentNameFormDB)
                AddChemicalComponentsToFATGroup.Add(udtCCD)
                AddRowIntoDatatable(cConstantsChemcalComponents.FAT_DPA, "Y")

            End With

            ' The flag is set only after all eighteen fat entries have been added. An exception
            ' above skips this line.
            mbChemCompDetails_FAT = True

        Catch ex As Exception
            ' As in the other groups, the result is Nothing on failure. Positions and datatable
            ' rows already written remain.
            AddChemicalComponentsToFATGroup = Nothing
            moException.HandleException(ex)
        End Try

    End Function

#End Region

#End Region

End Class
