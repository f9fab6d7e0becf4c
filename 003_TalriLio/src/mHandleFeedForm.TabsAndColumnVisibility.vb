' Builds the feed tab pages and, whenever the selected tab changes, decides which columns of the
' shared feed grid dgvFeeds are visible. AddTabsToFeedTabs stores the tab control in the module
' field tabFeeds and adds fifteen pages with localized captions, keeping each page in its own
' field. HandleTabPageChanged compares the selected tab against those fields by reference, so
' AddTabsToFeedTabs must run before the handler is wired. A group tab first hides every column,
' then shows its column range from muGroupPageDetails, and the General tab also adds its own extra
' columns. ColumnsAllVisible then restores the fixed identifier columns and hides the bookkeeping
' ones, with mbForUserFeedbankScrren and mnFeedbank_Version_UserFeedbank deciding the lab columns.
Imports System.Collections.ObjectModel
Imports PriroZo
Imports LanriVex

Partial Module mHandleFeedForm
#Region "Varibales"

    'v3.1.0.17
#End Region

    ''' <summary>
    ''' Add Tabpage to Feed Tab control
    ''' </summary>
    ''' <param name="oFeedTab">Feed Tab</param>
    ''' <returns>True/False</returns>
    '''Test Scenario:
    '''1.Verify it adds tab with all columns.
    ''' Modified on Oct 05, 2013 for v4.1.2.32 to add new Tabpage as "Mycotoxin"
    ''' Modified on Nov 06 2013 to move the position of Additive tabpage.
    Friend Function AddTabsToFeedTabs(ByRef oFeedTab As TabControl) As Boolean
        Try
            ' Shared module state; HandleTabPageChanged later reassigns this field from its
            ' sender.
            tabFeeds = oFeedTab
            'all
            tbPageAll = New TabPage(GetLangString(100))
            ' The order of the Add calls is the order the tabs appear in, with the All page first.
            tabFeeds.TabPages.Add(tbPageAll)
            'General
            tbPage_General = New TabPage(GetLangString(101))
            tabFeeds.TabPages.Add(tbPage_General)
            'PRT
            tbPage_PRT = New TabPage(GetLangString(102))
            tabFeeds.TabPages.Add(tbPage_PRT)
            'CHO
            tbPage_CHO = New TabPage(GetLangString(103))
            tabFeeds.TabPages.Add(tbPage_CHO)
            'FAT
            tbPage_FAT = New TabPage(GetLangString(104))
            tabFeeds.TabPages.Add(tbPage_FAT)
            'AA
            tbPage_AA = New TabPage(GetLangString(105))
            tabFeeds.TabPages.Add(tbPage_AA)
            'Min
            tbPage_Min = New TabPage(GetLangString(106))
            tabFeeds.TabPages.Add(tbPage_Min)
            'Vit
            tbPage_Vit = New TabPage(GetLangString(107))
            tabFeeds.TabPages.Add(tbPage_Vit)
            'Rates
            tbPage_Rates = New TabPage(GetLangString(108))
            tabFeeds.TabPages.Add(tbPage_Rates)
            'CHOPRT
            tbPage_CHOPRT = New TabPage(GetLangString(109))
            tabFeeds.TabPages.Add(tbPage_CHOPRT)
            'IDFAs
            tbPage_IDFAs = New TabPage(GetLangString(110))
            tabFeeds.TabPages.Add(tbPage_IDFAs)
            'Additive
            tbPage_Additive = New TabPage(GetLangString(111))
            tabFeeds.TabPages.Add(tbPage_Additive)
            'BioAvails
            tbPage_BioAvails = New TabPage(GetLangString(112))
            tabFeeds.TabPages.Add(tbPage_BioAvails)
            'Optimize
            tbPage_Optimize = New TabPage(GetLangString(113))
            tabFeeds.TabPages.Add(tbPage_Optimize)
            'Mycotoxin
            tbPage_Mycotoxin = New TabPage(GetLangString(672))
            tabFeeds.TabPages.Add(tbPage_Mycotoxin)

            Return True
        Catch ex As System.Exception
            ' Pages added before a failure stay in the control, and page fields not yet reached
            ' keep their earlier values, so the caller must check the False result.
            moException.HandleException(ex)
            Return False
        End Try
    End Function
#Region " Tab Page Handler"
    ''' <summary>
    ''' Handle tabpage's grid show detail column.
    ''' </summary>
    ''' <param name="Sender">Page</param>
    Friend Sub HandleTabPageChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

        Try
            ' Events from anything other than a TabControl leave the grid unchanged.
            If TypeOf Sender Is TabControl Then
                tabFeeds = CType(Sender, System.Windows.Forms.TabControl)

                ' Uses reference equality, so only the exact page objects created in
                ' AddTabsToFeedTabs match.
                If tabFeeds.SelectedTab Is tbPageAll Then
                    'included all
                    For Each oColumn As DataGridViewColumn In dgvFeeds.Columns
                        ' Leucine and Isoleucine keep whatever visibility they already had, Valine
                        ' is forced hidden, and every other column is shown. ColumnsAllVisible
                        ' then hides the bookkeeping columns again.
                        Select Case oColumn.Name
                            Case "Leucine", "Isoleucine"
                            Case "Valine"
                                oColumn.Visible = False
                            Case Else
                                oColumn.Visible = True
                        End Select
                    Next

                    'show all of them
                    ColumnsAllVisible()
                Else
                    'Update Grid for Display
                    ColumnsAllInVisible()

                    'Group Based Tabs
                    If tabFeeds.SelectedTab Is tbPage_General Then
                        ' General gets its own routine because it shows columns outside its group
                        ' range as well.
                        ShowColumns_General()
                    ElseIf tabFeeds.SelectedTab Is tbPage_PRT Then
                        ' Each group tab passes its own index constant, which selects the column
                        ' range in muGroupPageDetails.
                        ShowColumnsAsPerGroup(miPRT_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_CHO Then
                        ShowColumnsAsPerGroup(miCHO_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_FAT Then
                        ShowColumnsAsPerGroup(miFAT_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_AA Then
                        ShowColumnsAsPerGroup(miAA_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_Min Then
                        ShowColumnsAsPerGroup(miMinerals_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_Vit Then
                        ShowColumnsAsPerGroup(miVitamines_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_Rates Then
                        ShowColumnsAsPerGroup(miRATES_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_CHOPRT Then
                        ShowColumnsAsPerGroup(miIDS_PRT_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_IDFAs Then
                        ShowColumnsAsPerGroup(miIDS_FA_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_Additive Then
                        ShowColumnsAsPerGroup(miAdditives_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_BioAvails Then
                        ShowColumnsAsPerGroup(miBioAvails_TabIndex)
                    ElseIf tabFeeds.SelectedTab Is tbPage_Optimize Then
                        ShowColumnsAsPerGroup(miOprtimzes_TabIndex)
                        'Added in V4.1.2.32
                    ElseIf tabFeeds.SelectedTab Is tbPage_Mycotoxin Then
                        ShowColumnsAsPerGroup(miMycotoxin_TabIndex)
                    End If
                End If
                ' Runs after either branch, so the fixed identifier columns stay visible and the
                ' bookkeeping columns stay hidden on every tab. On the All tab it runs a second
                ' time with the same settings.
                ColumnsAllVisible()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, shows only the select, source ID, feed name and mill ID columns and hides
    ''' all the internal columns. It must run after the tab-specific routines, because it overrides
    ''' their settings for these columns.
    ''' </summary>
    Private Sub ColumnsAllVisible()
        dgvFeeds.Columns(msSelect).Visible = True
        dgvFeeds.Columns(msSourceID).Visible = True
        dgvFeeds.Columns(msFeedName).Visible = True
        dgvFeeds.Columns(msMill_ID).Visible = True
        ' Freezing the mill ID column also freezes every column to its left, so the identifiers
        ' stay in place while the user scrolls horizontally.
        dgvFeeds.Columns(msMill_ID).Frozen = True
        dgvFeeds.Columns(msChangedRow).Visible = False
        dgvFeeds.Columns(msFeedIndex).Visible = False ' FeedIndex
        dgvFeeds.Columns("Source").Visible = False

        dgvFeeds.Columns(msCopiedFeedIndex).Visible = False
        dgvFeeds.Columns(msFeedIWP).Visible = False
        ' Off the user feedbank screen, the note and sample submission date columns are always
        ' hidden. On that screen, a database version below 12 also hides the lab and lab sample ID
        ' columns. For example, version 11 hides them, while version 12 leaves them as
        ' ShowColumns_General set them.
        If mbForUserFeedbankScrren = False Then
            dgvFeeds.Columns(msFeedNoteDesc).Visible = False
            dgvFeeds.Columns(msSampleSubmissionDate).Visible = False
        Else
            'v3.1.0.17
            If mbForUserFeedbankScrren = True And mnFeedbank_Version_UserFeedbank < 12 Then
                dgvFeeds.Columns(msSampleSubmissionDate).Visible = False
                dgvFeeds.Columns(msFeedLab).Visible = False
                dgvFeeds.Columns(msFeedLabSampleID).Visible = False
            End If
        End If

        dgvFeeds.Columns(msFeedType).Visible = False
        ' These component columns are found by the ComponentName of entries in the component lists
        ' and are hidden on every tab, even when they fall inside a group's shown range.
        dgvFeeds.Columns(cChemicalComponent.IDs_FAs_ChemicalComponents(cChemicalCompEnum.IDFA_Ash).ComponentName).Visible = False
        dgvFeeds.Columns(cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD1).ComponentName).Visible = False
        dgvFeeds.Columns(cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD2).ComponentName).Visible = False
        dgvFeeds.Columns(cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_NFC).ComponentName).Visible = False
        dgvFeeds.Columns(cChemicalComponent.CHO_ChemicalComponents(cChemicalCompEnum.CHO_Soluble_Fiber).ComponentName).Visible = False
        dgvFeeds.Columns(cChemicalComponent.Additives_ChemicalComponents(cChemicalCompEnum.ADDITIVES_Pigment).ComponentName).Visible = False
    End Sub

    ''' <summary>
    ''' Gives each group tab a blank starting point, so no column from the previously selected tab
    ''' remains visible.
    ''' </summary>
    Private Sub ColumnsAllInVisible()
        'Update Grid for Display
        For Each dgvCol As DataGridViewColumn In dgvFeeds.Columns
            dgvCol.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Shows the General group range, then price, audit, purchase and lock columns, then lab and ID
    ''' columns according to the screen type and database version.
    ''' </summary>
    Private Sub ShowColumns_General()
        Try
            ShowColumnsAsPerGroup(miGeneral_TabIndex)
            dgvFeeds.Columns(msFeedPrice).Visible = True
            dgvFeeds.Columns(msEditedBy).Visible = True
            dgvFeeds.Columns(msLastUpdateDate).Visible = True
            ' Hidden here even if it lies inside the General range; ColumnsAllVisible hides it
            ' again later.
            dgvFeeds.Columns(msFeedType).Visible = False
            dgvFeeds.Columns(msPurchased).Visible = True
            dgvFeeds.Columns(msFeedPWD).Visible = True
            dgvFeeds.Columns(msFeedUnlockable).Visible = True
            dgvFeeds.Columns(msMill_ID).Visible = True

            dgvFeeds.Columns(msFeedNoteDesc).Visible = False

            dgvFeeds.Columns(msPriceLastUpdateDate).Visible = True
            'v3.1.0.17
            dgvFeeds.Columns(msSampleSubmissionDate).Visible = False

            ' Off the user feedbank screen, the lab and ID columns are shown. On that screen they
            ' are hidden here, and the If block below may show them again.
            If mbForUserFeedbankScrren = False Then
                dgvFeeds.Columns(msFeedLab).Visible = True
                dgvFeeds.Columns(msFeedLabSampleID).Visible = True
                dgvFeeds.Columns(msSampleSubmissionDates).Visible = True
                'v3.1.0.17....adding SER columns(Tag_ID, ALT_ID_1, ALT_ID_2, ALT_ID_3, ALT_ID_4 and Display_Nutrient_Specs )
                dgvFeeds.Columns(msTAG_ID).Visible = True
                dgvFeeds.Columns(msALT_ID_1).Visible = True
                dgvFeeds.Columns(msALT_ID_2).Visible = True
                dgvFeeds.Columns(msALT_ID_3).Visible = True
                dgvFeeds.Columns(msALT_ID_4).Visible = True
                dgvFeeds.Columns(msDisplayNutrientSpecs).Visible = True
            Else
                dgvFeeds.Columns(msFeedLab).Visible = False
                dgvFeeds.Columns(msFeedLabSampleID).Visible = False
                dgvFeeds.Columns(msSampleSubmissionDate).Visible = False
                'v3.1.0.17....hiding SER columns(Tag_ID, ALT_ID_1, ALT_ID_2, ALT_ID_3, ALT_ID_4 and Display_Nutrient_Specs )
                dgvFeeds.Columns(msTAG_ID).Visible = False
                dgvFeeds.Columns(msALT_ID_1).Visible = False
                dgvFeeds.Columns(msALT_ID_2).Visible = False
                dgvFeeds.Columns(msALT_ID_3).Visible = False
                dgvFeeds.Columns(msALT_ID_4).Visible = False
                dgvFeeds.Columns(msDisplayNutrientSpecs).Visible = False
            End If
            ' v3.1.0.17..If Feedbank is UserFeedbank then add lab information and sample submmission date columns on General form, depending upon database version
            If mbForUserFeedbankScrren = True And mnFeedbank_Version_UserFeedbank >= 13 Then
                dgvFeeds.Columns(msFeedLab).Visible = True
                dgvFeeds.Columns(msFeedLabSampleID).Visible = True
                dgvFeeds.Columns(msSampleSubmissionDate).Visible = True
                'v3.1.0.17....adding SER columns(Tag_ID, ALT_ID_1, ALT_ID_2, ALT_ID_3, ALT_ID_4 and Display_Nutrient_Specs )
                dgvFeeds.Columns(msTAG_ID).Visible = True
                dgvFeeds.Columns(msALT_ID_1).Visible = True
                dgvFeeds.Columns(msALT_ID_2).Visible = True
                dgvFeeds.Columns(msALT_ID_3).Visible = True
                dgvFeeds.Columns(msALT_ID_4).Visible = True
                dgvFeeds.Columns(msDisplayNutrientSpecs).Visible = True
            ElseIf mbForUserFeedbankScrren = True And mnFeedbank_Version_UserFeedbank = 12 Then
                dgvFeeds.Columns(msFeedLab).Visible = True
                dgvFeeds.Columns(msFeedLabSampleID).Visible = True
                dgvFeeds.Columns(msSampleSubmissionDate).Visible = True
            ElseIf mbForUserFeedbankScrren = True Then
                'v3.1.0.17....hiding SER columns(Tag_ID, ALT_ID_1, ALT_ID_2, ALT_ID_3, ALT_ID_4 and Display_Nutrient_Specs )
                dgvFeeds.Columns(msTAG_ID).Visible = False
                dgvFeeds.Columns(msALT_ID_1).Visible = False
                dgvFeeds.Columns(msALT_ID_2).Visible = False
                dgvFeeds.Columns(msALT_ID_3).Visible = False
                dgvFeeds.Columns(msALT_ID_4).Visible = False
                dgvFeeds.Columns(msDisplayNutrientSpecs).Visible = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes columns visible by position, not by name, so the grid's column order must match the
    ''' start and end indexes stored in muGroupPageDetails.
    ''' </summary>
    Private Sub ShowColumnsAsPerGroup(ByVal iTabIndex As Integer)
        Dim lMin As Integer = 0
        Dim liCompCount As Integer = 0
        Dim lMax As Integer
        Dim tPageDetails As New TabPageDetails

        Try
            ' Picks the start and end column positions for the requested tab index.
            tPageDetails = muGroupPageDetails(iTabIndex)
            Select Case iTabIndex
                ' The amino acid columns are assumed to be contiguous and in the same order as
                ' AA_ChemicalComponents. For example, start 40 with three components sets columns
                ' 40, 41 and 42, each from that component's ShowOnInterface flag.
                Case miAA_TabIndex
                    lMin = tPageDetails.StartColIndex
                    For liCompCount = 0 To cChemicalComponent.AA_ChemicalComponents.Count - 1
                        dgvFeeds.Columns(lMin).Visible = cChemicalComponent.AA_ChemicalComponents(liCompCount).ShowOnInterface
                        lMin += 1
                    Next
                Case Else
                    lMin = tPageDetails.StartColIndex
                    ' EndRowIndex is exclusive. For example, start 10 and end 15 show columns 10
                    ' to 14, and equal values show nothing.
                    lMax = tPageDetails.EndRowIndex - 1

                    For lMin = lMin To lMax
                        'v3.1.0.17..
                        dgvFeeds.Columns(lMin).Visible = True
                    Next
            End Select
        Catch ex As Exception
            ' If an index is out of range, the columns already shown before the failure stay
            ' visible.
            moException.HandleException(ex)
        Finally
            tPageDetails = Nothing
        End Try
    End Sub
#End Region

End Module
