' Keeps the composite editing form's menus, buttons and input controls in step with its editing
' state, and copies one composite between the screen and a cComposite_Master object.
' SetDefaultStatus resets the form by clearing controls, disabling input, creating a fresh master
' object and calling ChangeStatus(False). ChangeStatus and EnableDisableControls decide what is
' enabled from mbChangesMade, the permission table and the grid contents. AssignDataToObject reads
' the feed grid into the object at miCompIndex and runs its calculations, while AssignDataToScreen
' does the reverse through AssignFeedDataToScreen and AssignChemicalComponentsDataToScreen. These
' fill routines raise mbDataloading while they write controls, and DisplayPrice does nothing while
' that flag is set.
Imports PriroZo
Imports LanriVex
Partial Public Class frmComposites
    Inherits System.Windows.Forms.Form

#Region "Private Functions"


#Region "Set Main Menu Status"

    ''' <summary>
    ''' Sets the enabled state of the main menu items from the flags the caller passes; visibility
    ''' is handled separately in SetDefaultStatus.
    ''' </summary>
    Private Sub SetMenuStatus(ByVal bNew As Boolean, ByVal bDelete As Boolean, ByVal bReport As Boolean, ByVal bImport As Boolean, _
                                ByVal bExport As Boolean, ByVal bCancel As Boolean)
        Try

            mnuCancel.Enabled = bCancel
            mnuCompositeAnalysisRpt.Enabled = bReport
            mnuDelete.Enabled = bDelete
            mnuExport.Enabled = bExport
            ' Import availability comes from the composite code label, not from bImport: it is
            ' enabled only while no composite code is shown.
            If lblCompositecode.Text = "" Then
                mnuImport.Enabled = True
            Else
                mnuImport.Enabled = False
            End If
            mnuNewComposite.Enabled = bNew

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try


    End Sub


#End Region

#Region "Change status"

    ''' <summary>
    ''' Marks the form dirty or clean and rearranges the controls to match; the flag is kept in
    ''' mbChangesMade, which EnableDisableControls later reads for btnAccept.
    ''' </summary>
    Private Sub ChangeStatus(ByVal bFlag As Boolean)

        Try

            mbChangesMade = bFlag
            btnAccept.Enabled = bFlag

            Select Case bFlag

                ' While there are unsaved changes, selecting another composite and navigating are
                ' blocked, and Cancel is the only menu item left enabled.
                Case True

                    btnSelectComposite.Enabled = False
                    SetMenuStatus(False, False, False, False, False, True)
                    SetNavigationStatus(False, False, False, False)

                ' Clean state. With a composite name entered, every menu item is enabled; with an
                ' empty name only New, Import and Export are, for example right after
                ' ClearControls has emptied txtComposite.
                Case False
                    btnSelectComposite.Enabled = True
                    If txtComposite.Text <> "" Then
                        SetMenuStatus(True, True, True, True, True, True)
                    Else
                        SetMenuStatus(True, False, False, True, True, False)
                    End If

            End Select

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub

#End Region

#Region " Set the Default Status "

    ''' <summary>
    ''' Puts the whole form back to its empty starting state, applying menu visibility from the
    ''' user's permissions first; mbDataloading stays raised while the controls are reset.
    ''' </summary>
    Private Sub SetDefaultStatus()
        Try

            mbDataloading = True

            If gsPermissions(JALNENEXUserSecurity.Menu_CompositeAnalysisReport) = DBSecurity.USER_NONE Then
                mnuCompositeAnalysisRpt.Visible = False
            Else
                mnuCompositeAnalysisRpt.Visible = True
            End If


            ' The Delete item is shown only when the composites permission equals 4, and a value
            ' of 2 hides both New and Import.
            If gsPermissions(JALNENEXUserSecurity.Menu_Composites) = 4 Then
                mnuDelete.Visible = True
            Else
                mnuDelete.Visible = False

            End If
            If gsPermissions(JALNENEXUserSecurity.Menu_Composites) = 2 Then
                mnuNewComposite.Visible = False
                mnuImport.Visible = False
            Else
                mnuNewComposite.Visible = True
            End If

            ' The order matters: controls are emptied and locked before a fresh master object
            ' replaces the old one, so no grid row still refers to the discarded data.
            ClearControls()
            EnableDisableControls(False)

            moMasterComposites = New LanriVex.cComposite_Master
            numTotaWeight.Value = LanriVex.cProgramSettings.DefaultBatchWeight

            optDisplayAsFed.Checked = True
            ' Because ClearControls has just emptied txtComposite, this leaves only New, Import
            ' and Export enabled, and navigation is then switched off.
            ChangeStatus(False)
            SetNavigationStatus(False, False, False, False)

            ' A mill that is already selected is kept; only an empty selection (-1) falls back to
            ' miDefaultMillIndex.
            If cboMill.SelectedIndex <> -1 Then
                If cboMill.SelectedIndex <> miDefaultMillIndex Then

                Else
                    cboMill.SelectedIndex = miDefaultMillIndex
                End If
            Else
                cboMill.SelectedIndex = miDefaultMillIndex
            End If
            ' The loading flag is lowered before the default product type is selected, so code
            ' that checks mbDataloading treats this selection as an ordinary change.
            mbDataloading = False
            cboProductTypes.SelectedIndex = miDefaultProductType

            ' new Rules : if existing composite is selected, then Should not change Product Types
            ' new Composite can only be saved with Default product Type.
            If mbNewComposite = False Then
                cboProductTypes.Enabled = False
                chkDisplayNutrientsSpecs.Enabled = False
            Else
                cboProductTypes.Enabled = True
                chkDisplayNutrientsSpecs.Enabled = True
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try


    End Sub

#End Region

#Region " Enable / Disbale Composite Details "

    ''' <summary>
    ''' Turns composite input on or off as a group; a composites permission of 2 always forces it
    ''' off and shows the second tab.
    ''' </summary>
    Private Sub EnableDisableControls(ByVal bFlag As Boolean)
        Try

            If gsPermissions(JALNENEXUserSecurity.Menu_Composites) = 2 Then
                bFlag = False
                tabFeed.SelectedTab = tabFeed.TabPages(1)
            End If

            grpInputOutput.Enabled = bFlag
            If bFlag = True Then
                ' The default mill is chosen only when the list has items, since setting
                ' SelectedIndex on an empty ComboBox throws.
                If cboMillForMaster.Items.Count > 0 Then cboMillForMaster.SelectedIndex = miDefaultMillIndex
            End If
            grdFeedDetails.Enabled = bFlag
            pnlNavigation.Enabled = bFlag
            pnlNutrietDisplay.Enabled = bFlag
            pnlCompositeName.Enabled = bFlag
            ' The password box follows the lock checkbox regardless of bFlag.
            If chkIsLocked.Checked = True Then
                cboPassword.Enabled = True
            Else
                cboPassword.Enabled = False
            End If
            txtComposite.Enabled = bFlag

            ' Accept is only changed when enabling: it reflects mbChangesMade if the grid has
            ' rows, otherwise it stays off. Disabling leaves it as it was.
            If bFlag = True Then
                ' enable if there record count > 0
                If grdFeedDetails.RowCount > 0 Then
                    btnAccept.Enabled = mbChangesMade
                Else
                    btnAccept.Enabled = False
                End If

            End If

            ' SetDefaultStatus overrides these two afterwards, based on mbNewComposite.
            cboProductTypes.Enabled = bFlag
            chkDisplayNutrientsSpecs.Enabled = bFlag

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

#End Region

#Region " Set Default Values "

    ''' <summary>
    ''' Resets the form's four state flags without touching any control.
    ''' </summary>
    Private Sub SetValuesToDefault()
        Try
            mbChangesMade = False
            mbDataloading = False
            mbNewComposite = False
            mbTotalRowAdded = False

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try


    End Sub

#End Region

#Region "Clear all contorls"

    ''' <summary>
    ''' Empties the input fields, both grids and the checkboxes, and unticks every selected row of
    ''' the master feed bank grid.
    ''' </summary>
    Private Sub ClearControls()
        Dim iCount As Integer = 0
        Try
            txtComposite.Text = ""
            txtPrice.Text = ""
            txtSearchFor.Text = ""
            lblCompositecode.Text = ""

            grdFeedDetails.Rows.Clear()


            chkEditPrice.Checked = False
            chkIsLocked.Checked = False
            chkSetAmount.Checked = False

            If grdMasterFeedbank.RowCount > 0 Then
                For iCount = 0 To grdMasterFeedbank.RowCount - 1
                    ' EditedFormattedValue is read so that a checkbox still in edit mode counts as
                    ' ticked.
                    If grdMasterFeedbank.Rows(iCount).Cells(msGridCol_Select).EditedFormattedValue = True Then
                        grdMasterFeedbank.Rows(iCount).Cells(msGridCol_Select).Value = False
                    End If
                Next
            End If

            grdOutput.Rows.Clear()

        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try

    End Sub

#End Region

#Region " Assign Dat to Object to save in databse "

    ''' <summary>
    ''' Copies the screen into moMasterComposites at miCompIndex and recalculates it. It returns
    ''' True whenever the object exists and nothing throws, even when the grid is empty and nothing
    ''' is written. Exceptions return False without being passed to moException.
    ''' </summary>
    Private Function AssignDataToObject(ByVal bForDM As Boolean _
                                        , Optional ByVal bForCalculation As Boolean = False) As Boolean

        Dim bReturn As Boolean = False
        Dim iFeedIndex As Integer = 0
        Dim iCount As Integer = 0
        Dim fDMFeedAmount As Single = 0
        Dim fFEDFeedAmount As Single = 0

        'Update the object and call object's calculation methods
        Try

            If moMasterComposites IsNot Nothing Then
                With moMasterComposites

                    If grdFeedDetails.RowCount > 0 Then

                        ' Only a new composite is added here; an existing one already has an entry
                        ' at miCompIndex, which the assignments below overwrite.
                        If mbNewComposite = True Then
                            ' Composite index will be set or 0 for new composite
                            ' as append be default is false, the index will be 0 for new composite
                            .AddComposite(miCompIndex, txtComposite.Text _
                                      , cboMill.Text() _
                                      , lblCompositecode.Text)
                        End If
                        .CompositeName(miCompIndex) = txtComposite.Text.Trim()
                        .CompositeMillID(miCompIndex) = miCurrentMillID
                        .CompositeSourceID(miCompIndex) = lblCompositecode.Text.Trim()
                        .IsCompositeLocked(miCompIndex) = chkIsLocked.Checked
                        .CompositeDisplayNutrientSpecs(miCompIndex) = chkDisplayNutrientsSpecs.Checked

                        ' If we are working on existing composite and discontinued feed found in feed bank, then EPRS_ID is blank
                        If .CompositeTAG_ID(miCompIndex) = Nothing Then
                            .CompositeTAG_ID(miCompIndex) = ""
                        End If

                        ' 08.05.2012 Modifications 
                        If chkEditPrice.Checked = True Then
                            .IsWorkingPriceSet(miCompIndex) = True
                        Else
                            .IsWorkingPriceSet(miCompIndex) = False
                        End If


                        ' 06.08.2104 update password prefrences
                        If chkIsLocked.Checked = True Then
                            ' A locked composite stores the result of GetFeedPassword;
                            ' AssignDataToScreen later turns it back into a label with
                            ' GetFeedPasswordLabel.
                            .CompositePasswordLable(miCompIndex) = GetFeedPassword()
                        Else
                            ' Istead of blank use space for flag of change password
                            .CompositePasswordLable(miCompIndex) = " "
                        End If
                        .CompositeProductType(miCompIndex) = cboProductTypes.Text

                        ' The last two grid rows are skipped: AssignFeedDataToScreen writes a
                        ' read-only row and then a Total row after the feeds. For example, three
                        ' feeds give RowCount 5, so rows 0 to 2 are read.
                        For iCount = 0 To grdFeedDetails.RowCount - 3
                            ' Add each feed detail in the feed object

                            .AddFeedInComposite(miCompIndex, iFeedIndex, "" & grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedName).Value, _
                                                                          "" & grdFeedDetails.Rows(iCount).Cells(msGridCol_MillID).Value, _
                                                                          "" & grdFeedDetails.Rows(iCount).Cells(msGridCol_SourceID).Value
                                                                          )
                            ' Prefixing "" turns an empty cell (Nothing) into a string before
                            ' CSng1 converts it.
                            .FeedDetails(miCompIndex).FeedPrice(iFeedIndex) = moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedPrice).Value)

                            .FeedAmount_DM(miCompIndex, iFeedIndex) = moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_DMFeedAmount).Value)
                            .FeedDetails(miCompIndex).FeedPrice(iFeedIndex) = moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedPrice).Value)
                            fDMFeedAmount = fDMFeedAmount + moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_DMFeedAmount).Value)

                            .FeedAmount_AsFed(miCompIndex, iFeedIndex) = moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDFeedAmount).Value)
                            fFEDFeedAmount = fFEDFeedAmount + moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDFeedAmount).Value)

                            ' The text "Composite" in the type column marks a nested composite;
                            ' AssignFeedDataToScreen writes the same text back when it fills the
                            ' grid.
                            If grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedType).Value = "Composite" Then
                                .FeedDetails(miCompIndex).IsFeedAsComposite(iFeedIndex) = True
                            Else
                                .FeedDetails(miCompIndex).IsFeedAsComposite(iFeedIndex) = False
                            End If

                        Next

                        If bForDM Then
                            ' Quantity is as DM
                            moMasterComposites.TotalCompositeAmount_FED = CSng(numTotaWeight.Value)
                        Else
                            ' Quantity is as FED 
                            moMasterComposites.TotalCompositeAmount_FED = CSng(numTotaWeight.Value)
                        End If


                        ' Percentages are calculated in the basis the amounts were entered in,
                        ' then DoConversion derives the other basis. The price is calculated only
                        ' after that.
                        If bForDM Then

                            .CalculationMode = cComposite_Master.CalculationAsPer.AsDM
                            .CalculatePercentValues(miCompIndex)

                            .DoConversion(cComposite_Master.CalculationAsPer.AsFed)
                        Else
                            .CalculationMode = cComposite_Master.CalculationAsPer.AsFed

                            ' As the output will be always as DM, Lets calculate DM Values
                            .CalculatePercentValues(miCompIndex)
                            .DoConversion(cComposite_Master.CalculationAsPer.AsDM)
                        End If

                        .CalculateCompositePrice(miCompIndex)


                        ' Flags the entry as edited after the copy and calculations have finished.
                        .IsCompositeEdited(miCompIndex) = True

                    End If
                End With
                bReturn = True
            End If



        Catch ex As Exception
            bReturn = False
        Finally
            AssignDataToObject = bReturn
        End Try


    End Function

#End Region

#Region " AssignDataToScreen "

    ''' <summary>
    ''' Puts the composite at the given index on the screen.
    ''' </summary>
    Private Function AssignDataToScreen(ByVal iCompIndex As Integer _
                                        ) As Boolean

        ' Stays False if any step throws. On an exception mbDataloading is not lowered here.
        Dim bReturn As Boolean = False

        Try
            mbDataloading = True
            ' Input is enabled before the fields are filled, and this call may also reset
            ' cboMillForMaster to the default mill.
            Call EnableDisableControls(True)

            With moMasterComposites

                pnlNutrietDisplay.Enabled = True
                txtComposite.Text = .CompositeName(iCompIndex)
                lblCompositecode.Text = .CompositeSourceID(iCompIndex)
                cboMill.Text = .CompositeMillID(iCompIndex)
                chkEditPrice.Checked = .IsWorkingPriceSet(iCompIndex)
                chkDisplayNutrientsSpecs.Checked = .CompositeDisplayNutrientSpecs(iCompIndex)
                ' Both branches fill the price the same way and differ only in whether txtPrice
                ' can be edited. The DM display uses ConvertPriceToAsDM; otherwise the stored
                ' price is shown.
                If chkEditPrice.Checked = True Then
                    txtPrice.Enabled = True
                    If optAsDM.Checked = True Then
                        txtPrice.Text = Format(ConvertPriceToAsDM(), msNumber_Fromat)
                    Else
                        txtPrice.Text = Format(.CompositePrice(iCompIndex), msNumber_Fromat)
                    End If
                Else
                    txtPrice.Enabled = False
                    If optAsDM.Checked = True Then
                        txtPrice.Text = Format(ConvertPriceToAsDM(), msNumber_Fromat)
                    Else
                        txtPrice.Text = Format(.CompositePrice(iCompIndex), msNumber_Fromat)
                    End If

                End If
                chkIsLocked.Checked = .IsCompositeLocked(iCompIndex)

                If chkIsLocked.Checked = True Then
                    cboPassword.Text = GetFeedPasswordLabel(.CompositePasswordLable(iCompIndex))
                    cboPassword.Enabled = True
                Else
                    cboPassword.Enabled = False
                End If

                ' 07.01.2015 If Composite product Type is not set, take the default otherwise Composite
                If .CompositeProductType(iCompIndex) <> "" Then
                    cboProductTypes.SelectedItem = .CompositeProductType(iCompIndex)
                    cboProductTypes.Text = .CompositeProductType(iCompIndex)
                Else
                    cboProductTypes.SelectedIndex = miDefaultProductType
                End If

                ' Feed rows are filled first, then the output values.
                Call AssignFeedDataToScreen(iCompIndex)
                Call AssignChemicalComponentsDataToScreen(iCompIndex)

            End With

            mbDataloading = False
            bReturn = True

        Catch ex As Exception
            bReturn = False

        Finally
            AssignDataToScreen = bReturn
        End Try
    End Function

#End Region

#Region " Assign Feed detail Data to Screen "

    ''' <summary>
    ''' Rebuilds grdFeedDetails from the feed list at iCompIndex. With N feeds the grid gets N+2
    ''' rows: the feeds, a read-only row, and a Total row with the summed amounts and percentages.
    ''' If FeedDetails is Nothing the grid is left empty.
    ''' </summary>
    Private Function AssignFeedDataToScreen(ByVal iCompIndex As Integer) As Boolean
        Dim bReturn As Boolean = False
        Dim iCount As Integer = 0
        Dim fAmtInDM As Single = 0
        Dim fAmtInFED As Single = 0
        Dim fPercentInDM As Single = 0
        Dim fPercentInFED As Single = 0

        'Fill data in grid from feed object


        Try

            mbDataloading = True
            With moMasterComposites
                grdFeedDetails.Rows.Clear()
                If .FeedDetails(iCompIndex) IsNot Nothing Then
                    ' The test holds for any count of zero or more. With zero feeds the grid has
                    ' only the read-only row and the Total row.
                    If .FeedDetails(iCompIndex).NoOfFeedsInComposites + 1 > 0 Then
                        grdFeedDetails.RowCount = .FeedDetails(iCompIndex).NoOfFeedsInComposites + 2
                        ' 02.03.2015 If not Compositelocked then allow users to edit the Amount value for all rows
                        If chkSetAmount.Checked = False Then
                            grdFeedDetails.Columns(msGridCol_FEDFeedAmount).ReadOnly = True
                            grdFeedDetails.Columns(msGridCol_DMFeedAmount).ReadOnly = True
                        End If

                        For iCount = 0 To .FeedDetails(iCompIndex).NoOfFeedsInComposites - 1

                            grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedName).Value = .FeedDetails(iCompIndex).FeedName(iCount)
                            grdFeedDetails.Rows(iCount).Cells(msGridCol_SourceID).Value = .FeedDetails(iCompIndex).FeedSourceID(iCount)
                            grdFeedDetails.Rows(iCount).Cells(msGridCol_MillID).Value = .FeedDetails(iCompIndex).FeedMillID(iCount)

                            ' 02.03.2015 Display the numbers From get function

                            grdFeedDetails.Rows(iCount).Cells(msGridCol_DMFeedAmount).Value = .FeedAmount_DM(iCompIndex, iCount)
                            grdFeedDetails.Rows(iCount).Cells(msGridCol_DMPercentValue).Value = .FeedPercentageValue_DM(iCompIndex, iCount)
                            grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDFeedAmount).Value = .FeedAmount_AsFed(iCompIndex, iCount)
                            grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDDMPercentValue).Value = .FeedPercentageValue_AsFed(iCompIndex, iCount)

                            ' Totals are summed from the values just written to the cells, read
                            ' back through CSng1, so they match what the grid shows.
                            fAmtInDM = fAmtInDM + moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_DMFeedAmount).Value)
                            fPercentInDM = fPercentInDM + moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_DMPercentValue).Value)
                            fAmtInFED = fAmtInFED + moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDFeedAmount).Value)
                            fPercentInFED = fPercentInFED + moGlobalGen.CSng1("" & grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDDMPercentValue).Value)

                            grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedPrice).Value = .FeedDetails(iCompIndex).FeedPrice(iCount)


                            If .FeedDetails(iCompIndex).IsFeedAsComposite(iCount) = True Then
                                grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedType).Value = "Composite"
                            Else
                                grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedType).Value = ""
                            End If


                        Next

                        ApplyColorSettings(grdFeedDetails)
                        ' When the For loop ends, iCount equals the feed count, which makes it the
                        ' first row after the feeds. With 3 feeds it is row 3, and the Total row
                        ' below is row 4.
                        grdFeedDetails.Rows(iCount).ReadOnly = True
                        grdFeedDetails.Rows(iCount).DefaultCellStyle.BackColor = cColorSetting.ReadOnlyColumnBackColor
                        iCount = iCount + 1
                        ' GetLangString(418) supplies the Total label text.
                        grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedName).Value = GetLangString(418) 'Total
                        grdFeedDetails.Rows(iCount).Cells(msGridCol_DMFeedAmount).Value = fAmtInDM
                        grdFeedDetails.Rows(iCount).Cells(msGridCol_DMPercentValue).Value = fPercentInDM
                        grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDFeedAmount).Value = fAmtInFED
                        grdFeedDetails.Rows(iCount).Cells(msGridCol_FEDDMPercentValue).Value = fPercentInFED

                        ' The total price is the as-fed total for miCompIndex in either display
                        ' mode.
                        If optAsDM.Checked = True Then
                            grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedPrice).Value = moMasterComposites.TotalCompositePrice_AsFED(miCompIndex)
                        Else
                            grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedPrice).Value = moMasterComposites.TotalCompositePrice_AsFED(miCompIndex)
                        End If


                        grdFeedDetails.Rows(iCount).ReadOnly = True
                        grdFeedDetails.Rows(iCount).DefaultCellStyle.BackColor = cColorSetting.ReadOnlyColumnBackColor

                        ' Unless the price is edited by hand, txtPrice mirrors the Total row
                        ' price. In DM display it is converted instead, but only when the stored
                        ' composite price is above zero.
                        If chkEditPrice.Checked = False Then
                            txtPrice.Text = Format(grdFeedDetails.Rows(iCount).Cells(msGridCol_FeedPrice).Value, msNumber_Fromat)
                            If optAsDM.Checked = True Then

                                If .CompositePrice(miCompIndex) > 0 Then
                                    txtPrice.Text = Format(ConvertPriceToAsDM(), msNumber_Fromat)
                                End If
                            End If

                        End If
                        ' Records that the grid now ends with a Total row.
                        mbTotalRowAdded = True
                    End If
                End If
            End With

            ' The current cell moves to the first row's amount column for the active basis, DM or
            ' as fed.
            If optAsDM.Checked = True Then
                grdFeedDetails.CurrentCell = grdFeedDetails.Rows(0).Cells(msGridCol_DMFeedAmount)
            Else
                grdFeedDetails.CurrentCell = grdFeedDetails.Rows(0).Cells(msGridCol_FEDFeedAmount)
            End If


            SetColorSettings()

            mbDataloading = False

            bReturn = True

        Catch ex As Exception
            bReturn = False

        Finally
            AssignFeedDataToScreen = bReturn
        End Try

    End Function

#End Region

#Region " Display Composite Price "

    ''' <summary>
    ''' Shows the composite price as fed or as DM in the price box.
    ''' </summary>
    Private Sub DisplayPrice()
        ' Refreshes txtPrice after a change of display basis; nothing happens while mbDataloading
        ' is set.
        Try

            If mbDataloading = False Then
                If chkEditPrice.Checked = True Then
                    ' Edit Mode
                    If optDisplayAsFed.Checked Then
                        ' In edit mode the typed price is converted to as fed through CSng1, so
                        ' non-numeric text is converted by CSng1's rules.
                        txtPrice.Text = Format(ConvertPriceToAsFed(moGlobalGen.CSng1("" & txtPrice.Text)), msNumber_Fromat)
                    Else
                        txtPrice.Text = Format(ConvertPriceToAsDM(), msNumber_Fromat)
                    End If

                Else
                    ' Display mode
                    If optDisplayAsFed.Checked Then
                        ' In display mode the as-fed price is read from the last grid row, which
                        ' is the Total row written by AssignFeedDataToScreen.
                        txtPrice.Text = Format(moGlobalGen.CSng1("" & grdFeedDetails.Rows(grdFeedDetails.RowCount - 1).Cells(msGridCol_FeedPrice).Value), msNumber_Fromat)

                    Else

                        ' 18.04.2013 Modifications
                        ' Scenario the composite is activated first time and the user selected the Nutritionist's recommended price from the price Drop down.
                        If moMasterComposites.CompositePrice(miCompIndex) = 0 Then
                            ' A stored price of 0 shows the Total row price unconverted instead of
                            ' calling ConvertPriceToAsDM.
                            txtPrice.Text = Format(moGlobalGen.CSng1("" & grdFeedDetails.Rows(grdFeedDetails.RowCount - 1).Cells(msGridCol_FeedPrice).Value), msNumber_Fromat)

                        Else

                            ' Price is as FED and the Display is as DM
                            txtPrice.Text = Format(ConvertPriceToAsDM(), msNumber_Fromat)


                        End If
                    End If

                End If

            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region " Assign Chemical Components Data to Screen "

    ''' <summary>
    ''' Fills the output grid for iCompIndex through FillOutputValues, with mbDataloading raised
    ''' while it runs. It returns False if FillOutputValues throws.
    ''' </summary>
    Private Function AssignChemicalComponentsDataToScreen(ByVal iCompIndex As Integer) As Boolean
        Dim bReturn As Boolean = False

        Try
            mbDataloading = True

            With moMasterComposites

                'Fill data in grid from feed object

                FillOutputValues(iCompIndex)

            End With
            mbDataloading = False

            bReturn = True

        Catch ex As Exception
            bReturn = False

        Finally
            AssignChemicalComponentsDataToScreen = bReturn

        End Try

    End Function

#End Region

#End Region

End Class
