Imports PriroZo.mGlobal

Public Class frmColorSettings

#Region "Variable Declaration"

    ''' <summary>
    ''' Set by a colour pick or Reset and cleared only by a successful save or by declining the save
    ''' prompt. FormClosing reads it to decide whether to ask.
    ''' </summary>
    Private mbColorSettingChanged As Boolean 'To store whether color setting is Changed or Not
    Private moFormIcon As Form 'To use the form icon for this form
    ''' <summary>
    ''' These column indexes must match the order in which SetGrid adds the columns.
    ''' </summary>
    Private Const miSrNo As Integer = 0 'Sr.No Column index
    Private Const miElement As Integer = 1 'Elements colunm index
    Private Const miColor As Integer = 2 'Color Column index
    Private muButtonsPosition As SetButtonsPosition 'Button position (On Top or at the Bottom)
    Private mbShowingColorDlgBox As Boolean = False 'used showing color dialog 
    Private moException As New cException

#End Region

#Region "Properties Declaration"

    ''' <summary>
    ''' Get and set the Form Icon depending on whether Top form or child form
    ''' </summary>
    ''' <value> new form Icon</value>
    ''' <returns> the current icon for this form</returns>
    ''' <remarks></remarks>
    Friend Property FormIcon() As Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal value As Form)
            moFormIcon = value
        End Set
    End Property

    ''' <summary>
    ''' property to set the button position
    ''' </summary>
    ''' <value> The button position</value>
    ''' <remarks></remarks>
    Friend WriteOnly Property ButtonPosition() As SetButtonsPosition
        Set(ByVal value As SetButtonsPosition)
            muButtonsPosition = value
        End Set
    End Property

#End Region

#Region "Methods Declaration"

    ''' <summary>
    ''' Sets the caption and Tooltip for the User Interface Elements
    ''' </summary>
    ''' <remarks> None </remarks>
    Private Sub SetCaptionToolTip()
        Dim oTooltip As New ToolTip

        Try

            'Set Form 
            Me.Text = GetLangString(23) ' settings

            'Set Toolstrip items tooltip text
            Me.mnuReset.ToolTipText = GetLangString(24)
            Me.mnuAccept.ToolTipText = GetLangString(25)
            Me.mnuCancel.ToolTipText = GetLangString(26)

            oTooltip.SetToolTip(Me.btnAccept, GetLangString(25))
            oTooltip.SetToolTip(Me.btnCancel, GetLangString(26))

            'Set menuitems tooltip text
            Me.HelpToolStripMenuItem.Text = GetLangString(29)
            Me.HelpToolStripMenuItem.ToolTipText = GetLangString(29)

            'Set Toolstrip items tooltip text
            Me.ToolStripBtnHelp.ToolTipText = GetLangString(29)

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the sr. no for the color setting DataGridView
    ''' </summary>
    ''' <remarks> Executes after resetting color settings and assigning elements </remarks>
    Private Sub SetSerialNo()
        Dim iRowSr As Integer
        Dim iRow As Integer
        Dim oGrid As DataGridView
        Try

            oGrid = Me.grdColorSettings
            'Set Serial No
            iRowSr = 0
            For iRow = 0 To oGrid.RowCount - 1 Step 1
                'Serial No's are given to the visible rows only from top to bottom
                If oGrid.Rows(iRow).Visible Then
                    iRowSr += 1
                    oGrid.Rows(iRow).Cells(miSrNo).Value = iRowSr 'Sr.No
                End If
            Next iRow

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Buttons Position either in toolstrip menu options
    ''' or as buttons in the bottom of the form
    ''' </summary>
    ''' <remarks>Called any button state is changed like Accept, Reset, Cancel etc. </remarks>
    Private Sub SetButtonPosition()
        Select Case Me.muButtonsPosition
            Case SetButtonsPosition.OnTop
                Me.mnuAccept.Visible = True
                Me.mnuCancel.Visible = True
                Me.btnAccept.Visible = False
                Me.btnCancel.Visible = False
            Case SetButtonsPosition.OnBottom
                Me.btnAccept.Visible = True
                Me.btnCancel.Visible = True
                Me.mnuAccept.Visible = False
                Me.mnuCancel.Visible = False
            Case Else
                'In case button position is not set explicitely
                'Button Position will be on Top Releted to Toolbar
                Me.ButtonPosition = SetButtonsPosition.OnTop
                Me.mnuAccept.Visible = True
                Me.mnuCancel.Visible = True
                Me.btnAccept.Visible = False
                Me.btnCancel.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Sets the Elements for the color setting DataGridView
    ''' </summary>
    ''' <remarks> Elements names are fetched from the language table </remarks>
    Private Sub SetElements()
        Try

            With Me.grdColorSettings

                'Set elements
                .Rows(0).Cells(miElement).Value = GetLangString(30)
                .Rows(1).Cells(miElement).Value = GetLangString(31)
                .Rows(2).Cells(miElement).Value = GetLangString(32)
                .Rows(3).Cells(miElement).Value = GetLangString(33)
                .Rows(4).Cells(miElement).Value = GetLangString(34)
                .Rows(5).Cells(miElement).Value = GetLangString(35)
                .Rows(6).Cells(miElement).Value = GetLangString(36)
                .Rows(7).Cells(miElement).Value = GetLangString(37)
                .Rows(8).Cells(miElement).Value = GetLangString(38)
                .Rows(9).Cells(miElement).Value = GetLangString(39)
                .Rows(10).Cells(miElement).Value = GetLangString(40)
                .Rows(11).Cells(miElement).Value = GetLangString(122)
                .Rows(12).Cells(miElement).Value = GetLangString(123)
                .Rows(13).Cells(miElement).Value = GetLangString(134)

            End With

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Header Text, Auto Size and Width of the column
    ''' </summary>
    ''' <remarks> 
    ''' </remarks>
    Private Sub SetColumnWidth()
        Try
            With Me.grdColorSettings
                ' Resize can fire before SetGrid has added columns. Once any column exists, three
                ' are assumed.
                If .ColumnCount > 0 Then
                    ' Example for a width of 333: 333/5 = 66.6 becomes 67, and 333/1.7 = 195.9
                    ' becomes 196. The three columns total 330, about 99% of the grid.
                    .Columns(miSrNo).Width = .Width / 5
                    .Columns(miElement).Width = .Width / 1.7
                    .Columns(miColor).Width = .Width / 5
                End If
            End With
        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Header Text of the column for Color 
    ''' and creates a new button Type to display the color
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGrid()
        Dim oColumnButton As New DataGridViewButtonColumn
        Dim iIndx As Integer

        Try
            Me.grdColorSettings.Columns.Clear()
            Me.grdColorSettings.Rows.Clear()

            'Opening 'Color' text as a Button on each row   
            With oColumnButton
                .CellTemplate = New DataGridViewButtonCell
                .HeaderText = GetLangString(41)
                .FlatStyle = FlatStyle.Popup
            End With

            'Initializing the grid 
            With Me.grdColorSettings

                'Add row and columns to grid
                .Columns.Add("colSrNo", GetLangString(42)) 'Sr.No 
                .Columns.Add("colElement", GetLangString(43)) 'Element (Like Separator Lines, Box)
                ' Inserting at 2 makes the button column land on miColor. The column constants
                ' above depend on this add order.
                .Columns.Insert(2, oColumnButton)

                ' Widths need the columns just added. Rows are sized next, and visibility must be
                ' set before serial numbers so that hidden rows are skipped.
                SetColumnWidth()
                .ColumnHeadersDefaultCellStyle.Font = New Font(.ColumnHeadersDefaultCellStyle.Font, FontStyle.Bold)
                .DefaultCellStyle.Font = New Font(.DefaultCellStyle.Font, FontStyle.Bold)

                .Columns(miSrNo).ReadOnly = True
                .Columns(miElement).ReadOnly = True

                .DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
                ' The grid gets one row more than there are colour sets. Rows 0 to NoOfColorSet-1
                ' map to entries, and the last row is not touched by the visibility, colour or
                ' save loops.
                .RowCount = cColorSetting.NoOfColorSet + 1

                'Load Visibility Status
                SetVisibleStatus()

                'Set Sr no for the rows
                SetSerialNo()

                'Set Element Names for Color Setting
                SetElements()

                'Default of these three properties is True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False

                'Set the sorting mode for all the Columns as non Sort able
                For iIndx = 0 To .ColumnCount - 1 Step 1
                    .Columns(iIndx).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                .RowHeadersVisible = False

                oColumnButton = Nothing
            End With

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the status of visibility of the controls as Visible or Invisible
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetVisibleStatus()

        Dim iCount As Integer

        Try

            'Assign color for the corresponding rows
            With Me.grdColorSettings
                ' VisibleStatusForColors is indexed from 1, so entry n drives grid row n-1. Colors
                ' and DefaultColors are read from index 0, so the two loops are offset by one.
                For iCount = 1 To cColorSetting.NoOfColorSet
                    If cColorSetting.VisibleStatusForColors(iCount) = False Then
                        .Rows(iCount - 1).Visible = False
                    Else
                        .Rows(iCount - 1).Visible = True
                    End If
                Next
            End With

        Catch exc As Exception
            moException.HandleException(exc)
        End Try

    End Sub

    ''' <summary>
    ''' Displays the color from config file
    ''' </summary>
    ''' <remarks> 
    ''' </remarks>
    Private Sub DisplaysColorsFromConfig()

        Dim iCount As Integer

        Try

            'Assign color for the corresponding rows
            With Me.grdColorSettings
                For iCount = 0 To cColorSetting.NoOfColorSet - 1
                    .Rows(iCount).Cells(miColor).Style.BackColor = cColorSetting.Colors(iCount)
                Next
            End With

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Displays the default color from config file
    ''' </summary>
    ''' <remarks> Executes when Reset is clicked</remarks>
    Private Sub DisplaysDefaultColorsFromConfig()

        Dim iCount As Integer

        Try

            'Assign color for the corresponding rows
            With Me.grdColorSettings
                For iCount = 0 To cColorSetting.NoOfColorSet - 1
                    .Rows(iCount).Cells(miColor).Style.BackColor = cColorSetting.DefaultColors(iCount)
                Next
            End With

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the status of enebled property of the buttons of the form
    ''' </summary>
    ''' <param name="bReset">whether Reset is enabled or not</param>
    ''' <param name="bAccept">whether Accept is enabled or not</param>
    ''' <param name="bCancel">whether Cancel is enabled or not</param>
    ''' <remarks> </remarks>
    Private Sub ButtonStatus(ByVal bReset As Boolean, ByVal bAccept As Boolean, ByVal bCancel As Boolean)
        Try

            ' Nothing changes if the position is neither value, so SetButtonPosition must have
            ' normalised it first.
            If Me.muButtonsPosition = SetButtonsPosition.OnTop Then
                Me.mnuReset.Enabled = bReset
                Me.mnuAccept.Enabled = bAccept
                Me.mnuCancel.Enabled = bCancel
            End If

            If Me.muButtonsPosition = SetButtonsPosition.OnBottom Then
                ' Reset exists only on the toolstrip, so it is set for both positions.
                Me.mnuReset.Enabled = bReset
                Me.btnAccept.Enabled = bAccept
                Me.btnCancel.Enabled = bCancel
            End If

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    ''' <summary>
    ''' To display color dialog box
    ''' </summary>
    ''' <param name="oColor">Color</param>
    ''' <returns>If Cancel is clicked returns False and if ok is selected returns True</returns>
    ''' <remarks> </remarks>
    Private Function ShowColor(ByRef oColor As Color) As Boolean

        'Must import System.Drawing to use this control
        Dim objColor As New ColorDialog
        Dim bStatus As Boolean

        Try

            objColor.Color = oColor
            ' This flag stays True when the dialog is cancelled. The Escape that cancels it also
            ' reaches the form's KeyUp, and the flag makes that handler swallow the key instead of
            ' closing this form as well.
            mbShowingColorDlgBox = True
            If objColor.ShowDialog = Windows.Forms.DialogResult.Cancel Then 'If Cancel is selected 
                bStatus = False
            Else
                bStatus = True
                ' oColor is ByRef and is only overwritten on OK, so on cancel the caller keeps the
                ' cell's current colour. If an exception is handled, the function returns False.
                oColor = objColor.Color
                mbShowingColorDlgBox = False
            End If
            objColor = Nothing
            ShowColor = bStatus

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Function

    ''' <summary>
    ''' Saves color on AppColor.Xml file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveRowColors()
        Dim iRow As Integer
        Dim oColor As System.Drawing.Color

        Try


            With Me.grdColorSettings
                ' SetColors and VisibleStatusForColors are 1-based like SetVisibleStatus. Only
                ' visible rows are written, so hidden elements keep their stored colour.
                For iRow = 1 To cColorSetting.NoOfColorSet

                    ' Store the color in a variable if it is Visible only
                    If cColorSetting.VisibleStatusForColors(iRow) = True Then
                        oColor = .Rows(iRow - 1).Cells(miColor).Style.BackColor
                        ' The colour is stored as a packed ARGB integer.
                        cColorSetting.SetColors(iRow) = oColor.ToArgb
                    End If
                Next
            End With
            'To Fire any error messages
            If cColorSetting.SaveColorSettings = True Then

                'reset the color setting changed boolean
                mbColorSettingChanged = False

                'Set Button Status
                ButtonStatus(True, False, True)
            Else
                'set the Error Message
                cColorSetting.ErrMessage = GetLangString(44) 'Color Save Failed
            End If
           
        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

#End Region

#Region "Form Related Events"

    Private Sub frmColorSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Try
            'Free memory
            Me.grdColorSettings.RowCount = 0
            Me.grdColorSettings.DataSource = Nothing
            Me.Close()
        Catch exc As Exception
            moException.HandleException(exc)
        End Try

    End Sub

    Private Sub frmColorSettings_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Try

            If mbColorSettingChanged = True Then
                If MsgBox(GetLangString(27), MsgBoxStyle.YesNo, GetLangString(23)) = MsgBoxResult.No Then
                    mbColorSettingChanged = False
                Else
                    ' Choosing Yes saves first. If the save fails, the changed flag is still True
                    ' and the close is cancelled, so edits are not lost silently. Choosing No
                    ' discards them.
                    SaveRowColors()
                    If mbColorSettingChanged = True Then
                        e.Cancel = True
                    End If
                End If
            End If
        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

    Private Sub frmColorSettings_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        ' KeyPreview lets Escape from the grid reach here. Any key that does not close the form
        ' clears the flag, so only the first key after a cancelled colour dialog is ignored.
        If e.KeyCode = Keys.Escape And mbShowingColorDlgBox = False Then
            Me.Close()
        Else
            mbShowingColorDlgBox = False
        End If

    End Sub

    Private Sub frmColorSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objGlobalGen As cGlobalGen

        Try

            ' This must run before ButtonStatus, which only acts when the position is OnTop or
            ' OnBottom. The Else branch here guarantees one of them.
            Call SetButtonPosition()

            'set the form icon
            Me.Icon = Me.FormIcon.Icon
            Me.KeyPreview = True

            'set the form caption and Tooltip
            SetCaptionToolTip()
            ButtonStatus(True, False, True)

            'initialise the Grid to setup color setting
            'sets both the color setting for the functional entity and the form entity            
            SetGrid()
            ' The grid has to exist first, because colours are written into its rows. If no
            ' settings are found, the colour cells keep the grid's default back colour.
            If cColorSetting.GetColorSettings() Then
                DisplaysColorsFromConfig()
            Else
                cColorSetting.ErrMessage = GetLangString(28) 'No Color settings found 
            End If

            'Sets the font name and size to the form controls
            objGlobalGen = New cGlobalGen
            objGlobalGen.SetFontForAllControls(Me, cLangInitialize.FontName, cLangInitialize.FontCharSet, cLangInitialize.FontSize)
            objGlobalGen = Nothing

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

#End Region

#Region "Grid Related Events"

    Private Sub grdColorSettings_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdColorSettings.CellContentClick
        'Must import system.Drawing to use this control

        Dim oColor As System.Drawing.Color

        Try


            'returns if the Column header row is clicked
            If e.RowIndex = -1 Then Exit Sub

            With Me.grdColorSettings
                'For color column 
                If e.ColumnIndex = miColor Then
                    'Get the current color of selected cell and show it
                    'on the color dialog box
                    oColor = .Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor
                    If ShowColor(oColor) Then

                        'Set the color for the color button
                        .Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = oColor
                        ' A selected cell is painted with the selection colour, so moving to the
                        ' element column makes the newly chosen colour show on the button cell.
                        .CurrentCell = .Rows(e.RowIndex).Cells(e.ColumnIndex - 1)
                        mbColorSettingChanged = True
                        ButtonStatus(True, True, True)
                    Else  'Statement added for moving the focus to other column when the dialog box get cancelled
                        .CurrentCell = .Rows(e.RowIndex).Cells(e.ColumnIndex - 1)
                    End If

                End If
            End With

        Catch exc As Exception
            moException.HandleException(exc)
        End Try
    End Sub

#End Region

#Region "Help"

    Private Sub ToolStripBtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripBtnHelp.Click

        MsgBox(GetLangString(23), MsgBoxStyle.Information, GetLangString(23))

    End Sub

#End Region

#Region "Form resize"

    Private Sub frmColorSettings_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        SetColumnWidth()

    End Sub

#End Region

#Region "ToolStrip Buttons related Events"

    Private Sub mnuReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuReset.Click

        Try
            If MsgBox(GetLangString(45), MsgBoxStyle.YesNo, GetLangString(23)) = MsgBoxResult.Yes Then
                ' Settings are reloaded before the defaults are read. The defaults are only shown,
                ' not saved, and the changed flag makes Accept and the close prompt treat them as
                ' pending edits.
                If cColorSetting.GetColorSettings() Then
                    DisplaysDefaultColorsFromConfig()
                    'Set Save Status
                    ButtonStatus(True, True, True)
                    mbColorSettingChanged = True
                Else
                    'set the error message
                    cColorSetting.ErrMessage = GetLangString(28) 'No Color settings found 
                End If
            Else
                Exit Sub
            End If
        Catch exc As Exception
            moException.HandleException(exc)
        End Try
        
    End Sub


    Private Sub mnuAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccept.Click

        Try
            'Save color in AppColor.xml file
            SaveRowColors()
        Catch exc As Exception
            moException.HandleException(exc)
        End Try
       
    End Sub


    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        
        Try
            'For avoiding the confirmation message it should raise the before closing event
            Me.Close()
        Catch exc As Exception
            moException.HandleException(exc)
        End Try
        
    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        SaveRowColors()
    End Sub

#End Region

End Class
