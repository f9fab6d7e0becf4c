' Builds the columns of the feed grid in a fixed order. The order is a select checkbox, then
' identifying, price, lab and tag columns, then nutrient groups added by separate functions, then
' hidden bookkeeping columns. One flag chooses between the editable layout and the read-only user
' feedbank layout. It changes read-only state and visibility, and decides whether some columns are
' combo boxes, text boxes or buttons. Each group function records the start and end column indices
' of its columns as one entry in muGroupPageDetails, and stores that entry's position in its own
' index field. The group functions rely on AddColumnsToGrid having set dgvFeeds,
' muGroupPageDetails and the feedbank flag first.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports LanriVex.JALNENEXEntitiesDAL
Imports LanriVex.cChemicalComponent
Imports PriroZo
Imports Newtonsoft.Json

Partial Module mHandleFeedForm


    'If the instance speifies user feedbank, we are populating the grid differently. 

    Friend Function AddColumnsToGrid(ByRef oGridView As DataGridView, ByVal bColumnReadOnly As Boolean) As Boolean
        ' Returns True only when every nutrient group function in the chain below succeeded. Any
        ' exception is passed to moException and yields False instead of propagating to the
        ' caller.
        Dim oCheckBoxColumn As DataGridViewCheckBoxColumn = Nothing
        Dim oTextBoxColumn As DataGridViewTextBoxColumn = Nothing
        Dim oComboBoxColumn As DataGridViewComboBoxColumn = Nothing
        Dim oButtonColumn As DataGridViewButtonColumn = Nothing


        Dim bRet As Boolean = False
        Try
            ' Stored in the module field because the group functions below add their columns
            ' through dgvFeeds rather than through a parameter.
            dgvFeeds = oGridView

            'Turning this on cause a problem in the view grid.
            dgvFeeds.AllowUserToResizeColumns = True
            ' A fresh collection on each call means the group index fields set below start again
            ' at 0. General gets position 0, PRT gets 1, CHO gets 2, and so on in chain order.
            muGroupPageDetails = New Collection(Of tabPageDetails)

            ' The read-only flag also serves as the feedbank screen flag. The group functions
            ' check this field to decide which note and submission columns to add.
            mbForUserFeedbankScrren = bColumnReadOnly

            ' Clearing first lets a repeated call rebuild the grid without duplicate columns. It
            ' also makes the ColumnCount values recorded by the group functions count from this
            ' layout only.
            dgvFeeds.Columns.Clear()

            'Using the text boxes here to alow usr data entry and more usr freindly
            'Then we can load these into other structures later when we finish the data validation.
            'Add the checkbox for user to indicate which rows are selected

            oCheckBoxColumn = New DataGridViewCheckBoxColumn
            ' Columns are named with the module's name fields so later code can find a column by
            ' name, as the msFeedNoteDesc lookup further down does.
            oCheckBoxColumn.Name = msSelect
            oCheckBoxColumn.HeaderText = GetLangString(7)
            oCheckBoxColumn.Width = 45

            ' Every fixed column carries the same language string in Tag, while each nutrient
            ' column below carries its component's GroupID instead.
            oCheckBoxColumn.Tag = GetLangString(100)
            oCheckBoxColumn.SortMode = DataGridViewColumnSortMode.NotSortable

            dgvFeeds.Columns.Add(oCheckBoxColumn)
            ' Setting the variable to Nothing only drops the local reference; the grid keeps the
            ' column, and the variable is reused for the next one.
            oCheckBoxColumn = Nothing

            'Source ID
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msSourceID
            ' ReadOnly follows the flag, so the identifying cells are editable only outside the
            ' feedbank screen.
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.HeaderText = GetLangString(9)

            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msFeedName
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.HeaderText = GetLangString(8)
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            'Mill ID - Change to use combo box and DTW
            If bColumnReadOnly = False Then
                ' In the editable layout Mill ID is a combo box so the user picks from a list. In
                ' the read-only layout the text box below shows the stored value as it is.
                oComboBoxColumn = New DataGridViewComboBoxColumn
                oComboBoxColumn.Name = msMill_ID
                oComboBoxColumn.ReadOnly = bColumnReadOnly
                oComboBoxColumn.HeaderText = GetLangString(93)
                oComboBoxColumn.Tag = GetLangString(100)
                oComboBoxColumn.SortMode = DataGridViewColumnSortMode.Automatic
                dgvFeeds.Columns.Add(oComboBoxColumn)
                ' Freezing a DataGridView column also freezes every column displayed to its left.
                ' Select, source ID, feed name and mill ID therefore stay in view while the user
                ' scrolls across the nutrient columns.
                oComboBoxColumn.Frozen = True
                oComboBoxColumn = Nothing
            Else
                'Rember we we loading any feed.
                oTextBoxColumn = New DataGridViewTextBoxColumn
                oTextBoxColumn.Name = msMill_ID
                oTextBoxColumn.ReadOnly = bColumnReadOnly
                oTextBoxColumn.HeaderText = GetLangString(93)
                oTextBoxColumn.Tag = GetLangString(100)
                oTextBoxColumn.SortMode = DataGridViewColumnSortMode.Automatic
                dgvFeeds.Columns.Add(oTextBoxColumn)
                oTextBoxColumn.Frozen = True
                oTextBoxColumn = Nothing

            End If


            'Feed Type - convert to boolean for the user.

            oComboBoxColumn = New DataGridViewComboBoxColumn
            oComboBoxColumn.Name = msFeedType
            oComboBoxColumn.ReadOnly = True
            oComboBoxColumn.HeaderText = GetLangString(4)
            oComboBoxColumn.Tag = GetLangString(100)
            ' Added hidden and read-only in both layouts, so it can hold a per-row value without
            ' being shown or edited.
            oComboBoxColumn.Visible = False
            dgvFeeds.Columns.Add(oComboBoxColumn)
            oComboBoxColumn = Nothing


            'LastUpdateDate
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msLastUpdateDate
            oTextBoxColumn.ReadOnly = True
            oTextBoxColumn.HeaderText = GetLangString(94)
            ' The date pattern is read from the current culture once, when the column is built.
            ' Setting ValueType to DateTime matters because a format string only takes effect on
            ' cells that hold DateTime values.
            oTextBoxColumn.DefaultCellStyle.Format = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            oTextBoxColumn.ValueType = Type.GetType("System.DateTime")
            oTextBoxColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msPriceLastUpdateDate
            oTextBoxColumn.ReadOnly = True
            oTextBoxColumn.HeaderText = GetLangString(713)
            oTextBoxColumn.DefaultCellStyle.Format = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            oTextBoxColumn.ValueType = Type.GetType("System.DateTime")
            oTextBoxColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            'EditedBy
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msEditedBy
            oTextBoxColumn.ReadOnly = True
            oTextBoxColumn.HeaderText = GetLangString(95)
            oTextBoxColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            'Price per ton
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msFeedPrice
            oTextBoxColumn.HeaderText = GetLangString(96)
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.Tag = GetLangString(100)
            ' Uses the module's shared numeric format, the same one the nutrient columns use.
            oTextBoxColumn.DefaultCellStyle.Format = msNumber_Fromat
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            'Unlockable
            oCheckBoxColumn = New DataGridViewCheckBoxColumn
            oCheckBoxColumn.Name = msFeedUnlockable
            oCheckBoxColumn.ReadOnly = bColumnReadOnly
            oCheckBoxColumn.Width = 50

            oCheckBoxColumn.Tag = GetLangString(100)
            oCheckBoxColumn.HeaderText = GetLangString(97)
            dgvFeeds.Columns.Add(oCheckBoxColumn)
            oCheckBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msPurchased
            oTextBoxColumn.HeaderText = GetLangString(843)
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            ' The purchased and nutrient-spec columns are centred, not sortable, and fixed at 75
            ' wide, while most other text columns keep the default width.
            oTextBoxColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            oTextBoxColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            oTextBoxColumn.Width = 75
            oTextBoxColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msDisplayNutrientSpecs
            oTextBoxColumn.HeaderText = GetLangString(806)
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            oTextBoxColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            oTextBoxColumn.Width = 75
            oTextBoxColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            'Lab
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msFeedLab
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.HeaderText = GetLangString(773)
            ' MaxInputLength caps only what the user types in edit mode; values set from code are
            ' not cut to this length.
            oTextBoxColumn.MaxInputLength = miLabLength
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.ValueType = Type.GetType("System.String")

            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing
            'SampleID
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msFeedLabSampleID
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.HeaderText = GetLangString(774)
            oTextBoxColumn.MaxInputLength = miLabSampleIDLength
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.ValueType = Type.GetType("System.String")
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing


            'need to add the two submission columns
            If mbForUserFeedbankScrren = False Then
                'Submission Dates
                oButtonColumn = New DataGridViewButtonColumn
                ' The submission dates button exists only in the editable layout. In the feedbank
                ' layout the single-date text column below takes its place under the same header.
                oButtonColumn.Name = msSampleSubmissionDates

                oButtonColumn.ReadOnly = False

                oButtonColumn.HeaderText = GetLangString(775)
                dgvFeeds.Columns.Add(oButtonColumn)
                oButtonColumn = Nothing
            End If
            'Date we submitted sample to Lab
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msSampleSubmissionDate
            oTextBoxColumn.HeaderText = GetLangString(775)
            oTextBoxColumn.DefaultCellStyle.Format = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            oTextBoxColumn.ReadOnly = True
            ' Shown only on the feedbank screen. In the editable layout it stays in the grid but
            ' hidden, next to the button column that shares its header.
            If mbForUserFeedbankScrren Then
                oTextBoxColumn.Visible = True
            Else
                oTextBoxColumn.Visible = False
            End If
            oTextBoxColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing


            'TAG - 20200107
            oTextBoxColumn = New DataGridViewTextBoxColumn
            ' The tag and the four alternate ID columns are string-typed and follow the read-only
            ' flag like the other identifiers.
            oTextBoxColumn.Name = msTAG_ID
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.HeaderText = GetLangString(800)
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.ValueType = Type.GetType("System.String")

            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msALT_ID_1
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.HeaderText = GetLangString(801)
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.ValueType = Type.GetType("System.String")

            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msALT_ID_2
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.HeaderText = GetLangString(802)
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.ValueType = Type.GetType("System.String")

            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing


            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msALT_ID_3
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.HeaderText = GetLangString(803)
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.ValueType = Type.GetType("System.String")

            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing


            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msALT_ID_4
            oTextBoxColumn.ReadOnly = bColumnReadOnly
            oTextBoxColumn.HeaderText = GetLangString(804)
            oTextBoxColumn.Tag = GetLangString(100)
            oTextBoxColumn.ValueType = Type.GetType("System.String")

            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn = Nothing

            ' End of TAG - 20200107


            'Feed Password 
            If mbForUserFeedbankScrren Then
                ' The password column is a plain text box on the feedbank screen and a combo box
                ' otherwise. Both use the same name, so lookups by msFeedPWD work in either
                ' layout.
                oTextBoxColumn = New DataGridViewTextBoxColumn
                oTextBoxColumn.Name = msFeedPWD
                oTextBoxColumn.ReadOnly = bColumnReadOnly
                oTextBoxColumn.Tag = GetLangString(100)
                oTextBoxColumn.HeaderText = GetLangString(549)

                dgvFeeds.Columns.Add(oTextBoxColumn)
                oTextBoxColumn = Nothing
            Else
                oComboBoxColumn = New DataGridViewComboBoxColumn
                oComboBoxColumn.Name = msFeedPWD
                oComboBoxColumn.ReadOnly = bColumnReadOnly
                oComboBoxColumn.HeaderText = GetLangString(549)
                oComboBoxColumn.Tag = GetLangString(100)
                dgvFeeds.Columns.Add(oComboBoxColumn)
                oComboBoxColumn = Nothing
            End If

            'Don't block adding because of bColumn readonly. This flag is effect by IsLoading

            bRet = AddColumnsForGeneralGroup(bColumnReadOnly)
            If bRet Then
                bRet = AddColumnsForPRTGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForCHOGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForFatGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForRatesGroup(bColumnReadOnly)
            End If

            'TAG20190915 - Adding to Grid as readonly vaules. 
            If bRet Then
                bRet = AddColumnsForIDs_CHO_PRT_Group(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForIDs_FAs_Group(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForAAGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForMineralsGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForVitaminesGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForAdditivesGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForBioAvailsGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForOptimizeGroup(bColumnReadOnly)
            End If

            If bRet Then
                bRet = AddColumnsForMycotoxinGroup(bColumnReadOnly)
            End If

            If mbForUserFeedbankScrren Then
                ' The note description column was added hidden inside the General group. On the
                ' feedbank screen it is moved to the last display position and shown, while its
                ' column index, and so the General range, stays unchanged.
                dgvFeeds.Columns(msFeedNoteDesc).DisplayIndex = dgvFeeds.ColumnCount - 1
                dgvFeeds.Columns(msFeedNoteDesc).Visible = True
                ' The submission date column is shown here only when the feedbank version value is
                ' at least 12.
                If mnFeedbank_Version_UserFeedbank >= 12 Then dgvFeeds.Columns(msSampleSubmissionDate).Visible = True
            End If


            ' These trailing columns are added whatever bRet holds and after every group range was
            ' recorded, so they fall outside all ranges in muGroupPageDetails. All of them are
            ' hidden and read-only.
            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msChangedRow
            oTextBoxColumn.ReadOnly = True
            oTextBoxColumn.HeaderText = GetLangString(714)
            oTextBoxColumn.Visible = False
            dgvFeeds.Columns.Add(oTextBoxColumn)

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msFeedIndex
            oTextBoxColumn.ReadOnly = True
            oTextBoxColumn.HeaderText = GetLangString(715)
            oTextBoxColumn.Visible = False
            dgvFeeds.Columns.Add(oTextBoxColumn)


            oTextBoxColumn = New DataGridViewTextBoxColumn
            ' This column is named by a literal rather than a name field, so any lookup must use
            ' the same literal text.
            oTextBoxColumn.Name = "Source"
            oTextBoxColumn.HeaderText = GetLangString(98)
            oTextBoxColumn.ReadOnly = True
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn.Visible = False
            oTextBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msCopiedFeedIndex
            ' The header is empty; the column is hidden below, so the header never shows.
            oTextBoxColumn.HeaderText = ""
            oTextBoxColumn.ReadOnly = True
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn.Visible = False
            oTextBoxColumn = Nothing

            oTextBoxColumn = New DataGridViewTextBoxColumn
            oTextBoxColumn.Name = msFeedIWP
            oTextBoxColumn.HeaderText = ""
            oTextBoxColumn.ReadOnly = True
            dgvFeeds.Columns.Add(oTextBoxColumn)
            oTextBoxColumn.Visible = False
            oTextBoxColumn = Nothing
        Catch ex As Exception
            bRet = False
            moException.HandleException(ex)
        Finally
            ' Assigning the function name in Finally returns bRet on both the normal path and the
            ' exception path.
            AddColumnsToGrid = bRet
        End Try
    End Function

    ''' <summary>
    ''' Adds the note columns, the general nutrients and the JALNENEX columns as one group, and
    ''' records its column range in muGroupPageDetails.
    ''' </summary>
    Private Function AddColumnsForGeneralGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        ' Example of the recorded range: with 20 columns before the call, the editable layout and
        ' 10 general components, StartColIndex is 20. EndRowIndex is 20 + 1 note button + 1 note
        ' description + 10 + 3 JALNENEX = 35, one past the last index 34.
        Dim bRet As Boolean = False
        Dim nColIndex As Integer = 0
        Dim oTBColumn As DataGridViewTextBoxColumn
        Dim oBColumn As DataGridViewButtonColumn

        Try
            Dim oTabPagedetails As tabPageDetails = New tabPageDetails

            ' ColumnCount is the index the next added column will receive, so it marks this
            ' group's first column.
            oTabPagedetails.StartColIndex = dgvFeeds.ColumnCount

            'add note
            If mbForUserFeedbankScrren = False Then
                ' The note button is added only in the editable layout, so on the feedbank screen
                ' the General range holds one column fewer.
                oBColumn = New DataGridViewButtonColumn
                oBColumn.Name = msFeedNote
                oBColumn.ReadOnly = False
                oBColumn.HeaderText = GetLangString(855)

                dgvFeeds.Columns.Add(oBColumn)
                oBColumn = Nothing
            End If

            oTBColumn = New DataGridViewTextBoxColumn
            oTBColumn.Name = msFeedNoteDesc
            oTBColumn.HeaderText = GetLangString(691)
            oTBColumn.ReadOnly = True

            ' Hidden here in both layouts; AddColumnsToGrid makes it visible later, and only on
            ' the feedbank screen.
            oTBColumn.Visible = False
            dgvFeeds.Columns.Add(oTBColumn)
            oTBColumn = Nothing

            ' With no general components the loop is skipped, and the range still covers the note
            ' and JALNENEX columns.
            If General_ChemicalComponents.Count > 0 Then
                For nColIndex = 0 To General_ChemicalComponents.Count - 1
                    oTBColumn = New DataGridViewTextBoxColumn
                    oTBColumn.Name = General_ChemicalComponents(nColIndex).ComponentName
                    oTBColumn.HeaderText = oTBColumn.Name
                    oTBColumn.Width = 100
                    oTBColumn.MaxInputLength = 8
                    ' The component's GroupID goes into Tag, which sets nutrient columns apart
                    ' from the fixed columns and their shared language-string Tag.
                    oTBColumn.Tag = General_ChemicalComponents(nColIndex).GroupID
                    oTBColumn.ReadOnly = bColumnsReadOnly
                    oTBColumn.DefaultCellStyle.Format = msNumber_Fromat
                    ' Components not shown on the interface still get a column, hidden, so they
                    ' take an index inside this group's range.
                    oTBColumn.Visible = General_ChemicalComponents(nColIndex).ShowOnInterface
                    dgvFeeds.Columns.Add(oTBColumn)
                    oTBColumn = Nothing
                Next
            End If

            ' These three JALNENEX columns are always read-only and count inside the General
            ' group's range.
            oTBColumn = New DataGridViewTextBoxColumn
            oTBColumn.Name = msJALNENEX_SourceID
            oTBColumn.ReadOnly = True
            oTBColumn.HeaderText = GetLangString(844)
            oTBColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTBColumn)
            oTBColumn = Nothing

            oTBColumn = New DataGridViewTextBoxColumn
            oTBColumn.Name = msJALNENEX_Name
            oTBColumn.ReadOnly = True
            oTBColumn.HeaderText = GetLangString(845)
            oTBColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTBColumn)
            oTBColumn = Nothing

            oTBColumn = New DataGridViewTextBoxColumn
            oTBColumn.Name = msJALNENEX_CreateDate
            oTBColumn.ReadOnly = True
            oTBColumn.HeaderText = GetLangString(846)
            oTBColumn.DefaultCellStyle.Format = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
            oTBColumn.Tag = GetLangString(100)
            dgvFeeds.Columns.Add(oTBColumn)
            oTBColumn = Nothing

            ' EndRowIndex is ColumnCount after the last add, so it is exclusive: one past this
            ' group's last column index, and equal to the next group's StartColIndex.
            oTabPagedetails.EndRowIndex = dgvFeeds.ColumnCount
            ' Read before Add, so the index field holds the position this entry gets in
            ' muGroupPageDetails.
            miGeneral_TabIndex = muGroupPageDetails.Count
            muGroupPageDetails.Add(oTabPagedetails)

            bRet = True
        Catch ex As Exception
            bRet = False
            moException.HandleException(ex)
        Finally
            AddColumnsForGeneralGroup = bRet
        End Try
    End Function
    ''' <summary>
    ''' Adds one text column for each entry of PROTINE_ChemicalComponents, except two entries
    ''' skipped by database name. It then records the group's column range and its position in
    ''' muGroupPageDetails, in the same way as the General group.
    ''' </summary>
    Private Function AddColumnsForPRTGroup(ByVal bColumnsReadOnly As Boolean) As Boolean
        Dim bRet As Boolean = False
        Dim nColIndex As Integer = 0
        Dim oTBColumn As DataGridViewTextBoxColumn

        Try
            Dim oTabPagedetails As tabPageDetails = New tabPageDetails

            oTabPagedetails.StartColIndex = dgvFeeds.ColumnCount
            If PROTINE_ChemicalComponents.Count > 0 Then
                For nColIndex = 0 To PROTINE_ChemicalComponents.Count - 1
                    'ADICPL and NDICP are calculation variables.. Not real values and we do not want these in the grid.
                    If PROTINE_ChemicalComponents(nColIndex).ComponentNameFormDB <> "ADICP" And _
                       PROTINE_ChemicalComponents(nColIndex).ComponentNameFormDB <> "NDICP" Then
                        ' The skip test uses ComponentNameFormDB, while the column name uses
                        ' ComponentName. Skipped entries get no column, so 12 entries that include
                        ' both skipped names give a range of 10 columns.
                        oTBColumn = New DataGridViewTextBoxColumn
                        oTBColumn.Name = PROTINE_ChemicalComponents(nColIndex).ComponentName
                        oTBColumn.HeaderText = oTBColumn.Name
                        oTBColumn.Width = 80
                        oTBColumn.Tag = PROTINE_ChemicalComponents(nColIndex).GroupID
                        oTBColumn.ReadOnly = bColumnsReadOnly
                        oTBColumn.MaxInputLength = 8
                        oTBColumn.DefaultCellStyle.Format = msNumber_Fromat
                        ' Hidden components still get a column inside the range, as in the General
                        ' group.
                        oTBColumn.Visible = PROTINE_ChemicalComponents(nColIndex).ShowOnInterface
                        dgvFeeds.Columns.Add(oTBColumn)

                        oTBColumn = Nothing
                    End If

                Next
            End If

            ' The end is exclusive, as in the General group; an empty list leaves EndRowIndex
            ' equal to StartColIndex.
            oTabPagedetails.EndRowIndex = dgvFeeds.ColumnCount
            miPRT_TabIndex = muGroupPageDetails.Count
            muGroupPageDetails.Add(oTabPagedetails)

            bRet = True
        Catch ex As Exception
            bRet = False
            moException.HandleException(ex)
        Finally
            AddColumnsForPRTGroup = bRet
        End Try
    End Function
    ''' <summary>
    ''' Adds one text column for each entry of CHO_ChemicalComponents and records the group's column
    ''' range in muGroupPageDetails, as the PRT group does. The peNDF entry is the one case that
    ''' takes a different column name.
    ''' </summary>
    Private Function AddColumnsForCHOGroup(ByVal bColumnsToReadOnly As Boolean) As Boolean
        Dim bRet As Boolean = False
        Dim nColIndex As Integer = 0
        Dim oTBColumn As DataGridViewTextBoxColumn

        Try
            Dim oTabPagedetails As tabPageDetails = New tabPageDetails

            oTabPagedetails.StartColIndex = dgvFeeds.ColumnCount
            If CHO_ChemicalComponents.Count > 0 Then
                For nColIndex = 0 To CHO_ChemicalComponents.Count - 1
                    oTBColumn = New DataGridViewTextBoxColumn
                    ' Because the column is named from a language string instead of "peNDF", code
                    ' that finds this column by name must use that same language string.
                    If CHO_ChemicalComponents(nColIndex).ComponentName = "peNDF" Then
                        'The peNDF is a variable dependant on language will pick up the text for this componnet from language variables.
                        'For English it will peNDF for French it will be peNDFb. 
                        'This is only for peNDf in the CHO group.
                        'And it does not care about the database column name or the source name of the Nutrient Components.
                        'just what the component name is in the NutrientComponents table in the database.
                        'Also note that the NonPhysicalEffecptiveNDF (NDFS_PE) componnet is in the CHO group in the table but does not get used
                        'in the programing anywhere.
                        oTBColumn.Name = GetLangString(712)
                    Else
                        oTBColumn.Name = CHO_ChemicalComponents(nColIndex).ComponentName
                    End If

                    ' The header copies Name, so for the peNDF entry the header shows the language
                    ' text as well.
                    oTBColumn.HeaderText = oTBColumn.Name
                    oTBColumn.Width = 80
                    oTBColumn.ReadOnly = bColumnsToReadOnly
                    ' GroupID goes into Tag here too, so CHO columns can be told apart from fixed
                    ' columns and from other nutrient groups.
                    oTBColumn.Tag = CHO_ChemicalComponents(nColIndex).GroupID
                    oTBColumn.MaxInputLength = 8
                    oTBColumn.DefaultCellStyle.Format = msNumber_Fromat
                    oTBColumn.Visible = CHO_ChemicalComponents(nColIndex).ShowOnInterface
                    dgvFeeds.Columns.Add(oTBColumn)

                    oTBColumn = Nothing
                Next
            End If

            ' Exclusive end again; when General and PRT succeeded in this call, miCHO_TabIndex
            ' becomes 2.
            oTabPagedetails.EndRowIndex = dgvFeeds.ColumnCount
            miCHO_TabIndex = muGroupPageDetails.Count
            muGroupPageDetails.Add(oTabPagedetails)

            bRet = True
        Catch ex As Exception
            bRet = False
            moException.HandleException(ex)
        Finally
            ' Returning through Finally gives False whenever the Catch ran, and AddColumnsToGrid
            ' then skips every later group.
            AddColumnsForCHOGroup = bRet
        End Try

    End Function


End Module
