' Drives the composite form's save, load and display work: it validates the feed grid, saves the
' composite through moMasterComposites, fills the password combo, picks the default mill and
' copies one composite's nutrient values into the output grid. State is shared through form
' fields. moMasterComposites holds the loaded composites and miCompIndex selects the current one.
' mbDataloading makes the output-view radio handlers skip their work while the form is being
' filled. moFeedPasswordLabels maps password labels to passwords. The Load handler fixes the setup
' order: grid columns and lists come first, then captions, then the default mill, then the default
' status.
Imports PriroZoNet.cExceptionHandler
Imports PriroZoNet.cGlobalGen
Imports ZenroMex.cFileImportToDS_General.enuSSImportExportFileType
Imports ZenroMex.cFileImportCommonFunctions
Imports ZenroMex.cFileImportToDS_General
Imports LanriVex
Imports Newtonsoft.Json
Imports ZenroMex
Imports System.Management

Partial Public Class frmComposites
    Inherits System.Windows.Forms.Form

#Region "Private Sub"

    ''' <summary>
    ''' Copies the DM-basis chemical component of composite iCompIndex into two columns of
    ''' grdOutput. Column 2 gets macro values in rows 0–13 and column 5 gets minerals, vitamins,
    ''' additives and other values in rows 0–68, so the grid needs at least 69 rows. Any error, such
    ''' as a missing row, goes to the exception handler and leaves the grid partly filled.
    ''' </summary>
    Private Sub FillOutputValues(ByVal iCompIndex As Integer)
        Try
            ' An empty grid is built by FillOutput first, so the fixed row indexes below exist.
            If grdOutput.RowCount = 0 Then
                FillOutput()
            End If
            Dim objFeedChemicalComponent As cFeedChemicalComponent = moMasterComposites.CompositeChemicalComponent_DM(iCompIndex)
            With objFeedChemicalComponent
                grdOutput.Rows(0).Cells(msOutPut_Col2).Value = .General_DM
                grdOutput.Rows(1).Cells(msOutPut_Col2).Value = .General_Forage
                grdOutput.Rows(2).Cells(msOutPut_Col2).Value = .Protine_CP
                grdOutput.Rows(3).Cells(msOutPut_Col2).Value = .Protine_SP
                grdOutput.Rows(4).Cells(msOutPut_Col2).Value = .CHO_ADF
                grdOutput.Rows(5).Cells(msOutPut_Col2).Value = .CHO_NDF
                grdOutput.Rows(6).Cells(msOutPut_Col2).Value = .CHO_peNDF
                grdOutput.Rows(7).Cells(msOutPut_Col2).Value = .CHO_Lignin_DM
                grdOutput.Rows(8).Cells(msOutPut_Col2).Value = .CHO_Sugar
                grdOutput.Rows(9).Cells(msOutPut_Col2).Value = .CHO_Starch
                grdOutput.Rows(10).Cells(msOutPut_Col2).Value = .FAT_EE
                grdOutput.Rows(11).Cells(msOutPut_Col2).Value = .CHO_ASH
                ' Row 12 is the one macro row not taken from the chemical component; it shows the
                ' composite price stored on the master object.
                grdOutput.Rows(12).Cells(msOutPut_Col2).Value = moMasterComposites.CompositePrice(miCompIndex)
                grdOutput.Rows(13).Cells(msOutPut_Col2).Value = .General_CP_NPN

                ' Column 5 repeats DM in row 0 and then lists 68 more values, so its rows run well
                ' past the 14 used in column 2.
                grdOutput.Rows(0).Cells(msOutPut_Col5).Value = .General_DM
                grdOutput.Rows(1).Cells(msOutPut_Col5).Value = .Mineral_Calcium
                grdOutput.Rows(2).Cells(msOutPut_Col5).Value = .Mineral_Phosphorus
                grdOutput.Rows(3).Cells(msOutPut_Col5).Value = .Mineral_Magnesium
                grdOutput.Rows(4).Cells(msOutPut_Col5).Value = .Mineral_Potassium
                grdOutput.Rows(5).Cells(msOutPut_Col5).Value = .Mineral_Sulfur
                grdOutput.Rows(6).Cells(msOutPut_Col5).Value = .Mineral_Sodium
                grdOutput.Rows(7).Cells(msOutPut_Col5).Value = .Mineral_Chlorine
                grdOutput.Rows(8).Cells(msOutPut_Col5).Value = .Mineral_Iron
                grdOutput.Rows(9).Cells(msOutPut_Col5).Value = .Mineral_Zinc
                grdOutput.Rows(10).Cells(msOutPut_Col5).Value = .Mineral_Cobolt
                grdOutput.Rows(11).Cells(msOutPut_Col5).Value = .Mineral_Manganese
                grdOutput.Rows(12).Cells(msOutPut_Col5).Value = .Mineral_Selenium
                grdOutput.Rows(13).Cells(msOutPut_Col5).Value = .Mineral_Copper
                grdOutput.Rows(14).Cells(msOutPut_Col5).Value = .Mineral_Iodine
                grdOutput.Rows(15).Cells(msOutPut_Col5).Value = .Vit_Vitamin_A
                grdOutput.Rows(16).Cells(msOutPut_Col5).Value = .Vit_Vitamin_D
                grdOutput.Rows(17).Cells(msOutPut_Col5).Value = .Vit_Vitamin_E
                grdOutput.Rows(18).Cells(msOutPut_Col5).Value = .Vit_Niacin
                grdOutput.Rows(19).Cells(msOutPut_Col5).Value = .Vit_Biotin
                grdOutput.Rows(20).Cells(msOutPut_Col5).Value = .Vit_Choline
                grdOutput.Rows(21).Cells(msOutPut_Col5).Value = .Vit_Chromium
                grdOutput.Rows(22).Cells(msOutPut_Col5).Value = .Vit_Menadione
                grdOutput.Rows(23).Cells(msOutPut_Col5).Value = .Vit_Vit_C
                grdOutput.Rows(24).Cells(msOutPut_Col5).Value = .Vit_Riboflavin
                grdOutput.Rows(25).Cells(msOutPut_Col5).Value = .Vit_PantothenicAcid
                grdOutput.Rows(26).Cells(msOutPut_Col5).Value = .Vit_Pyridoxine
                grdOutput.Rows(27).Cells(msOutPut_Col5).Value = .Vit_FolicAcid
                grdOutput.Rows(28).Cells(msOutPut_Col5).Value = .Vit_Vit_B12
                grdOutput.Rows(29).Cells(msOutPut_Col5).Value = .ADDITIVES_Monensin
                grdOutput.Rows(30).Cells(msOutPut_Col5).Value = .ADDITIVES_Lasalocid
                grdOutput.Rows(31).Cells(msOutPut_Col5).Value = .ADDITIVES_Decoquinate
                grdOutput.Rows(32).Cells(msOutPut_Col5).Value = .ADDITIVES_Yeast
                grdOutput.Rows(33).Cells(msOutPut_Col5).Value = .ADDITIVES_Beta_Agonist
                grdOutput.Rows(34).Cells(msOutPut_Col5).Value = .ADDITIVES_Virginiamycin
                grdOutput.Rows(35).Cells(msOutPut_Col5).Value = .ADDITIVES_Aureomycin
                grdOutput.Rows(36).Cells(msOutPut_Col5).Value = .ADDITIVES_Chlortetracycline
                grdOutput.Rows(37).Cells(msOutPut_Col5).Value = .ADDITIVES_Oxytetracycline
                grdOutput.Rows(38).Cells(msOutPut_Col5).Value = .ADDITIVES_Salinomycin
                grdOutput.Rows(39).Cells(msOutPut_Col5).Value = .ADDITIVES_Zinc_Bacitracin
                grdOutput.Rows(40).Cells(msOutPut_Col5).Value = .ADDITIVES_Enzymes
                grdOutput.Rows(41).Cells(msOutPut_Col5).Value = .ADDITIVES_Toxin_Binders
                grdOutput.Rows(42).Cells(msOutPut_Col5).Value = .ADDITIVES_Flavor
                grdOutput.Rows(43).Cells(msOutPut_Col5).Value = .ADDITIVES_BMD
                grdOutput.Rows(44).Cells(msOutPut_Col5).Value = .ADDITIVES_Sulfamethazine
                grdOutput.Rows(45).Cells(msOutPut_Col5).Value = .ADDITIVES_Laidlomycin
                grdOutput.Rows(46).Cells(msOutPut_Col5).Value = .ADDITIVES_Poloxalene
                grdOutput.Rows(47).Cells(msOutPut_Col5).Value = .ADDITIVES_Ractopamine
                grdOutput.Rows(48).Cells(msOutPut_Col5).Value = .ADDITIVES_Bambermycin
                grdOutput.Rows(49).Cells(msOutPut_Col5).Value = .Vit_Carotene
                grdOutput.Rows(50).Cells(msOutPut_Col5).Value = .ADDITIVES_Clarifly
                grdOutput.Rows(51).Cells(msOutPut_Col5).Value = .ADDITIVES_Altosid
                grdOutput.Rows(52).Cells(msOutPut_Col5).Value = .ADDITIVES_MGA
                grdOutput.Rows(53).Cells(msOutPut_Col5).Value = .ADDITIVES_Neomycin_Base
                grdOutput.Rows(54).Cells(msOutPut_Col5).Value = .ADDITIVES_Rabon
                grdOutput.Rows(55).Cells(msOutPut_Col5).Value = .ADDITIVES_Tilmicosin
                grdOutput.Rows(56).Cells(msOutPut_Col5).Value = .ADDITIVES_Zilpaterol
                grdOutput.Rows(57).Cells(msOutPut_Col5).Value = .FAT_DHA
                grdOutput.Rows(58).Cells(msOutPut_Col5).Value = .ADDITIVES_EDDI
                grdOutput.Rows(59).Cells(msOutPut_Col5).Value = .FAT_EPA
                grdOutput.Rows(60).Cells(msOutPut_Col5).Value = .ADDITIVES_Fenbendazole
                grdOutput.Rows(61).Cells(msOutPut_Col5).Value = .General_Gosypol
                grdOutput.Rows(62).Cells(msOutPut_Col5).Value = .Mineral_Molybdenum
                grdOutput.Rows(63).Cells(msOutPut_Col5).Value = .ADDITIVES_Rumatel
                grdOutput.Rows(64).Cells(msOutPut_Col5).Value = .General_Salt
                grdOutput.Rows(65).Cells(msOutPut_Col5).Value = .Vit_Thiamine
                grdOutput.Rows(66).Cells(msOutPut_Col5).Value = .Mycotoxin_Zearalenone
                grdOutput.Rows(67).Cells(msOutPut_Col5).Value = .ADDITIVES_Amprolium
                grdOutput.Rows(68).Cells(msOutPut_Col5).Value = .Vit_Beta_Carotene


            End With
            ' The separator column is painted black after ApplyColorSettings, so the colour scheme
            ' cannot overwrite it.
            ApplyColorSettings(grdOutput)
            grdOutput.Columns(msOutPut_Col3).DefaultCellStyle.BackColor = Color.Black
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds cboPassword and moFeedPasswordLabels from cPasswordLabel. The table has a label
    ''' column named by msFeedPWD first and a "Password" column second; the two lookup functions
    ''' below depend on that order. It returns True only when GetPasswordLabels succeeds and no
    ''' exception occurs.
    ''' </summary>
    Private Function FillFeedPassword() As Boolean
        Dim bOK As Boolean = False
        Dim oLabel As LanriVex.cPasswordLabel = Nothing
        Dim iCounter As Integer = 0
        Dim dDataRow As DataRow = Nothing
        Try
            With cboPassword
                .Items.Clear()
            End With
            moFeedPasswordLabels = New DataTable
            oLabel = New LanriVex.cPasswordLabel
            If oLabel.GetPasswordLabels(True) = True Then
                moFeedPasswordLabels.Columns.Add(msFeedPWD)
                moFeedPasswordLabels.Columns.Add("Password")
                ' Each label/password pair becomes one table row, and only the label goes into the
                ' combo. For example, 3 stored labels give 3 combo items and 3 table rows before
                ' the blank row below.
                For iCounter = 0 To oLabel.NoOfPasswordLabels - 1
                    dDataRow = moFeedPasswordLabels.NewRow
                    dDataRow(msFeedPWD) = oLabel.PasswordLabel(iCounter)
                    dDataRow("Password") = oLabel.Password(iCounter)
                    moFeedPasswordLabels.Rows.Add(dDataRow)
                    cboPassword.Items.Add(oLabel.PasswordLabel(iCounter))
                Next
                ' An extra row with an empty label and an empty password is added to the table but
                ' not to the combo. An empty password therefore maps back to an empty label
                ' instead of finding no row.
                dDataRow = moFeedPasswordLabels.NewRow
                dDataRow(msFeedPWD) = ""
                dDataRow("Password") = ""
                moFeedPasswordLabels.Rows.Add(dDataRow)
                bOK = True
            Else
            End If
        Catch ex As Exception
            bOK = False
            moException.HandleException(ex)
        Finally
            oLabel = Nothing
            ' The result is assigned in Finally, so the function returns False both when the label
            ' load reports failure and when an exception is handled.
            FillFeedPassword = bOK
        End Try
    End Function

    ''' <summary>
    ''' Finds the row whose PWD column equals the combo text, with the text quoted through
    ''' QuotedString for the Select expression. It returns that row's second column, which is the
    ''' password column in FillFeedPassword's layout. If nothing matches or the lookup throws, it
    ''' returns an empty string.
    ''' </summary>
    Private Function GetFeedPassword() As String
        Dim sFilter As String = ""
        Dim aFilters() As DataRow
        Dim sReturnValue As String = ""
        Try
            sFilter = "PWD=" & moGlobalGen.QuotedString(cboPassword.Text, False)
            aFilters = moFeedPasswordLabels.Select(sFilter)
            If aFilters.Length > 0 Then
                sReturnValue = aFilters(0)(1)
            End If
        Catch ex As Exception
            sReturnValue = ""
            moException.HandleException(ex)
        Finally
            GetFeedPassword = sReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Does the reverse lookup of GetFeedPassword: it filters on the Password column and returns
    ''' the first matching row's first column, the label. With sPassword empty, the blank row added
    ''' by FillFeedPassword matches and an empty label comes back. An unknown password or an error
    ''' also gives an empty string.
    ''' </summary>
    Private Function GetFeedPasswordLabel(ByVal sPassword As String) As String
        Dim sFilter As String = ""
        Dim aFilters() As DataRow
        Dim sReturnValue As String = ""
        Try
            sFilter = "Password=" & moGlobalGen.QuotedString(sPassword, False)
            aFilters = moFeedPasswordLabels.Select(sFilter)
            If aFilters.Length > 0 Then
                sReturnValue = aFilters(0)(0)
            End If
        Catch ex As Exception
            sReturnValue = ""
            moException.HandleException(ex)
        Finally
            GetFeedPasswordLabel = sReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Checks the form before a save. It needs feed rows beyond the grid's two trailing rows and a
    ''' composite name. When those checks leave the result True, it also needs at least one feed
    ''' with a non-zero amount in the column for the current display basis. Each failed check shows
    ''' its own localized message.
    ''' </summary>
    Private Function ValidateData() As Boolean
        ValidateData = True
        Dim lCount As Integer = 0
        Dim sCheckCol As String = ""
        Try
            If grdFeedDetails.RowCount <= 2 Then
                MessageBox.Show(GetLangString(544), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ValidateData = False
            Else
                ValidateData = True
            End If
            If txtComposite.Text.Trim = "" Then
                MessageBox.Show(GetLangString(580), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ValidateData = False
            Else
                ValidateData = True
            End If
            If ValidateData Then
                ' Amounts are checked in the DM column when the As-DM option is selected, and in
                ' the as-fed column otherwise.
                If optAsDM.Checked Then
                    sCheckCol = msGridCol_DMFeedAmount
                Else
                    sCheckCol = msGridCol_FEDFeedAmount
                End If
                'Check amount is entered 
                ValidateData = False
                ' The last two grid rows are excluded from the scan. With RowCount 5, only rows 0
                ' to 2 are checked, and the first non-zero amount ends the loop with True.
                For lCount = 0 To grdFeedDetails.RowCount - 3

                    If moGlobalGen.CSng1(Convert.ToString(grdFeedDetails.Rows(lCount).Cells(sCheckCol).Value)) <> 0 Then
                        ValidateData = True
                        Exit For
                    End If

                Next
                If ValidateData = False Then
                    MessageBox.Show(GetLangString(554), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            ValidateData = False
            moException.HandleException(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Saves the current composite. It returns False when validation fails, when AssignDataToObject
    ''' fails, when SaveComposites fails or when an exception is handled. In As-DM mode a new
    ''' composite is recalculated and its price is converted to an as-fed price before the data is
    ''' assigned. In as-fed mode the price text is stored as typed.
    ''' </summary>
    Private Function SaveComposite() As Boolean
        SaveComposite = False
        Try
            If ValidateData() Then
                If optAsDM.Checked = True Then
                    ' For a new composite entered on a DM basis, percentages are calculated in DM
                    ' mode, converted to the as-fed basis and the chemical components are
                    ' recalculated, in that order, before any values are assigned.
                    If mbNewComposite Then
                        moMasterComposites.CalculationMode = cComposite_Master.CalculationAsPer.AsDM
                        moMasterComposites.CalculatePercentValues(miCompIndex)
                        moMasterComposites.DoConversion(cComposite_Master.CalculationAsPer.AsFed)
                        moMasterComposites.CalculateChemicalComponents()
                        Dim sngCompositeDM As Single
                        sngCompositeDM = moMasterComposites.CompositeChemicalComponent_DM(miCompIndex).General_DM
                    End If
                    If chkEditPrice.Checked Then
                        ' A hand-edited price is typed on the DM basis, so it is converted to
                        ' as-fed before it is stored.
                        moMasterComposites.CompositePrice(miCompIndex) = ConvertPriceToAsFed(moGlobalGen.CSng1(txtPrice.Text))
                    Else
                        ' Without a hand-edited price, the price is read from the grid row just
                        ' after the feeds. With 3 feeds in the composite that is row 4, and the
                        ' value is formatted with msNumber_Fromat.
                        moMasterComposites.CompositePrice(miCompIndex) = Format(grdFeedDetails.Rows(moMasterComposites.NoOfFeedsInComposites(miCompIndex) + 1).Cells(msGridCol_FeedPrice).Value, msNumber_Fromat)
                    End If
                    SaveComposite = AssignDataToObject(True, True)
                Else
                    moMasterComposites.CompositePrice(miCompIndex) = moGlobalGen.CSng1(txtPrice.Text)
                    SaveComposite = AssignDataToObject(False, True)
                End If
12:             If SaveComposite Then
                    ' The master object is written only after the form data has been assigned to
                    ' it; a failure there shows the object's own ErrorMessage.
                    SaveComposite = moMasterComposites.SaveComposites()
                    If SaveComposite Then


                        ' mbDataloading stays True while the controls are reset, so handlers that
                        ' check it, such as the output-view options, do nothing during this
                        ' refresh.
                        mbDataloading = True
                        mbNewComposite = False

                        EnableDisableControls(True)

                        SetMenuStatus(True, True, True, True, True, True)
                        chkSetAmount.Checked = False
                        ' The composite details are reloaded only when the mill in cboMill matches
                        ' miCurrentMillID.
                        If miCurrentMillID = cboMill.Text Then
                            AssignCompositeDetailsOnNevigation()
                        End If
                        ChangeStatus(False)
                        optAsDM.Enabled = True
                        optDisplayAsFed.Enabled = True
                        mbDataloading = False
                    Else
                        MessageBox.Show(moMasterComposites.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                Else
                    ' This branch runs when AssignDataToObject rejects the form data, so nothing
                    ' was written.
                    MessageBox.Show(GetLangString(423), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Else

            End If
        Catch ex As Exception
            SaveComposite = False
            moException.HandleException(ex)

        End Try
    End Function

    ''' <summary>
    ''' Adds up the feed amounts in all rows except the two trailing rows, using the DM or as-fed
    ''' amount column to match the selected basis.
    ''' </summary>
    Private Sub CalculateTotalBatchWeight()
        Dim lCount As Integer = 0
        Dim sngTotal As Single = 0
        Try
            For lCount = 0 To grdFeedDetails.RowCount - 3
                If optAsDM.Checked Then
                    ' Concatenating with "" turns an empty cell's Nothing value into a string
                    ' before CSng1 converts it.
                    sngTotal += moGlobalGen.CSng1("" & grdFeedDetails.Rows(lCount).Cells(msGridCol_DMFeedAmount).Value)
                Else
                    sngTotal += moGlobalGen.CSng1("" & grdFeedDetails.Rows(lCount).Cells(msGridCol_FEDFeedAmount).Value)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ID of the first mill flagged as default and stores its position in
    ''' miDefaultMillIndex. If no mill is flagged, GetMills fails or an exception is raised, it
    ''' returns an empty string and leaves miDefaultMillIndex unchanged.
    ''' </summary>
    Private Function GetDefaultMill() As String
        Dim lCount As Integer
        Dim sDefaultMill As String = ""
        Try
            Dim oMill As New LanriVex.cMill
            If oMill.GetMills(True) Then
                For lCount = 0 To oMill.NoOfMills - 1
                    If oMill.IsMillSetAsDefault(lCount) Then
                        sDefaultMill = oMill.MillID(lCount)
                        miDefaultMillIndex = lCount
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            sDefaultMill = ""
        Finally
            GetDefaultMill = sDefaultMill
        End Try
    End Function
#End Region

#Region "Form Related Event"

    ''' <summary>
    ''' Asks about unsaved changes only when mbChangesMade is set; otherwise the form closes at
    ''' once.
    ''' </summary>
    Private Sub frmComposites_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim dlgRes As DialogResult
        Try
            If mbChangesMade Then
                dlgRes = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If dlgRes = DialogResult.Yes Then
                    ' Yes closes the form only if the save succeeds. A failed save cancels the
                    ' close so the user's edits are kept.
                    If SaveComposite() Then
                        DestroyCommonObjects()
                    Else
                        e.Cancel = True
                    End If
                ElseIf dlgRes = DialogResult.No Then
                    ' No drops the changes, releases the shared objects and lets the form close.
                    DestroyCommonObjects()
                    e.Cancel = False
                Else
                    ' Cancel keeps the form open with its objects and unsaved changes intact.
                    e.Cancel = True
                End If
            Else
                e.Cancel = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the form in a fixed order. Grid columns are added before rows and column names are
    ''' set, the lists are filled, the captions are loaded, and the default mill is found before
    ''' SetDefaultStatus runs.
    ''' </summary>
    Private Sub frmComposites_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Common objects are created outside the Try block, so they exist before any setup step
        ' can fail and reach the exception handler.
        InitializeCommonObjects()
        Try
            Call SetFormProperties()
            Call AddColumnsToCompositeFeedsGrid()
            Call AddColumnsToMasterFeedGrid()
            Call AddColumnsToOutputGrid()
            Call FillFeedTypes()
            Call FillMills(cboMillForMaster)
            Call FillMills(cboMill)
            Call FillProductTypes()
            Call FillFeedPassword()
            ' FillOutput runs after AddColumnsToOutputGrid, because the output rows need the
            ' columns to be in place first.
            Call FillOutput()
            Call LoadFromLanguageFile()
            Call SetColumnsName()
            msDefaultMill = GetDefaultMill()
            Call SetDefaultStatus()

            ' Key presses in the price box are filtered by CheckNumericInput.
            AddHandler txtPrice.KeyPress, AddressOf Me.CheckNumericInput
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        ' The loading flag is cleared after the Try block, so the option handlers work even if a
        ' setup step threw an error.
        mbDataloading = False
    End Sub

#End Region

#Region "Menu and Navigation Bar"

    ''' <summary>
    ''' Lets the user pick one or more composites of the selected mill from a lookup, then loads
    ''' them into a new master object and shows the first one. The current edit is cancelled first,
    ''' and a new cComposite_Master replaces the previous one, so composites loaded earlier are
    ''' dropped.
    ''' </summary>
    Private Sub btnSelectComposite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectComposite.Click
        Dim dsComposite As DataSet = Nothing
        Dim oLookup As PriroZo.cLookup = Nothing
        Dim dNewRow As DataRow = Nothing
        Try
            ' Cancelling first resets the form before moMasterComposites is replaced.
            Call mnuCancel_Click(sender, e)

            moMasterComposites = New cComposite_Master
            moCompDataToGet = moMasterComposites.GetCloneTableForComposite()
            ' The lookup is limited to composites of the mill in cboMill, with mix-in-mix import
            ' turned off.
            moMasterComposites.MillIDToGetComposites = cboMill.Text
            moMasterComposites.ImportMixInMix = False
            dsComposite = moMasterComposites.GetCompositeLookupDataset()
            If Not dsComposite Is Nothing Then
                If dsComposite.Tables(0).Rows.Count > 0 Then
                    'Show multiselect lookup
                    oLookup = New PriroZo.cLookup()
                    With oLookup
                        .AllowMultiSelect = True
                        .Caption = GetLangString(416)
                        .DataSet = dsComposite
                        .ShowSortingOptions = False
                        .FormIcon = Me
                        .ShowSortedColumnLabel = True
                        If .DataSet.Tables(0).Columns.Count > 0 Then
                            .DataSet.Tables(0).Columns(0).ColumnName = GetLangString(433)
                            .DataSet.Tables(0).Columns(1).ColumnName = GetLangString(462)
                            .DataSet.Tables(0).Columns(2).ColumnName = GetLangString(463)
                        End If
                        .ShowLookup()
                        If Not .SelectedDataSet Is Nothing Then
                            ' Each selected row is copied into the key table with its second and
                            ' third columns swapped: lookup column 2 goes to column 1 and lookup
                            ' column 1 goes to column 2.
                            For Each dCompositeRow As DataRow In .SelectedDataSet.Tables(0).Rows
                                dNewRow = moCompDataToGet.NewRow
                                dNewRow(0) = dCompositeRow(0)
                                dNewRow(1) = dCompositeRow(2)
                                dNewRow(2) = dCompositeRow(1)
                                moCompDataToGet.Rows.Add(dNewRow)
                            Next
                        End If
                    End With
                Else
                    MessageBox.Show(GetLangString(417), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(GetLangString(417), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The composites are loaded only when at least one row was chosen; with no selection
            ' or no composites, the form stays in its cancelled state.
            If moCompDataToGet.Rows.Count > 0 Then
                cboProductTypes.Enabled = True
                chkDisplayNutrientsSpecs.Enabled = True
                ' The total weight from numTotaWeight is set before GetComposites runs, so the
                ' composites load with that as-fed total.
                moMasterComposites.TotalCompositeAmount_FED = numTotaWeight.Value
                moMasterComposites.CompositeDataToGetComposites = moCompDataToGet
                moMasterComposites.GetComposites(False)
                ' The first selected composite becomes the current one before its details are
                ' shown.
                miCompIndex = 0
                ChangeStatus(False)
                AssignCompositeDetailsOnNevigation()
                MakeCompositeAsFeedInVisible()
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Output Grid"

    ''' <summary>
    ''' Shows only the macro nutrient name and value columns, 240 plus 80 pixels wide. The change is
    ''' skipped while mbDataloading is set.
    ''' </summary>
    Private Sub optMacroNutrients_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optMacroNutrients.CheckedChanged
        If mbDataloading = False And optMacroNutrients.Checked = True Then
            grdOutput.Columns(msOutPut_Col1).Visible = True
            grdOutput.Columns(msOutPut_Col2).Visible = True
            grdOutput.Columns(msOutPut_Col3).Visible = False
            grdOutput.Columns(msOutPut_Col4).Visible = False
            grdOutput.Columns(msOutPut_Col5).Visible = False
            grdOutput.Columns(msOutPut_Col1).Width = 240
            grdOutput.Columns(msOutPut_Col2).Width = 80
            grdOutput.Columns(msOutPut_Col3).Width = 0
            grdOutput.Columns(msOutPut_Col4).Width = 0
            grdOutput.Columns(msOutPut_Col5).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Shows all five output columns side by side: 110 + 45 + 10 + 110 + 45 = 320 pixels, the same
    ''' total width as the macro-only view. The narrow middle column is the black separator set in
    ''' FillOutputValues.
    ''' </summary>
    Private Sub optBoth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optBoth.CheckedChanged
        If mbDataloading = False And optBoth.Checked = True Then
            grdOutput.Columns(msOutPut_Col1).Visible = True
            grdOutput.Columns(msOutPut_Col2).Visible = True
            grdOutput.Columns(msOutPut_Col3).Visible = True
            grdOutput.Columns(msOutPut_Col4).Visible = True
            grdOutput.Columns(msOutPut_Col5).Visible = True

            grdOutput.Columns(msOutPut_Col1).Width = 110
            grdOutput.Columns(msOutPut_Col2).Width = 45
            grdOutput.Columns(msOutPut_Col3).Width = 10
            grdOutput.Columns(msOutPut_Col4).Width = 110
            grdOutput.Columns(msOutPut_Col5).Width = 45
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sets the captions of the screen from the language file.
    ''' </summary>
    Private Sub LoadFromLanguageFile()
        Try
            Me.Text = GetLangString(180)
            ' The product type, composite code, composition and mill labels get a leading "* "
            ' before their localized text, and the display-value label gets two spaces instead.
            lblProductType.Text = "* " & GetLangString(1009)
            lblCompCodeToDisplay.Text = "* " & GetLangString(462)
            lblComposition.Text = "* " & GetLangString(433)
            lblSelectMill.Text = "* " & GetLangString(1010)
            optDisplayAsFed.Text = GetLangString(1011)
            optAsDM.Text = GetLangString(397)
            lblDisplayValue.Text = "  " & GetLangString(1012)
            chkSetAmount.Text = GetLangString(1013)
            chkEditPrice.Text = GetLangString(1014)
            chkIsLocked.Text = GetLangString(1015)
            mnuNewComposite.Text = GetLangString(1016)
            mnuDelete.Text = GetLangString(1017)
            mnuCompositeAnalysisRpt.Text = GetLangString(167)
            mnuExport.Text = GetLangString(1018)
            mnuImport.Text = GetLangString(1019)
            mnuCancel.Text = GetLangString(914)
            grpInputOutput.Text = GetLangString(1020)
            tabPageFeeds.Text = GetLangString(1021)
            lblMill.Text = GetLangString(93)
            lblFeed_Type.Text = GetLangString(4)
            lblSearchFor.Text = GetLangString(956)
            tabPageOutput.Text = GetLangString(1022)
            optBoth.Text = GetLangString(1023)
            optMacroNutrients.Text = GetLangString(1024)
            optVitamines.Text = GetLangString(1025)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

End Class
