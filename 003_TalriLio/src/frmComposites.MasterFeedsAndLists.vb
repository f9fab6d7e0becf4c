' Fills the master feed bank grid and its filter lists (feed types, mills, product types), and
' sets up the feed detail grid's columns and colors and the form window. GetMasterFeedsData turns
' the chosen feed-type display text back into a fixed uppercase key and the chosen mill into
' one-row tables. It passes these, with the search text, to a new cFeed_Master held in
' moMasterFeeds and asks it for feed details. LoadMasterFeeds then copies that object's indexed
' lists into grdMasterFeedbank and hides the composite being edited, so GetMasterFeedsData must
' run first. FillFeedTypes maps keys to language strings in the opposite direction, so the two
' mapping chains must stay in step.
Imports PriroZo
Imports System.Math
Imports LanriVex
Partial Public Class frmComposites
    Inherits System.Windows.Forms.Form

#Region "Declaration Section"

#End Region

#Region "Master grid related methods"

    ''' <summary>
    ''' Returns True only when GetFeedDetails succeeds. An exception here just yields False and,
    ''' unlike the other methods in this file, is not passed to moException.HandleException.
    ''' </summary>
    Private Function GetMasterFeedsData() As Boolean

        Dim bRetValue As Boolean = False
        Dim iCount As Integer
        Dim oFeedTypeData As DataTable = Nothing
        Dim oMillIDsToGetDataData As DataTable = Nothing
        iCount = 0
        Dim oFirstRow As DataRow = Nothing

        Try
            oFeedTypeData = New DataTable()
            oMillIDsToGetDataData = New DataTable()
            ' The "" & prefix turns a Nothing text into an empty string. No filter row is built
            ' when the text is blank or equals GetLangString(100), the first entry FillFeedTypes
            ' adds. In that case the feed-type table is handed over with no columns and no rows.
            If Not ("" & cboFeedTypes.Text).ToString.Trim = "" And Not cboFeedTypes.Text = mGlobal.GetLangString(100) Then
                ' The column takes its name from msGridCol_FeedType, so whatever reads
                ' FeedTypesToGetFeed sees that name rather than a literal.
                oFeedTypeData.Columns.Add(New DataColumn(msGridCol_FeedType))
                oFirstRow = oFeedTypeData.NewRow()
                ' Each language string maps back to the same uppercase key that FillFeedTypes
                ' matched to produce it. Adding a type means editing both chains with the same
                ' string number, for example 813 for COMPOSITE in both places.
                If cboFeedTypes.Text.Equals(mGlobal.GetLangString(813)) Then
                    oFirstRow(0) = "COMPOSITE"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(870)) Then
                    oFirstRow(0) = "ADDITIVE"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(871)) Then
                    oFirstRow(0) = "AMINO ACID"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(872)) Then
                    oFirstRow(0) = "ANIMAL PROTEIN"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(885)) Then
                    oFirstRow(0) = "CALF LIQUID FEED"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(873)) Then
                    oFirstRow(0) = "COMMERCIAL FAT"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(874)) Then
                    oFirstRow(0) = "COMMERCIAL MIN/VIT"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(875)) Then
                    oFirstRow(0) = "COMMERCIAL PROTEIN"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(876)) Then
                    oFirstRow(0) = "ENERGY"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(104)) Then
                    oFirstRow(0) = "FAT"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(877)) Then
                    oFirstRow(0) = "GRAIN TYPE FORAGE"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(878)) Then
                    oFirstRow(0) = "HAY CROP FORAGE"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(879)) Then
                    oFirstRow(0) = "MIN/VIT"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(880)) Then
                    oFirstRow(0) = "PLANT PROTEIN"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(881)) Then
                    oFirstRow(0) = "TROPICAL ENERGY"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(882)) Then
                    oFirstRow(0) = "TROPICAL GRAIN FORAGE"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(883)) Then
                    oFirstRow(0) = "TROPICAL HAY CROP FORAGE"
                ElseIf cboFeedTypes.Text.Equals(mGlobal.GetLangString(884)) Then
                    oFirstRow(0) = "TROPICAL PROTEIN"
                End If
                ' The row is added even when no branch matched, such as for text typed into the
                ' combo. Its single column then keeps the DataColumn default of DBNull.
                oFeedTypeData.Rows.Add(oFirstRow)
            End If
            ' The mill filter holds the combo text as-is in a Mill_ID column. An empty text leaves
            ' the table with no columns, the same way as the feed-type table.
            If Not (Convert.ToString(Me.cboMillForMaster.Text) = "") Then
                oMillIDsToGetDataData.Columns.Add(New DataColumn("Mill_ID"))
                oFirstRow = oMillIDsToGetDataData.NewRow()
                oFirstRow("Mill_ID") = Me.cboMillForMaster.Text
                oMillIDsToGetDataData.Rows.Add(oFirstRow)
            End If
            ' A fresh cFeed_Master replaces the previous one on every call, so LoadMasterFeeds and
            ' MakeCompositeAsFeedInVisible always read the result of the latest search.
            Me.moMasterFeeds = New cFeed_Master

            Me.moMasterFeeds.FeedSearchString = txtSearchFor.Text
            Me.moMasterFeeds.FeedTypesToGetFeed = oFeedTypeData
            Me.moMasterFeeds.MillIDsToGetFeed = oMillIDsToGetDataData
            Me.moMasterFeeds.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
            Me.moMasterFeeds.IsChemicalComponentRequired = False


            If Me.moMasterFeeds.GetFeedDetails() Then
                bRetValue = True
            End If
        Catch ex As Exception
            bRetValue = False

        Finally
            GetMasterFeedsData = bRetValue
        End Try
    End Function

    ''' <summary>
    ''' Makes every master row visible again and then hides at most one row: the composite currently
    ''' open for editing. This happens only when the feed-type filter is the GetLangString(100) or
    ''' GetLangString(813) entry, the composite is not new, and txtComposite has a name.
    ''' </summary>
    Private Sub MakeCompositeAsFeedInVisible()
        Dim loFeedRow As DataGridViewRow
        Dim iIndex As Integer = 0
        Dim iFeedIndex As Integer = 0
        Try
            ' Resetting visibility first means a row hidden by an earlier load or filter reappears
            ' before the check runs again.
            For iIndex = 0 To grdMasterFeedbank.RowCount - 1 Step 1
                Me.grdMasterFeedbank.Rows(iIndex).Visible = True
            Next iIndex
            If ("" & Me.cboFeedTypes.Text = GetLangString(100)) Or ("" & Me.cboFeedTypes.Text = GetLangString(813)) Then
                If Not Me.mbNewComposite Then
                    If Not Me.txtComposite.Text = "" Then
                        For iIndex = 0 To grdMasterFeedbank.RowCount - 1 Step 1
                            ' The hidden FeedIndex cell holds the position in moMasterFeeds' lists
                            ' written by LoadMasterFeeds. It is converted through CInt1 so
                            ' FeedType can be looked up for that feed.
                            iFeedIndex = moGlobalGen.CInt1("" & Me.grdMasterFeedbank.Rows(iIndex).Cells(msGridCol_FeedIndex).Value)
                            ' The comparison is case-sensitive against "Composite" in mixed case,
                            ' unlike the uppercase keys used for the combo mapping.
                            If Me.moMasterFeeds.FeedType(iFeedIndex) = "Composite" Then
                                loFeedRow = Me.grdMasterFeedbank.Rows(iIndex)
                                ' A row matches only when name, mill and source all agree with
                                ' txtComposite, cboMill and lblCompositecode. And is used rather
                                ' than AndAlso, so all three late-bound comparisons run; Exit For
                                ' stops at the first match.
                                If loFeedRow.Cells(msGridCol_FeedName).Value = Me.txtComposite.Text And loFeedRow.Cells(msGridCol_MillID).Value = Me.cboMill.Text And loFeedRow.Cells(msGridCol_SourceID).Value = Me.lblCompositecode.Text Then
                                    Me.grdMasterFeedbank.Rows(iIndex).Visible = False
                                    Exit For
                                End If
                                loFeedRow = Nothing
                            End If
                        Next
                    End If
                End If
            End If
            '' Make the Composite as feed invisible in the grid
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' NoOfFeedsInMasterFeedBank is treated as the highest index, not a count. A value of 4 gives 5
    ''' rows filled at indexes 0 to 4. A value of -1 fails the test, clears the grid and disables
    ''' btnAddFeedToComposite. Nothing in this method re-enables that button.
    ''' </summary>
    Private Function LoadMasterFeeds() As Boolean

        Dim bRetValue As Boolean
        Dim iCount As Integer = 0

        Try
            With Me.moMasterFeeds

                Me.grdMasterFeedbank.Rows.Clear()

                If Me.moMasterFeeds.NoOfFeedsInMasterFeedBank + 1 > 0 Then

                    ' Setting RowCount creates the blank rows up front, so the loop can address
                    ' Rows(iCount) directly instead of adding rows one by one.
                    Me.grdMasterFeedbank.RowCount = CInt(Me.moMasterFeeds.NoOfFeedsInMasterFeedBank + 1)


                    For iCount = 0 To CInt(Me.moMasterFeeds.NoOfFeedsInMasterFeedBank)
                        Me.grdMasterFeedbank.Rows(iCount).Cells(msGridCol_FeedName).Value = .FeedName(iCount)
                        Me.grdMasterFeedbank.Rows(iCount).Cells(msGridCol_MillID).Value = .FeedMillID(iCount)
                        Me.grdMasterFeedbank.Rows(iCount).Cells(msGridCol_SourceID).Value = .FeedSourceID(iCount)
                        ' The stored index ties each grid row back to the moMasterFeeds lists.
                        ' Sorting or hiding rows therefore does not break the FeedType lookups in
                        ' MakeCompositeAsFeedInVisible.
                        Me.grdMasterFeedbank.Rows(iCount).Cells(msGridCol_FeedIndex).Value = .FeedIndex(iCount)
                    Next

                    ' Colors are applied only after all rows exist, so every filled row is styled.
                    Me.ApplyColorSettings(Me.grdMasterFeedbank)

                Else

                    Me.grdMasterFeedbank.Rows.Clear()
                    Me.btnAddFeedToComposite.Enabled = False

                End If

            End With

            ' This runs after either branch so that the composite hiding matches the freshly
            ' loaded rows.
            Call MakeCompositeAsFeedInVisible()
            bRetValue = True

        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)

        Finally
            LoadMasterFeeds = bRetValue
        End Try

    End Function
    ''' <summary>
    ''' Rebuilds cboFeedTypes from cFeedTypes, putting the GetLangString(100) entry first and then
    ''' one translated entry per recognised type. Returns True only when GetFeedTypes succeeds and
    ''' at least one type exists; otherwise the combo is left empty.
    ''' </summary>
    Private Function FillFeedTypes() As Boolean

        Dim bRetValue As Boolean

        Dim iCount As Integer
        Dim loFeedTypes As cFeedTypes = Nothing
        Dim lsFeedType As String

        bRetValue = False
        iCount = 0

        Try

            Me.cboFeedTypes.Items.Clear()

            loFeedTypes = New cFeedTypes
            With loFeedTypes

                If .GetFeedTypes(True) Then
                    If .NoOfFeedTypes > 0 Then
                        Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(100))
                        For iCount = 0 To .NoOfFeedTypes - 1
                            ' ToUpper makes the stored casing irrelevant. A type with no matching
                            ' branch is skipped, so it never appears in the list and cannot be
                            ' chosen as a filter.
                            lsFeedType = .FeedType(iCount).ToUpper

                            If lsFeedType.Equals("COMPOSITE") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(813))
                            ElseIf lsFeedType.Equals("ADDITIVE") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(870))
                            ElseIf lsFeedType.Equals("AMINO ACID") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(871))
                            ElseIf lsFeedType.Equals("ANIMAL PROTEIN") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(872))
                            ElseIf lsFeedType.Equals("CALF LIQUID FEED") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(885))
                            ElseIf lsFeedType.Equals("COMMERCIAL FAT") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(873))
                            ElseIf lsFeedType.Equals("COMMERCIAL MIN/VIT") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(874))
                            ElseIf lsFeedType.Equals("COMMERCIAL PROTEIN") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(875))
                            ElseIf lsFeedType.Equals("ENERGY") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(876))
                            ElseIf lsFeedType.Equals("FAT") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(104))
                            ElseIf lsFeedType.Equals("GRAIN TYPE FORAGE") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(877))
                            ElseIf lsFeedType.Equals("HAY CROP FORAGE") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(878))
                            ElseIf lsFeedType.Equals("MIN/VIT") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(879))
                            ElseIf lsFeedType.Equals("PLANT PROTEIN") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(880))
                            ElseIf lsFeedType.Equals("TROPICAL ENERGY") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(881))
                            ElseIf lsFeedType.Equals("TROPICAL GRAIN FORAGE") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(882))
                            ElseIf lsFeedType.Equals("TROPICAL HAY CROP FORAGE") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(883))
                            ElseIf lsFeedType.Equals("TROPICAL PROTEIN") Then
                                Me.cboFeedTypes.Items.Add(mGlobal.GetLangString(884))
                            End If
                        Next

                        bRetValue = True

                    End If
                End If
            End With

        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)

        Finally
            loFeedTypes = Nothing
            FillFeedTypes = bRetValue
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds moMills as a one-column table of mill IDs on every call. The combo is optional:
    ''' passing Nothing sets bFillListCount False, so only the table is filled. The combo is cleared
    ''' before the fetch, so a failed GetMills leaves it empty and moMills with no columns.
    ''' </summary>
    Private Function FillMills(ByRef oCheckList As ComboBox) As Boolean
        Dim bRetValue As Boolean
        Dim loMills As cMill = Nothing
        bRetValue = False
        Dim iCnt As Integer = 0
        Dim oFirstRow As DataRow = Nothing
        Dim bFillListCount As Boolean = True

        Try

            If Not (oCheckList Is Nothing) Then
                'modify the code so that for each time call of filemill list is not append 
                oCheckList.Items.Clear()
            Else
                bFillListCount = False
            End If

            moMills = New DataTable()

            loMills = New cMill

            If loMills.GetMills(True) Then
                ' The Mill_ID column is added only after GetMills succeeds, matching the column
                ' name that GetMasterFeedsData uses for its mill filter table.
                moMills.Columns.Add("Mill_ID")
                With loMills
                    For iCnt = 0 To .NoOfMills - 1

                        oFirstRow = Me.moMills.NewRow()
                        oFirstRow("Mill_ID") = (.MillID(iCnt))
                        If bFillListCount Then
                            oCheckList.Items.Add(.MillID(iCnt))
                        End If
                        Me.moMills.Rows.Add(oFirstRow)
                    Next
                End With
                bRetValue = True
            End If


        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
        Finally
            FillMills = bRetValue
        End Try
    End Function
    ''' <summary>
    ''' Fills cboProductTypes with every product type ID and selects the one flagged as default.
    ''' miDefaultProductType stores the list position, not the ID.
    ''' </summary>
    Private Function FillProductTypes() As Boolean

        Dim bRetValue As Boolean
        Dim oProdTypes As cProductTypes = Nothing
        Dim oProdTypeData As DataTable = Nothing
        Dim iCount As Integer = 0
        Dim oFirstRow As DataRow = Nothing

        Try

            Me.cboProductTypes.Items.Clear()

            oProdTypeData = New DataTable()
            oProdTypes = New cProductTypes

            If oProdTypes.GetProductTypes(True) Then

                oProdTypeData.Columns.Add("ProductTypeID")

                With oProdTypes
                    For iCount = 0 To .NoOfProductTypes - 1

                        oFirstRow = oProdTypeData.NewRow()
                        oFirstRow("ProductTypeID") = .ProductTypeID(iCount)
                        Me.cboProductTypes.Items.Add(.ProductTypeID(iCount))
                        ' If several types are flagged as default, the last one in the loop wins
                        ' both miDefaultProductType and the combo text.
                        If .IsProductTypeSetAsDefault(iCount) Then
                            Me.miDefaultProductType = iCount
                            Me.cboProductTypes.Text = .ProductTypeID(iCount)
                        End If
                        oProdTypeData.Rows.Add(oFirstRow)
                    Next
                End With

                bRetValue = True

            End If

        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)

        Finally
            FillProductTypes = bRetValue
        End Try

    End Function
    ''' <summary>
    ''' Checks whether a master grid row is already in grdFeedDetails by comparing name, mill and
    ''' source, the same three keys that identify the edited composite. An index outside the master
    ''' grid raises inside the Try, is reported, and the method returns False.
    ''' </summary>
    Private Function IsFeedAddedToComposite(ByVal iMasterFeedRwoIndex As Integer) As Boolean

        Dim bRetValue As Boolean
        Dim loMasterGridRefRow As DataGridViewRow


        bRetValue = False

        Try

            loMasterGridRefRow = Me.grdMasterFeedbank.Rows(iMasterFeedRwoIndex)

            For iRowCount As Integer = 0 To Me.grdFeedDetails.RowCount - 1
                ' The three comparisons use And, so all are evaluated. The first detail row where
                ' all match ends the search.
                If Me.grdFeedDetails.Rows(iRowCount).Cells(msGridCol_FeedName).Value = loMasterGridRefRow.Cells(msGridCol_FeedName).Value _
                    And Me.grdFeedDetails.Rows(iRowCount).Cells(msGridCol_MillID).Value = loMasterGridRefRow.Cells(msGridCol_MillID).Value _
                    And Me.grdFeedDetails.Rows(iRowCount).Cells(msGridCol_SourceID).Value = loMasterGridRefRow.Cells(msGridCol_SourceID).Value Then
                    bRetValue = True
                    Exit For
                End If
            Next

            loMasterGridRefRow = Nothing

        Catch ex As Exception
            bRetValue = False
            moException.HandleException(ex)
        Finally
            IsFeedAddedToComposite = bRetValue
        End Try

    End Function


#End Region

#Region " Set Column Names of grdFeedDetails "
    ''' <summary>
    ''' Does nothing until grdFeedDetails has columns. optAsDM chooses which amount and percent
    ''' column pair is shown, and the current unit chooses the header texts. lblTotalWt depends only
    ''' on the unit: string 369 for metric and 371 otherwise, in both branches.
    ''' </summary>
    Private Sub SetColumnsName()
        Try
            If grdFeedDetails.ColumnCount > 0 Then
                If optAsDM.Checked Then
                    grdFeedDetails.Columns(msGridCol_FEDFeedAmount).Visible = False
                    grdFeedDetails.Columns(msGridCol_FEDDMPercentValue).Visible = False
                    grdFeedDetails.Columns(msGridCol_DMFeedAmount).Visible = True
                    grdFeedDetails.Columns(msGridCol_DMPercentValue).Visible = True
                    If LanriVex.cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label Then
                        grdFeedDetails.Columns(msGridCol_DMFeedAmount).HeaderText = mGlobal.GetLangString(364)
                        ' The percent header is the same for both units; only the amount header
                        ' changes with the unit.
                        grdFeedDetails.Columns(msGridCol_DMPercentValue).HeaderText = mGlobal.GetLangString(363)
                        lblTotalWt.Text = "(" & mGlobal.GetLangString(369) & ")"
                    Else
                        lblTotalWt.Text = "(" & mGlobal.GetLangString(371) & ")"
                        grdFeedDetails.Columns(msGridCol_DMFeedAmount).HeaderText = mGlobal.GetLangString(367)
                        grdFeedDetails.Columns(msGridCol_DMPercentValue).HeaderText = mGlobal.GetLangString(363)
                    End If
                Else
                    grdFeedDetails.Columns(msGridCol_DMFeedAmount).Visible = False
                    grdFeedDetails.Columns(msGridCol_DMPercentValue).Visible = False
                    grdFeedDetails.Columns(msGridCol_FEDFeedAmount).Visible = True
                    grdFeedDetails.Columns(msGridCol_FEDDMPercentValue).Visible = True
                    If LanriVex.cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.Metric_Label Then
                        grdFeedDetails.Columns(msGridCol_FEDFeedAmount).HeaderText = mGlobal.GetLangString(365)
                        grdFeedDetails.Columns(msGridCol_FEDDMPercentValue).HeaderText = mGlobal.GetLangString(362)
                        lblTotalWt.Text = "(" & mGlobal.GetLangString(369) & ")"
                    Else
                        lblTotalWt.Text = "(" & mGlobal.GetLangString(371) & ")"
                        grdFeedDetails.Columns(msGridCol_FEDFeedAmount).HeaderText = mGlobal.GetLangString(366)
                        grdFeedDetails.Columns(msGridCol_FEDDMPercentValue).HeaderText = mGlobal.GetLangString(362)
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region " SetColorSetting of Column grdFeedDetails "
    ''' <summary>
    ''' When chkSetAmount is checked, the amount cells alternate between even and odd colors
    ''' starting with even at row 0. The last two rows are left with their current color, and with
    ''' fewer than three rows nothing changes. When unchecked, every row, including the last two,
    ''' gets the read-only color.
    ''' </summary>
    Private Sub SetColorSettings()

        Dim iIndex As Integer = 0

        Try
            If chkSetAmount.Checked Then
                For iIndex = 0 To grdFeedDetails.RowCount - 3
                    If iIndex Mod 2 = 0 Then
                        grdFeedDetails.Rows(iIndex).Cells(msGridCol_DMFeedAmount).Style.BackColor = cColorSetting.EvenColor
                        grdFeedDetails.Rows(iIndex).Cells(msGridCol_FEDFeedAmount).Style.BackColor = cColorSetting.EvenColor
                    Else
                        grdFeedDetails.Rows(iIndex).Cells(msGridCol_DMFeedAmount).Style.BackColor = cColorSetting.OddColor
                        grdFeedDetails.Rows(iIndex).Cells(msGridCol_FEDFeedAmount).Style.BackColor = cColorSetting.OddColor
                    End If
                Next
            Else

                For iIndex = 0 To grdFeedDetails.RowCount - 1
                    grdFeedDetails.Rows(iIndex).Cells(msGridCol_DMFeedAmount).Style.BackColor = cColorSetting.ReadOnlyColumnBackColor
                    grdFeedDetails.Rows(iIndex).Cells(msGridCol_FEDFeedAmount).Style.BackColor = cColorSetting.ReadOnlyColumnBackColor
                Next
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
#End Region

#Region "Set Screen Properties"
    ''' <summary>
    ''' The icon is taken from the frmMainScreen default instance. The minimum size comes from
    ''' miForm_MinWidth and miForm_MinHeight, so a restored window cannot shrink below them.
    ''' </summary>
    Private Sub SetFormProperties()
        Try
            Me.MinimumSize = New System.Drawing.Size(miForm_MinWidth, miForm_MinHeight)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.WindowState = FormWindowState.Maximized
            Me.Icon = frmMainScreen.Icon
            Me.MinimizeBox = False
            Me.MaximizeBox = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region
End Class
