' Builds a per-composite analysis report for feed composites and hands it to the ElsaNix report
' engine for viewing or printing. The composites come either from a cComposite_Master the caller
' supplies or, from the main menu, from a lookup selection that a fresh master loads and
' calculates. Show and Print both call GenerateReport. GenerateReport creates a new cReport, reads
' and starts it, has GenerateReportForEachComposite fill every defined section once per composite,
' and then ends it. The decimals, sort column and sort order are read as combo text at generation
' time.
#Region " Imports "

Imports LanriVex
Imports PriroZo
Imports ElsaNix
Imports ElsaNix.mEnumerations

#End Region

''' <summary>
''' The form has two modes, chosen by ReportLocation. FromCompositeMaintenance keeps the caller's
''' composite and disables the selection group. FromMainMenu rebuilds moMasterComposite whenever the
''' mill or the selection changes. The mode is read at Load, on each button click and on each mill
''' change, so it has to be assigned before the form is shown.
''' </summary>
Public Class frmCompositeAnalysisRpt

    ''' <summary>
    ''' Load is wired with AddHandler instead of a Handles clause. It is attached only after
    ''' InitializeComponent has created the designer controls that the handler fills.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler Load, AddressOf frmCompositeAnalysisRpt_Load
    End Sub

    ''' <summary>
    ''' Fills the mill, decimals and sort lists; GenerateReport compares the sort texts with the
    ''' same language strings.
    ''' </summary>
    Private Sub frmCompositeAnalysisRpt_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This call sits outside the Try so that moException already exists when the Catch below
        ' calls HandleException.
        InitializeCommonObjects()
        Try
            ' FillMills runs before SetDefaultValues because it records miDefaultMillIndex, which
            ' SetDefaultValues then selects in cboMill.
            FillMills()
            ' Each item's text is the digit count that GenerateReport maps to a Format pattern.
            ' Index 2, chosen in SetDefaultValues, gives two decimals.
            cboNoOfDecimals.Items.AddRange(New Object() {"0", "1", "2", "3", "4"})
            ' The items are compared later against the same language strings. In the feed-section
            ' sort, string 397 picks DMAmount, 474 picks FedAmount and 8 picks FeedName.
            cboSortBy.Items.AddRange(New Object() {GetLangString(397), GetLangString(474), GetLangString(8)})
            cboSortOrder.Items.AddRange(New Object() {GetLangString(395), GetLangString(396)})
            ' Selecting the first entries makes both sort combos hold text that matches one of the
            ' comparisons made when the feed table is sorted.
            cboSortBy.SelectedIndex = 0
            cboSortOrder.SelectedIndex = 0
            ' This is called last because it selects indexes in the combos filled above.
            SetDefaultValues()
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#Region "Constants"

    ''' <summary>
    ''' Selects which of the four nutrient blocks SetNutrientValuesAsDMAsFed fills.
    ''' GenerateReportForEachComposite passes the values 1 to 4 in order, so the blocks print in
    ''' that order under one section name.
    ''' </summary>
    Private Enum ForNutGroup
        ForGrp1 = 1
        ForGrp2
        ForGrp3
        ForGrp4
    End Enum

    ''' <summary>
    ''' The section-name constants below are compared verbatim with the Name of each section in the
    ''' loaded report definition. Each text must match that definition exactly as spelled, or its
    ''' Case branch never runs.
    ''' </summary>
    Private Const msSection_CompositeCode As String = "CompCode"
    Private Const msSection_CompositeMill As String = "CompMilll"
    Private Const msSection_CompositeName As String = "CompName"

    ''' <summary>
    ''' FeedDetails and NutrientDetails are ValueOnNextRow sections filled row by row. NutDetails is
    ''' matched only so that it can be hidden.
    ''' </summary>
    Private Const msSection_FeedDetails As String = "FeedDetails"
    Private Const msSection_NutrientDetails As String = "NutrientDetails"
    Private Const msSection_NutDetails As String = "NutDetails"
    ''' <summary>
    ''' ReportHeader is opened once per composite. From the second composite on it gets
    ''' NewPageBefore, so each later composite starts on a new page.
    ''' </summary>
    Private Const msSection_CompositeRptHeader As String = "ReportHeader"

    ''' <summary>
    ''' RptHeader and RptFooter take their single value from SetReportHeaderFooter, which reads the
    ''' saved report settings again for every composite.
    ''' </summary>
    Private Const msSection_RptHeader As String = "RptHeader"
    Private Const msSection_RptFooter As String = "RptFooter"

    'Event for the FeedDetails Section
    Private Const miFeedName As Integer = 1
    ''' <summary>
    ''' Together with miFeedName, these six numbers are the FeedDetails cell positions. They follow
    ''' the order in which feed rows write cells 1 to 6: name, source ID, DM amount, as-fed amount,
    ''' DM percent and as-fed percent.
    ''' </summary>
    Private Const miSourceID As Integer = 2
    Private Const miAmountDM As Integer = 3
    Private Const miAmountFED As Integer = 4
    Private Const miDMPercent As Integer = 5
    Private Const miFEDPercent As Integer = 6

    'For Nutrient Details Dry Matter/Individual Composite
    Private Const miConst_Nutrient1 As Integer = 1
    ''' <summary>
    ''' Together with miConst_Nutrient1, these give the nutrient block layout used by the four group
    ''' fillers. Name, DM value and as-fed value go in cells 1 to 3 and again in 5 to 7, with cell 4
    ''' left as a spacer between the halves.
    ''' </summary>
    Private Const miConst_AsDM1 As Integer = 2
    Private Const miConst_AsFED1 As Integer = 3
    Private Const miConst_Nutrient2 As Integer = 5
    Private Const miConst_AsDM2 As Integer = 6
    Private Const miConst_AsFED2 As Integer = 7

    ''' <summary>
    ''' Three name and value pairs sit at cells 1-2, 4-5 and 7-8, the layout SetNutValues writes.
    ''' Cells 3 and 6 are left as spacers.
    ''' </summary>
    Private Const miNut1 As Integer = 1
    Private Const miNutValue1 As Integer = 2
    Private Const miNut2 As Integer = 4
    Private Const miNutValue2 As Integer = 5
    Private Const miNut3 As Integer = 7
    Private Const miNutValue3 As Integer = 8


#End Region

#Region "Member Variables"

    ''' <summary>
    ''' This master is set through CompositeToPrintReport. btnSelectComposite_Click,
    ''' btnShowReport_Click and, from the main menu, cboMill_SelectedIndexChanged replace it with a
    ''' new instance.
    ''' </summary>
    Private moMasterComposite As cComposite_Master = Nothing 'BLL object
    Private moException As cException = Nothing 'Generic class for handling exceptions
    Private moGlobalGen As cGlobalGen = Nothing
    ''' <summary>
    ''' The field is declared WithEvents so that moReport_ShowStatus stays attached. In VB,
    ''' assigning a new object to a WithEvents field moves the Handles subscription to that object,
    ''' which matters because GenerateReport creates a new cReport on every run.
    ''' </summary>
    Private WithEvents moReport As ElsaNix.cReport = Nothing
    ''' <summary>
    ''' GenerateReport chooses this pattern from the decimals combo. For example, text "3" gives
    ''' "#0.000", so 12.5 prints as 12.500. Any number outside 0 to 4 matches no case and leaves the
    ''' previous pattern in place.
    ''' </summary>
    Private msNutDecimalFormat As String = ""
    ''' <summary>
    ''' SetDefaultValues, both button handlers and the mill-change handler read this to choose
    ''' between the caller's composite and the user's own selection.
    ''' </summary>
    Private muLocationOfReport As mGlobal.ReportLocation
    ''' <summary>
    ''' This is the index in cboMill of the mill flagged as default. It stays 0 when no mill carries
    ''' the flag.
    ''' </summary>
    Private miDefaultMillIndex As Integer = 0
    ''' <summary>
    ''' btnSelectComposite_Click builds this selection table. Its rows are emptied after each
    ''' successful GenerateReport and on a mill change from the main menu, so a new selection is
    ''' needed before the next main-menu report.
    ''' </summary>
    Private moCompDataToGet As DataTable 'Holds the data for composites to be generated for report
    Private mbReportGenerated As Boolean = False

    Private mbShowReport As Boolean = False

#End Region

#Region "Properties"

    ''' <summary>
    ''' Lets the caller hand over an already loaded composite master. In FromCompositeMaintenance
    ''' mode both buttons report it as-is, without reloading it through GetComposites.
    ''' </summary>
    Public WriteOnly Property CompositeToPrintReport() As cComposite_Master
        Set(ByVal value As cComposite_Master)
            moMasterComposite = value
        End Set
    End Property

    ''' <summary>
    ''' This must be set before Load, because SetDefaultValues reads it then to enable or disable
    ''' the composite selection group.
    ''' </summary>
    Public WriteOnly Property ReportLocation() As mGlobal.ReportLocation
        Set(ByVal value As mGlobal.ReportLocation)
            muLocationOfReport = value
        End Set
    End Property


#End Region

#Region "Methods"

    ''' <summary>
    ''' Creates the helper objects the event handlers rely on. It runs first in the Load handler,
    ''' before anything that could need moException.
    ''' </summary>
    Private Sub InitializeCommonObjects()
        moException = New cException
        moGlobalGen = New cGlobalGen
        ' GenerateReport replaces this cReport on every run. Before the first run, it only
        ' receives the ViewReport flag from btnPrint_Click.
        moReport = New ElsaNix.cReport
    End Sub


    ''' <summary>
    ''' Returns True only when ReadReport, StartReport and EndReport all succeed in turn. A failing
    ''' step skips the rest and leaves the result False, and an exception also returns False after
    ''' HandleException reports it.
    ''' </summary>
    Private Function GenerateReport() As Boolean
        Dim bFunctionReturnValue As Boolean = False
        Dim i As Integer = 0
        Try

            ' With zero composites, no report object is created and information message 461 is
            ' shown instead. The function then returns False.
            If moMasterComposite.NoOfCompositesInMasterFeedbank > 0 Then

                ' A fresh report each run means nothing from an earlier Show or Print carries into
                ' this one. The properties below are set on it before ReadReport is called.
                moReport = New ElsaNix.cReport
                moReport.ApplicationName = "JALNENEX"
                moReport.ReportType = "CompAnalysisRpt"
                moReport.ShowRTFReport = True
                moReport.ShowExcelReport = True
                ' Show and Print both reach this line. ViewReport follows mbShowReport, which the
                ' Show Report button sets and the Print button clears.
                moReport.ViewReport = mbShowReport


                ' Concatenating with "" turns a Nothing text into a string before CInt1 sees it.
                ' The number then picks one of five patterns, each adding one more place after the
                ' decimal point.
                Select Case moGlobalGen.CInt1("" & cboNoOfDecimals.Text)
                    Case 0 : msNutDecimalFormat = "#0"
                    Case 1 : msNutDecimalFormat = "#0.0"
                    Case 2 : msNutDecimalFormat = "#0.00"
                    Case 3 : msNutDecimalFormat = "#0.000"
                    Case 4 : msNutDecimalFormat = "#0.0000"
                End Select

                ' ReportIcon and ReportCaption are reached through the class name, so they are
                ' Shared members of cReport rather than settings of this instance.
                cReport.ReportIcon = frmMainScreen.Icon
                cReport.ReportCaption = GetLangString(167) 'Composite Analysis Report
                If Not moMasterComposite Is Nothing Then
                    ' The three steps are nested so that each runs only after the previous one
                    ' returned True. StartReport and the per-composite loop therefore never run on
                    ' a report that failed ReadReport.
                    If moReport.ReadReport Then
                        If moReport.StartReport Then
                            ' Composite indexes run from 0 to the master's count minus one. The
                            ' loop visits every index whatever each call returns, and exceptions
                            ' inside a call are handled there without stopping the loop.
                            For i = 0 To moMasterComposite.NoOfCompositesInMasterFeedbank - 1
                                Me.GenerateReportForEachComposite(i)
                            Next
                            ' Only a successful EndReport makes the function return True.
                            ' btnPrint_Click needs that True before it calls PrintReport.
                            If moReport.EndReport Then
                                bFunctionReturnValue = True
                                ' Emptying the selection means a second Show or Print from the
                                ' main menu finds zero rows and shows message 461 until composites
                                ' are selected again.
                                If Not moCompDataToGet Is Nothing Then
                                    moCompDataToGet.Rows.Clear()
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                MessageBox.Show(GetLangString(461), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            bFunctionReturnValue = False
            moException.HandleException(ex)
        Finally

            ' Assigning the function name in Finally makes the flag the return value on every
            ' path, including after an exception.
            GenerateReport = bFunctionReturnValue
        End Try
    End Function
    'vb1-13 specify function returns the text value for report header and footer
    Private Function SetReportHeaderFooter(ByVal bForReportHeader As Boolean) As String
        ' Passing True reads HeaderSettings and passing False reads FooterSettings. The result is
        ' an empty string when the settings cannot be read, the chosen setting is empty, or it
        ' matches none of the five language strings below.
        Dim sFinalStr As String = ""
        Try
            If cReportSettings.GetReportSettings Then

                If bForReportHeader = True Then
                    If cReportSettings.HeaderSettings <> "" Then

                        ' The Case expressions are language strings evaluated at run time and
                        ' tried in order, so the first one equal to the saved setting wins. For a
                        ' setting equal to string 394, the result is string 53, then " :-", then
                        ' cCompany.Phone.
                        Select Case cReportSettings.HeaderSettings
                            Case GetLangString(392) 'Company Name
                                sFinalStr = cCompany.CompanyName
                            Case GetLangString(393) 'Date
                                ' Uses the clock at generation time in the machine's short date
                                ' format, so each composite's header shows the day the report was
                                ' built.
                                sFinalStr = FormatDateTime(Now, DateFormat.ShortDate)
                            Case GetLangString(394) 'Telephone
                                sFinalStr = GetLangString(53) & " :-" & cCompany.Phone
                            Case GetLangString(412) 'Fax
                                sFinalStr = GetLangString(54) & " :-" & cCompany.Fax
                            Case GetLangString(413) 'email
                                sFinalStr = GetLangString(319) & " :-" & cCompany.Email
                        End Select
                    End If
                Else
                    If cReportSettings.FooterSettings <> "" Then

                        ' The footer uses the same five comparisons as the header branch. Both
                        ' lists have to change together to keep the header and footer choices
                        ' consistent.
                        Select Case cReportSettings.FooterSettings
                            Case GetLangString(392) 'Company Name
                                sFinalStr = cCompany.CompanyName
                            Case GetLangString(393) 'Date
                                sFinalStr = FormatDateTime(Now, DateFormat.ShortDate)
                            Case GetLangString(394) 'Telephone
                                sFinalStr = GetLangString(53) & " :-" & cCompany.Phone
                            Case GetLangString(412) 'Fax
                                sFinalStr = GetLangString(54) & " :-" & cCompany.Fax
                            Case GetLangString(413) 'email
                                sFinalStr = GetLangString(319) & " :-" & cCompany.Email
                        End Select
                    End If
                End If

            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SetReportHeaderFooter = sFinalStr
        End Try
    End Function
    'vb1-13 end of function setreportheaderfooter
    Private Function GenerateReportForEachComposite(ByVal iCompIndex As Integer) As Boolean
        ' Fills every section of the loaded report definition for the composite at iCompIndex, in
        ' the order the definition lists them. Sections are dispatched first by Type, then by
        ' Name. A section whose name is not listed is still started and ended, with nothing
        ' written to it.
        Dim bFunctionReturnValue As Boolean = False
        Dim iSectionNo As Integer = 0
        Dim bSectionOpenedSuccessfully As Boolean = False
        Dim bProcessCurrentSection As Boolean = False
        Dim bWriteFeedSection As Boolean = False

        'Included in Report
        Dim bWriteNutSection As Boolean = False
        Dim bWriteNutrientSection As Boolean = False

        Dim bProcessCurrentSectionSuccess As Boolean = False
        Dim CurrentColNo As Integer = 0
        Dim iRowIndex As Integer = 0
        Dim oDataView As DataView
        Dim oDRow As DataRow = Nothing
        Dim oDataTable As DataTable = Nothing
        Dim sSortString As String = ""
        Dim sCompositeName As String = ""

        'Text element for giving gap between each
        Dim oTextElement As New cTextElement

        Try
            ' A single line-break element serves as the gap. The same instance is added to
            ' RenderObjects every time a gap is needed.
            oTextElement = New cTextElement()
            oTextElement.Text = vbCrLf

            ' When both boxes are checked, feeds and nutrients are both written, and when one box
            ' is checked, only that section is written. Clearing both boxes behaves like choosing
            ' feeds only.
            If chkCompositeFeeds.Checked = True And chkNutrients.Checked = True Then
                bWriteFeedSection = True
                bWriteNutrientSection = True
            ElseIf chkCompositeFeeds.Checked = True And chkNutrients.Checked = False Then
                bWriteFeedSection = True
                bWriteNutrientSection = False
            ElseIf chkCompositeFeeds.Checked = False And chkNutrients.Checked = True Then
                bWriteFeedSection = False
                bWriteNutrientSection = True
            Else
                bWriteFeedSection = True
                bWriteNutrientSection = False
            End If
            ' The flag is reset to True for each section, so every started section is ended below
            ' unless a branch clears the flag.
            For iSectionNo = 0 To moReport.Sections.Count - 1
                bProcessCurrentSectionSuccess = True
                ' When StartSection returns False, the section is skipped entirely and EndSection
                ' is not called for it.
                If moReport.StartSection(moReport.Sections.Item(iSectionNo).Name) Then
                    ' ValueOnSameRow sections carry a label in column 0's header and a single
                    ' value in cell 1.
                    If moReport.Sections.Item(iSectionNo).Type = EnumSectionType.ValueOnSameRow Then
                        Select Case moReport.Sections.Item(iSectionNo).Name
                            Case msSection_CompositeCode
                                moReport.RenderObjects.Add(oTextElement)
                                ' The code, mill and name sections use language strings 462, 463
                                ' and 433 as labels. Their values are the master's source ID, mill
                                ' ID and composite name for this index.
                                moReport.CurrentSection.Columns(0).HeaderText = GetLangString(462) 'Composite Code
                                moReport.CurrentSection.CellValue(1) = moMasterComposite.CompositeSourceID(iCompIndex)

                            Case msSection_CompositeMill
                                moReport.RenderObjects.Add(oTextElement)
                                moReport.CurrentSection.Columns(0).HeaderText = GetLangString(463) 'Mill
                                moReport.CurrentSection.CellValue(1) = moMasterComposite.CompositeMillID(iCompIndex)
                            Case msSection_CompositeName
                                moReport.RenderObjects.Add(oTextElement)
                                moReport.CurrentSection.Columns(0).HeaderText = GetLangString(433) 'Composite Name
                                sCompositeName = moMasterComposite.CompositeName(iCompIndex)
                                moReport.CurrentSection.CellValue(1) = moMasterComposite.CompositeName(iCompIndex)

                            Case msSection_CompositeRptHeader
                                ' Composite 0 stays on the current page. From index 1 on, this
                                ' header forces a page break before itself.
                                If iCompIndex <> 0 Then
                                    moReport.CurrentSection.NewPageBefore = True
                                End If
                                ' After the gap element, the header value is string 167, a space
                                ' and the composite name in parentheses. For example, a composite
                                ' named Grower yields string 167 followed by " (Grower)".
                                moReport.RenderObjects.Add(oTextElement)
                                'VB1 -16
                                moReport.CurrentSection.CellValue(1) = GetLangString(167) & Space(1) & "(" & moMasterComposite.CompositeName(iCompIndex) & ")"

                            Case msSection_RptFooter
                                ' Footer and header text are recomputed for every composite.
                                moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(False)

                            Case msSection_RptHeader
                                moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(True)

                        End Select

                    ElseIf moReport.Sections.Item(iSectionNo).Type = EnumSectionType.ValueOnNextRow Then
                        Select Case moReport.Sections.Item(iSectionNo).Name
                            Case msSection_FeedDetails
                                ' When feeds are excluded, the section is still started and ended
                                ' but made invisible.
                                If bWriteFeedSection = True Then
                                    moReport.RenderObjects.Add(oTextElement)
                                    moReport.CurrentSection.Visible = True

                                    'Sort FeedData
                                    oDataTable = New System.Data.DataTable()
                                    'Adding Columns to the DataTable
                                    oDataTable.Columns.Add("FeedName", Type.GetType("System.String"))
                                    oDataTable.Columns.Add("SourceID", Type.GetType("System.String"))
                                    ' Amounts and percents are typed as Single so that the
                                    ' DataView sorts them numerically. As strings, "10" would sort
                                    ' before "9".
                                    oDataTable.Columns.Add("DMAmount", Type.GetType("System.Single"))
                                    oDataTable.Columns.Add("FedAmount", Type.GetType("System.Single"))
                                    oDataTable.Columns.Add("DMPercent", Type.GetType("System.Single"))
                                    oDataTable.Columns.Add("FedPercent", Type.GetType("System.Single"))

                                    ' Headers are set only after StartSection, because
                                    ' SetColumnsName writes into moReport.CurrentSection. It also
                                    ' relabels lblTotalWt on the form.
                                    Me.SetColumnsName()

                                    ' The table gets one row per feed in the composite. Each row
                                    ' copies the feed name, source ID, DM and as-fed amounts and
                                    ' percentages from the master, by composite and feed index.
                                    For CurrentColNo = 0 To moMasterComposite.NoOfFeedsInComposites(iCompIndex) - 1

                                        oDRow = oDataTable.NewRow()
                                        sCompositeName = moMasterComposite.FeedDetails(iCompIndex).FeedName(CurrentColNo)
                                        oDRow.Item("FeedName") = moMasterComposite.FeedDetails(iCompIndex).FeedName(CurrentColNo)
                                        oDRow.Item("SourceID") = moMasterComposite.FeedDetails(iCompIndex).FeedSourceID(CurrentColNo)
                                        oDRow.Item("DMAmount") = moMasterComposite.FeedAmount_DM(iCompIndex, CurrentColNo)
                                        oDRow.Item("FedAmount") = moMasterComposite.FeedAmount_AsFed(iCompIndex, CurrentColNo)
                                        oDRow.Item("DMPercent") = moMasterComposite.FeedPercentageValue_DM(iCompIndex, CurrentColNo)
                                        oDRow.Item("FedPercent") = moMasterComposite.FeedPercentageValue_AsFed(iCompIndex, CurrentColNo)
                                        oDataTable.Rows.Add(oDRow)

                                    Next

                                    ' The sort column comes from the displayed combo text compared
                                    ' with the language strings loaded at Load. For example, the
                                    ' text of string 474 picks FedAmount.
                                    If cboSortBy.Text = GetLangString(397) Then 'Dry Matter
                                        sSortString = "DMAmount"
                                    ElseIf cboSortBy.Text = GetLangString(474) Then  'Amount as Fed
                                        sSortString = "FedAmount"
                                    ElseIf cboSortBy.Text = GetLangString(8) Then  'Feed Name
                                        sSortString = "FeedName"
                                    End If

                                    ' The direction is appended after a space, so FedAmount with
                                    ' the Descending text becomes "FedAmount DESC".
                                    If cboSortOrder.Text = GetLangString(395) Then 'Ascending
                                        sSortString = sSortString & " ASC"
                                    ElseIf cboSortOrder.Text = GetLangString(396) Then  'Descending
                                        sSortString = sSortString & " DESC"
                                    End If

                                    ' Setting Sort on DefaultView and then calling ToTable yields
                                    ' a new table whose rows are in sorted order. The write loop
                                    ' below depends on that order.
                                    oDataView = oDataTable.DefaultView
                                    oDataView.Sort = sSortString
                                    oDataTable = oDataView.ToTable

                                    ' Each AddRow returns the new row's index, which addresses
                                    ' cells 1 to 6. Numbers pass through CSng1 and the chosen
                                    ' pattern, so a DMAmount of 12.5 prints as 12.50 with two
                                    ' decimals.
                                    For Each oDRow In oDataTable.Rows
                                        iRowIndex = moReport.CurrentSection.AddRow
                                        moReport.CurrentSection.CellValue(1, iRowIndex) = "" & oDRow("FeedName")
                                        moReport.CurrentSection.CellValue(2, iRowIndex) = "" & oDRow("SourceID")
                                        moReport.CurrentSection.CellValue(3, iRowIndex) = Format(moGlobalGen.CSng1("" & oDRow("DMAmount")), msNutDecimalFormat)
                                        moReport.CurrentSection.CellValue(4, iRowIndex) = Format(moGlobalGen.CSng1("" & oDRow("FedAmount")), msNutDecimalFormat)
                                        moReport.CurrentSection.CellValue(5, iRowIndex) = Format(moGlobalGen.CSng1("" & oDRow("DMPercent")), msNutDecimalFormat)
                                        moReport.CurrentSection.CellValue(6, iRowIndex) = Format(moGlobalGen.CSng1("" & oDRow("FedPercent")), msNutDecimalFormat)
                                    Next

                                    ' A row holding only two spaces in cell 1 separates the feed
                                    ' rows from the total row.
                                    iRowIndex = moReport.CurrentSection.AddRow
                                    moReport.CurrentSection.CellValue(1, iRowIndex) = Space(2)

                                    iRowIndex = moReport.CurrentSection.AddRow
                                    moReport.CurrentSection.CellValue(1, iRowIndex) = GetLangString(418)
                                    ' Only the DM total is summed from the rows. For example,
                                    ' DMAmount values of 120.5 and 79.5 sum to 200, which prints
                                    ' as 200.00 with two decimals.
                                    moReport.CurrentSection.CellValue(3, iRowIndex) = Format(oDataTable.Compute("SUM(DMAmount)", ""), msNutDecimalFormat)
                                    ' The as-fed total is the batch weight entered on the form,
                                    ' not a sum of the FedAmount column.
                                    moReport.CurrentSection.CellValue(4, iRowIndex) = Format(numTotalWeight.Value, msNutDecimalFormat)
                                    ' Both percentage totals are the constant 100 formatted with
                                    ' the chosen pattern, for example 100.00.
                                    moReport.CurrentSection.CellValue(5, iRowIndex) = Format(100, msNutDecimalFormat)
                                    moReport.CurrentSection.CellValue(6, iRowIndex) = Format(100, msNutDecimalFormat)
                                Else
                                    moReport.CurrentSection.Visible = False
                                End If

                            Case msSection_NutDetails
                                ' NutDetails is hidden for every composite, whatever the check
                                ' boxes say.
                                moReport.CurrentSection.Visible = False

                            Case msSection_NutrientDetails
                                ' Four nutrient blocks follow. Each is preceded by a gap element,
                                ' and each is opened and closed again inside
                                ' SetNutrientValuesAsDMAsFed under the same section name.
                                If bWriteNutrientSection = True Then
                                    moReport.CurrentSection.Visible = True
                                    moReport.RenderObjects.Add(oTextElement)
                                    Me.SetNutrientValuesAsDMAsFed(iCompIndex, iSectionNo, ForNutGroup.ForGrp1)
                                    moReport.RenderObjects.Add(oTextElement)
                                    Me.SetNutrientValuesAsDMAsFed(iCompIndex, iSectionNo, ForNutGroup.ForGrp2)
                                    moReport.RenderObjects.Add(oTextElement)
                                    Me.SetNutrientValuesAsDMAsFed(iCompIndex, iSectionNo, ForNutGroup.ForGrp3)
                                    moReport.RenderObjects.Add(oTextElement)
                                    Me.SetNutrientValuesAsDMAsFed(iCompIndex, iSectionNo, ForNutGroup.ForGrp4)

                                    ' The helper calls already end the section four times, so
                                    ' clearing the flag keeps the loop from calling EndSection
                                    ' once more for it.
                                    bProcessCurrentSectionSuccess = False
                                Else
                                    moReport.CurrentSection.Visible = False
                                End If

                        End Select

                    End If

                    ' Sections whose branch left the flag True are closed here, including sections
                    ' with no matching name.
                    If bProcessCurrentSectionSuccess = True Then
                        moReport.EndSection()
                    End If

                End If
            Next

        Catch ex As Exception
            bFunctionReturnValue = False
            moException.HandleException(ex)
        Finally

            GenerateReportForEachComposite = bFunctionReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Opens the section at iSectionIndex again by name, labels its two column halves, fills one
    ''' nutrient group and closes it. Each call therefore prints as a separate block with its own
    ''' headers.
    ''' </summary>
    Private Sub SetNutrientValuesAsDMAsFed(ByVal iCompIndex As Integer, _
                                            ByVal iSectionIndex As Integer, _
                                            ByVal uForGroup As ForNutGroup)
        Dim iRowIndex As Integer = 0
        Dim CurrentColNo As Integer = 0
        Dim oSection As ElsaNix.cSection
        Try
            If moReport.StartSection(moReport.Sections.Item(iSectionIndex).Name) Then
                oSection = moReport.CurrentSection
                ' Headers go on columns 0-2 and 4-6, leaving column 3 between the halves. They sit
                ' over the cells 1-3 and 5-7 that the group fillers write, the same one-step
                ' offset between Columns and CellValue seen in the other sections of this form.
                oSection.Columns.Item(0).HeaderText = GetLangString(464) 'DM COMPOSITE
                oSection.Columns.Item(1).HeaderText = GetLangString(465) 'DM(%)
                oSection.Columns.Item(2).HeaderText = GetLangString(466) 'AMOUNT AS FED
                oSection.Columns.Item(4).HeaderText = GetLangString(464) 'DM COMPOSITE
                oSection.Columns.Item(5).HeaderText = GetLangString(465) 'DM(%)
                oSection.Columns.Item(6).HeaderText = GetLangString(466) 'AMOUNT AS FED
                ' An enum value outside the four groups matches no case and leaves the block with
                ' headers but no rows.
                Select Case uForGroup
                    Case ForNutGroup.ForGrp1
                        Call SetNutrientValues_ForGrp1(iCompIndex, oSection)

                    Case ForNutGroup.ForGrp2
                        Call SetNutrientValues_ForGrp2(iCompIndex, oSection)

                    Case ForNutGroup.ForGrp3
                        Call SetNutrientValues_ForGrp3(iCompIndex, oSection)

                    Case ForNutGroup.ForGrp4
                        Call SetNutrientValues_ForGrp4(iCompIndex, oSection)

                End Select
                ' EndSection runs only when StartSection succeeded, because it sits inside the If.
                moReport.EndSection()


            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Each label joins ComponentName, a space and ComponentMetricUnit. DM values come from
    ''' CompositeChemicalComponent_DM and as-fed values from CompositeChemicalComponent_FED for the
    ''' same composite index.
    ''' </summary>
    Private Sub SetNutrientValues_ForGrp1(ByVal iCompIndex As Integer, ByRef oSection As ElsaNix.cSection)
        Dim i As Integer = 0
        Dim iRowIndex As Integer = 0
        Try
            ' Nine empty rows are added first because the left half needs nine. Cells are then
            ' written by row number 1 to 9.
            For i = 0 To 8
                iRowIndex = oSection.AddRow
            Next

            ' The left half lists General_DM, the five Protine entries, CHO_ADF, CHO_NDF and
            ' General_CP_NPN in rows 1 to 9.
            oSection.CellValue(1, 1) = LanriVex.cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentName & Space(1) & LanriVex.cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentMetricUnit
            oSection.CellValue(2, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).General_DM, msNutDecimalFormat)
            oSection.CellValue(3, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).General_DM, msNutDecimalFormat)

            oSection.CellValue(1, 2) = LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).ComponentName & Space(1) & LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).ComponentMetricUnit
            oSection.CellValue(2, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Protine_CP, msNutDecimalFormat)
            oSection.CellValue(3, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Protine_CP, msNutDecimalFormat)

            oSection.CellValue(1, 3) = LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).ComponentName & Space(1) & LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).ComponentMetricUnit
            oSection.CellValue(2, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Protine_SP, msNutDecimalFormat)
            oSection.CellValue(3, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Protine_SP, msNutDecimalFormat)

            oSection.CellValue(1, 4) = LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NH3).ComponentName & Space(1) & LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NH3).ComponentMetricUnit
            oSection.CellValue(2, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Protine_NH3, msNutDecimalFormat)
            oSection.CellValue(3, 4) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Protine_NH3, msNutDecimalFormat)

            oSection.CellValue(1, 5) = LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_ADIP).ComponentName & Space(1) & LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_ADIP).ComponentMetricUnit
            oSection.CellValue(2, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Protine_ADIP, msNutDecimalFormat)
            oSection.CellValue(3, 5) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Protine_ADIP, msNutDecimalFormat)

            oSection.CellValue(1, 6) = LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NDIPCP).ComponentName & Space(1) & LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_NDIPCP).ComponentMetricUnit
            oSection.CellValue(2, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Protine_NDIPCP, msNutDecimalFormat)
            oSection.CellValue(3, 6) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Protine_NDIPCP, msNutDecimalFormat)

            oSection.CellValue(1, 7) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ADF).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ADF).ComponentMetricUnit
            oSection.CellValue(2, 7) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_ADF, msNutDecimalFormat)
            oSection.CellValue(3, 7) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).CHO_ADF, msNutDecimalFormat)

            oSection.CellValue(1, 8) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).ComponentMetricUnit
            oSection.CellValue(2, 8) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_NDF, msNutDecimalFormat)
            oSection.CellValue(3, 8) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).CHO_NDF, msNutDecimalFormat)

            oSection.CellValue(1, 9) = LanriVex.cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_CP_NPN).ComponentName & Space(1) & LanriVex.cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_CP_NPN).ComponentMetricUnit
            oSection.CellValue(2, 9) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).General_CP_NPN, msNutDecimalFormat)
            oSection.CellValue(3, 9) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).General_CP_NPN, msNutDecimalFormat)

            'Column 4
            oSection.CellValue(5, 1) = GetLangString(712) & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_peNDF).ComponentMetricUnit
            ' The right half runs through row 6. Its peNDF label is language string 712 plus the
            ' metric unit rather than the component's ComponentName.
            oSection.CellValue(6, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_peNDF, msNutDecimalFormat)
            oSection.CellValue(7, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).CHO_peNDF, msNutDecimalFormat)

            oSection.CellValue(5, 2) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lignin_DM).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lignin_DM).ComponentMetricUnit
            oSection.CellValue(6, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_Lignin_DM, msNutDecimalFormat)
            oSection.CellValue(7, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).CHO_Lignin_DM, msNutDecimalFormat)

            oSection.CellValue(5, 3) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Sugar).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Sugar).ComponentMetricUnit
            oSection.CellValue(6, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_Sugar, msNutDecimalFormat)
            oSection.CellValue(7, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).CHO_Sugar, msNutDecimalFormat)

            oSection.CellValue(5, 4) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Starch).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Starch).ComponentMetricUnit
            oSection.CellValue(6, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_Starch, msNutDecimalFormat)
            oSection.CellValue(7, 4) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).CHO_Starch, msNutDecimalFormat)

            oSection.CellValue(5, 5) = LanriVex.cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).ComponentName & Space(1) & LanriVex.cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).ComponentMetricUnit
            oSection.CellValue(6, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).FAT_EE, msNutDecimalFormat)
            oSection.CellValue(7, 5) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).FAT_EE, msNutDecimalFormat)

            oSection.CellValue(5, 6) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).ComponentMetricUnit

            oSection.CellValue(6, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_ASH, msNutDecimalFormat)
            oSection.CellValue(7, 6) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).CHO_ASH, msNutDecimalFormat)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Minerals: eight rows are added, but both halves write only rows 1 to 7, so the eighth row
    ''' holds no values.
    ''' </summary>
    Private Sub SetNutrientValues_ForGrp2(ByVal iCompIndex As Integer, ByRef oSection As ElsaNix.cSection)
        Dim i As Integer = 0
        Dim iRowIndex As Integer = 0
        Try
            For i = 0 To 7
                iRowIndex = oSection.AddRow
            Next
            ' Every mineral label uses the metric unit text, whatever unit system is active.
            oSection.CellValue(1, 1) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).ComponentMetricUnit
            oSection.CellValue(2, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Calcium, msNutDecimalFormat)
            oSection.CellValue(3, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Calcium, msNutDecimalFormat)

            oSection.CellValue(1, 2) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).ComponentMetricUnit
            oSection.CellValue(2, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Phosphorus, msNutDecimalFormat)
            oSection.CellValue(3, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Phosphorus, msNutDecimalFormat)

            oSection.CellValue(1, 3) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).ComponentMetricUnit
            oSection.CellValue(2, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Magnesium, msNutDecimalFormat)
            oSection.CellValue(3, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Magnesium, msNutDecimalFormat)

            oSection.CellValue(1, 4) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).ComponentMetricUnit
            oSection.CellValue(2, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Potassium, msNutDecimalFormat)
            oSection.CellValue(3, 4) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Potassium, msNutDecimalFormat)

            oSection.CellValue(1, 5) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).ComponentMetricUnit
            oSection.CellValue(2, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Sulfur, msNutDecimalFormat)
            oSection.CellValue(3, 5) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Sulfur, msNutDecimalFormat)

            oSection.CellValue(1, 6) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).ComponentMetricUnit
            oSection.CellValue(2, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Sodium, msNutDecimalFormat)
            oSection.CellValue(3, 6) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Sodium, msNutDecimalFormat)

            oSection.CellValue(1, 7) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).ComponentMetricUnit
            oSection.CellValue(2, 7) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Chlorine, msNutDecimalFormat)
            oSection.CellValue(3, 7) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Chlorine, msNutDecimalFormat)

            'Column 4
            oSection.CellValue(5, 1) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).ComponentMetricUnit
            ' The right half holds the seven minerals from Mineral_Iron to Mineral_Iodine in rows
            ' 1 to 7.
            oSection.CellValue(6, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Iron, msNutDecimalFormat)
            oSection.CellValue(7, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Iron, msNutDecimalFormat)

            oSection.CellValue(5, 2) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).ComponentMetricUnit
            oSection.CellValue(6, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Zinc, msNutDecimalFormat)
            oSection.CellValue(7, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Zinc, msNutDecimalFormat)

            oSection.CellValue(5, 3) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).ComponentMetricUnit
            oSection.CellValue(6, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Copper, msNutDecimalFormat)
            oSection.CellValue(7, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Copper, msNutDecimalFormat)

            oSection.CellValue(5, 4) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).ComponentMetricUnit
            oSection.CellValue(6, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Manganese, msNutDecimalFormat)
            oSection.CellValue(7, 4) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Manganese, msNutDecimalFormat)

            oSection.CellValue(5, 5) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).ComponentMetricUnit
            oSection.CellValue(6, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Selenium, msNutDecimalFormat)
            oSection.CellValue(7, 5) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Selenium, msNutDecimalFormat)

            oSection.CellValue(5, 6) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).ComponentMetricUnit
            oSection.CellValue(6, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Cobolt, msNutDecimalFormat)
            oSection.CellValue(7, 6) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Cobolt, msNutDecimalFormat)

            oSection.CellValue(5, 7) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).ComponentMetricUnit
            oSection.CellValue(6, 7) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Iodine, msNutDecimalFormat)
            oSection.CellValue(7, 7) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Mineral_Iodine, msNutDecimalFormat)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Vitamins: ten rows are added. The left half uses rows 1 to 5 and the right half uses rows 1
    ''' to 9.
    ''' </summary>
    Private Sub SetNutrientValues_ForGrp3(ByVal iCompIndex As Integer, ByRef oSection As ElsaNix.cSection)
        Dim i As Integer = 0
        Dim iRowIndex As Integer = 0
        Try

            For i = 0 To 9
                iRowIndex = oSection.AddRow
            Next

            ' Only the unit label for Vitamin_A, Vitamin_D and Vitamin_E follows the active unit
            ' system: ComponentMetricUnit for Metric_Label and ComponentEnglishUnit otherwise. The
            ' printed values are the same properties in both branches, unconverted here.
            If LanriVex.cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label Then
                oSection.CellValue(1, 1) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentMetricUnit
                oSection.CellValue(2, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_A, msNutDecimalFormat)
                oSection.CellValue(3, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vitamin_A, msNutDecimalFormat)

                oSection.CellValue(1, 2) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentMetricUnit
                oSection.CellValue(2, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_D, msNutDecimalFormat)
                oSection.CellValue(3, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vitamin_D, msNutDecimalFormat)

                oSection.CellValue(1, 3) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentMetricUnit
                oSection.CellValue(2, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_E, msNutDecimalFormat)
                oSection.CellValue(3, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vitamin_E, msNutDecimalFormat)
            Else
                oSection.CellValue(1, 1) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentEnglishUnit
                oSection.CellValue(2, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_A, msNutDecimalFormat)
                oSection.CellValue(3, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vitamin_A, msNutDecimalFormat)

                oSection.CellValue(1, 2) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentEnglishUnit
                oSection.CellValue(2, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_D, msNutDecimalFormat)
                oSection.CellValue(3, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vitamin_D, msNutDecimalFormat)

                oSection.CellValue(1, 3) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentEnglishUnit
                oSection.CellValue(2, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_E, msNutDecimalFormat)
                oSection.CellValue(3, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vitamin_E, msNutDecimalFormat)
            End If

            ' From here on, every label uses the metric unit text in either unit system.
            oSection.CellValue(1, 4) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_B12).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_B12).ComponentMetricUnit
            oSection.CellValue(2, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vit_B12, msNutDecimalFormat)
            oSection.CellValue(3, 4) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vit_B12, msNutDecimalFormat)

            oSection.CellValue(1, 5) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_C).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vit_C).ComponentMetricUnit
            oSection.CellValue(2, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vit_C, msNutDecimalFormat)
            oSection.CellValue(3, 5) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Vit_C, msNutDecimalFormat)

            'Column 4
            oSection.CellValue(5, 1) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Niacin).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Niacin).ComponentMetricUnit
            ' The right half lists nine vitamins from Vit_Niacin to Vit_FolicAcid in rows 1 to 9.
            oSection.CellValue(6, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Niacin, msNutDecimalFormat)
            oSection.CellValue(7, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Niacin, msNutDecimalFormat)

            oSection.CellValue(5, 2) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Biotin).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Biotin).ComponentMetricUnit
            oSection.CellValue(6, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Biotin, msNutDecimalFormat)
            oSection.CellValue(7, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Biotin, msNutDecimalFormat)

            oSection.CellValue(5, 3) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Choline).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Choline).ComponentMetricUnit
            oSection.CellValue(6, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Choline, msNutDecimalFormat)
            oSection.CellValue(7, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Choline, msNutDecimalFormat)

            oSection.CellValue(5, 4) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Chromium).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Chromium).ComponentMetricUnit
            oSection.CellValue(6, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Chromium, msNutDecimalFormat)
            oSection.CellValue(7, 4) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Chromium, msNutDecimalFormat)

            oSection.CellValue(5, 5) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_PantothenicAcid).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_PantothenicAcid).ComponentMetricUnit
            oSection.CellValue(6, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_PantothenicAcid, msNutDecimalFormat)
            oSection.CellValue(7, 5) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_PantothenicAcid, msNutDecimalFormat)

            oSection.CellValue(5, 6) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Pyridoxine).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Pyridoxine).ComponentMetricUnit
            oSection.CellValue(6, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Pyridoxine, msNutDecimalFormat)
            oSection.CellValue(7, 6) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Pyridoxine, msNutDecimalFormat)

            oSection.CellValue(5, 7) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Riboflavin).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Riboflavin).ComponentMetricUnit
            oSection.CellValue(6, 7) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Riboflavin, msNutDecimalFormat)
            oSection.CellValue(7, 7) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Riboflavin, msNutDecimalFormat)

            oSection.CellValue(5, 8) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Menadione).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Menadione).ComponentMetricUnit
            oSection.CellValue(6, 8) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Menadione, msNutDecimalFormat)
            oSection.CellValue(7, 8) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_Menadione, msNutDecimalFormat)

            oSection.CellValue(5, 9) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_FolicAcid).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_FolicAcid).ComponentMetricUnit
            oSection.CellValue(6, 9) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_FolicAcid, msNutDecimalFormat)
            oSection.CellValue(7, 9) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).Vit_FolicAcid, msNutDecimalFormat)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Additives: six rows are added. The left half fills rows 1 and 2, and the right half fills
    ''' rows 1 to 5.
    ''' </summary>
    Private Sub SetNutrientValues_ForGrp4(ByVal iCompIndex As Integer, ByRef oSection As ElsaNix.cSection)
        Dim i As Integer = 0
        Dim iRowIndex As Integer = 0
        Try
            For i = 0 To 5
                iRowIndex = oSection.AddRow
            Next

            ' This follows the same pattern as the other groups: name plus metric unit in cell 1,
            ' DM value in cell 2 and as-fed value in cell 3.
            oSection.CellValue(1, 1) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).ComponentMetricUnit
            oSection.CellValue(2, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Monensin, msNutDecimalFormat)
            oSection.CellValue(3, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).ADDITIVES_Monensin, msNutDecimalFormat)

            oSection.CellValue(1, 2) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).ComponentMetricUnit
            oSection.CellValue(2, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Lasalocid, msNutDecimalFormat)
            oSection.CellValue(3, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).ADDITIVES_Lasalocid, msNutDecimalFormat)

            'Column 4
            oSection.CellValue(5, 1) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_BMD).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_BMD).ComponentMetricUnit
            oSection.CellValue(6, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_BMD, msNutDecimalFormat)
            oSection.CellValue(7, 1) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).ADDITIVES_BMD, msNutDecimalFormat)

            oSection.CellValue(5, 2) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Sulfamethazine).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Sulfamethazine).ComponentMetricUnit
            oSection.CellValue(6, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Sulfamethazine, msNutDecimalFormat)
            oSection.CellValue(7, 2) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).ADDITIVES_Sulfamethazine, msNutDecimalFormat)

            oSection.CellValue(5, 3) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Laidlomycin).ComponentMetricUnit
            oSection.CellValue(6, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Laidlomycin, msNutDecimalFormat)
            oSection.CellValue(7, 3) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).ADDITIVES_Laidlomycin, msNutDecimalFormat)

            oSection.CellValue(5, 4) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Poloxalene).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Poloxalene).ComponentMetricUnit
            oSection.CellValue(6, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Poloxalene, msNutDecimalFormat)
            oSection.CellValue(7, 4) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).ADDITIVES_Poloxalene, msNutDecimalFormat)

            oSection.CellValue(5, 5) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Ractopamine).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Ractopamine).ComponentMetricUnit
            oSection.CellValue(6, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Ractopamine, msNutDecimalFormat)
            oSection.CellValue(7, 5) = Format(moMasterComposite.CompositeChemicalComponent_FED(iCompIndex).ADDITIVES_Ractopamine, msNutDecimalFormat)


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Writes a DM-only summary into whatever section is current, so a section must already be
    ''' started. Names and values occupy the three cell pairs given by the miNut constants, 14 rows
    ''' deep, with no as-fed column.
    ''' </summary>
    Private Sub SetNutValues(ByVal iCompIndex As Integer)
        Dim i As Integer = 0
        Dim iRowIndex As Integer = 0
        Dim oSection As ElsaNix.cSection = Nothing
        Try
            oSection = moReport.CurrentSection
            ' Fourteen rows are added because the first and third pairs run to row 14. The middle
            ' pair stops at row 10.
            For i = 0 To 13
                iRowIndex = oSection.AddRow
            Next

            ' The first pair, rows 1 to 14, holds General_DM, Protine_CP, CHO_NDF, FAT_EE,
            ' CHO_ASH, Protine_SP, CHO_Lignin_DM and the seven minerals from Calcium to Chlorine.
            oSection.CellValue(1, 1) = LanriVex.cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentName & Space(1) & LanriVex.cChemicalComponent.General_ChemicalComponents(cChemicalCompEnum.General_DM).ComponentMetricUnit
            oSection.CellValue(2, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).General_DM, msNutDecimalFormat)

            oSection.CellValue(1, 2) = LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).ComponentName & Space(1) & LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_CP).ComponentMetricUnit
            oSection.CellValue(2, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Protine_CP, msNutDecimalFormat)

            oSection.CellValue(1, 3) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NDF).ComponentMetricUnit
            oSection.CellValue(2, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_NDF, msNutDecimalFormat)

            oSection.CellValue(1, 4) = LanriVex.cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).ComponentName & Space(1) & LanriVex.cChemicalComponent.FAT_ChemicalComponents(cChemicalCompEnum.FAT_EE).ComponentMetricUnit
            oSection.CellValue(2, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).FAT_EE, msNutDecimalFormat)

            oSection.CellValue(1, 5) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_ASH).ComponentMetricUnit
            oSection.CellValue(2, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_ASH, msNutDecimalFormat)

            oSection.CellValue(1, 6) = LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).ComponentName & Space(1) & LanriVex.cChemicalComponent.PROTINE_ChemicalComponents(cChemicalCompEnum.Protine_SP).ComponentMetricUnit
            oSection.CellValue(2, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Protine_SP, msNutDecimalFormat)

            oSection.CellValue(1, 7) = LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lignin_DM).ComponentName & Space(1) & LanriVex.cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Lignin_DM).ComponentMetricUnit
            oSection.CellValue(2, 7) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).CHO_Lignin_DM, msNutDecimalFormat)

            oSection.CellValue(1, 8) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Calcium).ComponentMetricUnit
            oSection.CellValue(2, 8) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Calcium, msNutDecimalFormat)

            oSection.CellValue(1, 9) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Phosphorus).ComponentMetricUnit
            oSection.CellValue(2, 9) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Phosphorus, msNutDecimalFormat)

            oSection.CellValue(1, 10) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Magnesium).ComponentMetricUnit
            oSection.CellValue(2, 10) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Magnesium, msNutDecimalFormat)

            oSection.CellValue(1, 11) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Potassium).ComponentMetricUnit
            oSection.CellValue(2, 11) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Potassium, msNutDecimalFormat)

            oSection.CellValue(1, 12) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sulfur).ComponentMetricUnit
            oSection.CellValue(2, 12) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Sulfur, msNutDecimalFormat)

            oSection.CellValue(1, 13) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Sodium).ComponentMetricUnit
            oSection.CellValue(2, 13) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Sodium, msNutDecimalFormat)

            oSection.CellValue(1, 14) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Chlorine).ComponentMetricUnit
            oSection.CellValue(2, 14) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Chlorine, msNutDecimalFormat)


            'Column 4
            oSection.CellValue(4, 1) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iron).ComponentMetricUnit
            ' The second pair, in cells 4 and 5, holds seven minerals in rows 1 to 7, followed by
            ' Vitamin_A, Vitamin_D and Vitamin_E in rows 8 to 10.
            oSection.CellValue(5, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Iron, msNutDecimalFormat)

            oSection.CellValue(4, 2) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Zinc).ComponentMetricUnit
            oSection.CellValue(5, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Zinc, msNutDecimalFormat)

            oSection.CellValue(4, 3) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Copper).ComponentMetricUnit
            oSection.CellValue(5, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Copper, msNutDecimalFormat)

            oSection.CellValue(4, 4) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Manganese).ComponentMetricUnit
            oSection.CellValue(5, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Manganese, msNutDecimalFormat)

            oSection.CellValue(4, 5) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Selenium).ComponentMetricUnit
            oSection.CellValue(5, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Selenium, msNutDecimalFormat)

            oSection.CellValue(4, 6) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Cobolt).ComponentMetricUnit
            oSection.CellValue(5, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Cobolt, msNutDecimalFormat)

            oSection.CellValue(4, 7) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.Mineral_Iodine).ComponentMetricUnit
            oSection.CellValue(5, 7) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Mineral_Iodine, msNutDecimalFormat)

            oSection.CellValue(4, 8) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_A).ComponentMetricUnit
            oSection.CellValue(5, 8) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_A, msNutDecimalFormat)

            oSection.CellValue(4, 9) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_D).ComponentMetricUnit
            oSection.CellValue(5, 9) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_D, msNutDecimalFormat)

            oSection.CellValue(4, 10) = LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentName & Space(1) & LanriVex.cChemicalComponent.VITAMINES_ChemicalComponents(cChemicalCompEnum.Vit_Vitamin_E).ComponentMetricUnit
            oSection.CellValue(5, 10) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).Vit_Vitamin_E, msNutDecimalFormat)

            ' The third pair, in cells 7 and 8, lists fourteen additive entries in rows 1 to 14.
            oSection.CellValue(7, 1) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Monensin).ComponentMetricUnit
            oSection.CellValue(8, 1) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Monensin, msNutDecimalFormat)

            oSection.CellValue(7, 2) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Lasalocid).ComponentMetricUnit
            oSection.CellValue(8, 2) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Lasalocid, msNutDecimalFormat)

            oSection.CellValue(7, 3) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Decoquinate).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Decoquinate).ComponentMetricUnit
            oSection.CellValue(8, 3) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Decoquinate, msNutDecimalFormat)

            oSection.CellValue(7, 4) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Yeast).ComponentMetricUnit
            oSection.CellValue(8, 4) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Yeast, msNutDecimalFormat)

            oSection.CellValue(7, 5) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Beta_Agonist).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Beta_Agonist).ComponentMetricUnit
            oSection.CellValue(8, 5) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Beta_Agonist, msNutDecimalFormat)

            oSection.CellValue(7, 6) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Virginiamycin).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Virginiamycin).ComponentMetricUnit
            oSection.CellValue(8, 6) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Virginiamycin, msNutDecimalFormat)

            oSection.CellValue(7, 7) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Aureomycin).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Aureomycin).ComponentMetricUnit
            oSection.CellValue(8, 7) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Aureomycin, msNutDecimalFormat)

            oSection.CellValue(7, 8) = LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Chlortetracycline).ComponentName & Space(1) & LanriVex.cChemicalComponent.MINERAL_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Chlortetracycline).ComponentMetricUnit
            oSection.CellValue(8, 8) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Chlortetracycline, msNutDecimalFormat)

            oSection.CellValue(7, 9) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Oxytetracycline).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Oxytetracycline).ComponentMetricUnit
            oSection.CellValue(8, 9) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Oxytetracycline, msNutDecimalFormat)

            oSection.CellValue(7, 10) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Salinomycin).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Salinomycin).ComponentMetricUnit
            oSection.CellValue(8, 10) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Salinomycin, msNutDecimalFormat)

            oSection.CellValue(7, 11) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Zinc_Bacitracin).ComponentMetricUnit
            oSection.CellValue(8, 11) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Zinc_Bacitracin, msNutDecimalFormat)

            oSection.CellValue(7, 12) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Enzymes).ComponentMetricUnit
            oSection.CellValue(8, 12) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Enzymes, msNutDecimalFormat)

            oSection.CellValue(7, 13) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Toxin_Binders).ComponentMetricUnit
            oSection.CellValue(8, 13) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Toxin_Binders, msNutDecimalFormat)

            oSection.CellValue(7, 14) = LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Flavor).ComponentName & Space(1) & LanriVex.cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Flavor).ComponentMetricUnit
            oSection.CellValue(8, 14) = Format(moMasterComposite.CompositeChemicalComponent_DM(iCompIndex).ADDITIVES_Flavor, msNutDecimalFormat)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Labels the six FeedDetails columns for the active unit system. Only the two amount headers
    ''' change between metric and English. The percentage headers are the same in both.
    ''' </summary>
    Private Sub SetColumnsName()
        Try
            moReport.CurrentSection.Columns(0).HeaderText = GetLangString(550) 'Composite
            moReport.CurrentSection.Columns(1).HeaderText = GetLangString(9) 'Feed
            If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label Then

                moReport.CurrentSection.Columns(2).HeaderText = GetLangString(364) 'Amount
                moReport.CurrentSection.Columns(4).HeaderText = GetLangString(363) ' Percentage
                moReport.CurrentSection.Columns(3).HeaderText = GetLangString(365) 'Amount as Fed
                moReport.CurrentSection.Columns(5).HeaderText = GetLangString(362) 'Percentage
                ' Besides the report headers, this updates the form's weight unit label, so the
                ' label follows the unit system each time a feed section is written.
                lblTotalWt.Text = "(" & GetLangString(368) & ")" 'kgs
            Else

                lblTotalWt.Text = "(" & GetLangString(370) & ")" 'Tons

                moReport.CurrentSection.Columns(2).HeaderText = GetLangString(367) 'Amount
                moReport.CurrentSection.Columns(4).HeaderText = GetLangString(363) ' Percentage
                moReport.CurrentSection.Columns(3).HeaderText = GetLangString(366) 'Amount as Fed
                moReport.CurrentSection.Columns(5).HeaderText = GetLangString(362) 'Percentage
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Assignments here raise the change handlers of numTotalWeight and cboMill when the value
    ''' actually changes. The defaults can therefore trigger a recalculation or, from the main menu,
    ''' a fresh moMasterComposite.
    ''' </summary>
    Private Sub SetDefaultValues()
        Try
            ' The default batch weight comes from the program settings. It becomes the as-fed
            ' total used in recalculation and in the feed total row.
            numTotalWeight.Value = cProgramSettings.DefaultBatchWeight
            chkCompositeFeeds.Checked = True
            ' FillMills set miDefaultMillIndex during this Load. The mill combo must already hold
            ' that many items for the index to be accepted.
            cboMill.SelectedIndex = miDefaultMillIndex
            chkNutrients.Checked = True
            ' Index 2 is the "2" item, so reports default to two decimal places.
            cboNoOfDecimals.SelectedIndex = 2
            ' When the caller supplies the composite, the selection group is disabled so the user
            ' cannot replace it with another selection.
            If muLocationOfReport = mGlobal.ReportLocation.FromCompositeMaintenance Then
                grpCompositeSelection.Enabled = False
            Else
                grpCompositeSelection.Enabled = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub
    ' Function used to add mill codes from mill table
    Private Function FillMills() As Boolean
        ' Loads mills with GetMills(True) and adds each MillID in loop order, so a mill's combo
        ' index equals its loop index.
        Dim oMill As LanriVex.cMill = Nothing
        Dim bInError As Boolean = False
        Dim i As Integer = 0
        Dim bAddCompositeCodeTocombo As Boolean = True
        Try
            ' Items are cleared first so that repeated calls do not duplicate mills.
            If Not cboMill Is Nothing Then
                cboMill.Items.Clear()
            Else
                bAddCompositeCodeTocombo = False
            End If
            oMill = New LanriVex.cMill()
            If oMill.GetMills(True) Then
                For i = 0 To oMill.NoOfMills - 1
                    ' A later default flag overwrites an earlier one, so the last mill flagged as
                    ' default is the one selected.
                    If oMill.IsMillSetAsDefault(i) = True Then
                        miDefaultMillIndex = i
                    End If

                    If bAddCompositeCodeTocombo = True Then
                        cboMill.Items.Add(oMill.MillID(i))
                    End If
                Next
                bInError = True
            End If
        Catch ex As Exception
            bInError = True
            moException.HandleException(ex)

        Finally
            FillMills = bInError
        End Try
    End Function

    ''' <summary>
    ''' Prints without showing. It clears mbShowReport before GenerateReport reads it, and calls
    ''' PrintReport only when GenerateReport returned True.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim bFunctionReturnValue As Boolean = False
        Try
            mbShowReport = False
            moReport.ViewReport = False
            If Not moMasterComposite Is Nothing Then
                ' The caller's composite is reported as already calculated. The main-menu path
                ' first reloads the selected composites into the current master.
                If muLocationOfReport = mGlobal.ReportLocation.FromCompositeMaintenance Then
                    bFunctionReturnValue = Me.GenerateReport
                Else
                    If Not moCompDataToGet Is Nothing Then
                        If moCompDataToGet.Rows.Count > 0 Then
                            mbReportGenerated = False
                            ' The batch weight, selection table and report flag are all set on the
                            ' master before GetComposites(False) runs.
                            moMasterComposite.TotalCompositeAmount_FED = numTotalWeight.Value
                            moMasterComposite.CompositeDataToGetComposites = moCompDataToGet
                            moMasterComposite.DocalculationForReport = True
                            moMasterComposite.GetComposites(False)
                            ' Unlike btnShowReport_Click, this path keeps the existing
                            ' moMasterComposite object rather than creating a new one.
                            bFunctionReturnValue = Me.GenerateReport
                        Else
                            MessageBox.Show(GetLangString(461), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show(GetLangString(461), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If
            End If
            ' PrintReport is called on the report object GenerateReport has just created and
            ' ended.
            If bFunctionReturnValue Then
                moReport.PrintReport()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form on Escape. The form receives KeyUp while a child control has focus only when
    ''' its KeyPreview is on.
    ''' </summary>
    Private Sub frmCompositeAnalysisRpt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' To check for Escape Key pressed
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shows the report. It sets mbShowReport before generating and does not use the Boolean
    ''' result, since exceptions are already reported inside GenerateReport.
    ''' </summary>
    Private Sub btnShowReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowReport.Click
        Try
            mbShowReport = True
            If muLocationOfReport = mGlobal.ReportLocation.FromCompositeMaintenance Then
                Me.GenerateReport()
            Else
                ' From the main menu, moMasterComposite is non-Nothing once a mill change or
                ' btnSelectComposite_Click has created it. Otherwise the click does nothing.
                If Not moMasterComposite Is Nothing Then
                    'vb1-36
                    If Not moCompDataToGet Is Nothing Then
                        If moCompDataToGet.Rows.Count > 0 Then

                            ' A new master is built on every Show, so results from an earlier run
                            ' or weight change are dropped. GetComposites then works from the
                            ' current selection and batch weight.
                            moMasterComposite = New cComposite_Master()

                            moMasterComposite.DocalculationForReport = True
                            moMasterComposite.TotalCompositeAmount_FED = numTotalWeight.Value
                            moMasterComposite.CompositeDataToGetComposites = moCompDataToGet
                            moMasterComposite.GetComposites(False)
                            Me.GenerateReport()
                        Else
                            MessageBox.Show(GetLangString(461), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show(GetLangString(461), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the new batch weight into the master and recalculates it. This also runs when
    ''' SetDefaultValues sets the default weight, provided a master already exists by then.
    ''' </summary>
    Private Sub numTotalWeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTotalWeight.ValueChanged
        If Not moMasterComposite Is Nothing Then
            moMasterComposite.TotalCompositeAmount_FED = numTotalWeight.Value
            ' Conversion and component calculation run once in each mode, and the AsDM pass runs
            ' last, so the master is left in AsDM mode. The AsFed pass sets the mode after
            ' DoConversion, while the AsDM pass sets it before.
            moMasterComposite.DoConversion(cComposite_Master.CalculationAsPer.AsFed)  'amta1-11
            moMasterComposite.CalculationMode = cComposite_Master.CalculationAsPer.AsFed 'amta1-11
            moMasterComposite.CalculateChemicalComponents() 'amta1-11
            moMasterComposite.CalculationMode = cComposite_Master.CalculationAsPer.AsDM  'amta1-11
            moMasterComposite.DoConversion(cComposite_Master.CalculationAsPer.AsDM)  ' amta1-11
            moMasterComposite.CalculateChemicalComponents() 'amta1-11
        End If
    End Sub

    ''' <summary>
    ''' Starts a fresh selection. A new master and a new selection table replace the old ones, then
    ''' the lookup fills the table with the rows the user picks.
    ''' </summary>
    Private Sub btnSelectComposite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectComposite.Click
        Dim oDSet As DataSet = Nothing
        Dim oLookup As cLookup = Nothing
        Dim oDRow As DataRow = Nothing

        Try
            moMasterComposite = New cComposite_Master()
            ' The selection table comes from the master's GetCloneTableForComposite. Both buttons
            ' later pass the same table to a master through CompositeDataToGetComposites.
            moCompDataToGet = moMasterComposite.GetCloneTableForComposite
            ' The mill text from cboMill is assigned to the master before the lookup dataset is
            ' requested.
            moMasterComposite.MillIDToGetComposites = cboMill.Text
            oDSet = moMasterComposite.GetCompositeLookupDataset
            If Not oDSet Is Nothing Then
                If oDSet.Tables(0).Rows.Count > 0 Then
                    oLookup = New cLookup()
                    With oLookup
                        ' Multi-select allows several composites to be picked in one lookup.
                        .AllowMultiSelect = True
                        .Caption = GetLangString(436) 'Select Transaction
                        .DataSet = oDSet
                        .ShowSortingOptions = False
                        .FormIcon = Me
                        .ShowSortedColumnLabel = True
                        .ShowLookup()
                        ' If the user picks nothing, the table stays empty, and the next Show or
                        ' Print shows message 461.
                        If Not .SelectedDataSet Is Nothing Then
                            For Each oSelectedRow As DataRow In .SelectedDataSet.Tables(0).Rows
                                oDRow = moCompDataToGet.NewRow
                                ' Column 0 copies straight across, but lookup columns 1 and 2 land
                                ' in table columns 2 and 1. The two columns are therefore swapped
                                ' relative to the lookup's order.
                                oDRow.Item(0) = oSelectedRow.Item(0)
                                oDRow.Item(1) = oSelectedRow.Item(2)
                                oDRow.Item(2) = oSelectedRow.Item(1)
                                moCompDataToGet.Rows.Add(oDRow)
                            Next
                        End If
                    End With
                Else
                    ' Message 417 appears when the lookup dataset is Nothing or its first table
                    ' has no rows.
                    MessageBox.Show(GetLangString(417), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(GetLangString(417), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oDSet = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors each status text from the report engine into the status strip. Refresh repaints it
    ''' at once because generation runs synchronously from a button click, so the strip would
    ''' otherwise not update until generation finishes.
    ''' </summary>
    Private Sub moReport_ShowStatus(ByVal sStatus As String) Handles moReport.ShowStatus
        lblStatus.Text = sStatus
        oStatusStrip.Refresh()
    End Sub


    ''' <summary>
    ''' From the main menu, a mill change discards the master and empties the selection, because the
    ''' chosen composites belong to the previous mill. This also runs when SetDefaultValues selects
    ''' the default mill at Load, giving that path a master before any selection is made.
    ''' </summary>
    Private Sub cboMill_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMill.SelectedIndexChanged
        If muLocationOfReport = mGlobal.ReportLocation.FromMainMenu Then
            moMasterComposite = New cComposite_Master()
            If Not moCompDataToGet Is Nothing Then
                If moCompDataToGet.Rows.Count > 0 Then
                    moCompDataToGet.Rows.Clear()
                End If
            End If
        End If
    End Sub

#End Region

End Class
