' Looks up an upper limit for a named feed component in a limits table that other code assigns
' through MaxLimitDataTable. When no usable limit exists, it falls back to 100,000,000. All state
' is Shared: the first GetMaxLimit call builds a one-column list of accepted component names, and
' later calls reuse it. A stored limit is used only when the name is in that list and the limits
' table's first row is a FileVersion header with value 3. The second column of the first matching
' row is then returned.
Option Strict Off
Option Explicit On
Imports PriroZo
Public Class cNutrientsMaxLimits

    ''' <summary>
    ''' Returned for names outside the list, for a missing or mismatched limits table, when no row
    ''' matches, or when the lookup raises, so callers get an effectively unbounded limit.
    ''' </summary>
    Private Const DEFAULTMAXNUTLIMIT As Single = 100000000.0!
    ''' <summary>
    ''' Name of the single column of the accepted-names list; it matches the literal used in the
    ''' Select filter of GetMaxLimit.
    ''' </summary>
    Const msCol_CompName As String = "ComponentsForVersion1"
    Const msFileVersion As String = "FileVersion"

    ''' <summary>
    ''' Row 0 of the limits table must carry the header. The same value 0 also serves as the column
    ''' index of the name column during the scan.
    ''' </summary>
    Const miFileVersionRow As Integer = 0
    ''' <summary>
    ''' The header's second column must equal 3 for any stored limit to be used.
    ''' </summary>
    Const miFileVersion As Integer = 3

    Private Shared moException As New PriroZo.cException
    Private Shared moGlobalGen As New PriroZo.cGlobalGen
    ''' <summary>
    ''' Built on the first GetMaxLimit call and kept for all later calls.
    ''' </summary>
    Private Shared moDataTable_FileVersion1 As DataTable = Nothing
    ''' <summary>
    ''' Expected layout: column 0 holds the component name and column 1 the limit, with row 0 the
    ''' FileVersion header. While it is Nothing, every lookup returns the default.
    ''' </summary>
    Private Shared moDataTable_MaxLimits As DataTable

    Public Shared Property MaxLimitDataTable() As DataTable
        Get
            Return moDataTable_MaxLimits
        End Get
        Set(ByVal Value As DataTable)
            moDataTable_MaxLimits = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty because every member is Shared.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Appends one name as a new row of the shared list; its result is never used. A failure for
    ''' one name is handled here, so the remaining names are still added.
    ''' </summary>
    Private Shared Function AddComponentToDB(ByVal sComp As String)

        Dim myRecord As DataRow
        Try
            myRecord = moDataTable_FileVersion1.NewRow
            myRecord(0) = sComp
            moDataTable_FileVersion1.Rows.Add(myRecord)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            myRecord = Nothing
        End Try

    End Function

    Private Shared Function GetFileVersion_1_DataTable() As DataTable

        Try
            ' Recreated on each call, replacing any earlier list.
            moDataTable_FileVersion1 = New DataTable
            moDataTable_FileVersion1.Columns.Add(msCol_CompName)
            ' FileVersion is listed too, so GetMaxLimit("FileVersion") passes the name check. With
            ' a valid header, the scan then matches row 0 and returns the header's own value 3.
            AddComponentToDB(msFileVersion)
            AddComponentToDB("DM")
            AddComponentToDB("Conc")
            AddComponentToDB("Forage")
            AddComponentToDB("NELMcallb")
            AddComponentToDB("CP")
            AddComponentToDB("SP_CP")
            AddComponentToDB("NH3CPE")
            AddComponentToDB("ADICP_CP")
            AddComponentToDB("NDICP_CP")
            AddComponentToDB("ADF")
            AddComponentToDB("NDF_OM")
            AddComponentToDB("peNDF_NDF")
            AddComponentToDB("Lignin_NDF")
            AddComponentToDB("Ash")
            AddComponentToDB("NFC")
            AddComponentToDB("Lactic")
            AddComponentToDB("Acetic")
            AddComponentToDB("Propionic")
            AddComponentToDB("Butyric")
            AddComponentToDB("OtherOAs")
            AddComponentToDB("Sugar_ESC")
            AddComponentToDB("Starch")
            AddComponentToDB("SolFiber")
            AddComponentToDB("Fat_EE")
            AddComponentToDB("TFA_EE")
            AddComponentToDB("TFA_DM")
            AddComponentToDB("Glycerol")
            AddComponentToDB("C120_TFA")
            AddComponentToDB("C140_TFA")
            AddComponentToDB("C160_TFA")
            AddComponentToDB("C161_TFA")
            AddComponentToDB("C180_TFA")
            AddComponentToDB("C181_TFA")
            AddComponentToDB("C181_TFA")
            AddComponentToDB("C182_TFA")
            AddComponentToDB("C183_TFA")
            AddComponentToDB("OtherFA_TFA")
            AddComponentToDB("Met_CP")
            AddComponentToDB("Lys_CP")
            AddComponentToDB("Arg_CP")
            AddComponentToDB("Thr_CP")
            AddComponentToDB("Leu_CP")
            AddComponentToDB("Ile_CP")
            AddComponentToDB("Val_CP")
            AddComponentToDB("His_CP")
            AddComponentToDB("Phe_CP")
            AddComponentToDB("Trp_CP")
            AddComponentToDB("Ca")
            AddComponentToDB("P")
            AddComponentToDB("Mg")
            AddComponentToDB("K")
            AddComponentToDB("S")
            AddComponentToDB("Na")
            AddComponentToDB("Cl")
            AddComponentToDB("Fe")
            AddComponentToDB("Zn")
            AddComponentToDB("Cu")
            AddComponentToDB("Mn")
            AddComponentToDB("Se")
            AddComponentToDB("Co")
            AddComponentToDB("I")
            AddComponentToDB("VitAIUkg")
            AddComponentToDB("VitDIUkg")
            AddComponentToDB("VitEIUkg")
            AddComponentToDB("Niacin")
            AddComponentToDB("Biotin")
            AddComponentToDB("Choline")
            AddComponentToDB("Cr")
            AddComponentToDB("Org_Chromium")
            AddComponentToDB("Org_Zinc")
            AddComponentToDB("Org_Copper")
            AddComponentToDB("Org_Manganese")
            AddComponentToDB("Org_Selenium")
            AddComponentToDB("Org_Cobalt")
            AddComponentToDB("CHO_A1_kd")
            AddComponentToDB("CHO_A2_kd")
            AddComponentToDB("CHO_A3_kd")
            AddComponentToDB("CHO_A4_kd")
            AddComponentToDB("Starchkd")
            AddComponentToDB("CHO_B2_kd")
            AddComponentToDB("NDFkd")
            AddComponentToDB("CHO_C_kd")
            AddComponentToDB("Prot_A_kd")
            AddComponentToDB("Prot_B1_kd")
            AddComponentToDB("Prot_B2_kd")
            AddComponentToDB("Prot_B3_kd")
            AddComponentToDB("Prot_C_kd")
            AddComponentToDB("CHO_A1_ID")
            AddComponentToDB("CHO_A2_ID")
            AddComponentToDB("CHO_A3_ID")
            AddComponentToDB("CHO_A4_ID")
            AddComponentToDB("CHO_B1_ID")
            AddComponentToDB("CHO_B2_ID")
            AddComponentToDB("CHO_B3_ID")
            AddComponentToDB("CHO_C_ID")
            AddComponentToDB("Prot_A_ID")
            AddComponentToDB("Prot_B1_ID")
            AddComponentToDB("Prot_B2_ID")
            AddComponentToDB("Prot_B3_ID")
            AddComponentToDB("Prot_C_ID")
            AddComponentToDB("Fat_ID")
            AddComponentToDB("C12_0_ID")
            AddComponentToDB("C14_0_ID")
            AddComponentToDB("C16_0_ID")
            AddComponentToDB("C16_1_ID")
            AddComponentToDB("C18_0_ID")
            AddComponentToDB("C18_1_Trans_ID")
            AddComponentToDB("C18_1_Cis_ID")
            AddComponentToDB("C18_2_ID")
            AddComponentToDB("C18_3_ID")
            AddComponentToDB("OtherLipid_ID")
            AddComponentToDB("Ash_ID")
            AddComponentToDB("LipolysisRate")
            AddComponentToDB("AdjFactor")
            AddComponentToDB("Monensin")
            AddComponentToDB("Lasalocid")
            AddComponentToDB("Decoquinate")
            AddComponentToDB("Yeast")
            AddComponentToDB("Beta_Agonist")
            AddComponentToDB("Virginiamycin")
            AddComponentToDB("Aureomycin")
            AddComponentToDB("Chlortetracycline")
            AddComponentToDB("Oxytetracycline")
            AddComponentToDB("Salinomycin")
            AddComponentToDB("Zinc_Bacitracin")
            AddComponentToDB("Enzymes")
            AddComponentToDB("Toxin_Binders")
            AddComponentToDB("Flavor")
            AddComponentToDB("Pigment")
            AddComponentToDB("Ca_BioAvail")
            AddComponentToDB("P_BioAvail")
            AddComponentToDB("Mg_BioAvail")
            AddComponentToDB("K_BioAvail")
            AddComponentToDB("S_BioAvail")
            AddComponentToDB("Na_BioAvail")
            AddComponentToDB("Cl_BioAvail")
            AddComponentToDB("Fe_BioAvail")
            AddComponentToDB("Zn_BioAvail")
            AddComponentToDB("Cu_BioAvail")
            AddComponentToDB("Mn_BioAvail")
            AddComponentToDB("Se_BioAvail")
            AddComponentToDB("Co_BioAvail")
            AddComponentToDB("I_BioAvail")
            AddComponentToDB("VitA_BioAvail")
            AddComponentToDB("VitD_BioAvail")
            AddComponentToDB("VitE_BioAvail")
            AddComponentToDB("Inputted_DCAD1")
            AddComponentToDB("Inputted_DCAD2")
            AddComponentToDB("CP_NPN")
            AddComponentToDB("BMD")
            AddComponentToDB("Sulfamethazine")
            AddComponentToDB("Laidlomycin")
            AddComponentToDB("Poloxalene")
            AddComponentToDB("Ractopamine")
            AddComponentToDB("Menadione")
            AddComponentToDB("Vit_C")
            AddComponentToDB("Riboflavin")
            AddComponentToDB("PantothenicAcid")
            AddComponentToDB("Pyridoxine")
            AddComponentToDB("FolicAcid")
            AddComponentToDB("Vit_B12")

            ' Order in this list does not affect lookups, which select by value, so new names can
            ' be added anywhere.
            AddComponentToDB("Calibrate_Starch")
            AddComponentToDB("Calibrate_Fiber")

            AddComponentToDB("GPN")
            AddComponentToDB("FPN")

            AddComponentToDB("C18_4")
            AddComponentToDB("DPA")
            AddComponentToDB("C18_4_ID")
            AddComponentToDB("DHA_ID")
            AddComponentToDB("EPA_ID")
            AddComponentToDB("DPA_ID")

            AddComponentToDB("Leucine")
            AddComponentToDB("Isoleucine")
            AddComponentToDB("Valine")

            ' Marks every added row unchanged; the list is only read afterwards.
            moDataTable_FileVersion1.AcceptChanges()

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' Returned from Finally, so a failure part way still yields the partly filled list.
            GetFileVersion_1_DataTable = moDataTable_FileVersion1
        End Try

    End Function

    ''' <summary>
    ''' Checks the name against the accepted list, then the header, then scans the limits table in
    ''' row order and stops at the first name match.
    ''' </summary>
    Public Shared Function GetMaxLimit(ByVal sComponentName As String) As Single
        Dim myRows() As DataRow = Nothing
        ' Starts at the default so every path that finds no limit returns it.
        Dim fMaxLimit As Single = DEFAULTMAXNUTLIMIT
        Try
            If moDataTable_FileVersion1 Is Nothing Then
                moDataTable_FileVersion1 = GetFileVersion_1_DataTable()
            End If

            ' Select follows the list table's CaseSensitive setting, which is false for a new
            ' DataTable.
            myRows = moDataTable_FileVersion1.Select("ComponentsForVersion1=" & moGlobalGen.QuotedString(sComponentName, False))

            If Not myRows Is Nothing Then
                If Not myRows.Length < 1 Then
                    If Not moDataTable_MaxLimits Is Nothing Then
                        ' And does not short-circuit, so both header cells are read. An empty
                        ' limits table raises on Rows(0), and the catch leaves the default.
                        If CBool(moDataTable_MaxLimits.Rows(miFileVersionRow)(0) = msFileVersion And moDataTable_MaxLimits.Rows(miFileVersionRow)(1) = miFileVersion) Then
                            ' The scan includes the header row itself, and a component listed
                            ' twice in the limits table yields its first limit.
                            For Each row In moDataTable_MaxLimits.Rows
                                If row(miFileVersionRow) = sComponentName Then
                                    ' Column 1 is converted to Single late-bound. A value that
                                    ' does not convert raises before the assignment, so the
                                    ' default is returned.
                                    fMaxLimit = row(1)
                                    Exit For
                                End If
                            Next
                        Else
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            myRows = Nothing
            GetMaxLimit = fMaxLimit
        End Try

    End Function

End Class
