' Edits a translation table of source-to-destination pairs, with an optional extra column, in a
' DataGridView and hands the result back to its host through a shared DataTable and two events.
' The host sets the public properties (captions, validation flags, lengths, data types, lookup,
' file location) before the form loads, because Load reads them once to build the grid columns and
' copy moTransDataTable into the grid. While a cell is edited, key handlers attached to the
' editing control filter characters and set mbKeyPressed. TextChanged then compares edited and
' committed text, stamps "Y" into the hidden IsRowEdited column and sets mbChangeMade. Saving
' validates source, destination and extra column in that order, rebuilds moTransDataTable from the
' grid, copies the current file to a "_back" file when asked, and raises SaveTranslationFileData;
' picking another file clears the table, raises ChangeFileForTranslation and refills the grid from
' whatever the table then holds.
Imports System.IO
Imports System.Globalization

Partial Class frmTranslationSetup

#Region "  Error Handling "

    ''' <summary>private object for the exception class</summary>
    ''' <remarks>
    ''' required for error handling
    ''' </remarks>
    Private moException As cException

    ''' <summary>private object for the Global Functions class</summary>
    ''' <remarks>
    ''' Required for error handling
    ''' </remarks>
    Private moGlobalGen As cGlobalGen
#End Region

#Region "Global Private Declarations"
    ''' <summary>
    ''' Set to True by the key handlers when a keystroke is let into the editing control, and to
    ''' False when the separator character is rejected; grdTransSetup_TextChanged only compares cell
    ''' values while it is True. Delete and Backspace set it in KeyDown, because Delete raises no
    ''' KeyPress.
    ''' </summary>
    Private mbKeyPressed As Boolean = False
    ''' <summary>
    ''' Unsaved-edit flag. It enables Save and triggers the save prompt in FormClosing and
    ''' mnuCancel_Click, and is cleared only after SaveTranslationDataInFile succeeds.
    ''' </summary>
    Private mbChangeMade As Boolean = False
    Private mbSaveData As Boolean = False
    ''' <summary>
    ''' Shared with the host through TranslationDatatable. FillDataInGrid reads its Source,
    ''' Destination and ExtraColumn columns by name, and SaveTranslationDataInFile clears it and
    ''' refills it in place, so the host's reference sees the saved rows without any reassignment.
    ''' </summary>
    Private moTransDataTable As DataTable = Nothing
    Private msSourceColumnCaption As String = ""
    Private msDestinationColumnCaption As String = ""
    ''' <summary>
    ''' Shows the file-selection button and the New command. LoadLanguageFile also uses it to choose
    ''' which caption the path label gets.
    ''' </summary>
    Private mbShowTransFileSelection As Boolean = False
    Private msTranslationFileNameWithoutExtension As String = ""
    Private msDefaultTransFilePath As String = ""
    Private mbShowSourceLookup As Boolean = False
    ''' <summary>
    ''' Lookup dialog opened from the image column. It is set only through LookUpObect, which also
    ''' takes the private copy in moLookupDataset.
    ''' </summary>
    Private moLookupObject As cLookup = Nothing
    Private mbAddExtraColumn As Boolean = False
    Private msExtraColumnCaption As String = ""
    ''' <summary>
    ''' Character that KeyPress rejects in every editable column whatever the data type, so no cell
    ''' value can contain it. It is tested before the decimal-separator check, so if it matches the
    ''' culture's decimal separator, numeric cells cannot take decimals.
    ''' </summary>
    Private msSeperatorCharater As String = ""
    Private mbValidateSource As Boolean = False
    Private mbValidateDestination As Boolean = False
    ''' <summary>
    ''' Maximum typed length for source cells. Zero or less leaves the column unlimited; it only
    ''' takes effect when source validation is on at load time, and CellContentClick also uses it to
    ''' reject over-long lookup picks.
    ''' </summary>
    Private miInputSourceCharacterLength As Integer = 0
    ''' <summary>
    ''' Same rule as the source length, for the destination column and mbValidateDestination.
    ''' </summary>
    Private miInputDestinationCharacterLength As Integer = 0
    ''' <summary>
    ''' Applied to the extra column's MaxInputLength without the greater-than-zero check the other
    ''' two lengths get, and only when mbAddExtraColumn is True.
    ''' </summary>
    Private miInputExtraColumnCharacterLength As Integer = 0
    ''' <summary>
    ''' When False, every row marked "Y" must have a destination. This is checked by
    ''' ValidateDestinationData, or directly in SaveTranslationDataInFile when destination
    ''' validation is off.
    ''' </summary>
    Private mbAllowBlankDestination As Boolean = False
    ''' <summary>
    ''' When False, ValidateDestinationData rejects an edited destination that equals the
    ''' destination of any other row. It is only consulted when destination validation is on.
    ''' </summary>
    Private mbAllowDuplicateDestination As Boolean = False
    ''' <summary>
    ''' Message text that the host can set. FillDataInGrid shows it and clears it when loading
    ''' yields no rows, and SaveTranslationDataInFile shows it after raising SaveTranslationFileData
    ''' whenever it is not empty.
    ''' </summary>
    Private msErrorMessage As String = ""
    Private msCaption As String = ""
    Private moIcon As Icon = Nothing
    ''' <summary>
    ''' Extension including its leading dot, as Path.GetExtension returns it. It is joined straight
    ''' onto the file name and into the dialog filter, so ".trn" gives files like "name.trn" and the
    ''' filter pattern "*.trn".
    ''' </summary>
    Private msTranslationFileExtension As String = ""
    ''' <summary>
    ''' Chooses between the Save dialog (new file) and the Open dialog (existing file) in
    ''' btnSelectTransFile_Click. New sets it, Edit clears it, and Cancel resets it.
    ''' </summary>
    Private mbNewFile As Boolean = False
    ''' <summary>
    ''' Private copy of the lookup's DataSet, taken when LookUpObect is assigned. CellContentClick
    ''' copies it back into the lookup before each showing, and ValidateSourceData checks source
    ''' values against its first table's first column.
    ''' </summary>
    Private moLookupDataset As DataSet = Nothing
    ''' <summary>
    ''' Defaults to True: before each successful save the existing file is copied to a sibling file
    ''' with "_back" appended.
    ''' </summary>
    Private mbGetBACKUPofTransFile As Boolean = True
    ''' <summary>
    ''' True only while btnSelectTransFile_Click raises ChangeFileForTranslation and refills the
    ''' grid. The host can read it through ReadDiffernttransFileData during that window to tell a
    ''' file switch from the initial load.
    ''' </summary>
    Private mbReadDifferentTransFileData As Boolean = False
    ''' <summary>
    ''' Compared by FullName with "System.Double" and "System.String" in KeyPress and validation.
    ''' The source and destination types are dereferenced without a Nothing check, so both must be
    ''' set before editing or saving; the extra column type may be Nothing and is then treated as
    ''' text.
    ''' </summary>
    Private moSourceDataType As Type
    Private moDestinationDataType As Type
    Private moExtraColumnDataType As Type
    Private msMessageBoxTitle As String = ""
    ''' <summary>
    ''' False during Load, so that setting the option buttons there does not run
    ''' optExport_CheckedChanged's logic; set to True once the grid is filled.
    ''' </summary>
    Private mbDataLoaded As Boolean = False
#End Region

#Region "Globally Declared Constants"

    ''' <summary>
    ''' Grid column positions. They must match the order in which AddColumnToGrid adds its five
    ''' columns; hidden columns are still added, so these indexes never shift with the visibility
    ''' settings.
    ''' </summary>
    Private Const miGrdColIndex_Source As Integer = 0
    Private Const miGrdColIndex_SourceLookup As Integer = 1
    Private Const miGrdColIndex_Destination As Integer = 2
    Private Const miGrdColIndex_ExtraColumn As Integer = 3
    Private Const miGrdColIndex_IsRowEdited As Integer = 4

    ''' <summary>
    ''' DataTable column names expected in moTransDataTable. IsRowEdited is used only as the hidden
    ''' grid column's header and is never written to the table.
    ''' </summary>
    Private Const msDTColName_Source As String = "Source"
    Private Const msDTColName_Destination As String = "Destination"
    Private Const msDTColName_ExtraColumn As String = "ExtraColumn"
    Private Const msDTColName_IsRowEdited As String = "IsRowEdited"

#End Region

    ''' <summary>
    ''' Raised after a successful validation and rebuild of moTransDataTable, and after the optional
    ''' backup copy. The form writes no file itself apart from that backup.
    ''' </summary>
    Public Delegate Sub SaveTranslationFileDataEventHandler()
    Public Event SaveTranslationFileData As SaveTranslationFileDataEventHandler
    ''' <summary>
    ''' Raised after moTransDataTable is cleared and the new path fields are stored. The grid is
    ''' refilled from the table as soon as the handlers return.
    ''' </summary>
    Public Delegate Sub ChangeFileForTranslationEventHandler()
    Public Event ChangeFileForTranslation As ChangeFileForTranslationEventHandler

#Region "Public get set properties"

    ''' <summary>
    ''' Read after the save event and after an empty load, and shown in a message box when it is not
    ''' empty.
    ''' </summary>
    Friend Property ErrorMessage() As String
        Get
            Return msErrorMessage
        End Get
        Set(ByVal sErrorMessage As String)
            msErrorMessage = sErrorMessage
        End Set
    End Property

    Friend Property SourceColumnCaption() As String
        Get
            Return msSourceColumnCaption
        End Get
        Set(ByVal sSourceColumnCaption As String)
            msSourceColumnCaption = sSourceColumnCaption
        End Set
    End Property

    Friend Property DestinationColumnCaption() As String
        Get
            Return msDestinationColumnCaption
        End Get
        Set(ByVal sDestinationColumnCaption As String)
            msDestinationColumnCaption = sDestinationColumnCaption
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads. LoadLanguageFile and setSelectionofTranslationFile read
    ''' it only then.
    ''' </summary>
    Friend Property ShowTransFileSelection() As Boolean
        Get
            Return mbShowTransFileSelection
        End Get
        Set(ByVal bShowTransFileSelection As Boolean)
            mbShowTransFileSelection = bShowTransFileSelection
        End Set
    End Property


    ''' <summary>
    ''' Together with DefaultTransFilePath and TranslationFileExtension it forms the path
    ''' path\name+extension used for the backup copy. btnSelectTransFile_Click overwrites all three
    ''' with the file the user picks.
    ''' </summary>
    Friend Property TranslationFileNameWithoutExtension() As String
        Get
            Return msTranslationFileNameWithoutExtension
        End Get
        Set(ByVal sTranslationFileNameWithoutExtension As String)
            msTranslationFileNameWithoutExtension = sTranslationFileNameWithoutExtension
        End Set
    End Property
    Friend Property DefaultTransFilePath() As String
        Get
            Return msDefaultTransFilePath
        End Get
        Set(ByVal sDefaultTransFilePath As String)
            msDefaultTransFilePath = sDefaultTransFilePath
        End Set
    End Property

    Friend Property ShowSourceLookup() As Boolean
        Get
            Return mbShowSourceLookup
        End Get
        Set(ByVal bShowSourceLookup As Boolean)
            mbShowSourceLookup = bShowSourceLookup
        End Set
    End Property

    ''' <summary>
    ''' Copies the lookup's DataSet at assignment time, so the lookup must already hold its DataSet,
    ''' and later changes to that DataSet are not seen by the form. Assigning Nothing fails on the
    ''' Copy call.
    ''' </summary>
    Public WriteOnly Property LookUpObect() As cLookup
        Set(ByVal lookupObject As cLookup)
            moLookupObject = lookupObject
            moLookupDataset = moLookupObject.DataSet.Copy
        End Set

    End Property
    Friend Property AddExtraColumn() As Boolean
        Get
            Return mbAddExtraColumn
        End Get
        Set(ByVal bAddExtraColumn As Boolean)
            mbAddExtraColumn = bAddExtraColumn
        End Set
    End Property
    Friend Property ExtraColumnCaption() As String
        Get
            Return msExtraColumnCaption
        End Get
        Set(ByVal sExtraColumnCaption As String)
            msExtraColumnCaption = sExtraColumnCaption
        End Set
    End Property
    ''' <summary>
    ''' Compared with KeyPress characters, so only a single-character value can ever match.
    ''' </summary>
    Friend WriteOnly Property SeperatorCharater() As String
        Set(ByVal value As String)
            msSeperatorCharater = value
        End Set
    End Property
    Friend Property ValidateSource() As Boolean
        Get
            Return mbValidateSource
        End Get
        Set(ByVal bValidateSource As Boolean)
            mbValidateSource = bValidateSource
        End Set
    End Property
    Friend Property ValidateDestination() As Boolean
        Get
            Return mbValidateDestination
        End Get
        Set(ByVal bValidateDestination As Boolean)
            mbValidateDestination = bValidateDestination
        End Set
    End Property
    ''' <summary>
    ''' Takes effect only if ValidateSource is also True when the form loads, because
    ''' AddColumnToGrid applies it once.
    ''' </summary>
    Friend WriteOnly Property InputSourceCharaterLength() As Integer
        Set(ByVal iLength As Integer)
            miInputSourceCharacterLength = iLength
        End Set
    End Property
    Friend WriteOnly Property InputDestinationCharaterLength() As Integer
        Set(ByVal iLength As Integer)
            miInputDestinationCharacterLength = iLength
        End Set
    End Property
    ''' <summary>
    ''' Assigned directly to the extra column's MaxInputLength when the extra column is enabled.
    ''' </summary>
    Public WriteOnly Property InputExtraColumnCharaterLength() As Integer
        Set(ByVal iLength As Integer)
            miInputExtraColumnCharacterLength = iLength
        End Set
        
    End Property
    ''' <summary>
    ''' Write-only. It decides whether edited rows may be saved with an empty destination.
    ''' </summary>
    Friend WriteOnly Property AllowBlankDestination() As Boolean
        Set(ByVal bBlank As Boolean)
            mbAllowBlankDestination = bBlank
        End Set
    End Property

    ''' <summary>
    ''' Write-only. Duplicate destinations are checked only when ValidateDestination is also True.
    ''' </summary>
    Friend WriteOnly Property AllowDuplicateDestination() As Boolean
        Set(ByVal bDuplicate As Boolean)
            mbAllowDuplicateDestination = bDuplicate
        End Set
    End Property
    ''' <summary>
    ''' Same object that SaveTranslationDataInFile refills in place. It must be non-Nothing and have
    ''' the named columns before a save, because NewRow is called on it unguarded.
    ''' </summary>
    Friend Property TranslationDatatable() As DataTable
        Get
            Return moTransDataTable
        End Get
        Set(ByVal oTransDatatable As DataTable)
            moTransDataTable = oTransDatatable
        End Set
    End Property
    Friend Property FormCaption() As String
        Get
            Return msCaption
        End Get
        Set(ByVal value As String)
            msCaption = value
        End Set
    End Property

    Friend Property FormIcon() As Icon
        Get
            Return moIcon
        End Get
        Set(ByVal value As Icon)
            moIcon = value
        End Set
    End Property
    ''' <summary>
    ''' Include the leading dot. The Save and Open dialogs compare it case-insensitively with the
    ''' chosen file's extension and then replace it with that extension.
    ''' </summary>
    Friend Property TranslationFileExtension() As String
        Get
            Return msTranslationFileExtension
        End Get
        Set(ByVal value As String)
            msTranslationFileExtension = value
        End Set
    End Property
    ''' <summary>
    ''' When True, saving first copies the existing file to the same name with "_back" after the
    ''' extension, overwriting any earlier backup.
    ''' </summary>
    Public Property GetBACKUPOfTransFile() As Boolean
        Get
            Return mbGetBACKUPofTransFile
        End Get
        Set(ByVal value As Boolean)
            mbGetBACKUPofTransFile = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes mbReadDifferentTransFileData, which is True only during the file-switch refill in
    ''' btnSelectTransFile_Click.
    ''' </summary>
    Public Property ReadDiffernttransFileData() As Boolean
        Get
            Return mbReadDifferentTransFileData
        End Get
        Set(ByVal value As Boolean)
            mbReadDifferentTransFileData = value
        End Set
    End Property
    ''' <summary>
    ''' Only "System.Double" triggers numeric filtering and validation; "System.String" allows any
    ''' key except the separator. Any other type leaves keystrokes unfiltered and skips the numeric
    ''' check.
    ''' </summary>
    Public Property SetSourceDataType() As Type
        Get
            Return moSourceDataType
        End Get
        Set(ByVal value As Type)
            moSourceDataType = value
        End Set
    End Property
    ''' <summary>
    ''' Same rules as the source type, applied to the destination column. It must be non-Nothing
    ''' before editing or saving.
    ''' </summary>
    Public Property SetDestinationDataType() As Type
        Get
            Return moDestinationDataType
        End Get
        Set(ByVal value As Type)
            moDestinationDataType = value
        End Set
    End Property
    ''' <summary>
    ''' May be left as Nothing; the extra column is then filtered as text.
    ''' </summary>
    Public Property SetExtraColumnDataType() As Type
        Get
            Return moExtraColumnDataType
        End Get
        Set(ByVal value As Type)
            moExtraColumnDataType = value
        End Set
    End Property
    ''' <summary>
    ''' Title used for almost every message box; the over-length lookup message uses a fixed title
    ''' instead.
    ''' </summary>
    Public Property MessageBoxTitle() As String
        Get
            Return msMessageBoxTitle
        End Get
        Set(ByVal value As String)
            msMessageBoxTitle = value
        End Set
    End Property
#End Region

#Region "Private procedures"


    ''' <summary>
    ''' initialises common objects
    ''' </summary>
    ''' <remarks>
    ''' Initialises moException and moGlobalGen
    ''' </remarks>
    Private Sub IntiCommonObjects()

        ' Must run before anything else in Load, because every Catch block in the form reports
        ' through moException.HandleException.
        Try
            moException = New cException
            moGlobalGen = New cGlobalGen

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Closes the common objects
    ''' </summary>
    ''' <remarks>
    ''' Sets moexception and moglobalgen nothing
    ''' </remarks>
    Private Sub CloseCommonObjects()

        ' Runs only on close paths that go ahead without saving, or with nothing to save. When the
        ' user chooses to save on close and the save succeeds, these objects are left assigned.
        Try
            moException = Nothing
            moGlobalGen = Nothing

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Loads the language strings
    ''' </summary>
    ''' <remarks>
    ''' Set the font parameters for the language. Required for Arabic and other languages
    ''' Uses the font settings of cLangInitialize
    ''' </remarks>
    Private Sub LoadLanguageFile()
        Dim oToolTip As ToolTip = Nothing

        ' Captions come from GetLangString by numeric index. The New menu item and toolbar button
        ' are shown only when file selection is enabled, and the fonts are applied after all the
        ' text is set.
        Try
            oToolTip = New ToolTip

            lblFielExtension.Text = GetLangString(158)
            lblFileName.Text = GetLangString(159)
            If mbShowTransFileSelection = True Then
                lblFilePath.Text = GetLangString(160)
                mnuNew.Visible = True
                tsbNew.Visible = True
            Else
                lblFilePath.Text = GetLangString(161)
                mnuNew.Visible = False
                tsbNew.Visible = False
            End If

            oToolTip.SetToolTip(btnSave, GetLangString(56))
            oToolTip.SetToolTip(btnClose, GetLangString(86))
            oToolTip.SetToolTip(btnSelectTransFile, GetLangString(162))

            mnuNew.Text = GetLangString(163)
            mnuEdit.Text = GetLangString(164)
            mnuCancel.Text = GetLangString(26)
            mnuDelete.Text = GetLangString(165)
            mnuHelp.Text = GetLangString(29)

            tsbNew.ToolTipText = GetLangString(163)
            tsbEdit.ToolTipText = GetLangString(164)
            tsbCancel.ToolTipText = GetLangString(26)
            tsbDelete.ToolTipText = GetLangString(165)
            tsbHelp.ToolTipText = GetLangString(29)

            grpTransFile.Text = GetLangString(147)
            grpTransSetup.Text = GetLangString(185)

            optExport.Text = GetLangString(193)
            optImport.Text = GetLangString(194)
            ' Applied to the whole form through the Control cast, so every child control gets the
            ' language font settings in one call.
            moGlobalGen.SetFontForAllControls(CType(Me, Control), cLangInitialize.FontName, cLangInitialize.FontCharSet, cLangInitialize.FontSize)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oToolTip = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Add the columns dynamically to the grid
    ''' </summary>
    ''' <remarks>
    ''' Dynamically creates the columns to add to the grid
    ''' </remarks>
    Private Sub AddColumnToGrid()
        Dim oTxtCol As DataGridViewTextBoxColumn = Nothing
        Dim oImageCol As DataGridViewImageColumn = Nothing
        Dim oColorSetting As cColorSetting = Nothing

        ' Adds five columns in the fixed order Source, lookup image, Destination, Extra,
        ' IsRowEdited, which the miGrdColIndex constants rely on. Must run before FillDataInGrid,
        ' which writes cells by those indexes.
        Try
            oColorSetting = New cColorSetting
            oTxtCol = New DataGridViewTextBoxColumn
            oTxtCol.HeaderText = msSourceColumnCaption
            oTxtCol.Width = 150
            ' A length limit is applied only when validation is on and the limit is positive; for
            ' example, ValidateSource True with length 10 caps typed source text at 10 characters.
            If mbValidateSource = True Then
                If miInputSourceCharacterLength > 0 Then
                    oTxtCol.MaxInputLength = miInputSourceCharacterLength
                End If
            End If

            grdTransSetup.Columns.Add(oTxtCol)
            oTxtCol = Nothing

            oImageCol = New DataGridViewImageColumn
            oImageCol.Width = 30
            ' First image of oImageList becomes the column's default cell image. RowsAdded and
            ' FillDataInGrid also set it per cell when the lookup is enabled.
            oImageCol.Image = oImageList.Images(0)
            If mbShowSourceLookup = True Then
                oImageCol.Visible = True
                oImageCol.ToolTipText = GetLangString(166)
            Else
                oImageCol.Visible = False
            End If
            grdTransSetup.Columns.Add(oImageCol)
            oImageCol = Nothing


            oTxtCol = New DataGridViewTextBoxColumn
            oTxtCol.HeaderText = msDestinationColumnCaption
            oTxtCol.Width = 200
            If mbValidateDestination = True Then
                If miInputDestinationCharacterLength > 0 Then
                    oTxtCol.MaxInputLength = miInputDestinationCharacterLength
                End If
            End If

            grdTransSetup.Columns.Add(oTxtCol)
            oTxtCol = Nothing

            oTxtCol = New DataGridViewTextBoxColumn
            oTxtCol.Width = 100
            If mbAddExtraColumn = True Then
                oTxtCol.Visible = True
                oTxtCol.HeaderText = msExtraColumnCaption
                oTxtCol.MaxInputLength = miInputExtraColumnCharacterLength
            Else
                oTxtCol.Visible = False
            End If
            grdTransSetup.Columns.Add(oTxtCol)
            oTxtCol = Nothing

            ' Hidden marker column that holds "Y" once a row is changed by typing or by a lookup
            ' pick. The blank and duplicate checks look only at rows marked this way.
            oTxtCol = New DataGridViewTextBoxColumn
            oTxtCol.Width = 100
            oTxtCol.MaxInputLength = 1
            oTxtCol.HeaderText = msDTColName_IsRowEdited
            oTxtCol.Visible = False

            grdTransSetup.Columns.Add(oTxtCol)
            oTxtCol = Nothing

            ' Letting users add rows keeps a trailing new row in the grid. This is why the save
            ' loop stops at RowCount - 2 and the lookup code treats index RowCount - 1 as "the new
            ' row".
            grdTransSetup.AllowUserToAddRows = True
            grdTransSetup.AllowUserToDeleteRows = True
            grdTransSetup.AllowUserToResizeColumns = True
            grdTransSetup.AllowUserToResizeRows = False
            grdTransSetup.MultiSelect = False
            grdTransSetup.DefaultCellStyle.Font = New Font(grdTransSetup.DefaultCellStyle.Font, FontStyle.Regular)

            oColorSetting.ApplyColorSetting_ForGrid(grdTransSetup)

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oTxtCol = Nothing
            oImageCol = Nothing
            oColorSetting = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' set the translation file selection
    ''' </summary>
    ''' <remarks>
    ''' set the translationfile path and extension
    ''' or shows the file selection control
    ''' </remarks>
    Private Sub setSelectionofTranslationFile()
        ' Copies the configured path, extension and file name into the read-only display boxes.
        ' Any exception here is swallowed rather than reported.
        Try
            If mbShowTransFileSelection = True Then
                btnSelectTransFile.Visible = True
            Else
                btnSelectTransFile.Visible = False
            End If
            txtFilePath.Text = msDefaultTransFilePath
            txtExtension.Text = msTranslationFileExtension
            txtFileName.Text = msTranslationFileNameWithoutExtension
        Catch ex As Exception

        End Try
    End Sub
    Private Sub SetButtonStatus(ByVal bSave As Boolean)
        ' Save and file selection are mutually exclusive, so another file cannot be picked while
        ' unsaved changes are pending.
        Try
            btnSave.Enabled = bSave
            btnSelectTransFile.Enabled = Not bSave

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub SetMenuStatus(ByVal bNew As Boolean, ByVal bEdit As Boolean, ByVal bCancel As Boolean)
        ' Keeps the menu items and toolbar buttons in step: New, Edit and Cancel always have the
        ' same enabled state in both places.
        Try
            mnuNew.Enabled = bNew
            mnuEdit.Enabled = bEdit
            mnuCancel.Enabled = bCancel

            tsbNew.Enabled = bNew
            tsbEdit.Enabled = bEdit
            tsbCancel.Enabled = bCancel

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub SetDeleteButtonStatus(ByVal bDelete As Boolean)
        Try
            mnuDelete.Enabled = bDelete
            tsbDelete.Enabled = bDelete

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Function FillDataInGrid() As Boolean
        Dim bOK As Boolean = False
        Dim iRow As Integer
        Dim oAddFirstRowCell As DataGridViewImageCell = Nothing

        ' Returns True only when moTransDataTable has at least one row. A Nothing or empty table
        ' returns False and shows msErrorMessage once, if the host set one.
        Try

            iRow = 0


            ' Clearing leaves the user's new row in place. Each Rows.Add then inserts before that
            ' new row, so grid index iRow lines up with table row iRow; a 3-row table gives filled
            ' rows 0 to 2 and the new row at 3.
            If grdTransSetup.RowCount > 0 Then
                grdTransSetup.Rows.Clear()
            End If

            If Not moTransDataTable Is Nothing Then
                If moTransDataTable.Rows.Count > 0 Then

                    For iRow = 0 To moTransDataTable.Rows.Count - 1

                        grdTransSetup.Rows.Add()

                        grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).Value = moTransDataTable.Rows(iRow).Item(msDTColName_Source)
                        grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).Value = moTransDataTable.Rows(iRow).Item(msDTColName_Destination)

                        ' ExtraColumn is read only when the extra column is enabled, so the table
                        ' needs that column only in that case.
                        If mbAddExtraColumn = True Then
                            grdTransSetup.Rows(iRow).Cells(miGrdColIndex_ExtraColumn).Value = moTransDataTable.Rows(iRow).Item(msDTColName_ExtraColumn)
                        End If

                    Next

                    grdTransSetup.PerformLayout()
                    bOK = True
                    ' No cell is left selected after a load, so the delete buttons start disabled.
                    grdTransSetup.ClearSelection()
                Else
                    ' With an empty table, only the new row exists; its lookup cell is given the
                    ' image and tooltip here directly.
                    If mbShowSourceLookup = True Then

                        If grdTransSetup.Rows.Count > 0 And oImageList.Images.Count > 0 Then
                            oAddFirstRowCell = CType(grdTransSetup.Rows(0).Cells(miGrdColIndex_SourceLookup), DataGridViewImageCell)
                            oAddFirstRowCell.Value = oImageList.Images(0)
                            oAddFirstRowCell.ToolTipText = GetLangString(166)
                            oAddFirstRowCell = Nothing
                        End If
                    End If
                End If
            End If

            If bOK = False Then
                If Not msErrorMessage = "" Then
                    MessageBox.Show(msErrorMessage, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    msErrorMessage = ""
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return bOK
    End Function

    Private Sub SetStatusOfPanels(ByVal bFileEnabled As Boolean, ByVal bSetupEnabled As Boolean)
        ' The grid is enabled together with the setup group, so a disabled setup panel also makes
        ' the grid read-only.
        Try
            grpTransFile.Enabled = bFileEnabled
            grpTransSetup.Enabled = bSetupEnabled
            grdTransSetup.Enabled = bSetupEnabled
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Function ValidateDestinationData() As Boolean
        Dim bOK As Boolean = True
        Dim iRow As Integer
        Dim sCellValue As String = ""
        Dim iSecondRow As Integer = 0


        ' Three passes, each stopping at the first failing row, showing a message and selecting
        ' that cell: numeric type, then blanks, then duplicates. A later pass runs only if the
        ' earlier ones passed.
        Try
            iRow = 0
            If bOK = True Then
                'validate the destination data type
                For iRow = 0 To grdTransSetup.RowCount - 1
                    ' The numeric check covers every row with a non-empty destination, edited or
                    ' not. IsNumeric follows the current culture's number format.
                    If Not grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).EditedFormattedValue = "" Then
                        If moDestinationDataType.FullName = "System.Double" Then
                            If IsNumeric(grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).EditedFormattedValue) Then
                            Else
                                MessageBox.Show(GetLangString(167) & Space(1) & msDestinationColumnCaption, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).Selected = True
                                bOK = False
                                Exit For
                            End If

                        End If
                    End If
                Next

            End If
            If bOK = True Then
                If mbAllowBlankDestination = False Then

                    ' Only rows marked "Y" must be non-blank, so untouched rows loaded from the
                    ' file are not rechecked.
                    For iRow = 0 To grdTransSetup.RowCount - 1
                        If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_IsRowEdited).EditedFormattedValue = "Y" Then
                            If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).EditedFormattedValue = "" Then
                                bOK = False
                                MessageBox.Show(msDestinationColumnCaption & Space(1) & GetLangString(173), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).Selected = True
                                Exit For
                            End If
                        End If

                    Next
                End If
            End If
            If bOK = True Then
                If mbAllowDuplicateDestination = False Then

                    ' Each edited, non-empty destination is compared with every other row, edited
                    ' or not. For example, row 0 "A" edited and row 3 "A" untouched fails at row
                    ' 0. The inner Exit For leaves only the inner loop; the check below ends the
                    ' outer one.
                    For iRow = 0 To grdTransSetup.RowCount - 1
                        If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_IsRowEdited).EditedFormattedValue = "Y" Then
                            If Not grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).EditedFormattedValue = "" Then
                                sCellValue = grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).EditedFormattedValue
                                For iSecondRow = 0 To grdTransSetup.RowCount - 1
                                    If Not iRow = iSecondRow Then
                                        If sCellValue = grdTransSetup.Rows(iSecondRow).Cells(miGrdColIndex_Destination).EditedFormattedValue Then
                                            bOK = False
                                            MessageBox.Show(msDestinationColumnCaption & Space(1) & GetLangString(169), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).Selected = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If Not bOK = True Then
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
        Return bOK
    End Function

    Private Function ValidateSourceData() As Boolean
        Dim bOK As Boolean = True
        Dim iRow As Integer
        Dim sCellValue As String = ""
        Dim iSecondRow As Integer = 0
        Dim oSelectDataRow() As DataRow = Nothing
        Dim sSelectCriteria As String = ""

        ' Same passes as ValidateDestinationData but always enforced: blank and duplicate sources
        ' are rejected with no Allow flag, and a lookup-membership pass is added at the end.
        Try
            oSelectDataRow = Nothing
            sSelectCriteria = ""
            iRow = 0
            iSecondRow = 0
            If bOK = True Then
                'validate the source data type
                For iRow = 0 To grdTransSetup.RowCount - 1
                    If Not grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue = "" Then
                        If moSourceDataType.FullName = "System.Double" Then
                            If IsNumeric(grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue) Then
                            Else
                                MessageBox.Show(GetLangString(167) & Space(1) & msSourceColumnCaption, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).Selected = True
                                bOK = False
                                Exit For
                            End If

                        End If
                    End If
                Next

            End If
            If bOK = True Then
                For iRow = 0 To grdTransSetup.RowCount - 1
                    If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_IsRowEdited).EditedFormattedValue = "Y" Then
                        If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue = "" Then
                            bOK = False
                            MessageBox.Show(msSourceColumnCaption & Space(1) & GetLangString(173), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).Selected = True
                            Exit For

                        End If
                    End If
                Next
            End If
            If bOK = True Then
                For iRow = 0 To grdTransSetup.RowCount - 1
                    If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_IsRowEdited).EditedFormattedValue = "Y" Then
                        If Not grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue = "" Then
                            sCellValue = grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue
                            For iSecondRow = 0 To grdTransSetup.RowCount - 1
                                If Not iRow = iSecondRow Then
                                    If sCellValue = grdTransSetup.Rows(iSecondRow).Cells(miGrdColIndex_Source).EditedFormattedValue Then
                                        bOK = False
                                        MessageBox.Show(msSourceColumnCaption & Space(1) & GetLangString(169), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).Selected = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not bOK = True Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            If bOK = True Then
                If mbShowSourceLookup = True Then
                    For iRow = 0 To grdTransSetup.RowCount - 1

                        If Not grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue = "" Then
                            sCellValue = grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue

                            ' The membership check is skipped when no lookup copy exists or its
                            ' first table has no rows.
                            If Not moLookupDataset Is Nothing Then
                                If moLookupDataset.Tables(0).Rows.Count > 0 Then
                                    ' Builds a DataTable.Select filter of the form
                                    ' [firstColumnName]= followed by the quoted cell value. Each
                                    ' non-empty source row, edited or not, must match at least one
                                    ' row of the lookup's first table.
                                    sSelectCriteria = "[" & moLookupDataset.Tables(0).Columns(0).ColumnName & "]=" & moGlobalGen.QuotedString("" & sCellValue, False)
                                    oSelectDataRow = moLookupDataset.Tables(0).Select(sSelectCriteria)
                                    If Not oSelectDataRow Is Nothing Then
                                        If oSelectDataRow.Length > 0 Then

                                        Else
                                            bOK = False
                                            MessageBox.Show(GetLangString(172), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).Selected = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If


                        End If

                    Next
                End If
            End If


        Catch ex As Exception

            moException.HandleException(ex)
        Finally

        End Try
        Return bOK
    End Function

    Private Function ValidateExtraColumnData() As Boolean
        Dim bOK As Boolean = True
        Dim iRow As Integer
        Dim sCellValue As String = ""

        ' Numeric check first when the extra column type is Double. Then every row with a
        ' non-empty source must have an extra value, whether edited or not; the new row has an
        ' empty source and is skipped.
        Try
            iRow = 0
            If bOK = True Then
                'validate the extra column data type
                For iRow = 0 To grdTransSetup.RowCount() - 1
                    If Not grdTransSetup.Rows(iRow).Cells(miGrdColIndex_ExtraColumn).EditedFormattedValue = "" Then
                        If Not moExtraColumnDataType Is Nothing AndAlso moExtraColumnDataType.FullName = "System.Double" Then
                            If IsNumeric(grdTransSetup.Rows(iRow).Cells(miGrdColIndex_ExtraColumn).EditedFormattedValue) Then
                            Else
                                MessageBox.Show(GetLangString(167) & Space(1) & msExtraColumnCaption, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                grdTransSetup.Rows(iRow).Cells(miGrdColIndex_ExtraColumn).Selected = True
                                bOK = False
                                Exit For
                            End If

                        End If
                    End If
                Next

            End If
            If bOK = True Then
                For iRow = 0 To grdTransSetup.RowCount() - 1
                    If Not grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue = "" Then
                        If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_ExtraColumn).EditedFormattedValue = "" Then
                            bOK = False
                            MessageBox.Show(msExtraColumnCaption & Space(1) & GetLangString(173), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            grdTransSetup.Rows(iRow).Cells(miGrdColIndex_ExtraColumn).Selected = True
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
        Return bOK
    End Function

#End Region

#Region "grid procedures"
    Private Sub grdTransSetup_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Attached to the cell's editing control in EditingControlShowing, so sender is that
        ' control and sender.Text is the text being typed. Each branch depends on the current
        ' column and its configured data type.
        Try

            If grdTransSetup.CurrentCell.ColumnIndex = miGrdColIndex_Source Then
                'to validate the source data value
                'and allow only numeric values for a numeric column
                If moSourceDataType.FullName = "System.Double" Then
                    ' Numeric columns accept digits and Backspace and drop the separator. Any
                    ' other key goes to CheckDecimalSymbol: a decimal separator passes only if the
                    ' text has none yet; anything else, such as a minus sign or letter, is
                    ' replaced with a null character.
                    If IsNumeric(e.KeyChar) Then
                        mbKeyPressed = True
                        e.Handled = False
                    ElseIf e.KeyChar = ChrW(Keys.Back) Then
                        e.Handled = False
                        mbKeyPressed = True

                    ElseIf e.KeyChar = msSeperatorCharater Then
                        e.Handled = True
                        mbKeyPressed = False
                    ElseIf Not CheckDecimalSymbol(e, sender.Text) Then
                        e.KeyChar = vbNullChar
                    End If
                ElseIf moSourceDataType.FullName = "System.String" Then
                    If e.KeyChar = ChrW(Keys.Back) Then
                        e.Handled = False
                        mbKeyPressed = True
                    ElseIf e.KeyChar = "." Then
                        e.Handled = False
                        mbKeyPressed = True

                    ElseIf e.KeyChar = msSeperatorCharater Then
                        e.Handled = True
                        mbKeyPressed = False
                    Else

                        e.Handled = False
                        mbKeyPressed = True
                    End If
                End If
            End If
            If grdTransSetup.CurrentCell.ColumnIndex = miGrdColIndex_Destination Then
                'to validate the destination data value
                'and allow only numeric values for a numeric column
                If moDestinationDataType.FullName = "System.Double" Then
                    If IsNumeric(e.KeyChar) Then
                        mbKeyPressed = True
                        e.Handled = False
                    ElseIf e.KeyChar = ChrW(Keys.Back) Then
                        e.Handled = False
                        mbKeyPressed = True

                    ElseIf e.KeyChar = msSeperatorCharater Then
                        e.Handled = True
                        mbKeyPressed = False
                    ElseIf Not CheckDecimalSymbol(e, sender.Text) Then
                        e.KeyChar = vbNullChar
                    End If
                ElseIf moDestinationDataType.FullName = "System.String" Then
                    If e.KeyChar = ChrW(Keys.Back) Then
                        e.Handled = False
                        mbKeyPressed = True
                    ElseIf e.KeyChar = "." Then
                        e.Handled = False
                        mbKeyPressed = True

                    ElseIf e.KeyChar = msSeperatorCharater Then
                        e.Handled = True
                        mbKeyPressed = False
                    Else

                        e.Handled = False
                        mbKeyPressed = True
                    End If

                End If

            End If
            If grdTransSetup.CurrentCell.ColumnIndex = miGrdColIndex_ExtraColumn Then
                If Not moExtraColumnDataType Is Nothing AndAlso moExtraColumnDataType.FullName = "System.Double" Then
                    If IsNumeric(e.KeyChar) Then
                        mbKeyPressed = True
                        e.Handled = False
                    ElseIf e.KeyChar = ChrW(Keys.Back) Then
                        e.Handled = False
                        mbKeyPressed = True

                    ElseIf e.KeyChar = msSeperatorCharater Then
                        e.Handled = True
                        mbKeyPressed = False
                    ElseIf Not CheckDecimalSymbol(e, sender.Text) Then
                        e.KeyChar = vbNullChar
                    End If
                ElseIf moExtraColumnDataType Is Nothing OrElse moExtraColumnDataType.FullName = "System.String" Then
                    If e.KeyChar = ChrW(Keys.Back) Then
                        e.Handled = False
                        mbKeyPressed = True
                    ElseIf e.KeyChar = "." Then
                        e.Handled = False
                        mbKeyPressed = True
                    ElseIf e.KeyChar = msSeperatorCharater Then
                        e.Handled = True
                        mbKeyPressed = False
                    Else
                        e.Handled = False
                        mbKeyPressed = True
                    End If

                End If

            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub


    Private Sub grdTransSetup_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Delete raises no KeyPress, so setting the flag here lets TextChanged notice deletions.
        ' Backspace is covered in both handlers.
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Delete Or e.KeyCode = System.Windows.Forms.Keys.Back Then
                mbKeyPressed = True
                e.Handled = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        Finally

        End Try
    End Sub
    Private Sub grdTransSetup_TextChanged(ByVal sener As Object, ByVal e As System.EventArgs)

        Dim sOriginal As String = ""
        Dim sEdited As String = ""
        Dim oGrid As DataGridView

        Try
            ' Runs on every text change of the editing control while mbKeyPressed is True. It
            ' compares the committed cell Value with the live EditedFormattedValue, prefixing ""
            ' so that Nothing compares as an empty string.
            If mbKeyPressed Then
                oGrid = grdTransSetup
                If Not oGrid.CurrentRow.Index < 0 Then

                    If oGrid.CurrentCell.ColumnIndex = miGrdColIndex_Source Then
                        sOriginal = "" & oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_Source).Value
                        sEdited = "" & oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_Source).EditedFormattedValue
                        ' Any difference marks the row "Y". For example, Value "abc" edited to
                        ' "abcd" marks it; typing back to "abc" does not remove the mark, and the
                        ' row stays in the blank and duplicate checks.
                        If Not sOriginal = sEdited Then
                            mbChangeMade = True
                            oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                        End If
                    End If
                    If oGrid.CurrentCell.ColumnIndex = miGrdColIndex_Destination Then
                        sOriginal = "" & oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_Destination).Value
                        sEdited = "" & oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_Destination).EditedFormattedValue
                        If Not sOriginal = sEdited Then
                            mbChangeMade = True
                            oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                        End If
                    End If
                    If oGrid.CurrentCell.ColumnIndex = miGrdColIndex_ExtraColumn Then
                        sOriginal = "" & oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_ExtraColumn).Value
                        sEdited = "" & oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_ExtraColumn).EditedFormattedValue
                        If Not sOriginal = sEdited Then
                            mbChangeMade = True
                            oGrid.Rows(oGrid.CurrentRow.Index).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                        End If
                    End If

                End If
                oGrid = Nothing
            End If
            ' Save is enabled whenever any unsaved change exists, not only after this keystroke.
            If mbChangeMade = True Then
                SetButtonStatus(True)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

#Region "Private function"

    Private Function SaveTranslationDataInFile() As Boolean
        Dim iRow As Integer = 0

        Dim oSaveDataRow As DataRow
        Dim sBackFile As String = ""
        Dim sOrgFile As String = ""

        Dim bDataSaved As Boolean = False
        Dim bOK As Boolean = True
        Dim bReturn As Boolean = True

        ' Returns True only when every validation passes, at least one row is copied into
        ' moTransDataTable and no exception occurs. FormClosing relies on this to cancel the close
        ' after a failed save.
        Try
            oSaveDataRow = Nothing
            sBackFile = ""
            sOrgFile = ""
            If bOK = True Then
                ' When source validation is off, only the blank-source rule for edited rows is
                ' kept; the type, duplicate and lookup checks are skipped.
                If mbValidateSource = True Then
                    If ValidateSourceData() = True Then
                        bOK = True

                    Else
                        bOK = False
                        bReturn = False
                    End If
                Else

                    For iRow = 0 To grdTransSetup.RowCount() - 1
                        If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_IsRowEdited).EditedFormattedValue = "Y" Then
                            If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue = "" Then
                                bOK = False
                                bReturn = False
                                MessageBox.Show(msSourceColumnCaption & Space(1) & GetLangString(173), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).Selected = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If


            If bOK = True Then
                ' When destination validation is off, blanks are still refused if
                ' AllowBlankDestination is False, but types and duplicates go unchecked.
                If mbValidateDestination = True Then
                    If ValidateDestinationData() = True Then
                        bOK = True
                    Else
                        bOK = False
                        bReturn = False
                    End If
                Else
                    If mbAllowBlankDestination = False Then

                        For iRow = 0 To grdTransSetup.RowCount() - 1
                            If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_IsRowEdited).EditedFormattedValue = "Y" Then
                                If grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).EditedFormattedValue = "" Then
                                    bOK = False
                                    bReturn = False
                                    MessageBox.Show(msDestinationColumnCaption & Space(1) & GetLangString(173), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).Selected = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            ' Extra-column validation runs whenever the column is enabled; it has no separate
            ' validation flag.
            If bOK = True Then
                If mbAddExtraColumn = True Then
                    If ValidateExtraColumnData() = True Then
                        bOK = True
                    Else
                        bOK = False
                        bReturn = False
                    End If

                End If
            End If
            If bOK = True Then
                If Not moTransDataTable Is Nothing Then
                    If moTransDataTable.Rows.Count > 0 Then
                        moTransDataTable.Rows.Clear()
                    End If
                End If
                ' Stops at RowCount - 2 to leave out the trailing new row; with 4 grid rows, rows
                ' 0 to 2 are copied. Displayed edited text is stored, so uncommitted edits in the
                ' current cell are included.
                For iRow = 0 To grdTransSetup.RowCount() - 2

                    ' NewRow is called even when moTransDataTable is Nothing, since the check
                    ' above guards only the clear, so the table must be set before saving.
                    oSaveDataRow = moTransDataTable.NewRow()

                    oSaveDataRow.Item(msDTColName_Source) = grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue
                    oSaveDataRow.Item(msDTColName_Destination) = grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Destination).EditedFormattedValue
                    If mbAddExtraColumn = True Then
                        oSaveDataRow.Item(msDTColName_ExtraColumn) = grdTransSetup.Rows(iRow).Cells(miGrdColIndex_ExtraColumn).EditedFormattedValue
                    End If
                    moTransDataTable.Rows.Add(oSaveDataRow)


                Next

                If moTransDataTable.Rows.Count > 0 Then
                    bDataSaved = True
                    ' Backup name appends "_back" after the extension, so dir\lang.trn is copied
                    ' to dir\lang.trn_back, replacing any earlier copy. It is taken before
                    ' SaveTranslationFileData is raised, so it holds the file as it was before the
                    ' event.
                    If mbGetBACKUPofTransFile = True Then
                        sOrgFile = msDefaultTransFilePath & "\" & msTranslationFileNameWithoutExtension & msTranslationFileExtension
                        sBackFile = msDefaultTransFilePath & "\" & msTranslationFileNameWithoutExtension & msTranslationFileExtension & "_back"
                        If File.Exists(sOrgFile) Then
                            File.Copy(sOrgFile, sBackFile, True)
                        End If
                    End If
                    If bDataSaved = True Then

                        ' Handlers run synchronously. A message they leave in msErrorMessage is
                        ' shown as information, and the form then returns to its read-only state
                        ' with New and Edit enabled.
                        RaiseEvent SaveTranslationFileData()

                        If Not msErrorMessage = "" Then
                            MessageBox.Show(msErrorMessage, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        End If

                        bReturn = True
                        SetButtonStatus(False)
                        SetStatusOfPanels(False, False)
                        SetMenuStatus(True, True, False)
                        mbChangeMade = False

                    End If
                Else

                    ' With no rows to save, nothing is raised or backed up; the form stays in edit
                    ' mode and returns False.
                    bReturn = False
                    MessageBox.Show(GetLangString(174), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If


            End If

        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
           
        End Try
        Return bReturn
    End Function

    Private Function CheckDecimalSymbol(ByVal e As System.Windows.Forms.KeyPressEventArgs, _
                            ByVal sText As String) As Boolean
        Dim bOK As Boolean
        Dim iPos As Integer
        Dim sDecimalSymbol As String

        ' Returns True only when the key is the current culture's decimal separator and sText does
        ' not already contain it. On an exception it returns the default False.
        Try

            If CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = _
                    e.KeyChar Then
                'decimal symbol is pressed...
                sDecimalSymbol = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
                ' A result of InStr greater than zero means a separator is already present, so a
                ' second one is refused.
                iPos = InStr(1, sText, sDecimalSymbol, CompareMethod.Text)

                If iPos > 0 Then
                    bOK = False
                Else
                    bOK = True
                End If
            Else
                bOK = False
            End If

            CheckDecimalSymbol = bOK

        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Function
#End Region

#Region "Form events"

    Private Sub frmTranslationSetup_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' With unsaved changes the user is asked first. Yes saves and cancels the close if saving
        ' fails, so the data can be corrected; No closes and discards the changes.
        Try

            If mbChangeMade = True Then
                If MessageBox.Show(GetLangString(184), MessageBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    If SaveTranslationDataInFile() = True Then
                    Else
                        e.Cancel = True
                    End If
                Else
                    CloseCommonObjects()
                End If

            Else
                CloseCommonObjects()

            End If


        Catch ex As Exception

            moException.HandleException(ex)

        End Try
    End Sub
    Private Sub frmTranslationSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Order matters: common objects first, because every Catch uses them; then captions,
        ' commands and panel states; then the grid columns before FillDataInGrid writes into them.
        ' Every host property must therefore be set before the form is shown.
        Try

            mbDataLoaded = False
            IntiCommonObjects()

            Me.Text = msCaption

            If Not moIcon Is Nothing Then
                Me.Icon = moIcon
            End If

            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            
            LoadLanguageFile()
            setSelectionofTranslationFile()
            SetButtonStatus(False)
            SetMenuStatus(True, True, False)
            SetDeleteButtonStatus(False)
            ' Both panels start disabled, so the grid is read-only until Edit, or New followed by
            ' file selection, enables it.
            SetStatusOfPanels(False, False)
            AddColumnToGrid()


            ' Checking an option here raises optExport_CheckedChanged, but mbDataLoaded is still
            ' False, so mbValidateSource keeps the value the host set.
            If mbShowSourceLookup = True Then
                optExport.Checked = True
                grdTransSetup.Columns(miGrdColIndex_SourceLookup).Visible = True
            Else
                optImport.Checked = True
                grdTransSetup.Columns(miGrdColIndex_SourceLookup).Visible = False
            End If

            FillDataInGrid()
            ' Only after this point do option-button changes alter the lookup column and source
            ' validation.
            mbDataLoaded = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The result is not used; a failed save has already shown its own message and left the
        ' form in edit mode.
        Try

            If SaveTranslationDataInFile() = True Then
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    Private Sub grdTransSetup_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdTransSetup.CellContentClick
        
        Dim bDataAvailable As Boolean = False
        Dim iRowIndexSelected As Integer = 0
        Dim iRow As Integer = 0
        Dim iIndex As Integer = 0
        Dim sErrorMessage As String
        

        ' Clicking the lookup image opens the lookup with its data reset from moLookupDataset.
        ' Each selected first-column value not yet present as a source in any grid row is placed
        ' into the grid, marked "Y", and turns on the change flag and Save.
        Try
            If e.ColumnIndex = miGrdColIndex_SourceLookup Then
                iRowIndexSelected = e.RowIndex
                moLookupObject.DataSet = moLookupDataset.Copy()
                If Not moLookupObject Is Nothing Then
                    If moLookupObject.ShowLookup() Then
                        If mbValidateSource = True Then
                            ' Only the first selected row's value is length-checked. If it is too
                            ' long, nothing from the selection is placed.
                            If miInputSourceCharacterLength > 0 AndAlso moLookupObject.SelectedDataSet.Tables(0).Rows(0).Item(0).ToString.Length > miInputSourceCharacterLength Then
                                sErrorMessage = GetLangString(175) & Space(1) & miInputSourceCharacterLength & Space(1) & GetLangString(176)
                                MessageBox.Show(sErrorMessage, "TranslationSetup", MessageBoxButtons.OK, MessageBoxIcon.Error)

                            Else

                                If Not moLookupObject.SelectedDataSet Is Nothing Then
                                    For iIndex = 0 To moLookupObject.SelectedDataSet.Tables(0).Rows.Count - 1

                                        For iRow = 0 To grdTransSetup.RowCount() - 1
                                            ' Duplicate test against every grid row, new row
                                            ' included. A value already present is skipped and
                                            ' does not advance the target row.
                                            If "" & grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue <> "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0) Then
                                                bDataAvailable = False
                                            Else
                                                bDataAvailable = True
                                                Exit For

                                            End If
                                        Next
                                        If bDataAvailable = False Then
                                            If moLookupObject.SelectedDataSet.Tables(0).Rows.Count > 0 Then

                                                If moLookupObject.SelectedDataSet.Tables(0).Rows.Count = 1 Then

                                                    ' Picking from the new row (index RowCount - 1)
                                                    ' first inserts a row at that index, so the new row
                                                    ' stays last and the value goes into the inserted
                                                    ' row.
                                                    If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                        If grdTransSetup.RowCount() >= 1 Then

                                                            If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                                grdTransSetup.Rows.Insert(iRowIndexSelected, 1)
                                                                grdTransSetup.CurrentCell = grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_SourceLookup)
                                                            End If

                                                            grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                            grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                            mbChangeMade = True
                                                            SetButtonStatus(True)
                                                        End If

                                                    Else

                                                        ' A single pick on an existing row overwrites the
                                                        ' current row's source instead of inserting a row.
                                                        grdTransSetup.CurrentRow.Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                        grdTransSetup.CurrentRow.Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                        mbChangeMade = True
                                                        SetButtonStatus(True)
                                                    End If


                                                ElseIf moLookupObject.SelectedDataSet.Tables(0).Rows.Count > 1 Then

                                                    ' With several picks, iRowIndexSelected advances
                                                    ' after each placement. From the new row with
                                                    ' RowCount 3, picks go to rows 2 and 3, each
                                                    ' inserted before the new row, which moves on to the
                                                    ' end.
                                                    If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                        If grdTransSetup.RowCount() >= 1 Then


                                                            If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                                grdTransSetup.Rows.Insert(iRowIndexSelected, 1)

                                                            End If

                                                            grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                            grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                            iRowIndexSelected += 1
                                                            mbChangeMade = True
                                                            SetButtonStatus(True)
                                                        End If

                                                    Else

                                                        ' Starting on an existing row, the first pick
                                                        ' overwrites the clicked row and later picks are
                                                        ' inserted just below it. For example, clicking row
                                                        ' 0 puts the first value in row 0 and inserts the
                                                        ' second as row 1.
                                                        If iRowIndexSelected <> e.RowIndex Then
                                                            grdTransSetup.Rows.Insert(iRowIndexSelected, 1)
                                                        End If
                                                        grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                        grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                        iRowIndexSelected += 1
                                                        mbChangeMade = True
                                                        SetButtonStatus(True)
                                                    End If
                                                End If

                                            End If
                                        End If
                                    Next
                                End If

                            End If

                        Else
                            ' Same placement rules as above, used when source validation is off,
                            ' so no length check is made.
                            For iIndex = 0 To moLookupObject.SelectedDataSet.Tables(0).Rows.Count - 1

                                For iRow = 0 To grdTransSetup.RowCount() - 1
                                    If "" & grdTransSetup.Rows(iRow).Cells(miGrdColIndex_Source).EditedFormattedValue <> "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0) Then
                                        bDataAvailable = False
                                    Else
                                        bDataAvailable = True
                                        Exit For

                                    End If
                                Next
                                If bDataAvailable = False Then
                                    If moLookupObject.SelectedDataSet.Tables(0).Rows.Count > 0 Then

                                        If moLookupObject.SelectedDataSet.Tables(0).Rows.Count = 1 Then

                                            If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                If grdTransSetup.RowCount() >= 1 Then

                                                    If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                        grdTransSetup.Rows.Insert(iRowIndexSelected, 1)
                                                        grdTransSetup.CurrentCell = grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_SourceLookup)
                                                    End If

                                                    grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                    grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                    mbChangeMade = True
                                                    SetButtonStatus(True)
                                                End If

                                            Else

                                                grdTransSetup.CurrentRow.Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                grdTransSetup.CurrentRow.Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                mbChangeMade = True
                                                SetButtonStatus(True)
                                            End If


                                        ElseIf moLookupObject.SelectedDataSet.Tables(0).Rows.Count > 1 Then

                                            If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                If grdTransSetup.RowCount() >= 1 Then


                                                    If iRowIndexSelected = grdTransSetup.RowCount() - 1 Then

                                                        grdTransSetup.Rows.Insert(iRowIndexSelected, 1)

                                                    End If

                                                    grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                    grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                    iRowIndexSelected += 1
                                                    mbChangeMade = True
                                                    SetButtonStatus(True)
                                                End If

                                            Else

                                                If iRowIndexSelected <> e.RowIndex Then
                                                    grdTransSetup.Rows.Insert(iRowIndexSelected, 1)
                                                End If
                                                grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_Source).Value = "" & moLookupObject.SelectedDataSet.Tables(0).Rows(iIndex).Item(0)
                                                grdTransSetup.Rows(iRowIndexSelected).Cells(miGrdColIndex_IsRowEdited).Value = "Y"
                                                iRowIndexSelected += 1
                                                mbChangeMade = True
                                                SetButtonStatus(True)
                                            End If
                                        End If

                                    End If
                                End If
                            Next
                        End If
                    End If
                End If


            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
  
    Private Sub grdTransSetup_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdTransSetup.EditingControlShowing
        ' Removing before adding keeps exactly one subscription per handler, since the grid can
        ' hand out the same editing control each time a cell enters edit mode.
        Try
            RemoveHandler e.Control.KeyPress, AddressOf grdTransSetup_KeyPress
            AddHandler e.Control.KeyPress, AddressOf grdTransSetup_KeyPress
            RemoveHandler e.Control.KeyDown, AddressOf grdTransSetup_KeyDown
            AddHandler e.Control.KeyDown, AddressOf grdTransSetup_KeyDown


            RemoveHandler e.Control.TextChanged, AddressOf grdTransSetup_TextChanged
            AddHandler e.Control.TextChanged, AddressOf grdTransSetup_TextChanged
            ' Editing back color follows row parity: indexes 0, 2, 4 get cColorSetting.OddColor
            ' and the others get EvenColor.
            If Not grdTransSetup.CurrentRow.Index < 0 Then
                If grdTransSetup.CurrentRow.Index Mod 2 = 0 Then
                    e.CellStyle.BackColor = cColorSetting.OddColor
                Else
                    e.CellStyle.BackColor = cColorSetting.EvenColor
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click, tsbNew.Click
        ' Starts a new file: the grid is emptied and the file name blanked, but only the file
        ' panel is enabled. The grid becomes editable once a name is chosen in the Save dialog;
        ' moTransDataTable itself is left untouched.
        Try
            mbNewFile = True
            SetMenuStatus(False, False, True)
            If grdTransSetup.Rows.Count > 0 Then
                grdTransSetup.Rows.Clear()
            End If
            txtFileName.Text = ""
            SetStatusOfPanels(True, False)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub tsbEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click, tsbEdit.Click
        ' RowCount greater than 1 means at least one data row besides the new row. With none, only
        ' the file panel opens, so a file must be picked first.
        Try
            mbNewFile = False
            SetMenuStatus(False, False, True)
            If grdTransSetup.RowCount > 1 Then
                SetStatusOfPanels(True, True)
                grdTransSetup.Rows(0).Cells(0).Selected = True
            Else
                SetStatusOfPanels(True, False)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    Private Sub grdTransSetup_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles grdTransSetup.RowsAdded
        Dim oAddCell As DataGridViewImageCell = Nothing

        ' Gives the lookup cell of the row at e.RowIndex its image and tooltip, but only when the
        ' lookup is enabled and the image list has an image.
        Try

            If mbShowSourceLookup = True Then

                If grdTransSetup.Rows.Count > 0 And oImageList.Images.Count > 0 Then
                    oAddCell = CType(grdTransSetup.Rows(e.RowIndex).Cells(miGrdColIndex_SourceLookup), DataGridViewImageCell)
                    oAddCell.Value = oImageList.Images(0)
                    oAddCell.ToolTipText = GetLangString(166)
                    oAddCell = Nothing
                End If

            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            oAddCell = Nothing
        End Try

    End Sub

    Private Sub btnSelectTransFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectTransFile.Click
        Dim oOpenFileDialogue As OpenFileDialog = Nothing

        Dim oSaveFileDialogue As SaveFileDialog = Nothing

        Dim sDialogueFilter_TranslationFiles As String = ""

        ' Filter text is a caption followed by the extension pattern; for ".trn" it ends "(*.trn)
        ' |*.trn". Both dialogs refuse a file whose extension differs other than in letter case.
        Try
            sDialogueFilter_TranslationFiles = GetLangString(177) & Space(1) & "(*" & msTranslationFileExtension & ")" & Space(1) & "|*" & msTranslationFileExtension

            If mbNewFile = True Then
                oSaveFileDialogue = New SaveFileDialog
                oSaveFileDialogue.InitialDirectory = msDefaultTransFilePath
                oSaveFileDialogue.Filter = sDialogueFilter_TranslationFiles

                If oSaveFileDialogue.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If Not oSaveFileDialogue.FileName = "" Then
                        'extension of the file must be same as the extension required to save the file
                        If Not msTranslationFileExtension.ToUpper = IO.Path.GetExtension(oSaveFileDialogue.FileName).ToUpper Then
                            MessageBox.Show(GetLangString(178) & Space(1) & msTranslationFileExtension, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else

                            ' Path, name and extension are taken from the chosen file, so choosing
                            ' "X.TRN" when ".trn" was configured changes the stored extension to
                            ' ".TRN".
                            msDefaultTransFilePath = IO.Path.GetDirectoryName(oSaveFileDialogue.FileName)
                            msTranslationFileNameWithoutExtension = IO.Path.GetFileNameWithoutExtension(oSaveFileDialogue.FileName)
                            msTranslationFileExtension = IO.Path.GetExtension(oSaveFileDialogue.FileName)
                            txtFilePath.Text = msDefaultTransFilePath
                            txtFileName.Text = msTranslationFileNameWithoutExtension

                            SetStatusOfPanels(True, True)
                            If grdTransSetup.RowCount > 0 Then
                                grdTransSetup.Rows(0).Cells(0).Selected = True
                            End If
                        End If
                    Else
                        MessageBox.Show(GetLangString(179), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                End If
            Else
                oOpenFileDialogue = New OpenFileDialog
                oOpenFileDialogue.InitialDirectory = msDefaultTransFilePath
                oOpenFileDialogue.Filter = sDialogueFilter_TranslationFiles

                If oOpenFileDialogue.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If Not oOpenFileDialogue.FileName = "" Then
                        'extension of the file must be same as the extension required to save the file
                        If Not msTranslationFileExtension.ToUpper = IO.Path.GetExtension(oOpenFileDialogue.FileName).ToUpper Then
                            MessageBox.Show(GetLangString(178) & Space(1) & msTranslationFileExtension, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            ' Read-only files are refused before any state changes, so the current
                            ' table and path stay as they were.
                            If (System.IO.File.GetAttributes(oOpenFileDialogue.FileName) And FileAttributes.ReadOnly) <> 0 Then
                                MessageBox.Show(GetLangString(146) & oOpenFileDialogue.FileName, msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else

                                ' Table is cleared and the new path stored before the event is
                                ' raised, so handlers see the new location and an empty table.
                                ' FillDataInGrid then shows whatever they put in it.
                                mbReadDifferentTransFileData = True

                                If Not moTransDataTable Is Nothing Then
                                    If moTransDataTable.Rows.Count > 0 Then
                                        moTransDataTable.Rows.Clear()
                                    End If
                                End If

                                msDefaultTransFilePath = IO.Path.GetDirectoryName(oOpenFileDialogue.FileName)
                                msTranslationFileNameWithoutExtension = IO.Path.GetFileNameWithoutExtension(oOpenFileDialogue.FileName)
                                msTranslationFileExtension = IO.Path.GetExtension(oOpenFileDialogue.FileName)
                                txtFilePath.Text = msDefaultTransFilePath
                                txtFileName.Text = msTranslationFileNameWithoutExtension
                                RaiseEvent ChangeFileForTranslation()

                                ' Grid editing is enabled only when the refilled table has rows;
                                ' otherwise only the file panel stays enabled.
                                If FillDataInGrid() = True Then
                                    SetStatusOfPanels(True, True)
                                    grdTransSetup.Rows(0).Cells(0).Selected = True
                                Else
                                    SetStatusOfPanels(True, False)
                                End If
                                mbReadDifferentTransFileData = False
                            End If
                        End If
                    Else
                        MessageBox.Show(GetLangString(179), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
        End Try
    End Sub


    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click, tsbCancel.Click
        ' With unsaved changes the user may save first; the result is not checked, so a failed
        ' save leaves the form in edit mode. Discarding, or having no changes, empties the grid
        ' and returns to the read-only state without touching moTransDataTable.
        Try

            If mbChangeMade = True Then
                If MessageBox.Show(GetLangString(187), MessageBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    If SaveTranslationDataInFile() = True Then
                    End If

                Else
                    If mbNewFile Then
                        mbNewFile = False
                    End If
                    If grdTransSetup.RowCount > 0 Then
                        grdTransSetup.Rows.Clear()
                        grdTransSetup.ClearSelection()
                    End If
                    SetButtonStatus(False)
                    SetStatusOfPanels(False, False)
                    SetMenuStatus(True, True, False)
                End If
            Else
                If mbNewFile Then
                    mbNewFile = False
                End If
                If grdTransSetup.RowCount > 0 Then
                    grdTransSetup.Rows.Clear()
                    grdTransSetup.ClearSelection()
                End If
                SetButtonStatus(False)
                SetStatusOfPanels(False, False)
                SetMenuStatus(True, True, False)
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub grdTransSetup_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdTransSetup.SelectionChanged
        ' Delete is enabled only when a whole row is selected and its committed source or
        ' destination is non-empty. Cells still being edited and the empty new row do not count.
        Try
            If grdTransSetup.RowCount > 0 Then
                If grdTransSetup.SelectedRows.Count > 0 Then
                    If grdTransSetup.SelectedRows(0).Cells(miGrdColIndex_Source).Value <> "" Or grdTransSetup.SelectedRows(0).Cells(miGrdColIndex_Destination).Value <> "" Then
                        SetDeleteButtonStatus(True)
                    Else
                        SetDeleteButtonStatus(False)
                    End If
                Else
                    SetDeleteButtonStatus(False)
                End If
            Else
                SetDeleteButtonStatus(False)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
    Private Sub grdTransSetup_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles grdTransSetup.UserDeletingRow
        ' Grid's own deletion is always cancelled here. After a Yes, the first selected row is
        ' removed directly and marked as a change, so one confirmation covers one row.
        Try
            If MessageBox.Show(GetLangString(181), msMessageBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                If grdTransSetup.SelectedRows.Count > 0 Then
                    grdTransSetup.Rows.Remove(grdTransSetup.SelectedRows(0))
                    mbChangeMade = True
                    SetButtonStatus(True)
                End If
            End If

            e.Cancel = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub tsbHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click, tsbHelp.Click

        Try
            MessageBox.Show(GetLangString(182), msMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click, tsbDelete.Click
        ' Applies the same non-empty test as SelectionChanged before asking, so an empty row or
        ' the new row is never removed from the menu or toolbar.
        Try
            If grdTransSetup.SelectedRows.Count > 0 Then

                If grdTransSetup.SelectedRows(0).Cells(miGrdColIndex_Source).Value <> "" Or grdTransSetup.SelectedRows(0).Cells(miGrdColIndex_Destination).Value <> "" Then
                    If MessageBox.Show(GetLangString(181), msMessageBoxTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                        grdTransSetup.Rows.Remove(grdTransSetup.SelectedRows(0))
                        mbChangeMade = True
                        SetButtonStatus(True)
                    End If
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub optExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExport.CheckedChanged
        ' Acts only after Load has finished. Export shows the lookup column when ShowSourceLookup
        ' allows it and turns source validation on; Import hides the column and turns validation
        ' off. The MaxInputLength set at load time is not changed.
        Try
            If mbDataLoaded = True Then
                If optExport.Checked = True Then
                    If mbShowSourceLookup = True Then
                        grdTransSetup.Columns(miGrdColIndex_SourceLookup).Visible = True
                    Else
                        grdTransSetup.Columns(miGrdColIndex_SourceLookup).Visible = False
                    End If

                    mbValidateSource = True
                Else
                    grdTransSetup.Columns(miGrdColIndex_SourceLookup).Visible = False
                    mbValidateSource = False
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region


End Class
