' A settings form for report output: it shows the current cReportSetup values (user name, header
' text, logo file and alignment, header and detail fonts and colours, page-number and date flags),
' lets the user edit them, and writes them back through cReportSetup. On load it localises the
' captions and shows only the option groups cReportSetup enables, collapsing the layout around
' hidden ones. It then wires change handlers to every editable control and reads the stored
' values. Any edit enables Accept, and Accept works as a "dirty" flag: Accept, Close and Clear all
' check or reset it. Saving goes through WriteValues followed by cReportSetup.SaveReportSetup,
' either from Accept or from the prompt shown while closing.
Imports PriroZo.mGlobal
Public Class frmReportSetup
    ''' <summary>
    ''' Every method passes exceptions to this handler rather than letting them leave the form, so a
    ''' failing step stops only the rest of that method.
    ''' </summary>
    Private mocException As New cException

    ''' <summary>
    ''' The display labels show only a font's name and size, so the style chosen in the font dialog
    ''' or read from settings is kept here. WriteValues uses it to rebuild the Font.
    ''' </summary>
    Private moHeaderFontStyle As FontStyle
    Private moDetailFontStyle As FontStyle
    ''' <summary>
    ''' Holds the final window caption, which becomes the title of every message box the form shows.
    ''' </summary>
    Private msFormCaption As String

#Region "Event Handlers"
    ''' <summary>
    ''' All four handlers enable Clear, Accept and Close on any edit. An enabled Accept is what
    ''' later makes FormClosing ask whether to save.
    ''' </summary>
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ButtonStatus(True, True, True)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ButtonStatus(True, True, True)
    End Sub

    Private Sub oControl_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonStatus(True, True, True)
    End Sub

    Private Sub oControl_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonStatus(True, True, True)
    End Sub

#End Region

#Region "Support Codes"

    ''' <summary>
    ''' Walks the control tree recursively from the container and attaches the dirty handlers.
    ''' TextBoxes react to typing. The alignment radio buttons and display check boxes react to
    ''' CheckedChanged. Labels react to TextChanged and BackColorChanged, which is how a font,
    ''' colour or logo choice written into a display label marks the form changed.
    ''' </summary>
    Private Sub AddChanges(ByVal container As Control)
        Dim oTextBoxKeyDown As New KeyEventHandler(AddressOf TextBox_KeyDown)
        Dim oTextBoxKeyPress As New KeyPressEventHandler(AddressOf TextBox_KeyPress)
        Dim oControlCheckedChanged As New EventHandler(AddressOf oControl_CheckedChanged)
        Dim oControlTextChanged As New EventHandler(AddressOf oControl_TextChanged)
        Dim oControl As New Control

        Try
            For Each oControl In container.Controls
                If TypeOf oControl Is TextBox Then
                    AddHandler oControl.KeyDown, oTextBoxKeyDown
                    AddHandler oControl.KeyPress, oTextBoxKeyPress
                ElseIf TypeOf oControl Is RadioButton Then
                    AddHandler rdbLeftAlign.CheckedChanged, oControlCheckedChanged
                    AddHandler rdbCenterAlign.CheckedChanged, oControlCheckedChanged
                    AddHandler rdbRightAlign.CheckedChanged, oControlCheckedChanged
                ElseIf TypeOf oControl Is CheckBox Then
                    AddHandler chkDisplayPageNo.CheckedChanged, oControlCheckedChanged
                    AddHandler chkDisplayDate.CheckedChanged, oControlCheckedChanged
                ElseIf TypeOf oControl Is Label Then
                    AddHandler oControl.TextChanged, oControlTextChanged
                    AddHandler oControl.BackColorChanged, oControlTextChanged
                End If
                ' Count is converted to Boolean, so any nonzero count recurses into nested
                ' containers such as the group boxes.
                If oControl.Controls.Count Then
                    AddChanges(oControl)
                End If
            Next
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets localised texts from numbered language strings. The caption comes from
    ''' cReportSetup.Caption when it is not blank, otherwise from the default string.
    ''' </summary>
    Private Sub SetGetLangString()
        Try

            If cReportSetup.Caption <> "" Then
                Me.Text = cReportSetup.Caption
            Else
                Me.Text = GetLangString(92)
            End If
            ' The chosen caption is written back, so cReportSetup.Caption is non-blank from here
            ' on.
            cReportSetup.Caption = Me.Text
            msFormCaption = Me.Text
            Me.grpUserName.Text = GetLangString(62)
            Me.lblUserName.Text = GetLangString(62)

            Me.grpHeaderInfo.Text = GetLangString(93)
            Me.lblHeaderInfo.Text = GetLangString(93)


            Me.grpCustLogoDetails.Text = GetLangString(94)
            Me.lblCustLogoFileName.Text = GetLangString(95)
            Me.lblCustLogoAlign.Text = GetLangString(96)
            Me.rdbLeftAlign.Text = GetLangString(97)
            Me.rdbCenterAlign.Text = GetLangString(98)
            Me.rdbRightAlign.Text = GetLangString(109)

            Me.grpHeaderFont.Text = GetLangString(99)
            Me.lblHeaderFontName.Text = GetLangString(101)
            Me.lblHeaderFontSize.Text = GetLangString(102)
            Me.lblHeaderFontColor.Text = GetLangString(103)

            Me.grpDetailFont.Text = GetLangString(100)
            Me.lblDetailFontName.Text = GetLangString(101)
            Me.lblDetailFontSize.Text = GetLangString(102)
            Me.lblDetailFontColor.Text = GetLangString(103)

            Me.grpDisplayOptions.Text = GetLangString(104)
            Me.chkDisplayPageNo.Text = GetLangString(105)
            Me.chkDisplayDate.Text = GetLangString(106)

            Me.mnuItmHelp.Text = GetLangString(29)

        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds localised hover texts to the picker buttons through one ToolTip component, and sets the
    ''' menu items' own ToolTipText properties.
    ''' </summary>
    Private Sub SetToolTip()
        Dim oToolTip As New ToolTip()

        Try

            With oToolTip
                .SetToolTip(btnSelectLogoFile, GetLangString(87))
                .SetToolTip(btnSelectHeaderFont, GetLangString(88))
                .SetToolTip(btnSelectHeaderFontColor, GetLangString(89))
                .SetToolTip(btnSelectDetailFont, GetLangString(90))
                .SetToolTip(btnSelectDetailFontColor, GetLangString(91))

                toolStripBtnHelp.ToolTipText = GetLangString(29)

            End With

            mnuAccept.ToolTipText = GetLangString(25)
            mnuClear.ToolTipText = GetLangString(85)
            mnuClose.ToolTipText = GetLangString(86)
            oToolTip = Nothing
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets every field to the defaults used when no font is stored: the default font-name
    ''' string, size 8, regular style and black. The numeric size is stored as label text through
    ''' implicit conversion.
    ''' </summary>
    Private Sub ClearControls()
        Try
            txtUserName.Text = ""
            txtHeaderInfo.Text = ""
            lblCustLogoFileNameDisp.Text = ""
            rdbLeftAlign.Checked = False
            rdbCenterAlign.Checked = False
            rdbRightAlign.Checked = False
            lblHeaderFontNameDisp.Text = GetLangString(107)
            lblHeaderFontSizeDisp.Text = 8
            moHeaderFontStyle = FontStyle.Regular
            lblHeaderFontColorDisp.BackColor = Color.Black
            lblDetailFontNameDisp.Text = GetLangString(107)
            lblDetailFontSizeDisp.Text = 8
            moDetailFontStyle = FontStyle.Regular
            lblDetailFontColorDisp.BackColor = Color.Black

            chkDisplayPageNo.Checked = False
            chkDisplayDate.Checked = False
            ' Repeats the radio-button compaction from SetControlPositionsDynamically. It runs
            ' only while the alignment label is shown, that is, while at least one alignment
            ' option is visible.
            If Me.lblCustLogoAlign.Visible Then
                If Not Me.rdbLeftAlign.Visible Then
                    Me.rdbCenterAlign.Left = Me.rdbLeftAlign.Left
                    Me.rdbRightAlign.Left = Me.rdbCenterAlign.Right + 35
                End If
                If Not Me.rdbCenterAlign.Visible Then
                    Me.rdbRightAlign.Left = Me.rdbCenterAlign.Left
                End If
            End If

        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Central switch for the three menu commands. Callers pass (True, False, True) after loading
    ''' or saving so Accept reads as "nothing unsaved".
    ''' </summary>
    Private Sub ButtonStatus(ByVal bEnableClear As Boolean, ByVal bEnableAccept As Boolean, _
    ByVal bEnableClose As Boolean)
        Try
            mnuClear.Enabled = bEnableClear
            mnuAccept.Enabled = bEnableAccept
            mnuClose.Enabled = bEnableClose
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Caps typed input at 15 characters for the user name and 50 for the header text. Text
    ''' assigned from code is not cut by MaxLength.
    ''' </summary>
    Private Sub SetMaxLength()
        Me.txtUserName.MaxLength = 15
        Me.txtHeaderInfo.MaxLength = 50
    End Sub

    ''' <summary>
    ''' Shows each option group only if cReportSetup enables it, then lays the form out again. This
    ''' must run before ReadValues, whose default alignment choice depends on the same visibility
    ''' flags.
    ''' </summary>
    Private Sub SetVisibleControls()
        Try
            grpHeaderInfo.Visible = cReportSetup.VisibleReportSetupOptions(EnumReportSetupOptions.HeaderInfo)
            grpUserName.Visible = cReportSetup.VisibleReportSetupOptions(EnumReportSetupOptions.UserName)
            grpCustLogoDetails.Visible = cReportSetup.VisibleReportSetupOptions(EnumReportSetupOptions.CustomerLogo)
            If grpCustLogoDetails.Visible Then
                rdbLeftAlign.Visible = cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.LeftAlign)
                rdbCenterAlign.Visible = cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.CenterAlign)
                rdbRightAlign.Visible = cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.RightAlign)
                ' When no alignment option is available, the label is hidden and the logo group
                ' shrinks by twice the label height, for example 13 px gives 26 px. The ElseIf
                ' branch undoes this if the label had been hidden earlier.
                If Not rdbLeftAlign.Visible And Not rdbCenterAlign.Visible And Not rdbRightAlign.Visible Then
                    Me.lblCustLogoAlign.Visible = False
                    Me.grpCustLogoDetails.Height = Me.grpCustLogoDetails.Height - (Me.lblCustLogoAlign.Height * 2)
                ElseIf Not Me.lblCustLogoAlign.Visible Then
                    Me.lblCustLogoAlign.Visible = True
                    Me.grpCustLogoDetails.Height = Me.grpCustLogoDetails.Height + (Me.lblCustLogoAlign.Height * 2)
                End If
            End If
            grpHeaderFont.Visible = cReportSetup.VisibleReportSetupOptions(EnumReportSetupOptions.HeaderFont)
            grpDetailFont.Visible = cReportSetup.VisibleReportSetupOptions(EnumReportSetupOptions.DetailFont)
            grpDisplayOptions.Visible = cReportSetup.VisibleReportSetupOptions(EnumReportSetupOptions.DisplayPageOptions)

            SetControlPositionsDynamically()

        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each hidden group shrinks the form by its height plus an 8 px gap and gets height 0. Because
    ''' the groups below are then stacked from Bottom + 3, a zero-height group adds only its 3 px
    ''' gap. For example, hiding a 60 px header-info group makes the form 68 px shorter.
    ''' </summary>
    Private Sub SetControlPositionsDynamically()
        Try
            If Not grpHeaderInfo.Visible Then
                Me.Height = Me.Height - Me.grpHeaderInfo.Height - 8
                Me.grpHeaderInfo.Height = 0
            End If


            If Not grpUserName.Visible Then
                Me.Height = Me.Height - grpUserName.Height - 8
                Me.grpUserName.Height = 0
            End If

            If Not grpCustLogoDetails.Visible Then
                Me.Height = Me.Height - grpCustLogoDetails.Height - 8
                Me.grpCustLogoDetails.Height = 0
            End If
            ' The header and detail font groups share one row, so the form loses that row only
            ' when both are hidden.
            If Not grpHeaderFont.Visible And Not grpDetailFont.Visible Then
                Me.Height = Me.Height - Me.grpHeaderFont.Height - 8
                Me.grpHeaderFont.Height = 0
                Me.grpDetailFont.Height = 0
            End If
            ' Display options is the last row, so nothing is stacked under it and its height is
            ' left unchanged.
            If Not grpDisplayOptions.Visible Then
                Me.Height = Me.Height - Me.grpDisplayOptions.Height - 8
            End If

            'Now reposition the controls
            If Not Me.grpHeaderFont.Visible Then
                Me.grpDetailFont.Left = Me.grpHeaderFont.Left
            End If
            ' Stacking order from the user-name group, which stays where it is: logo, header info,
            ' the two font groups side by side, then display options.
            Me.grpCustLogoDetails.Top = Me.grpUserName.Bottom + 3
            Me.grpHeaderInfo.Top = Me.grpCustLogoDetails.Bottom + 3
            Me.grpHeaderFont.Top = Me.grpHeaderInfo.Bottom + 3
            Me.grpDetailFont.Top = Me.grpHeaderInfo.Bottom + 3
            Me.grpDisplayOptions.Top = Me.grpHeaderFont.Bottom + 3
            ' Closes gaps left by hidden alignment options. If left and center are both hidden,
            ' center first moves to left's position, then right moves to center's new left, so
            ' right ends up in the first slot.
            If Me.lblCustLogoAlign.Visible Then
                If Not Me.rdbLeftAlign.Visible Then
                    Me.rdbCenterAlign.Left = Me.rdbLeftAlign.Left
                    Me.rdbRightAlign.Left = Me.rdbCenterAlign.Right + 35
                End If
                If Not Me.rdbCenterAlign.Visible Then
                    Me.rdbRightAlign.Left = Me.rdbCenterAlign.Left
                End If
            End If

        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the stored settings into the controls, but only when cReportSetup.GetReportSettings
    ''' reports success. Otherwise the designer or current values stay. It runs after AddChanges, so
    ''' the label and check changes it makes fire the dirty handlers, which callers then reset with
    ''' ButtonStatus.
    ''' </summary>
    Private Sub ReadValues()
        Try
            If (cReportSetup.GetReportSettings) Then
                Me.txtUserName.Text = cReportSetup.UserName
                Me.txtHeaderInfo.Text = cReportSetup.HeaderInfo
                Me.lblCustLogoFileNameDisp.Text = cReportSetup.CustomerLogoFilePath
                Select Case cReportSetup.CustomerLogoAlignment
                    Case mCommonGlobals.Alignments.LeftAlign
                        Me.rdbLeftAlign.Checked = True
                    Case mCommonGlobals.Alignments.CenterAlign
                        Me.rdbCenterAlign.Checked = True
                    Case mCommonGlobals.Alignments.RightAlign
                        Me.rdbRightAlign.Checked = True
                    ' When the stored alignment matches none of the three, the first available
                    ' option is selected, in the order left, center, right.
                    Case Else
                        If cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.LeftAlign) Then
                            Me.rdbLeftAlign.Checked = True
                        ElseIf cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.CenterAlign) Then
                            Me.rdbCenterAlign.Checked = True
                        ElseIf cReportSetup.VisibleCustomerLogoAlignOptions(mCommonGlobals.Alignments.RightAlign) Then
                            Me.rdbRightAlign.Checked = True
                        End If
                End Select
                ' A missing header font falls back to the default name string, size 8 and regular
                ' style.
                If cReportSetup.HeaderFont Is Nothing Then
                    Me.lblHeaderFontNameDisp.Text = GetLangString(107)
                    Me.lblHeaderFontSizeDisp.Text = 8
                    moHeaderFontStyle = FontStyle.Regular
                Else
                    Me.lblHeaderFontNameDisp.Text = cReportSetup.HeaderFont.Name
                    Me.lblHeaderFontSizeDisp.Text = cReportSetup.HeaderFont.Size
                    moHeaderFontStyle = cReportSetup.HeaderFont.Style
                End If

                ' A colour whose ARGB value is 0, such as Color.Empty, counts as unset and is
                ' shown as opaque black.
                If (cReportSetup.HeaderFontColor.ToArgb() = 0) Then
                    Me.lblHeaderFontColorDisp.BackColor = color.Black
                Else
                    Me.lblHeaderFontColorDisp.BackColor = cReportSetup.HeaderFontColor
                End If

                ' A missing detail font falls back to size 10, not the size 8 used for the header
                ' here and in ClearControls.
                If cReportSetup.DetailFont Is Nothing Then
                    Me.lblDetailFontNameDisp.Text = GetLangString(107)
                    Me.lblDetailFontSizeDisp.Text = 10
                    moDetailFontStyle = FontStyle.Regular
                Else
                    Me.lblDetailFontNameDisp.Text = cReportSetup.DetailFont.Name
                    Me.lblDetailFontSizeDisp.Text = cReportSetup.DetailFont.Size
                    moDetailFontStyle = cReportSetup.DetailFont.Style
                End If
                If (cReportSetup.DetailFontColor.ToArgb() = 0) Then
                    Me.lblDetailFontColorDisp.BackColor = color.Black
                Else
                    Me.lblDetailFontColorDisp.BackColor = cReportSetup.DetailFontColor
                End If

                Me.chkDisplayPageNo.Checked = cReportSetup.DisplayPageNo
                Me.chkDisplayDate.Checked = cReportSetup.DisplayDate

            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a FontDialog seeded with oFont. It returns True and replaces oFont only when the
    ''' result is not Cancel. Since the result is set to False first, an exception returns False and
    ''' leaves oFont unchanged.
    ''' </summary>
    Private Function ShowFontDialog(ByRef oFont As Font) As Boolean
        Dim oFontDlg As New FontDialog()
        Dim nRetVal As Integer

        Try
            ShowFontDialog = False
            oFontDlg.Font = oFont
            nRetVal = oFontDlg.ShowDialog()
            If nRetVal = DialogResult.Cancel Then
                ShowFontDialog = False
            Else
                ShowFontDialog = True
                oFont = oFontDlg.Font
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same contract as ShowFontDialog for colours: oColor changes only when the user confirms, and
    ''' the return value tells the caller whether to apply it.
    ''' </summary>
    Private Function ShowColorDialog(ByRef oColor As Color) As Boolean
        Dim oColorDlg As New ColorDialog()
        Dim nRetVal As Integer

        Try
            ShowColorDialog = False
            oColorDlg.Color = oColor
            nRetVal = oColorDlg.ShowDialog()
            If nRetVal = DialogResult.Cancel Then
                ShowColorDialog = False
            Else
                ShowColorDialog = True
                oColor = oColorDlg.Color
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Copies the controls into cReportSetup but does not save; callers follow it with
    ''' SaveReportSetup. If no alignment radio button is checked, the stored alignment is left
    ''' unchanged.
    ''' </summary>
    Private Sub WriteValues()
        Dim oFont As Font
        Try
            cReportSetup.UserName = Trim(Me.txtUserName.Text)
            cReportSetup.HeaderInfo = Trim(Me.txtHeaderInfo.Text)
            cReportSetup.CustomerLogoFilePath = Trim(Me.lblCustLogoFileNameDisp.Text)
            If rdbCenterAlign.Checked Then
                cReportSetup.CustomerLogoAlignment = mCommonGlobals.Alignments.CenterAlign
            ElseIf rdbLeftAlign.Checked Then
                cReportSetup.CustomerLogoAlignment = mCommonGlobals.Alignments.LeftAlign
            ElseIf rdbRightAlign.Checked Then
                cReportSetup.CustomerLogoAlignment = mCommonGlobals.Alignments.RightAlign
            End If

            ' The size comes from the label text through Val and CInt, so "8" gives 8 points. A
            ' name the system cannot match makes the Font constructor fall back to another family
            ' rather than fail.
            oFont = New Font(Trim(lblHeaderFontNameDisp.Text), CInt(Val(Me.lblHeaderFontSizeDisp.Text)), moHeaderFontStyle, GraphicsUnit.Point, 0) 'keep the original font style
            cReportSetup.HeaderFont = oFont
            cReportSetup.HeaderFontColor = Me.lblHeaderFontColorDisp.BackColor

            oFont = New Font(Trim(Me.lblDetailFontNameDisp.Text), CInt(Val(Me.lblDetailFontSizeDisp.Text)), moDetailFontStyle, GraphicsUnit.Point, 0) 'keep the original font style
            cReportSetup.DetailFont = oFont
            cReportSetup.DetailFontColor = Me.lblDetailFontColorDisp.BackColor

            cReportSetup.DisplayPageNo = Me.chkDisplayPageNo.Checked
            cReportSetup.DisplayDate = Me.chkDisplayDate.Checked
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    Private Function ValidateData() As Boolean
        Try
            ValidateData = False

        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Changing the colour label's BackColor fires the BackColorChanged handler from AddChanges, so
    ''' a confirmed colour also enables Accept.
    ''' </summary>
    Private Sub btnSelectHeaderFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectHeaderFontColor.Click
        Dim oColor As Color
        Try
            oColor = lblHeaderFontColorDisp.BackColor
            If (ShowColorDialog(oColor)) Then
                lblHeaderFontColorDisp.BackColor = oColor
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' An enabled Accept means unsaved edits, so closing asks whether to save. If saving fails, the
    ''' error is shown and the close is cancelled so the edits are not lost. Answering No closes
    ''' without writing anything.
    ''' </summary>
    Private Sub frmReportSetup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim oResult As MsgBoxResult
        Try

            If (mnuAccept.Enabled = True) Then
                'ask if save 
                oResult = MsgBox(GetLangString(27), MsgBoxStyle.YesNo, msFormCaption)
                If (oResult = MsgBoxResult.Yes) Then
                    WriteValues()
                    If Not cReportSetup.SaveReportSetup() Then
                        MsgBox(cReportSetup.ErrorMsg, MsgBoxStyle.OkOnly, msFormCaption)
                        e.Cancel = True
                    Else
                        ButtonStatus(False, False, True)
                    End If
                Else
                    ButtonStatus(False, False, True)
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

#Region "Form Load Event"

    ''' <summary>
    ''' The order matters: captions and visibility first, then handlers, then values. ReadValues
    ''' fires the freshly attached handlers, so the final ButtonStatus call disables Accept again,
    ''' leaving a just-opened form counted as unchanged.
    ''' </summary>
    Private Sub frmReportSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'set icon
            If Not cReportSetup.FormIcon Is Nothing Then
                Me.Icon = cReportSetup.FormIcon.Icon
            Else
                Me.Icon = Me.Icon
            End If
            SetGetLangString()
            SetToolTip()
            SetVisibleControls()
            AddChanges(Me)
            SetMaxLength()
            ReadValues()
            ButtonStatus(True, False, True)
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Button Clicks"

#End Region

    ''' <summary>
    ''' The dialog starts from the saved header font, not the values shown in the labels. Only a
    ''' confirmed choice updates the labels and the kept style.
    ''' </summary>
    Private Sub btnSelectHeaderFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectHeaderFont.Click
        Dim oFont As Font
        Try
            oFont = Nothing
            If Not cReportSetup.HeaderFont Is Nothing Then
                oFont = cReportSetup.HeaderFont
            End If
            If ShowFontDialog(oFont) Then
                lblHeaderFontNameDisp.Text = oFont.Name
                ' The size is rounded to a whole number for display. VB's CInt rounds halves to
                ' even, so 10.5 shows as 10 and 11.5 as 12, and WriteValues saves that rounded
                ' size.
                lblHeaderFontSizeDisp.Text = CInt(oFont.Size)
                moHeaderFontStyle = oFont.Style
                ButtonStatus(True, True, True)
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        Finally
        End Try
    End Sub

    Private Sub btnSelectDetailFontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDetailFontColor.Click
        Dim oColor As Color
        Try
            oColor = lblDetailFontColorDisp.BackColor
            If (ShowColorDialog(oColor)) Then
                lblDetailFontColorDisp.BackColor = oColor
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the header-font picker, using the saved detail font and the detail labels and
    ''' style.
    ''' </summary>
    Private Sub btnSelectDetailFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDetailFont.Click
        Dim oFont As Font
        Try
            oFont = Nothing
            If Not cReportSetup.DetailFont Is Nothing Then
                oFont = cReportSetup.DetailFont
            End If
            If ShowFontDialog(oFont) Then
                lblDetailFontNameDisp.Text = oFont.Name
                lblDetailFontSizeDisp.Text = CInt(oFont.Size)
                moDetailFontStyle = oFont.Style
                ButtonStatus(True, True, True)
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a logo image. Blank names are ignored. The dialog's own existence check
    ''' is turned off and cReportSetup.CheckFileExists decides instead: on failure the label is
    ''' cleared and a localised message is shown, otherwise the label holds the full path.
    ''' </summary>
    Private Sub btnSelectLogoFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectLogoFile.Click
        Dim oOpenFileDlg As New OpenFileDialog()
        Dim sFileName As String
        Try

            With oOpenFileDlg
                .Filter = "Logo Files(*.BMP;*.JPG;*.GIF)|*.BMP;*.JPG;*.GIF|All files (*.*)|*.*"
                .FileName = ""
                .CheckFileExists = False
                If (.ShowDialog() = DialogResult.OK) Then
                    sFileName = .FileName
                    If (Trim(sFileName) <> "") Then
                        If Not cReportSetup.CheckFileExists(sFileName) Then
                            Me.lblCustLogoFileNameDisp.Text = ""
                            MsgBox(GetLangString(108), MsgBoxStyle.OkOnly, msFormCaption)
                        Else
                            Me.lblCustLogoFileNameDisp.Text = sFileName
                        End If
                    End If
                End If
            End With

        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' After clearing, Clear is disabled and Accept enabled, so the reset defaults can be saved or,
    ''' on close, offered for saving.
    ''' </summary>
    Private Sub mnuClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClear.Click
        ClearControls()
        ButtonStatus(False, True, True)

    End Sub

    ''' <summary>
    ''' Writes and saves only while Accept is enabled. On success it reloads from cReportSetup and
    ''' marks the form unchanged. On failure the edits and the enabled Accept remain, so the user
    ''' can retry or be asked again on close.
    ''' </summary>
    Private Sub mnuAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccept.Click

        Try
            If (mnuAccept.Enabled = True) Then
                WriteValues()
                If Not cReportSetup.SaveReportSetup() Then
                    MsgBox(cReportSetup.ErrorMsg, MsgBoxStyle.OkOnly, msFormCaption)
                Else
                    ReadValues()
                    ButtonStatus(True, False, True)
                End If
            End If
        Catch ex As Exception
            mocException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing goes through FormClosing, which handles any unsaved changes.
    ''' </summary>
    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.Close()
    End Sub

    Private Sub mnuItmHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItmHelp.Click

    End Sub
End Class
