''' <summary>
''' Lets a user either pick the active language or maintain language definitions (id, display name,
''' font), depending on the mode a new ClsLangMaint instance reports at load. Load lays out the
''' window for that mode, FillLanguages binds cboLanguage from the maintenance object, and
''' SetInitialState clears the fields. In setup mode, selecting a language copies its stored values
''' into the editors, Add switches to choosing a new id from cboLangID, and Accept writes the fields
''' back through SaveLangDefinition, with mbAddNew deciding add or update, then rebinds the list. In
''' selection mode, Accept passes the chosen id to SetCurrentLangPointer and closes. mbAddNew is the
''' shared flag that Cancel, Accept and HandleState use to tell adding from editing.
''' </summary>
Public Class frmLangDefSetup

#Region "Private variables"
    ''' <summary>
    ''' Created in Load; every list, lookup, save, delete and pointer change goes through this one
    ''' instance, so FillLanguages re-reads it after each change.
    ''' </summary>
    Private mobjLangMaint As ClsLangMaint
    ''' <summary>
    ''' True from Add until a successful Accept or a Cancel; decides whether Accept checks for
    ''' duplicates, whether SaveLangDefinition adds or updates, and whether Cancel resets or closes.
    ''' </summary>
    Private mbAddNew As Boolean
    ''' <summary>
    ''' Copied once from the maintenance object in Load; handlers compare it to iSelection or iSetup
    ''' to choose their behavior.
    ''' </summary>
    Private miModeOfOperation As Integer
    ''' <summary>
    ''' Set only in selection mode by the cboLanguage handler; Accept does nothing while it is unset
    ''' or blank.
    ''' </summary>
    Private msSelectedLangId As String
    ''' <summary>
    ''' Name found at CurrentLangPointer by FillLanguages; stays blank if no named entry sits at
    ''' that pointer.
    ''' </summary>
    Private msCurrentLanguage As String

    ''' <summary>
    ''' Load reads FormIcon.Icon, so this must be set before the form is shown.
    ''' </summary>
    Private moFormIcon As System.Windows.Forms.Form
    ''' <summary>
    ''' Read only in Load, so HideAddLangButton takes effect only if set before the form loads; it
    ''' hides Add in setup mode.
    ''' </summary>
    Private mbHideAddLangButton As Boolean = False


#End Region

#Region "My Structure"
    ''' <summary>
    ''' Name/id pair used as combo items; the combos bind DisplayMember to LangName and ValueMember
    ''' to LangId, so these property names must not change.
    ''' </summary>
    Private Class LangDef
        Private sLangName As String
        Private sLangId As String

        Public ReadOnly Property LangName() As String
            Get
                LangName = sLangName
            End Get
        End Property

        Public ReadOnly Property LangId() As String
            Get
                LangId = sLangId

            End Get
        End Property

        Public Sub New(ByVal sLngName As String, ByVal sLngId As String)
            Me.sLangName = sLngName
            Me.sLangId = sLngId

        End Sub

    End Class

#End Region

#Region "Load language ID combo box"
    ''' <summary>
    ''' Fills cboLangID with the fixed set of languages that can be added, with a trailing blank
    ''' entry so the box can show nothing chosen. Called only in setup mode when AllowAddLanguage is
    ''' true; otherwise cboLangID stays empty.
    ''' </summary>
    Private Sub LoadLangID()

        Dim m_arrList As New System.Collections.ArrayList
        Try


            m_arrList.Add(New LangDef("English", "ENG"))
            m_arrList.Add(New LangDef("Spanish", "SPN"))
            m_arrList.Add(New LangDef("Portuguese", "POR"))
            m_arrList.Add(New LangDef("Italian", "ITA"))
            m_arrList.Add(New LangDef("French", "FRE"))
            m_arrList.Add(New LangDef("German", "GER"))
            m_arrList.Add(New LangDef("Russian", "RUS"))
            m_arrList.Add(New LangDef("Chinese", "CHI"))
            m_arrList.Add(New LangDef("Japanese", "JAP"))
            m_arrList.Add(New LangDef("Polish", "POL"))
            m_arrList.Add(New LangDef("Turkish", "TRK"))
            m_arrList.Add(New LangDef("Korean", "KOR"))
            m_arrList.Add(New LangDef("Thai", "THI"))
            m_arrList.Add(New LangDef("Vietnamese", "VIE"))
            m_arrList.Add(New LangDef("", ""))


            cboLangID.DataSource = m_arrList
            cboLangID.DisplayMember = "LangName"
            cboLangID.ValueMember = "LangId"
            ' Clears the text so the box starts blank rather than showing the first bound entry.
            cboLangID.Text = ""

        Catch Excep As System.Exception

            moException.HandleException(Excep)

        End Try
    End Sub


#End Region

#Region "Form Level events"


    ''' <summary>
    ''' Escape behaves like the Cancel menu: it leaves add mode if active, otherwise closes the
    ''' form.
    ''' </summary>
    Private Sub frmLangDefSetup_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            CancelAction()
        End If

    End Sub


    ''' <summary>
    ''' Order matters: the maintenance object and mode must exist before the mode-specific layout,
    ''' FillLanguages must bind the list before SetInitialState clears it, and msCurrentLanguage is
    ''' known only after FillLanguages.
    ''' </summary>
    Private Sub frmLangDefSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nToolTip As ToolTip
        Try


            Me.Icon = FormIcon.Icon
            mnuAccept.ToolTipText = "Accept"
            mnuAdd.ToolTipText = "Add"
            mnuDelete.ToolTipText = "Delete"
            mnuCancel.ToolTipText = "Cancel"
            nToolTip = New ToolTip()
            nToolTip.SetToolTip(cmdChangeFont, "Change Font")
            mbAddNew = False
            mobjLangMaint = New ClsLangMaint
            miModeOfOperation = mobjLangMaint.ModeOfOperation
            If miModeOfOperation = ClsLangMaint.OperationMode.iSelection Then
                Me.Text = "Language Selection"
                fraLangDefinition.Visible = False
                mnuAdd.Visible = False
                mnuDelete.Visible = False
                ' Shrinks the window by the hidden definition frame so selection mode shows no
                ' empty band.
                Me.Height = Me.Height - fraLangDefinition.Height
            Else
                Me.Text = "Language Setup"
                If mobjLangMaint.AllowAddLanguage Then
                    Call LoadLangID()
                End If
                If mbHideAddLangButton Then
                    mnuAdd.Visible = False
                End If

            End If
            FillLanguages()
            SetInitialState()

            If miModeOfOperation = ClsLangMaint.OperationMode.iSelection Then
                ' Shows the current language preselected; Accept in this mode relies on
                ' msSelectedLangId, which only the cboLanguage selection handler sets.
                cboLanguage.Text = msCurrentLanguage
            End If

        Catch Excep As System.Exception


            moException.HandleException(Excep)
        End Try

    End Sub

    ''' <summary>
    ''' Walks stored entries 1 to TotalLanguages, skipping blank names and noting the name at
    ''' CurrentLangPointer. The Finally block binds the list even if loading throws: an empty result
    ''' falls back to a single English entry, and a blank entry is always appended last. Example:
    ''' three stored entries, one with a blank name, give two named items plus the blank.
    ''' </summary>
    Private Sub FillLanguages()

        Dim nIndex As Integer
        Dim nCurrentLangPtr As Integer
        Dim arrList As New System.Collections.ArrayList()
        Dim nTotalLanguages As Integer
        Dim sLangName As String
        Dim sLangId As String
        Try
            msCurrentLanguage = ""
            ' Definitions are reloaded first so counts and names reflect the latest save or
            ' delete.
            mobjLangMaint.LoadLangDefinitions()
            nCurrentLangPtr = mobjLangMaint.CurrentLangPointer
            nTotalLanguages = mobjLangMaint.TotalLanguages
            For nIndex = 1 To nTotalLanguages
                sLangName = mobjLangMaint.LanguageName(nIndex)
                If sLangName <> "" Then
                    sLangId = mobjLangMaint.LanguageID(nIndex)
                    arrList.Add(New LangDef(sLangName, sLangId))
                    If nIndex = nCurrentLangPtr Then
                        msCurrentLanguage = sLangName
                    End If
                End If
            Next

        Catch Excep As System.Exception

            moException.HandleException(Excep)

        Finally
            If arrList.Count = 0 Then
                arrList.Add(New LangDef("English", "ENG"))
            End If
            arrList.Add(New LangDef("", ""))
            cboLanguage.DataSource = arrList
            cboLanguage.DisplayMember = "LangName"
            cboLanguage.ValueMember = "LangId"

        End Try
    End Sub

    ''' <summary>
    ''' In add mode, copies the picked entry's name and id into the editors and clears the font
    ''' labels, so a new language gets the defaults Accept uses for blank fonts. Choosing the blank
    ''' entry disables name and font editing but leaves Accept as it was.
    ''' </summary>
    Private Sub cboLangID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLangID.SelectedIndexChanged

        Dim objLang As LangDef
        objLang = cboLangID.SelectedItem
        txtLangName.Text = objLang.LangName
        txtLangID.Text = objLang.LangId
        lblFontNameDisplay.Text = ""
        lblFontSizeDisplay.Text = ""
        lblFontCharSet.Text = ""

        If cboLangID.Text <> "" Then
            mnuAccept.Enabled = True
            txtLangName.Enabled = True
            cmdChangeFont.Enabled = True
        Else
            txtLangName.Enabled = False
            cmdChangeFont.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Switches between adding (only cboLangID usable, editors blanked) and editing or selecting
    ''' (only cboLanguage usable). It never changes mbAddNew; callers set that themselves.
    ''' </summary>
    Private Sub HandleState(ByVal bAddNew As Boolean)
        If bAddNew Then
            cboLanguage.Text = ""
            cboLanguage.Enabled = False
            txtLangName.Text = ""
            cboLangID.Text = ""
            cboLangID.Enabled = True
            lblFontNameDisplay.Text = ""
            lblFontSizeDisplay.Text = ""
        Else
            cboLanguage.Enabled = True
            cboLangID.Text = ""
            cboLangID.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' In setup mode, searches 1 to TotalLanguages for the selected id and copies the first match's
    ''' name and font into the editors. In selection mode it only records the id for Accept.
    ''' </summary>
    Private Sub cboLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLanguage.SelectedIndexChanged
        Dim objLang As LangDef
        Dim sLangId As String
        Dim nIndex As Integer

        Try


            objLang = cboLanguage.SelectedItem
            sLangId = objLang.LangId

            If miModeOfOperation = ClsLangMaint.OperationMode.iSetup Then
                With mobjLangMaint
                    For nIndex = 1 To .TotalLanguages
                        If sLangId = .LanguageID(nIndex) Then
                            txtLangID.Text = sLangId
                            txtLangName.Text = .LanguageName(nIndex)
                            lblFontNameDisplay.Text = .FontName(nIndex)
                            lblFontSizeDisplay.Text = .FontSize(nIndex)
                            lblFontCharSet.Text = .FontCharSet(nIndex)
                            Exit For
                        End If
                    Next
                End With

                ' Re-enables cboLanguage and blanks cboLangID; mbAddNew is left as is.
                HandleState(False)

                ' English can never be deleted. Choosing the blank entry disables the Delete
                ' button.
                If sLangId = "ENG" Then
                    mnuDelete.Enabled = False
                ElseIf cboLanguage.Text <> "" Then
                    mnuDelete.Enabled = True
                Else
                    mnuDelete.Enabled = False
                End If
                ' The blank entry also blocks editing the name and font.
                If cboLanguage.Text = "" Then
                    txtLangName.Enabled = False
                    cmdChangeFont.Enabled = False
                Else
                    txtLangName.Enabled = True
                    cmdChangeFont.Enabled = True
                End If


            Else
                msSelectedLangId = sLangId
            End If

        Catch Excep As System.Exception

            moException.HandleException(Excep)
        End Try
    End Sub

    ''' <summary>
    ''' Opens DlgFont seeded with the font shown in the labels, falling back to MS Sans Serif 8 when
    ''' they are blank or the font cannot be built. On OK it writes the name, the size rounded by
    ''' CInt and the GDI charset into the labels and enables Accept; nothing is stored until Accept.
    ''' Example: a 10.5 pt choice shows as 10, since CInt rounds half to even.
    ''' </summary>
    Private Sub cmdChangeFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeFont.Click
        Dim sFontSize As Single
        Dim sFontName As String
        Dim oFont As Font = Nothing

        Try


            If lblFontNameDisplay.Text <> "" Then
                sFontName = lblFontNameDisplay.Text
            Else
                sFontName = "MS Sans Serif"
            End If

            If lblFontSizeDisplay.Text <> "" Then
                sFontSize = CInt(lblFontSizeDisplay.Text)
            Else

                sFontSize = 8.0!
            End If

            ' A font the system rejects shows a message, but the dialog still opens with the
            ' fallback font.
            Try
                oFont = New Font(sFontName, sFontSize)
            Catch excp As System.Exception
                MsgBox("Font is not supported.")
            End Try

            If oFont Is Nothing Then
                oFont = New Font("MS Sans Serif", 8.0!)
            End If
            With DlgFont
                .Font = oFont
                .FontMustExist = True
                If .ShowDialog() = DialogResult.OK AndAlso .Font.Name <> "" Then
                    lblFontNameDisplay.Text = .Font.Name
                    lblFontSizeDisplay.Text = CInt(.Font.Size)
                    lblFontCharSet.Text = .Font.GdiCharSet
                    mnuAccept.Enabled = True

                End If
            End With
            oFont.Dispose()

        Catch Excep As System.Exception

            moException.HandleException(Excep)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True, after telling the user, when the id picked in cboLangID already matches a
    ''' stored definition. Called only by Accept in add mode, before saving.
    ''' </summary>
    Private Function IsDupliate() As Boolean
        Dim bIsDup As Boolean = False
        Dim nIndex As Integer
        Dim objLang As LangDef
        Dim sLangId As String

        Try
            objLang = cboLangID.SelectedItem
            sLangId = objLang.LangId

            With mobjLangMaint
                For nIndex = 1 To .TotalLanguages
                    If sLangId = .LanguageID(nIndex) Then
                        MsgBox("Language Id Already Exists")
                        bIsDup = True
                        Exit For
                    End If
                Next
            End With

            Return bIsDup
        Catch Excep As System.Exception

            moException.HandleException(Excep)
        End Try
    End Function

    ''' <summary>
    ''' Blanks both combos' text, the name and id boxes and the three font labels, and disables
    ''' name, font and Accept; combo enabling and mbAddNew are left to HandleState and callers.
    ''' </summary>
    Private Sub ClearAllValues()
        cboLanguage.Text = ""
        cboLangID.Text = ""
        txtLangName.Text = ""
        lblFontNameDisplay.Text = ""
        lblFontSizeDisplay.Text = ""
        lblFontCharSet.Text = ""
        txtLangID.Text = ""
        txtLangName.Enabled = False
        cmdChangeFont.Enabled = False
        mnuAccept.Enabled = False

    End Sub

    ''' <summary>
    ''' In selection mode Accept is turned back on, since choosing a language needs no editing.
    ''' </summary>
    Private Sub SetInitialState()
        Call ClearAllValues()
        mnuAccept.Enabled = False
        mnuDelete.Enabled = False
        mnuAdd.Enabled = True
        txtLangName.Enabled = False
        cmdChangeFont.Enabled = False
        If miModeOfOperation = ClsLangMaint.OperationMode.iSelection Then
            mnuAccept.Enabled = True
        End If


    End Sub

    Private Sub txtLangName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLangName.TextChanged
        ' Only typing by the user enables Accept; the ActiveControl check ignores text set by
        ' code, such as the selection handlers filling this box.
        If Me.ActiveControl Is txtLangName Then
            mnuAccept.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' In add mode, Cancel or Escape drops the new entry and returns to editing; otherwise the form
    ''' closes without saving.
    ''' </summary>
    Private Sub CancelAction()

        If mbAddNew Then
            ClearAllValues()
            HandleState(False)
            mbAddNew = False
        Else
            Me.Close()
        End If

    End Sub


#End Region

#Region "Menu Events"


    ''' <summary>
    ''' HandleState runs before ClearAllValues so the id combo and editors all end blank; Accept
    ''' stays off until an id is picked, a name typed or a font chosen.
    ''' </summary>
    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        mbAddNew = True
        HandleState(True)
        ClearAllValues()
        mnuAccept.Enabled = False
    End Sub

    ''' <summary>
    ''' Deletes the entry selected in cboLanguage by setting LanguageID before DeleteLanguage, then
    ''' rebinds the list and clears the editors. The selection handler keeps Delete off for ENG and
    ''' the blank entry.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Dim objLang As LangDef
        Dim sLangId As String
        Try
            objLang = cboLanguage.SelectedItem
            sLangId = objLang.LangId
            mobjLangMaint.LanguageID = sLangId
            mobjLangMaint.DeleteLanguage()
            FillLanguages()
            ClearAllValues()
            mnuAccept.Enabled = False
            mnuDelete.Enabled = False
        Catch Excep As System.Exception

            moException.HandleException(Excep)

        End Try

    End Sub

    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        CancelAction()
    End Sub

    ''' <summary>
    ''' Setup mode validates (no duplicate id when adding, some language chosen), copies the editor
    ''' values into the maintenance object and saves. Selection mode makes the recorded id current
    ''' and closes.
    ''' </summary>
    Private Sub mnuAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAccept.Click
        Dim bSuccess As Boolean

        Try


            If miModeOfOperation = ClsLangMaint.OperationMode.iSetup Then
                bSuccess = True
                If mbAddNew Then
                    ' If user clicks language for which the definition already exists. Then dont allow
                    Dim bDup As Boolean
                    bDup = IsDupliate()
                    If bDup Then
                        bSuccess = False
                    End If
                End If
                If bSuccess Then
                    'if languge Def is being added when no language is selected in the combo
                    'then display message
                    If mbAddNew Then
                        If cboLangID.Text = "" Then
                            MsgBox("Please select language to add")
                            bSuccess = False
                        End If

                        'if language definition is being edited and no language selected then
                        ' display message
                    Else
                        If cboLanguage.Text = "" Then
                            MsgBox("Please select language")
                            bSuccess = False
                        End If
                    End If

                End If


                If bSuccess Then
                    With mobjLangMaint
                        ' The id comes from txtLangID, which the selection handlers fill, not from
                        ' combo text.
                        .LanguageID = txtLangID.Text
                        .LanguageName = txtLangName.Text

                        ' Blank font fields fall back to MS Sans Serif, size 8 and charset 0; for
                        ' example, a language added without opening the font dialog is saved with
                        ' those values.
                        If lblFontSizeDisplay.Text = "" Then
                            .FontSize = 8.0!

                        Else
                            .FontSize = CInt(lblFontSizeDisplay.Text)
                        End If

                        If lblFontNameDisplay.Text = "" Then
                            .FontName = "MS Sans Serif"
                        Else
                            .FontName = lblFontNameDisplay.Text
                        End If

                        If Trim(lblFontCharSet.Text) = "" Then
                            .FontCharSet = 0
                        Else
                            .FontCharSet = CInt(lblFontCharSet.Text)
                        End If

                        ' The list is reloaded after saving so the new or renamed entry shows, and
                        ' add mode ends.
                        Call .SaveLangDefinition(mbAddNew)
                        FillLanguages()
                        ClearAllValues()
                        HandleState(False)
                        mnuAccept.Enabled = False
                        mbAddNew = False
                    End With

                End If
            Else
                ' If no id has been recorded yet, Accept leaves the form open.
                If msSelectedLangId <> "" Then
                    mobjLangMaint.SetCurrentLangPointer(msSelectedLangId)
                    Me.Close()

                End If
            End If
        Catch Excep As System.Exception

            moException.HandleException(Excep)

        End Try

    End Sub

#End Region

#Region "Properties"
    Friend Property FormIcon() As System.Windows.Forms.Form

        Set(ByVal Value As System.Windows.Forms.Form)
            moFormIcon = Value
        End Set
        Get
            Return moFormIcon
        End Get
    End Property

    Friend WriteOnly Property HideAddLangButton() As Boolean
        Set(ByVal Value As Boolean)
            mbHideAddLangButton = Value
        End Set
    End Property
    ''' <summary>
    ''' Lets the caller supply the handler that every Catch block in this form reports to.
    ''' </summary>
    Friend WriteOnly Property Exception() As ZenroMex.cException
        Set(ByVal Value As ZenroMex.cException)
            moException = Value

        End Set
    End Property


#End Region

#Region "Private variables"

    ''' <summary>
    ''' Created with the form so the Catch blocks have a handler even if Exception is never set.
    ''' </summary>
    Private moException As New cException


#End Region

End Class
