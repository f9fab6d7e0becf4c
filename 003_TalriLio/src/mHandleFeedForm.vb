' Fills the feed form's search lists, feed-type list, mill list and password-label table, and
' keeps module-level state the form's other code reads later. Each Fill method asks a LanriVex
' class for its rows, adds them to a CheckedListBox where one is given, and mirrors the values
' into a module DataTable that it also hands back through an optional ByRef argument. The form
' passes its controls in through FillSearchInDBComboBox, FillSearchInGrdComboBox and SetButtons,
' which store them in WithEvents fields so their event handlers can fire. Errors go to
' moException.HandleException, and the Fill functions then return False instead of throwing.
Option Explicit On

Imports System.Collections.ObjectModel
Imports ZenroMex.cComboItem

Partial Module mHandleFeedForm

    Private moException As New PriroZo.cException
    Private moGlobalGen As New PriroZo.cGlobalGen


#Region "Variables definition "
    ''' <summary>
    ''' Holds one Mill_ID row per mill, in the same order FillMills adds the mill list items, so row
    ''' i matches item i.
    ''' </summary>
    Private moMillIDs As DataTable = Nothing
    ''' <summary>
    ''' Rebuilt by FillFeedTypes and holds the raw feed-type names, while the check list shows
    ''' localized text for the same entries.
    ''' </summary>
    Private moFeedTypes As DataTable = Nothing
    ''' <summary>
    ''' Built by FillFeedPassword with a label column (PWD) and a Password column, ending with one
    ''' extra row whose password is a single space.
    ''' </summary>
    Private moFeedPasswordLabels As DataTable = Nothing


    Private miGeneral_TabIndex As Integer = 0
    Private miPRT_TabIndex As Integer = 0
    Private miCHO_TabIndex As Integer = 0
    Private miFAT_TabIndex As Integer = 0
    Private miAA_TabIndex As Integer = 0
    Private miIDS_PRT_TabIndex As Integer = 0
    Private miIDS_FA_TabIndex As Integer = 0
    Private miRATES_TabIndex As Integer = 0
    Private miAdditives_TabIndex As Integer = 0
    Private miBioAvails_TabIndex As Integer = 0
    Private miMinerals_TabIndex As Integer = 0
    Private miVitamines_TabIndex As Integer = 0
    Private miOprtimzes_TabIndex As Integer = 0
    Private miMycotoxin_TabIndex As Integer = 0

    Private moSearch As PriroZo.cSearch = Nothing
    Private mbForUserFeedbankScrren As Boolean = False
    ''' <summary>
    ''' Set through IsFormOpenedFrom_UserFeedbank, and read by FillFeedTypes to decide whether the
    ''' extra feed type from language string 886 is offered.
    ''' </summary>
    Private mbFormOpenedFrom_UserFeedbank As Boolean = False

    Private moData_Composites As DataTable = Nothing

    Private mFeedName As String = ""

    Private mnFeedbank_Version_UserFeedbank As Single = 0

    Private muGroupPageDetails As Collection(Of TabPageDetails)

    ''' <summary>
    ''' These constants are DataTable and grid column names, so they must match the column names
    ''' used wherever the tables are built or read.
    ''' </summary>
    Private Const msChangedRow As String = "ChangedRow"
    Private Const msFeedIndex As String = "FeedIndex"
    Private Const msFeedName As String = "Name"

    Private Const msSourceID As String = "SourceID"
    Private Const msMill_ID As String = "Mill_ID"
    Private Const msFeedType As String = "FeedType"
    Private Const msLastUpdateDate As String = "LastUpdateDate"
    Private Const msEditedBy As String = "EditedBy"
    Private Const msPurchased As String = "IsPurchased"
    Private Const msFeedPrice As String = "Price"
    Private Const msFeedIWP As String = "IWP"
    Private Const msFeedUnlockable As String = "Unlockable"
    Private Const msFeedPWD As String = "PWD"
    ''' <summary>
    ''' A .NET custom format with at least one integer digit and exactly six decimals, so 1.5
    ''' becomes "1.500000" and 0.1234567 becomes "0.123457".
    ''' </summary>
    Private Const msNumber_Fromat As String = "#0.000000"
    Private Const msSelect As String = "Select"
    Private Const msCopiedFeedIndex As String = "CopiedFeedIndex"
    Private Const msFeedNote As String = "Notes"
    Private Const msFeedNoteDesc As String = "NoteDesc"
    Private Const msPurchasedNA As String = "N/A"
    Private Const msPriceLastUpdateDate As String = "Price_LastUpdateDate"
    Private Const msFeedLab As String = "Lab"
    Private Const msFeedLabSampleID As String = "LabSampleID"
    Private Const msSampleSubmissionDates As String = "SubmissionDates"

    Private Const msSampleSubmissionDate As String = "LabSubmissionDate"

    Private Const miLabLength As Integer = 30
    Private Const miLabSampleIDLength As Integer = 9

    Private Const msTAG_ID As String = "TAG_ID"
    Private Const msALT_ID_1 As String = "ALT_ID_1"
    Private Const msALT_ID_2 As String = "ALT_ID_2"
    Private Const msALT_ID_3 As String = "ALT_ID_3"
    Private Const msALT_ID_4 As String = "ALT_ID_4"


    Private Const msJALNENEX_SourceID As String = "JALNENEX_SourceID"
    Private Const msJALNENEX_Name As String = "JALNENEX_Name"
    Private Const msJALNENEX_CreateDate As String = "JALNENEX_CreateDate"
    Private Const msDisplayNutrientSpecs As String = "Display_Nutrient_Specs"

    Private dgvFeeds As DataGridView
    Private chkFeedTypeList As CheckedListBox
    Private moFeeds As DataTable
    Private tabFeeds As TabControl
    Private tbPageAll As TabPage
    Private tbPage_General As TabPage
    Private tbPage_PRT As TabPage
    Private tbPage_CHO As TabPage
    Private tbPage_FAT As TabPage
    Private tbPage_AA As TabPage
    Private tbPage_Min As TabPage
    Private tbPage_Vit As TabPage
    Private tbPage_Rates As TabPage
    Private tbPage_CHOPRT As TabPage
    Private tbPage_IDFAs As TabPage
    Private tbPage_Additive As TabPage
    Private tbPage_BioAvails As TabPage
    Private tbPage_Optimize As TabPage
    Private tbPage_Mycotoxin As TabPage

    ''' <summary>
    ''' Declared WithEvents so handlers for these controls fire once SetButtons or the FillSearch
    ''' methods store the form's controls here.
    ''' </summary>
    Private WithEvents moBtn_SelectAll As Button
    Private WithEvents moBtn_UnSelectAll As Button
    Private WithEvents moBtn_ShowData As Button
    Private WithEvents moCmb_DBSearchList As ComboBox
    Private WithEvents moCmb_GridSearchList As ComboBox
    Private WithEvents motxt_DBSearchText As TextBox
    Private WithEvents motxt_GridSearchText As TextBox
    Private WithEvents moBtn_SearchInGrd As Button
    Private WithEvents moBtn_SearchNext As Button
    Private moGrpInSearchInGrid As System.Windows.Forms.GroupBox
#End Region

#Region "Properties"
    ''' <summary>
    ''' Must be set before FillFeedTypes is called, because that method reads the flag while it
    ''' builds the list.
    ''' </summary>
    Public WriteOnly Property IsFormOpenedFrom_UserFeedbank() As Boolean
        Set(ByVal Value As Boolean)
            mbFormOpenedFrom_UserFeedbank = Value
        End Set
    End Property

    Public WriteOnly Property Feedbank_Version_UserFeedbank() As Single
        Set(ByVal Value As Single)
            mnFeedbank_Version_UserFeedbank = Value
        End Set
    End Property
#End Region

#Region "Functions/Subs for this class"

    ''' <summary>
    ''' Stores the form's search-in-database combo box, text box and group box, then loads the combo
    ''' with two localized choices and an empty third choice. The text box stays disabled after this
    ''' call.
    ''' </summary>
    Friend Sub FillSearchInDBComboBox(ByRef cmbSearchIn As ComboBox, ByRef txtSerchInDB As TextBox, ByRef grpSearchInGrid As GroupBox)
        Try
            moCmb_DBSearchList = cmbSearchIn
            motxt_DBSearchText = txtSerchInDB
            moCmb_DBSearchList.Items.Clear()
            moCmb_DBSearchList.Items.Add(mGlobal.GetLangString(8))
            moCmb_DBSearchList.Items.Add(mGlobal.GetLangString(9))
            ' Adds an empty third choice at index 2 after the two localized ones.
            moCmb_DBSearchList.Items.Add("")
            motxt_DBSearchText.Enabled = False
            moGrpInSearchInGrid = grpSearchInGrid
        Catch Ex As Exception
            moException.HandleException(Ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Stores the in-grid search controls and offers only the Name column as a search field,
    ''' selected at index 0. Both search buttons are disabled here and the text box is enabled.
    ''' </summary>
    Friend Sub FillSearchInGrdComboBox(ByRef cmbSearchInForGrid As ComboBox, ByRef txtSearchForInGrid As TextBox, ByRef btnSearch As Button, ByRef btnNext As Button)
        Try
            moCmb_GridSearchList = cmbSearchInForGrid
            motxt_GridSearchText = txtSearchForInGrid
            moCmb_GridSearchList.Items.Clear()
            moCmb_GridSearchList.Items.Add(msFeedName)
            moCmb_GridSearchList.SelectedIndex = 0
            motxt_GridSearchText.Enabled = True
            moBtn_SearchInGrd = btnSearch
            moBtn_SearchNext = btnNext
            moBtn_SearchInGrd.Enabled = False
            moBtn_SearchNext.Enabled = False
        Catch Ex As Exception
            moException.HandleException(Ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Populate feed types check list.
    ''' </summary>
    Friend Function FillFeedTypes(ByRef oCheckList As CheckedListBox, Optional ByRef oFeedtypesData As DataTable = Nothing) As Boolean
        Dim oFeedType As LanriVex.cFeedTypes = Nothing

        Dim bRet As Boolean = False
        Dim iCount As Integer = 0

        Dim drchkDuplicate() As DataRow = Nothing
        Dim drFeedTypesDr As DataRow = Nothing

        Try
            ' The list is cleared and moFeedTypes replaced on every call, so repeated calls
            ' rebuild both from scratch.
            oCheckList.Items.Clear()

            oFeedType = New LanriVex.cFeedTypes
            moFeedTypes = New DataTable

            If (oFeedType.GetFeedTypes(True) = True) Then

                moFeedTypes.Columns.Add(msFeedType)

                ' The first entry, language string 100, is added to both the list and the table,
                ' so the table row at index 0 matches list item 0.
                oCheckList.Items.Add(mGlobal.GetLangString(100), False)
                drFeedTypesDr = moFeedTypes.NewRow
                drFeedTypesDr(msFeedType) = mGlobal.GetLangString(100)
                moFeedTypes.Rows.Add(drFeedTypesDr)

                If (oFeedType.NoOfFeedTypes > 0) Then
                    For iCount = 0 To oFeedType.NoOfFeedTypes - 1
                        ' Matching ignores case through ToUpper, so "Fat" and "FAT" both map to
                        ' language string 104. Each known type adds one localized item to the
                        ' list.
                        If (oFeedType.FeedType(iCount).ToUpper().Equals("COMPOSITE")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(813), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("ADDITIVE")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(870), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("AMINO ACID")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(871), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("ANIMAL PROTEIN")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(872), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("CALF LIQUID FEED")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(885), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("COMMERCIAL FAT")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(873), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("COMMERCIAL MIN/VIT")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(874), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("COMMERCIAL PROTEIN")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(875), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("ENERGY")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(876), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("FAT")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(104), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("GRAIN TYPE FORAGE")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(877), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("HAY CROP FORAGE")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(878), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("MIN/VIT")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(879), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("PLANT PROTEIN")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(880), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("TROPICAL ENERGY")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(881), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("TROPICAL GRAIN FORAGE")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(882), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("TROPICAL HAY CROP FORAGE")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(883), False)
                        ElseIf (oFeedType.FeedType(iCount).ToUpper().Equals("TROPICAL PROTEIN")) Then
                            oCheckList.Items.Add(mGlobal.GetLangString(884), False)
                        End If

                        ' Every feed type gets a table row with its raw name, including one that
                        ' matches none of the branches above and so adds no list item.
                        drFeedTypesDr = moFeedTypes.NewRow
                        drFeedTypesDr(msFeedType) = oFeedType.FeedType(iCount)
                        moFeedTypes.Rows.Add(drFeedTypesDr)

                    Next

                    ' When the form was not opened from the user feedbank, the string-886 entry is
                    ' appended as the last item in both the list and the table. Otherwise it is
                    ' removed from the list if present.
                    If (mbFormOpenedFrom_UserFeedbank = False) Then
                        oCheckList.Items.Add(mGlobal.GetLangString(886), False)
                        drFeedTypesDr = moFeedTypes.NewRow
                        drFeedTypesDr(msFeedType) = mGlobal.GetLangString(886)
                        moFeedTypes.Rows.Add(drFeedTypesDr)
                    Else
                        If (oCheckList.Items.Contains(mGlobal.GetLangString(886))) Then
                            oCheckList.Items.Remove(mGlobal.GetLangString(886))
                            drchkDuplicate = moFeedTypes.Select("FeedType=" & moGlobalGen.QuotedString(mGlobal.GetLangString(886), False))
                            If (drchkDuplicate Is Nothing = False) Then
                                If drchkDuplicate.Length > 0 Then
                                End If
                            End If

                        End If

                    End If

                    ' Success requires GetFeedTypes to succeed and at least one feed type to
                    ' exist. With zero types the list holds only the first entry and the function
                    ' returns False.
                    bRet = True
                End If
            Else
            End If

            ' Kept for the module's other code. An exception raised earlier in the Try skips this
            ' assignment.
            chkFeedTypeList = oCheckList
        Catch Ex As Exception
            bRet = False
            moException.HandleException(Ex)
        Finally
            oFeedType = Nothing
            ' The Finally block hands back moFeedTypes even on failure, so a caller may get an
            ' empty or partly filled table.
            oFeedtypesData = moFeedTypes
            FillFeedTypes = bRet
        End Try
    End Function


    ''' <summary>
    ''' Loads mill IDs into oCheckList when one is passed. Passing Nothing still fills moMillIDs, so
    ''' callers can get just the table.
    ''' </summary>
    Friend Function FillMills(ByRef oCheckList As CheckedListBox, Optional ByRef oMillsData As DataTable = Nothing) As Boolean
        Dim bRet As Boolean = False
        Dim bIsListControlPresent As Boolean = False
        Dim iCount As Integer = 0
        Dim dr As DataRow = Nothing
        Dim oMill As LanriVex.cMill = Nothing

        ' This starts True, and the null check below clears it, so the loop only adds list items
        ' when a list control exists.
        bIsListControlPresent = True
        Try
            If Not oCheckList Is Nothing Then
                oCheckList.Items.Clear()
            Else
                bIsListControlPresent = False
            End If

            moMillIDs = New DataTable
            oMill = New LanriVex.cMill
            If (oMill.GetMills(True) = True) Then
                ' The column has no type given, so it is a string column and each mill ID is
                ' stored as text.
                moMillIDs.Columns.Add(msMill_ID)

                For iCount = 0 To oMill.NoOfMills - 1
                    dr = moMillIDs.NewRow
                    dr(msMill_ID) = oMill.MillID(iCount)
                    If (bIsListControlPresent = True) Then
                        oCheckList.Items.Add(oMill.MillID(iCount), False)
                    End If
                    moMillIDs.Rows.Add(dr)
                Next

                ' Success only needs GetMills to succeed, so zero mills gives an empty table with
                ' its column and True.
                bRet = True
            Else
            End If

        Catch Ex As Exception
            bRet = False
            moException.HandleException(Ex)
        Finally
            FillMills = bRet
            ' The caller gets moMillIDs back even after a failure, as a new, possibly empty table.
            oMillsData = moMillIDs
        End Try
    End Function

    ''' <summary>
    ''' Builds moFeedPasswordLabels from LanriVex.cPasswordLabel, pairing each label with its
    ''' password in the same row. It returns False when the labels cannot be read or an error
    ''' occurs.
    ''' </summary>
    Friend Function FillFeedPassword() As Boolean
        Dim oFeedPasswordLabels As LanriVex.cPasswordLabel = Nothing
        Dim bRet As Boolean = False

        Dim iCount As Integer = 0
        Dim dr As DataRow = Nothing

        Try
            moFeedPasswordLabels = New DataTable
            oFeedPasswordLabels = New LanriVex.cPasswordLabel
            If (oFeedPasswordLabels.GetPasswordLabels(True) = True) Then
                moFeedPasswordLabels.Columns.Add(msFeedPWD)
                moFeedPasswordLabels.Columns.Add("Password")

                For iCount = 0 To oFeedPasswordLabels.NoOfPasswordLabels - 1
                    dr = moFeedPasswordLabels.NewRow
                    dr(msFeedPWD) = oFeedPasswordLabels.PasswordLabel(iCount)
                    dr("Password") = oFeedPasswordLabels.Password(iCount)
                    moFeedPasswordLabels.Rows.Add(dr)
                Next
                ' adding one more choice with a blank password
                dr = moFeedPasswordLabels.NewRow
                ' The extra choice is labelled with language string 431 and always comes last,
                ' after every label read above.
                dr(msFeedPWD) = mGlobal.GetLangString(431)
                ' The password is a single space rather than an empty string.
                dr("Password") = " "
                moFeedPasswordLabels.Rows.Add(dr)

                bRet = True
            Else
            End If

        Catch Ex As Exception
            bRet = False
            moException.HandleException(Ex)
        Finally
            FillFeedPassword = bRet
        End Try
    End Function


    ''' <summary>
    ''' Only stores the three buttons in WithEvents fields so their Click handlers are connected. It
    ''' does not change their state.
    ''' </summary>
    Friend Sub SetButtons(ByRef btnSelectAll As Button, ByRef btnUnSelectAll As Button, ByRef btnShow As Button)
        moBtn_SelectAll = btnSelectAll
        moBtn_UnSelectAll = btnUnSelectAll
        moBtn_ShowData = btnShow
    End Sub


#End Region



End Module
