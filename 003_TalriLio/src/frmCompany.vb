''' <summary>
''' Shows the company's name, address and contact details as ten caption/value rows in grdCompany,
''' and writes edits back to the shared LanriVex.cCompany members. On load, the columns are built,
''' then the captions are filled, then the length limits are set, in that order, because each step
''' needs the columns or rows made by the one before. After that, the current values are copied in.
''' Keystrokes in a cell's editor mark that row's hidden IsChanged cell with "1", set mbHasChanges
''' and enable Accept. Accept, or answering Yes when closing with unsaved edits, first checks the
''' e-mail row and then saves; a successful save resets every IsChanged flag to "0".
''' </summary>
Public Class frmCompany

    ''' <summary>
    ''' Created in InitializeCommonObjects at the start of Load and used by every Catch block to
    ''' report exceptions; DestroyCommonObjects sets it back to Nothing when the form closes.
    ''' </summary>
    Private moexception As PriroZo.cException = Nothing
    ''' <summary>
    ''' Set True by the editor key handlers, and set False after a successful save or a No answer on
    ''' closing; while it is True, closing the form asks whether to save.
    ''' </summary>
    Private mbHasChanges As Boolean = False
    Private moGlobalGen As PriroZo.cGlobalGen = Nothing
    Private mocCompany As LanriVex.cCompany = Nothing

    'columns of grid
    Private msCompanyName As String = ""
    ''' <summary>
    ''' Row captions, read from the language file in Load and written into the SettingName column by
    ''' FillGrid.
    ''' </summary>
    Private msAddress As String = ""
    Private msAddress2 As String = ""
    Private msCity As String = ""
    Private msState As String = ""
    Private msZip As String = ""
    Private msCountry As String = ""

    Private msPhone As String = ""
    Private msFax As String = ""
    Private msEmail As String = ""

    ''' <summary>
    ''' Error text shown by the callers of ValidateControls and SaveCompanyDetails when they return
    ''' False; ValidateControls fills it from the language file, and SaveCompanyDetails fills it
    ''' from cCompany.ErrorMessage.
    ''' </summary>
    Private msErrorMsg As String = ""
    Private mbESCPressedOnGrid As Boolean = False


    ''' <summary>
    ''' Row index of each setting in the grid, from 0 to 9. Zip sits above State, so
    ''' FillCompanyDetailsToGrid and SaveCompanyDetails, which use literal row numbers, must keep 4
    ''' for the zip code and 5 for the state.
    ''' </summary>
    Private Const miConst_CompanyName As Integer = 0
    Private Const miConst_Address As Integer = 1
    Private Const miConst_Address2 As Integer = 2
    Private Const miConst_City As Integer = 3
    Private Const miConst_Zip As Integer = 4
    Private Const miConst_State As Integer = 5
    Private Const miConst_Country As Integer = 6

    Private Const miConst_Phone As Integer = 7
    Private Const miConst_Fax As Integer = 8
    Private Const miConst_Email As Integer = 9

    ''' <summary>
    ''' Names of the caption and value columns created in AddColumnsInGrid; cells are looked up by
    ''' these names.
    ''' </summary>
    Private Const msConst_SettingName As String = "SettingName"
    Private Const msConst_SettingValue As String = "SettingValue"
    ''' <summary>
    ''' Must equal the number of row constants above, since FillGrid sets the grid's RowCount to it
    ''' and every row index used elsewhere must exist.
    ''' </summary>
    Private Const miConst_RowCount As Integer = 10
    ''' <summary>
    ''' Index of the hidden "IsChanged" column. It is the third column added in AddColumnsInGrid.
    ''' </summary>
    Private Const miConst_grdColIsChanged As Integer = 2

    ''' <summary>
    ''' Editor length limit, in characters, applied to each value cell by SetMaxInputLength; no
    ''' limit is set here for the company-name row.
    ''' </summary>
    Private Const miConst_MaxInputAddr As Integer = 50
    Private Const miConst_MaxInputAddr2 As Integer = 50
    Private Const miConst_MaxInputCity As Integer = 50
    Private Const miConst_MaxInputState As Integer = 50
    Private Const miConst_MaxInputZip As Integer = 50
    Private Const miConst_MaxInputCountry As Integer = 50
    Private Const miConst_MaxInputPhone As Integer = 50
    Private Const miConst_MaxInputFax As Integer = 50
    Private Const miConst_MaxInputEmail As Integer = 50

    ''' <summary>
    ''' The handler is attached after InitializeComponent has created grdCompany and btnAccept, so
    ''' frmCompany_Load can use them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf frmCompany_Load
    End Sub

    ''' <summary>
    ''' Row captions come from the language file; the grid is built, filled and coloured, and Accept
    ''' waits for an edit. gsPermissions(3) = 2 makes the value column read-only in AddColumnsInGrid.
    ''' </summary>
    Private Sub frmCompany_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Called outside the Try because the Catch below needs moexception to report errors.
        InitializeCommonObjects()
        Try
            Me.Text = GetLangString(220)
            msCompanyName = GetLangString(392)
            msAddress = GetLangString(1075)
            msAddress2 = GetLangString(1076)
            msCity = GetLangString(1077)
            msState = GetLangString(1078)
            msZip = GetLangString(1079)
            msCountry = GetLangString(1080)
            msPhone = GetLangString(394)
            msFax = GetLangString(412)
            msEmail = GetLangString(413)
            AddColumnsInGrid()
            FillGrid()
            SetMaxInputLength()
            FillCompanyDetailsToGrid()
            ' Filling the cells in code does not pass through the editor key handlers, so no row
            ' counts as changed yet; Accept stays off until the first keystroke.
            btnAccept.Enabled = False
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub

    Private Sub InitializeCommonObjects()

        moexception = New PriroZo.cException
        moGlobalGen = New PriroZo.cGlobalGen

    End Sub

    Private Sub FillCompanyDetailsToGrid()

        Try

            ' An empty CompanyId leaves all value cells blank; the colour settings are applied in
            ' both cases.
            If LanriVex.cCompany.CompanyId <> "" Then


                ' These literal row numbers must agree with the miConst_ row constants: row 4
                ' takes the zip code and row 5 the state.
                Me.grdCompany.Rows(0).Cells(msConst_SettingValue).Value = LanriVex.cCompany.CompanyName
                Me.grdCompany.Rows(1).Cells(msConst_SettingValue).Value = LanriVex.cCompany.Address1
                Me.grdCompany.Rows(2).Cells(msConst_SettingValue).Value = LanriVex.cCompany.Address2


                Me.grdCompany.Rows(3).Cells(msConst_SettingValue).Value = LanriVex.cCompany.City
                Me.grdCompany.Rows(5).Cells(msConst_SettingValue).Value = LanriVex.cCompany.State
                Me.grdCompany.Rows(6).Cells(msConst_SettingValue).Value = LanriVex.cCompany.Country

                Me.grdCompany.Rows(4).Cells(msConst_SettingValue).Value = LanriVex.cCompany.ZipCode

                Me.grdCompany.Rows(7).Cells(msConst_SettingValue).Value = LanriVex.cCompany.Phone
                Me.grdCompany.Rows(8).Cells(msConst_SettingValue).Value = LanriVex.cCompany.Fax
                Me.grdCompany.Rows(9).Cells(msConst_SettingValue).Value = LanriVex.cCompany.Email

            End If

            SetColorSettings()

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Runs after FillGrid because it indexes existing rows; the DirectCast holds because
    ''' AddColumnsInGrid makes every column a DataGridViewTextBoxColumn. Row 0, the company name, is
    ''' not given a limit here, so it keeps the cell's default.
    ''' </summary>
    Private Sub SetMaxInputLength()
        Try

            With DirectCast(Me.grdCompany.Rows(miConst_Address).Cells(msConst_SettingValue),  _
                                    DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputAddr

            End With
            With DirectCast(Me.grdCompany.Rows(miConst_Address2).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputAddr2

            End With
            With DirectCast(Me.grdCompany.Rows(miConst_City).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputCity

            End With

            With DirectCast(Me.grdCompany.Rows(miConst_State).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputState
            End With
            With DirectCast(Me.grdCompany.Rows(miConst_Zip).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputZip

            End With
            With DirectCast(Me.grdCompany.Rows(miConst_Country).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputCountry
            End With

            With DirectCast(Me.grdCompany.Rows(miConst_Phone).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputPhone
            End With

            With DirectCast(Me.grdCompany.Rows(miConst_Fax).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputFax
            End With
            With DirectCast(Me.grdCompany.Rows(miConst_Email).Cells(msConst_SettingValue),  _
                                   DataGridViewTextBoxCell)
                .MaxInputLength = miConst_MaxInputEmail
            End With


        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    Private Sub AddColumnsInGrid()

        Dim obgcol As DataGridViewTextBoxColumn

        Dim bIsReadOnly As Boolean
        Dim ofont As Font

        Try

            ' A permission value of 2 in slot 3 makes the value column read-only; any other value
            ' leaves it editable, as bIsReadOnly starts False.
            If mGlobal.gsPermissions(3) = 2 Then
                bIsReadOnly = True
            End If

            ofont = Me.grdCompany.Font

            ' Clearing first stops a repeated call from adding a second set of columns.
            Me.grdCompany.Columns.Clear()

            obgcol = New DataGridViewTextBoxColumn

            'First column of grid -- For Property
            obgcol.Name = msConst_SettingName
            obgcol.HeaderText = ""
            obgcol.Width = 140
            ' The caption column is never editable; grdCompany_CellEnter tabs focus past read-only
            ' cells.
            obgcol.ReadOnly = True
            obgcol.DefaultCellStyle.Font = New Font(ofont, FontStyle.Bold)
            'add column in grid
            Me.grdCompany.Columns.Add(obgcol)
            obgcol = Nothing


            obgcol = New DataGridViewTextBoxColumn

            'Second column of grid -- For actuals
            obgcol.Name = msConst_SettingValue
            obgcol.HeaderText = ""
            obgcol.Width = 200
            ' Whether any value can be typed at all depends only on the permission check above.
            obgcol.ReadOnly = bIsReadOnly

            'add column in grid
            Me.grdCompany.Columns.Add(obgcol)
            obgcol = Nothing


            obgcol = New DataGridViewTextBoxColumn

            'Third column of grid -- IsChanged - To store the info of change setting value
            obgcol.Name = "IsChanged"
            obgcol.HeaderText = "IsChanged"
            obgcol.Width = 140
            ' Hidden bookkeeping column holding "0" or "1" for each row; its position as the third
            ' column must stay in step with miConst_grdColIsChanged.
            obgcol.Visible = False
            'add column in grid
            Me.grdCompany.Columns.Add(obgcol)
            obgcol = Nothing

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub
    Private Sub FillGrid()

        Dim obgcellStyle As DataGridViewCellStyle
        Dim iCtr As Integer
        Try
            'set the rows in grid
            obgcellStyle = New DataGridViewCellStyle

            ' The bold caption font is applied again through a new default style, which replaces
            ' the column's style set in AddColumnsInGrid.
            obgcellStyle.Font = New Font(Me.grdCompany.Font, FontStyle.Bold)
            Me.grdCompany.Columns(msConst_SettingName).DefaultCellStyle = obgcellStyle

            ' Setting RowCount creates the ten empty rows that the caption assignments, and later
            ' the value and length-limit steps, index into.
            Me.grdCompany.RowCount = miConst_RowCount

            Me.grdCompany.Rows(miConst_CompanyName).Cells(msConst_SettingName).Value = msCompanyName
            Me.grdCompany.Rows(miConst_Address).Cells(msConst_SettingName).Value = msAddress
            Me.grdCompany.Rows(miConst_Address2).Cells(msConst_SettingName).Value = msAddress2
            Me.grdCompany.Rows(miConst_City).Cells(msConst_SettingName).Value = msCity
            Me.grdCompany.Rows(miConst_State).Cells(msConst_SettingName).Value = msState

            Me.grdCompany.Rows(miConst_Zip).Cells(msConst_SettingName).Value = msZip
            Me.grdCompany.Rows(miConst_Country).Cells(msConst_SettingName).Value = msCountry

            Me.grdCompany.Rows(miConst_Phone).Cells(msConst_SettingName).Value = msPhone
            Me.grdCompany.Rows(miConst_Fax).Cells(msConst_SettingName).Value = msFax


            Me.grdCompany.Rows(miConst_Email).Cells(msConst_SettingName).Value = msEmail

            ' Every row starts unchanged ("0"); SaveCompanyDetails copies values only when it
            ' finds a "1".
            For iCtr = 0 To Me.grdCompany.RowCount - 1
                Me.grdCompany.Rows(iCtr).Cells(miConst_grdColIsChanged).Value = "0"
            Next

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
    End Sub
    Private Function IsValidEmail(ByVal sEmail As String) As Boolean
        Dim bValidEmailAddr As Boolean = False

        Try
            Dim oReg As System.Text.RegularExpressions.Regex
            'validate Email address for special characters
            If sEmail <> "" Then
                oReg = New System.Text.RegularExpressions.Regex("\S+@\S+\.\S+")

                If oReg.IsMatch(sEmail) Then
                    bValidEmailAddr = True
                Else
                    bValidEmailAddr = False
                End If
            Else
                'blank is allowed
                bValidEmailAddr = True

            End If

        Catch ex As Exception
            moexception.HandleException(ex)

        End Try
        Return bValidEmailAddr

    End Function
    ''' <summary>
    ''' Checks only the e-mail row, reading EditedFormattedValue so that text still in the open
    ''' editor counts. On a bad address it sets msErrorMsg, moves the current cell to the e-mail
    ''' value, blanks both the cell and the editor, and reopens editing so the user can retype. A
    ''' blank or whitespace-only address passes. The result is assigned in Finally, so an exception
    ''' yields False.
    ''' </summary>
    Private Function ValidateControls() As Boolean

        Dim bValid As Boolean = False
        Dim sEmail As String = ""
        Dim oEdit As Control = Nothing

        Dim sValue As String = ""
        Dim sOldValue As String = ""

        Try

            sValue = CStr(Me.grdCompany.Rows(miConst_Email).Cells(msConst_SettingValue).EditedFormattedValue)

            If Trim(sValue) <> "" Then
                sEmail = CStr(Me.grdCompany.Rows(miConst_Email).Cells(msConst_SettingValue).EditedFormattedValue)

                If IsValidEmail(sEmail) Then
                    bValid = True
                Else

                    ' The editor is captured before CurrentCell is moved, so its text can be
                    ' blanked as well as the cell's value.
                    oEdit = Me.grdCompany.EditingControl
                    bValid = False

                    msErrorMsg = GetLangString(56)

                    Me.grdCompany.CurrentCell = Me.grdCompany.Rows(miConst_Email).Cells(msConst_SettingValue)

                    Me.grdCompany.CurrentCell.Value = ""

                    Me.grdCompany.CurrentCell.Selected = True
                    If Not oEdit Is Nothing Then
                        oEdit.Text = ""
                    End If
                    Me.grdCompany.CurrentRow.Cells(msConst_SettingValue).Value = ""


                    Me.grdCompany.BeginEdit(False)
                End If
            Else
                bValid = True
            End If

            ' oEdit is only set on the invalid path, but editing is restarted in the current cell
            ' on every path, whether or not validation passed.
            If Not oEdit Is Nothing Then
                oEdit.Text = ""
            End If
            Me.grdCompany.BeginEdit(False)
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            oEdit = Nothing
            ValidateControls = bValid
        End Try
    End Function
    ''' <summary>
    ''' A "1" in any row's IsChanged cell causes all ten values to be copied into cCompany, not just
    ''' that row's value; with no flagged rows nothing is copied, yet cCompany.SaveCompanyDetails is
    ''' still called. On success, all flags return to "0" and the value text to black; on failure,
    ''' msErrorMsg takes cCompany.ErrorMessage. Returns False if an exception occurs.
    ''' </summary>
    Private Function SaveCompanyDetails() As Boolean
        Dim bSave As Boolean = False
        Dim iCtr As Integer

        Try

            For iCtr = 0 To Me.grdCompany.RowCount - 1

                'if changed then insert setting value in object
                'for the property whose setting value is different than last save.
                If Me.grdCompany.Rows(iCtr).Cells(miConst_grdColIsChanged).EditedFormattedValue = "1" Then


                    ' Concatenating with "" turns the cell's Object value into a String, and a
                    ' Nothing value becomes an empty string.
                    LanriVex.cCompany.CompanyName = "" & _
                                    Me.grdCompany.Rows(0).Cells(msConst_SettingValue).EditedFormattedValue


                    LanriVex.cCompany.Address1 = "" & _
                                    Me.grdCompany.Rows(1).Cells(msConst_SettingValue).EditedFormattedValue

                    LanriVex.cCompany.Address2 = "" & _
                                 Me.grdCompany.Rows(2).Cells(msConst_SettingValue).EditedFormattedValue

                    LanriVex.cCompany.City = "" & _
                                   Me.grdCompany.Rows(3).Cells(msConst_SettingValue).EditedFormattedValue

                    LanriVex.cCompany.State = "" & _
                           Me.grdCompany.Rows(5).Cells(msConst_SettingValue).EditedFormattedValue

                    LanriVex.cCompany.ZipCode = "" & _
                           Me.grdCompany.Rows(4).Cells(msConst_SettingValue).EditedFormattedValue

                    LanriVex.cCompany.Country = "" & _
                           Me.grdCompany.Rows(6).Cells(msConst_SettingValue).EditedFormattedValue

                    LanriVex.cCompany.Phone = "" & _
                          Me.grdCompany.Rows(7).Cells(msConst_SettingValue).EditedFormattedValue


                    LanriVex.cCompany.Fax = "" & _
                          Me.grdCompany.Rows(8).Cells(msConst_SettingValue).EditedFormattedValue


                    LanriVex.cCompany.Email = "" & _
                          Me.grdCompany.Rows(9).Cells(msConst_SettingValue).EditedFormattedValue


                End If

            Next

            If (LanriVex.cCompany.SaveCompanyDetails) Then
                bSave = True


                For iCtr = 0 To Me.grdCompany.RowCount - 1

                    With Me.grdCompany

                        .Rows(iCtr).Cells(miConst_grdColIsChanged).Value = "0"

                        ' Black restores the normal text colour that the key handlers changed to
                        ' ValueChangedColor.
                        .Rows(iCtr).Cells(msConst_SettingValue).Style.ForeColor = System.Drawing.Color.Black

                    End With


                Next

                ' Commits any edit still open in the grid once the flags have been reset.
                Me.grdCompany.EndEdit()
            Else
                bSave = False
                msErrorMsg = LanriVex.cCompany.ErrorMessage


            End If
        Catch ex As Exception
            moexception.HandleException(ex)
        Finally
            SaveCompanyDetails = bSave
        End Try


    End Function


    ''' <summary>
    ''' Called last in FillCompanyDetailsToGrid so the colours apply to the filled grid: first to
    ''' the read-only column, then to the whole grid.
    ''' </summary>
    Private Sub SetColorSettings()

        Dim oColorSetting As New PriroZo.cColorSetting

        Try

            oColorSetting.ApplyColorSettings_ForReadOnlyColumn(Me.grdCompany)
            oColorSetting.ApplyColorSetting_ForGrid(Me.grdCompany)

        Catch ex As Exception
            moexception.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Validation runs before saving, so a bad e-mail stops the save and shows msErrorMsg. A
    ''' successful save clears mbHasChanges and disables Accept until the next keystroke.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try


            If ValidateControls() Then

                If SaveCompanyDetails() Then
                    mbHasChanges = False
                    btnAccept.Enabled = False

                Else
                    MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                End If

            Else
                MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
            End If


        Catch ex As Exception
            moexception.HandleException(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Releases the helpers created in InitializeCommonObjects; it is called only when closing has
    ''' not been cancelled.
    ''' </summary>
    Private Sub DestroyCommonObjects()
        moexception = Nothing
        moGlobalGen = Nothing
    End Sub
    ''' <summary>
    ''' With unsaved edits, the user chooses: Yes validates and saves, and cancels the close if
    ''' either step fails; No drops the edits and closes; Cancel keeps the form open. Without edits,
    ''' the form closes with no prompt.
    ''' </summary>
    Private Sub frmCompany_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim eDialogResult As DialogResult
        Dim bSave As Boolean = False


        Try
            If mbHasChanges Then

                ' Language text 32 is the prompt; its Yes, No and Cancel answers lead to the three
                ' branches below.
                eDialogResult = MsgBox(GetLangString(32), MsgBoxStyle.YesNoCancel, mGlobal.gsMessageBox_Title)


                If eDialogResult = Windows.Forms.DialogResult.Yes Then

                    If ValidateControls() Then

                        bSave = SaveCompanyDetails()

                        If bSave Then
                            mbHasChanges = False
                            e.Cancel = False
                        Else
                            MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                            e.Cancel = True
                        End If
                    Else
                        MsgBox(msErrorMsg, MsgBoxStyle.Critical, mGlobal.gsMessageBox_Title)
                        e.Cancel = True
                    End If


                ElseIf eDialogResult = Windows.Forms.DialogResult.No Then

                    ' No discards the grid edits: nothing is written to cCompany, the change flag
                    ' is cleared and the close goes ahead.
                    bSave = True
                    If bSave Then
                        mbHasChanges = False

                        e.Cancel = False
                    Else
                        e.Cancel = True

                    End If

                ElseIf eDialogResult = Windows.Forms.DialogResult.Cancel Then
                    e.Cancel = True
                End If
            End If

            If Not e.Cancel Then
                DestroyCommonObjects()
            End If
            mbESCPressedOnGrid = False
        Catch ex As Exception
            moexception.HandleException(ex)
        End Try
        ' Also reached when the Try block ends in an exception, as long as the close was not
        ' cancelled.
        If Not e.Cancel Then
            DestroyCommonObjects()
        End If
    End Sub


    ''' <summary>
    ''' Entering a read-only cell on any row except row 0 sends a Tab, moving focus on to the next
    ''' cell; this skips the caption column, and also the value column when permissions made it
    ''' read-only. Row 0 is exempt, so focus can rest there.
    ''' </summary>
    Private Sub grdCompany_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdCompany.CellEnter
        If e.RowIndex <> miConst_CompanyName Then
            If Me.grdCompany.Columns.Item(e.ColumnIndex).ReadOnly Then
                System.Windows.Forms.SendKeys.Send("{tab}")
            End If
        End If
    End Sub
    ''' <summary>
    ''' The grid reuses its editing control across cells, so each handler is removed before being
    ''' added; without that, every edit session would attach another copy and each key would be
    ''' handled several times.
    ''' </summary>
    Private Sub grdCompany_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdCompany.EditingControlShowing

        Try

            RemoveHandler e.Control.KeyPress, AddressOf Me.grdCompanyKeyPress
            AddHandler e.Control.KeyPress, AddressOf Me.grdCompanyKeyPress

            RemoveHandler e.Control.KeyDown, AddressOf Me.grdCompanyKeyDown
            AddHandler e.Control.KeyDown, AddressOf Me.grdCompanyKeyDown


        Catch ex As Exception

            moexception.HandleException(ex)

        End Try
    End Sub


    ''' <summary>
    ''' Delete raises KeyDown but not KeyPress, so it is caught here to mark the row changed like a
    ''' typed character. Only the editor's text colour is changed here, not the cell's style.
    ''' </summary>
    Private Sub grdCompanyKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try

            If (e.KeyCode = Keys.Delete) Then

                mbHasChanges = True

                grdCompany.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
                btnAccept.Enabled = True
                ' sender is the editing control, reached through late binding on Object.
                sender.ForeColor = PriroZo.cColorSetting.ValueChangedColor
            End If

        Catch ex As Exception
            moexception.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Any character key in the editor, including one that leaves the text unchanged, marks the
    ''' current row changed, sets mbHasChanges and enables Accept. The colour is set on both the
    ''' editor and the cell style, so it remains after editing ends.
    ''' </summary>
    Private Sub grdCompanyKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Try
            mbHasChanges = True

            grdCompany.CurrentRow.Cells(miConst_grdColIsChanged).Value = "1"
            btnAccept.Enabled = True
            sender.ForeColor = PriroZo.cColorSetting.ValueChangedColor
            Me.grdCompany.CurrentCell.Style.ForeColor = PriroZo.cColorSetting.ValueChangedColor
        Catch ex As Exception
            moexception.HandleException(ex)

        End Try
    End Sub


End Class
