' Loads a delimited text file of source and destination pairs, with an optional third column, into
' a DataTable; it can show that table in a dialog for editing and write it back to the same file.
' A caller sets the properties and then calls ReadDatafromTranslationFile,
' SaveDataInTranslationFile or ShowTranslationForm. ShowTranslationForm creates the form, reads
' the file, copies every setting onto the form and shows it modally. While the form is open, its
' SaveTranslationFileData and ChangeFileForTranslation events call back into save and read, which
' take the path, name and extension from the form. Failures and the save confirmation are left as
' text in ErrorMessage, exceptions go to the cException handler, and DisplayProcessing reports
' progress text from GetLangString.
Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' ComClass uses the three GUID constants below as the class, interface and events ids for COM, so
''' COM clients built against them depend on these values staying unchanged.
''' </summary>
<ComClass(cTranslationSetup.ClassId, cTranslationSetup.InterfaceId, cTranslationSetup.EventsId)> Public Class cTranslationSetup

#Region "COM GUIDs"
    Public Const ClassId As String = "F7E33A76-EF66-4e3e-9BDF-8D7F87A078AB"
    Public Const InterfaceId As String = "06A7E705-22F1-49c6-8232-4A19C6D3639B"
    Public Const EventsId As String = "CF6CD890-C9B7-4315-AC84-F85165A2F29A"
#End Region

    ''' <summary>
    ''' The form is created only inside ShowTranslationForm, and that method's Finally sets it back
    ''' to Nothing. While it is Nothing, read and save work from this class's own path, name and
    ''' extension fields instead of the form's.
    ''' </summary>
    Private WithEvents moFrmTranslationSetup As frmTranslationSetup = Nothing

    '//Translation file
    '//Variables required for read translation data from file

    Private msSourceColumnCaption As String = ""
    ''' <summary>
    ''' Validation requires this caption only while the form is being shown.
    ''' </summary>
    Private msDestinationColumnCaption As String = ""
    ''' <summary>
    ''' If true and the file is missing, a read still succeeds and hands the form an empty table, so
    ''' the user can pick or create a file.
    ''' </summary>
    Private mbShowTransFileSelection As Boolean = False
    ''' <summary>
    ''' An empty name makes CheckFileExist keep the previously built full path, and makes a failed
    ''' read report GetLangString(154) instead of a path.
    ''' </summary>
    Private msTranslationFileNameWithoutExtension As String = ""
    ''' <summary>
    ''' CheckFileExist resets this to Application.StartupPath when the file is not found, so later
    ''' reads and saves use that folder until it is set again.
    ''' </summary>
    Private msDefaultTransFilePath As String = ""
    Private mbShowSourceLookup As Boolean = False
    Private moLookupObject As cLookup = Nothing
    Private mbAddExtraColumn As Boolean = False
    Private msExtraColumnCaption As String = ""
    ''' <summary>
    ''' Lines are split on this separator when reading, and it is placed between the fields when
    ''' writing. Read and save validation both reject an empty separator.
    ''' </summary>
    Private msSeperatorCharater As String = ""
    Private mbValidateSource As Boolean = False
    Private mbValidateDestination As Boolean = False
    ''' <summary>
    ''' Zero or less turns the length check off, because ValidateDataAsPerInputLength tests only
    ''' lengths greater than 0.
    ''' </summary>
    Private miInputSourceCharacterLength As Integer = 0
    Private miInputDestinationCharacterLength As Integer = 0
    Private miInputExtraColumnCharacterLength As Integer = 0
    ''' <summary>
    ''' This class passes the blank and duplicate destination flags on to the form and never checks
    ''' them while reading.
    ''' </summary>
    Private mbAllowBlankDestination As Boolean = False
    Private mbAllowDuplicateDestination As Boolean = False
    ''' <summary>
    ''' Each read replaces this with a freshly built table. A save writes out whatever table is
    ''' here, including one assigned through TranslationDatatable.
    ''' </summary>
    Private moTranslationDatatable As DataTable = Nothing
    ''' <summary>
    ''' Holds the text of the last failure, or the success message after a save. It is not cleared
    ''' when a call starts, so it shows whatever was set last.
    ''' </summary>
    Private msErrorMessage As String = ""

    '//Message that should be shown in the messagebox
    Private msFromCaption As String = ""

    '//Used to set the Icon in the messagebox
    Private moFormIcon As Icon = Nothing

    '//extension of data file
    Private msTranslationFileExtension As String = ""
    ''' <summary>
    ''' Created in the constructor. Every Catch in the class passes its exception here instead of
    ''' rethrowing, so callers see only a False result.
    ''' </summary>
    Private moException As cException = Nothing

    ''' <summary>
    ''' Created in the constructor and used only to quote the source value in the duplicate filter.
    ''' </summary>
    Private moGlobalGen As cGlobalGen = Nothing

    ''' <summary>
    ''' Built in CheckFileExist as path &amp; "\" &amp; name &amp; extension and read back by the
    ''' parsing loop.
    ''' </summary>
    Private msTranslationFile As String = ""
    ''' <summary>
    ''' True only for the length of ShowTranslationForm. It turns on the caption, title, extra
    ''' caption and lookup checks in ValidationTranslationSetup.
    ''' </summary>
    Private mbShowTransFileDataInGrid As Boolean = False
    ''' <summary>
    ''' Defaults to True and is only forwarded to the form.
    ''' </summary>
    Private mbGetBACKUPofTransFile As Boolean = True
    ''' <summary>
    ''' When a form exists, CheckFileExist overwrites this with the form's flag, and every read
    ''' resets it to False in its Finally.
    ''' </summary>
    Private mbReadDifferentTransFileData As Boolean = False

    ''' <summary>
    ''' ShowTranslationForm maps AsStringType to System.String and any other value to System.Double
    ''' for the form's columns. The DataTable built here always uses string columns.
    ''' </summary>
    Enum SetDataType
        AsStringType = 0
        AsNumricType = 1
    End Enum
    Private muSetSourceDataType As SetDataType = SetDataType.AsStringType
    Private muSetDestinationDataType As SetDataType = SetDataType.AsStringType
    Private muSetExtraColumnDataType As SetDataType = SetDataType.AsStringType
    Private msMessageBoxTitle As String = ""

    '//index of source and destination column in translation data table
    Private Const miDTColIndex_Source As Integer = 0
    Private Const miDTColIndex_Destination As Integer = 1
    Private Const miDTColIndex_ExtraColumn As Integer = 2

    '//Column name in translation data table
    Private Const msDTColName_Source As String = "Source"
    ''' <summary>
    ''' New rows are filled by these names when reading. The duplicate filter in
    ''' CheckDuplicateDataInFile writes "Source" literally, so renaming this constant means changing
    ''' that filter too.
    ''' </summary>
    Private Const msDTColName_Destination As String = "Destination"
    Private Const msDTColName_ExtraColumn As String = "ExtraColumn"

    ' Declare a Public Delegate for Each Event
    ' The event will describe to its consumer how the consumer will be called: 
    Public Delegate Sub DisplayProcessingEventHandler(ByVal sMessage As String)

    ' Declare a Public Event for Each Event
    Public Event DisplayProcessing As DisplayProcessingEventHandler

    ''' <summary>
    ''' Read-only for callers; only this class's methods set the text.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = msErrorMessage
        End Get
    End Property

    ''' <summary>
    ''' Copied to the form's first column header, and it must not be empty while the form is shown.
    ''' </summary>
    Public Property SourceColumnCaption() As String
        Get
            SourceColumnCaption = msSourceColumnCaption
        End Get
        Set(ByVal Value As String)
            msSourceColumnCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied to the form's second column header, and it must not be empty while the form is shown.
    ''' </summary>
    Public Property DestinationColumnCaption() As String
        Get
            DestinationColumnCaption = msDestinationColumnCaption
        End Get
        Set(ByVal Value As String)
            msDestinationColumnCaption = Value
        End Set
    End Property

    'Show  Select file from file system on form
    Public Property ShowTransFileSelection() As Boolean
        Get
            ShowTransFileSelection = mbShowTransFileSelection
        End Get
        Set(ByVal Value As Boolean)
            mbShowTransFileSelection = Value
        End Set
    End Property

    'Name of dat file which contains Translation value
    Public Property TranslationFileNameWithoutExtension() As String
        Get
            TranslationFileNameWithoutExtension = msTranslationFileNameWithoutExtension
        End Get
        Set(ByVal Value As String)
            ' Combined with DefaultTransFilePath and TranslationFileExtension to build the full
            ' file name, with no separator added before the extension.
            msTranslationFileNameWithoutExtension = Value
        End Set
    End Property

    'Path of .dat file in which Translation file contains
    Public Property DefaultTransFilePath() As String
        Get
            DefaultTransFilePath = msDefaultTransFilePath
        End Get
        Set(ByVal Value As String)
            ' Must be set before a read or a standalone save, or validation fails with
            ' GetLangString(153).
            msDefaultTransFilePath = Value
        End Set
    End Property

    'Show Lookup for Source Value
    Public Property ShowSourceLookup() As Boolean
        Get
            ShowSourceLookup = mbShowSourceLookup
        End Get
        Set(ByVal Value As Boolean)
            ' When true while the form is shown, LookUpObect must be set or validation fails.
            mbShowSourceLookup = Value
        End Set
    End Property

    'Instance
    Public Property LookUpObect() As cLookup
        Get
            LookUpObect = moLookupObject
        End Get
        Set(ByVal Value As cLookup)
            ' This class does not call into the lookup object itself; it only checks that it
            ' exists and passes it to the form.
            moLookupObject = Value
        End Set
    End Property

    'Allow Add extra column for translation value
    Public Property AddExtraColumn() As Boolean
        Get
            AddExtraColumn = mbAddExtraColumn
        End Get
        Set(ByVal Value As Boolean)
            ' Adds a third column to the table. Read then keeps a third field, save writes it when
            ' it is not blank, and the form needs ExtraColumnCaption.
            mbAddExtraColumn = Value
        End Set
    End Property

    'Caption for extra column which needs add for translation value
    Public Property ExtraColumnCaption() As String
        Get
            ExtraColumnCaption = msExtraColumnCaption
        End Get
        Set(ByVal Value As String)
            msExtraColumnCaption = Value
        End Set
    End Property

    'Speratore which use for read translation value from .dat file
    Public WriteOnly Property SeperatorCharater() As String
        Set(ByVal Value As String)
            ' Write-only, so callers cannot read it back; it is forwarded to the form and used by
            ' both read and save.
            msSeperatorCharater = Value
        End Set
    End Property

    'validate input source value as per input character length
    Public Property ValidateSource() As Boolean
        Get
            ValidateSource = mbValidateSource
        End Get
        Set(ByVal Value As Boolean)
            ' Defaults to True in the constructor, but it has no effect until
            ' InputSourceCharaterLength is set above 0.
            mbValidateSource = Value
        End Set
    End Property

    'validate input destination value as per input character length
    Public Property ValidateDestination() As Boolean
        Get
            ValidateDestination = mbValidateDestination
        End Get
        Set(ByVal Value As Boolean)
            mbValidateDestination = Value
        End Set
    End Property

    'Input character length for source value
    Public WriteOnly Property InputSourceCharaterLength() As Integer
        Set(ByVal Value As Integer)
            ' A line whose first field is longer than this is dropped silently during a read when
            ' ValidateSource is on.
            miInputSourceCharacterLength = Value
        End Set
    End Property

    'Input character length for destination value
    Public WriteOnly Property InputDestinationCharaterLength() As Integer
        Set(ByVal Value As Integer)
            ' A line whose second field is longer than this is dropped silently during a read when
            ' ValidateDestination is on.
            miInputDestinationCharacterLength = Value
        End Set
    End Property

    'Input character length for extra column
    Public WriteOnly Property InputExtraColumnCharaterLength() As Integer
        Set(ByVal Value As Integer)
            ' Checked only when AddExtraColumn is on and the line actually has a third field;
            ' there is no separate on/off flag.
            miInputExtraColumnCharacterLength = Value
        End Set
    End Property

    'Allow Blank Destination 
    Public WriteOnly Property AllowBlankDestination() As Boolean
        Set(ByVal Value As Boolean)
            mbAllowBlankDestination = Value
        End Set
    End Property

    'Allow Duplicate Destination value
    Public WriteOnly Property AllowDuplicateDestination() As Boolean
        Set(ByVal Value As Boolean)
            mbAllowDuplicateDestination = Value
        End Set
    End Property

    ''' <summary>
    ''' A caller can assign a table and call SaveDataInTranslationFile without reading. Columns 0, 1
    ''' and optionally 2 are written, and the next read replaces this table.
    ''' </summary>
    Public Property TranslationDatatable() As DataTable
        Get
            TranslationDatatable = moTranslationDatatable
        End Get
        Set(ByVal Value As DataTable)
            moTranslationDatatable = Value
        End Set
    End Property

    'Message that should be shown in the messagebox
    Public Property FormCaption() As String
        Get
            FormCaption = msFromCaption
        End Get
        Set(ByVal Value As String)
            msFromCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to the form only when it is not Nothing, so the form keeps its own icon otherwise.
    ''' </summary>
    Public Property FormIcon() As Icon
        Get
            FormIcon = moFormIcon
        End Get
        Set(ByVal Value As Icon)
            moFormIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Appended directly after the name, so it must include its own dot. For example, path "Data",
    ''' name "Trans" and extension ".dat" give "Data\Trans.dat".
    ''' </summary>
    Public Property TranslationFileExtension() As String
        Get
            TranslationFileExtension = msTranslationFileExtension
        End Get
        Set(ByVal Value As String)
            msTranslationFileExtension = Value
        End Set
    End Property

    Public Property GetBACKUPOfTransFile() As Boolean
        Get
            GetBACKUPOfTransFile = mbGetBACKUPofTransFile
        End Get
        Set(ByVal Value As Boolean)
            mbGetBACKUPofTransFile = Value
        End Set
    End Property

    ''' <summary>
    ''' A value set here lasts only until the next read, because each read resets the field to False
    ''' in its Finally and CheckFileExist may overwrite it from the form.
    ''' </summary>
    Public Property ReadDifferntTransFileData() As Boolean
        Get
            ReadDifferntTransFileData = mbReadDifferentTransFileData
        End Get
        Set(ByVal Value As Boolean)
            mbReadDifferentTransFileData = Value
        End Set
    End Property

    ''' <summary>
    ''' Affects only the column type given to the form; the file is always read as text.
    ''' </summary>
    Public Property SetSourceDataType() As SetDataType
        Get
            SetSourceDataType = muSetSourceDataType
        End Get
        Set(ByVal Value As SetDataType)
            muSetSourceDataType = Value
        End Set
    End Property

    Public Property SetDestinationDataType() As SetDataType
        Get
            SetDestinationDataType = muSetDestinationDataType
        End Get
        Set(ByVal Value As SetDataType)
            muSetDestinationDataType = Value
        End Set
    End Property

    Public Property SetExtraColumnDataType() As SetDataType
        Get
            SetExtraColumnDataType = muSetExtraColumnDataType
        End Get
        Set(ByVal Value As SetDataType)
            muSetExtraColumnDataType = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only. Validation requires it while the form is shown, and the form falls back to
    ''' FormCaption when it is empty.
    ''' </summary>
    Public WriteOnly Property MessageBoxTitle() As String
        Set(ByVal Value As String)
            msMessageBoxTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the built full path names an existing file. When the form asks for a
    ''' different file, its path, name and extension first replace this class's values, so a read
    ''' triggered by the form follows the user's choice.
    ''' </summary>
    Private Function CheckFileExist() As Boolean
        CheckFileExist = False
        Try
            If Not (moFrmTranslationSetup Is Nothing) Then
                mbReadDifferentTransFileData = moFrmTranslationSetup.ReadDiffernttransFileData
                If (mbReadDifferentTransFileData = True) Then
                    msDefaultTransFilePath = moFrmTranslationSetup.DefaultTransFilePath
                    msTranslationFileNameWithoutExtension = moFrmTranslationSetup.TranslationFileNameWithoutExtension
                    msTranslationFileExtension = moFrmTranslationSetup.TranslationFileExtension
                End If
            End If

            ' With an empty name, the path from an earlier call is checked again. If no path was
            ' ever built, the result stays False and no error text is set.
            If Not (msTranslationFileNameWithoutExtension = "") Then
                msTranslationFile = msDefaultTransFilePath & "\" & msTranslationFileNameWithoutExtension & msTranslationFileExtension
            End If

            'check Translation file is exist
            If Not (msTranslationFile = "") Then
                If System.IO.File.Exists(msTranslationFile) = True Then
                    CheckFileExist = True
                Else
                    CheckFileExist = False
                    ' A missing file records its name with GetLangString(144) and moves the
                    ' default folder to the application's startup folder, which affects the next
                    ' read or save.
                    msErrorMessage = msTranslationFile & Space(1) & GetLangString(144)
                    msDefaultTransFilePath = Application.StartupPath
                End If
            End If

        Catch excep As Exception
            CheckFileExist = False
            ' The result stays False after an exception, so the read goes down its file-missing
            ' branch.
            moException.HandleException(excep)
        End Try
    End Function

    ' Function to Txtimport  text of file in a stringbuilder 
    Public Function ReadDatafromTranslationFile() As Boolean

        ' Validates the settings, checks the file, rebuilds an empty table, then adds one row per
        ' accepted line. The result is True when at least one row was added, or when the file is
        ' missing but file selection is shown. It is False when validation fails, when the file is
        ' missing without selection, or when no line was accepted.
        Dim bFunctionPassed As Boolean = False
        Dim oStreamReader As StreamReader = Nothing
        Dim sReadDataLine As String = ""
        Dim msTransValues() As String
        Dim oDataRow As DataRow = Nothing
        Dim bCheckFileExist As Boolean = True
        Try

            If ValidationTranslationSetup() = True Then
                bCheckFileExist = CheckFileExist()

                If bCheckFileExist = True Then
                    bCheckFileExist = True

                Else
                    bCheckFileExist = False

                End If

                ' The table is rebuilt before the existence test, so a missing file still discards
                ' the previous rows and leaves an empty table with the right columns.
                SetStructureOfTransDataTable()

                If bCheckFileExist = True Then
                    oStreamReader = New StreamReader(msTranslationFile)

                    ' Peek returns -1 only at the end of the stream, so the loop reads every
                    ' remaining line.
                    While Not oStreamReader.Peek() = -1

                        ' Raised once for every line, including lines that are later skipped.
                        RaiseEvent DisplayProcessing(GetLangString(188))

                        sReadDataLine = oStreamReader.ReadLine()
                        'Check blank record in data file
                        'If blank record found then skip that record
                        If sReadDataLine.StartsWith(msSeperatorCharater) Then
                            ' A line that starts with the separator has an empty source value, so
                            ' it is skipped.
                            Continue While
                        End If

                        ' Lines without the separator, including blank lines, are ignored because
                        ' they cannot hold a pair.
                        If sReadDataLine.Contains(msSeperatorCharater) Then

                            If Not (sReadDataLine = "") Then
                                msTransValues = sReadDataLine.Split(msSeperatorCharater)
                            Else
                                ReDim msTransValues(0)
                            End If

                            'This check is use for shift other column  values when some column value is missing in middle of line 
                            If msTransValues.Length >= 2 Then
                                ' Only lines that split into at least two fields get here. For
                                ' example, with separator "|", the line "A|B|C" gives A, B and C,
                                ' and without AddExtraColumn the C is dropped. The line "A|" gives
                                ' a blank destination, which is accepted here.
                                If ValidateDataAsPerInputLength(msTransValues) = True Then
                                    ' The first line with a given source wins, and later lines
                                    ' with the same source are dropped without any message.
                                    If CheckDuplicateDataInFile(msTransValues(miDTColIndex_Source)) = True Then
                                        oDataRow = moTranslationDatatable.NewRow()
                                        oDataRow(msDTColName_Source) = msTransValues(miDTColIndex_Source)
                                        oDataRow(msDTColName_Destination) = msTransValues(miDTColIndex_Destination)

                                        'Add extra column value after destination if needed to add in translation file
                                        If mbAddExtraColumn = True Then
                                            ' When a line has no third field, the extra column
                                            ' stays DBNull, which save treats the same as blank.
                                            If msTransValues.Length > 2 Then
                                                If Not (msTransValues(miDTColIndex_ExtraColumn) Is Nothing) Then
                                                    oDataRow(msDTColName_ExtraColumn) = msTransValues(miDTColIndex_ExtraColumn)
                                                End If
                                            End If
                                        End If

                                        moTranslationDatatable.Rows.Add(oDataRow)
                                        ' Success depends on at least one accepted row, not on the
                                        ' file merely being readable.
                                        bFunctionPassed = True

                                    End If
                                End If
                            End If
                        End If

                    End While
                    ' Raised once after the last line, whether or not any row was accepted.
                    RaiseEvent DisplayProcessing(GetLangString(189))

                    oStreamReader.Close()
                    oStreamReader.Dispose()

                    ' The form receives the table only when it exists, so a standalone read leaves
                    ' the result in TranslationDatatable.
                    If bFunctionPassed = True Then
                        If Not (moFrmTranslationSetup Is Nothing) Then
                            moFrmTranslationSetup.TranslationDatatable = moTranslationDatatable
                        End If
                    Else

                        If Not (moFrmTranslationSetup Is Nothing) Then
                            'Show message that translation value not present in translation file
                            'if translation data not avilable in translation file
                            If Not (moTranslationDatatable Is Nothing) Then
                                If moTranslationDatatable.Rows.Count > 0 Then
                                    moFrmTranslationSetup.TranslationDatatable = moTranslationDatatable
                                Else
                                    ' When the user asked the form for a different file, the "no
                                    ' data" text goes to the form. Otherwise it goes to
                                    ' ErrorMessage, and without a form no text is set at all.
                                    If mbReadDifferentTransFileData = True Then
                                        moFrmTranslationSetup.ErrorMessage = GetLangString(145)
                                    Else
                                        msErrorMessage = GetLangString(145)
                                        bFunctionPassed = False
                                    End If

                                End If
                            End If

                        End If
                    End If

                Else
                    ' With file selection enabled, a missing file is not a failure: the form is
                    ' told which file is missing, when a name was given, and gets the empty table
                    ' to start from.
                    If mbShowTransFileSelection Then
                        If Not (msTranslationFileNameWithoutExtension = "") AndAlso Not (moFrmTranslationSetup Is Nothing) Then
                            moFrmTranslationSetup.ErrorMessage = msTranslationFile & vbCrLf & GetLangString(186)
                        End If
                        'Assign Empty datatable to the translation form's datatable
                        If Not (moFrmTranslationSetup Is Nothing) Then
                            moFrmTranslationSetup.TranslationDatatable = moTranslationDatatable
                        End If
                        bFunctionPassed = True

                    Else

                        ' Without file selection, a missing file fails the read. The message names
                        ' the file, or uses GetLangString(154) when no name was set.
                        bFunctionPassed = False
                        If Not (msTranslationFileNameWithoutExtension = "") Then
                            msErrorMessage = msTranslationFile & vbCrLf & GetLangString(144)
                        Else
                            msErrorMessage = GetLangString(154)

                        End If

                    End If
                End If

            Else
                bFunctionPassed = False

            End If
        Catch excep As Exception
            bFunctionPassed = False
            moException.HandleException(excep)
        Finally
            ' Resetting here makes each request from the form for a different file apply to one
            ' read only.
            mbReadDifferentTransFileData = False
            ReadDatafromTranslationFile = bFunctionPassed
        End Try

    End Function

    ''' <summary>
    ''' Column order fixes the positions used by save: Source at 0, Destination at 1 and, only with
    ''' AddExtraColumn, the extra column at 2.
    ''' </summary>
    Private Sub SetStructureOfTransDataTable()
        Try
            moTranslationDatatable = New DataTable()

            'Add column for datatable which store data from translation file
            moTranslationDatatable.Columns.Add(msDTColName_Source, Type.GetType("System.String"))
            moTranslationDatatable.Columns.Add(msDTColName_Destination, Type.GetType("System.String"))

            If mbAddExtraColumn = True Then
                moTranslationDatatable.Columns.Add(msDTColName_ExtraColumn, Type.GetType("System.String"))
            End If

        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Sub

    ' Function to Write Data in sResponseData from Datatable
    Public Function SaveDataInTranslationFile() As Boolean

        ' Without a form, the save-only validation runs first. With a form, the path parts come
        ' from the form and no validation runs. An empty or missing table writes nothing and
        ' returns False, leaving the existing file untouched. The result is True when at least one
        ' line was written.
        Dim sDestinationData As String = ""
        Dim oStreamWriter As StreamWriter = Nothing
        Dim oFileStream As FileStream = Nothing
        Dim bFunctionPassed As Boolean = False
        Dim bFileWritable As Boolean = False
        Dim nRowIndex As Integer = 0
        Dim sTranslationFile As String = ""
        Dim bValidationPassed As Boolean = True

        Dim sData As String = ""

        Try

            If Not (moFrmTranslationSetup Is Nothing) Then
                msDefaultTransFilePath = moFrmTranslationSetup.DefaultTransFilePath
                msTranslationFileNameWithoutExtension = moFrmTranslationSetup.TranslationFileNameWithoutExtension
                msTranslationFileExtension = moFrmTranslationSetup.TranslationFileExtension
            Else
                If ValidationTranslationSetupForSaveOnly() Then
                    bValidationPassed = True
                Else
                    bValidationPassed = False
                End If

            End If

            If bValidationPassed = True Then
                If Not (moTranslationDatatable Is Nothing) Then
                    If (moTranslationDatatable.Rows.Count > 0) Then

                        RaiseEvent DisplayProcessing(GetLangString(190))
                        sTranslationFile = msDefaultTransFilePath & "\" & msTranslationFileNameWithoutExtension & msTranslationFileExtension

                        If System.IO.File.Exists(sTranslationFile) = True Then
                            ' The ReadOnly bit is tested with a bitwise And. A read-only file is
                            ' reported and left as it is, and the method returns False.
                            If (System.IO.File.GetAttributes(sTranslationFile) And FileAttributes.ReadOnly) <> 0 Then
                                If Not (moFrmTranslationSetup Is Nothing) Then
                                    moFrmTranslationSetup.ErrorMessage = GetLangString(146) & Space(1) & sTranslationFile
                                Else
                                    msErrorMessage = GetLangString(146) & Space(1) & sTranslationFile
                                End If
                            Else
                                ' The old file is deleted and then created afresh, so rows removed
                                ' from the table do not survive in the file.
                                bFileWritable = True
                                'Delete the existing translation file
                                System.IO.File.Delete(sTranslationFile)
                            End If
                        Else
                            bFileWritable = True

                        End If
                        If bFileWritable = True Then
                            oFileStream = New FileStream(sTranslationFile, FileMode.Create, FileAccess.Write)
                            oStreamWriter = New StreamWriter(oFileStream)
                            For nRowIndex = 0 To moTranslationDatatable.Rows.Count - 1
                                RaiseEvent DisplayProcessing(GetLangString(190))

                                ' Each row becomes source, separator, destination, for example
                                ' "A|B" with separator "|".
                                sData = moTranslationDatatable.Rows(nRowIndex)(miDTColIndex_Source) & msSeperatorCharater & moTranslationDatatable.Rows(nRowIndex)(miDTColIndex_Destination)

                                If mbAddExtraColumn = True Then
                                    ' AndAlso keeps the text comparison from running on DBNull. A
                                    ' blank or null extra value is left off entirely, so the row
                                    ' is written as "A|B" and not "A|B|".
                                    If Not IsDBNull(moTranslationDatatable.Rows(nRowIndex)(miDTColIndex_ExtraColumn)) AndAlso moTranslationDatatable.Rows(nRowIndex)(miDTColIndex_ExtraColumn) <> "" Then
                                        sData = sData & msSeperatorCharater & moTranslationDatatable.Rows(nRowIndex)(miDTColIndex_ExtraColumn)
                                    End If
                                End If

                                sData = sData
                                oStreamWriter.WriteLine(sData)
                                bFunctionPassed = True
                            Next nRowIndex

                            ' Raised once after the last row, before the streams are closed.
                            RaiseEvent DisplayProcessing(GetLangString(191))

                            oStreamWriter.Close()
                            oFileStream.Close()
                            oStreamWriter.Dispose()
                            oFileStream.Dispose()

                            '//message displayed if save successfully
                            msErrorMessage = GetLangString(147) & Space(1) & sTranslationFile & Space(1) & GetLangString(148)
                        End If
                    End If
                End If
            End If

        Catch excep As Exception
            ' An exception after some rows were written still returns False, even though the file
            ' may already be partly rewritten.
            bFunctionPassed = False
            moException.HandleException(excep)
        Finally
            ' Disposing again in Finally closes the streams when an exception skipped the normal
            ' close. The inner Try stops a close failure from replacing the result.
            Try
                If Not (oStreamWriter Is Nothing) Then oStreamWriter.Dispose()
                If Not (oFileStream Is Nothing) Then oFileStream.Dispose()
            Catch excepClose As Exception
                moException.HandleException(excepClose)
            End Try
            oStreamWriter = Nothing
            oFileStream = Nothing
            SaveDataInTranslationFile = bFunctionPassed
        End Try
    End Function

    ''' <summary>
    ''' Runs the checks in a fixed order, and the first failure sets ErrorMessage and turns off all
    ''' later checks. Captions, title, extra caption and lookup are required only while the form is
    ''' shown. Path, extension and separator are required for every read, and the file name is not
    ''' checked here.
    ''' </summary>
    Private Function ValidationTranslationSetup() As Boolean
        ValidationTranslationSetup = True
        Try
            'msFromCaption set when function is called from showtranslation
            If ValidationTranslationSetup = True Then
                If mbShowTransFileDataInGrid = True Then
                    If msFromCaption = "" Then
                        'Messagebox caption must be set before calling ShowTranslationForm
                        msErrorMessage = GetLangString(149)
                        ValidationTranslationSetup = False
                    End If
                End If
            End If

            'msMessageBoxTitle set when function is called from showtranslation
            If ValidationTranslationSetup = True Then
                If mbShowTransFileDataInGrid = True Then
                    If msMessageBoxTitle = "" Then
                        'MessageBoxTitle must be set before calling ShowTranslationForm
                        msErrorMessage = GetLangString(183)
                        ValidationTranslationSetup = False
                    End If
                End If
            End If

            If ValidationTranslationSetup = True Then
                If mbShowTransFileDataInGrid = True Then
                    If msSourceColumnCaption = "" Then
                        'Source Caption must be set before calling ShowTranslationForm
                        msErrorMessage = GetLangString(150)
                        ValidationTranslationSetup = False
                    End If
                End If
            End If

            If ValidationTranslationSetup = True Then
                If mbShowTransFileDataInGrid = True Then
                    If msDestinationColumnCaption = "" Then
                        'Destination Caption must be set before calling ShowTranslationForm
                        msErrorMessage = GetLangString(151)
                        ValidationTranslationSetup = False
                    End If
                End If
            End If

            If ValidationTranslationSetup = True Then
                If mbShowTransFileDataInGrid = True Then
                    If mbAddExtraColumn = True Then
                        If msExtraColumnCaption = "" Then
                            'ExtraColumnCaption must be set before calling ShowTranslationForm
                            msErrorMessage = GetLangString(152)
                            ValidationTranslationSetup = False
                        End If
                    End If
                End If
            End If

            ' From here on, the checks apply to standalone reads as well as reads done for the
            ' form.
            If ValidationTranslationSetup = True Then
                If msDefaultTransFilePath = "" Then
                    'DefaultTransFilePath Property must be set before function is called
                    msErrorMessage = GetLangString(153)
                    ValidationTranslationSetup = False
                End If
            End If

            If ValidationTranslationSetup = True Then
                If msTranslationFileExtension = "" Then
                    'TranslationFileExtension must be set before function is called
                    msErrorMessage = GetLangString(155)
                    ValidationTranslationSetup = False
                End If
            End If

            If ValidationTranslationSetup = True Then
                If msSeperatorCharater = "" Then
                    'SeperatorCharater must be set before function is called
                    msErrorMessage = GetLangString(156)
                    ValidationTranslationSetup = False
                End If
            End If

            If ValidationTranslationSetup = True Then
                If mbShowTransFileDataInGrid = True Then
                    If mbShowSourceLookup = True Then
                        If moLookupObject Is Nothing Then
                            'LookupObject must be set before calling ShowTranslationForm
                            msErrorMessage = GetLangString(157)
                            ValidationTranslationSetup = False
                        End If
                    End If
                End If
            End If

        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Function

    ''' <summary>
    ''' Sets the grid flag and creates the form before reading, so validation includes the form-only
    ''' checks and CheckFileExist consults the form. Only after a successful read are the handlers
    ''' attached, the settings copied and the dialog shown. The result is True once the dialog has
    ''' been shown; a failed read returns False with the reason in ErrorMessage.
    ''' </summary>
    Public Function ShowTranslationForm() As Boolean
        Dim bFunctionPassed As Boolean = False
        Try
            mbShowTransFileDataInGrid = True
            moFrmTranslationSetup = New frmTranslationSetup


            If ReadDatafromTranslationFile() = True Then

                With moFrmTranslationSetup
                    ' Attached here and removed in Finally, so the form can trigger saves and
                    ' re-reads only while ShowDialog is running.
                    AddHandler moFrmTranslationSetup.SaveTranslationFileData, AddressOf HandlerForSaveTranslation
                    AddHandler moFrmTranslationSetup.ChangeFileForTranslation, AddressOf HandlerForReadTranslation
                    .FormCaption = msFromCaption
                    If Not moFormIcon Is Nothing Then
                        .FormIcon = moFormIcon
                    End If
                    ' An empty title falls back to FormCaption.
                    If Not msMessageBoxTitle = "" Then
                        .MessageBoxTitle = msMessageBoxTitle
                    Else
                        .MessageBoxTitle = msFromCaption
                    End If

                    .SourceColumnCaption = msSourceColumnCaption
                    .DestinationColumnCaption = msDestinationColumnCaption
                    .DefaultTransFilePath = msDefaultTransFilePath
                    .TranslationFileExtension = msTranslationFileExtension
                    .TranslationFileNameWithoutExtension = msTranslationFileNameWithoutExtension
                    .ValidateSource = mbValidateSource
                    .ValidateDestination = mbValidateDestination
                    .AllowBlankDestination = mbAllowBlankDestination
                    .AllowDuplicateDestination = mbAllowDuplicateDestination
                    .AddExtraColumn = mbAddExtraColumn
                    .InputSourceCharaterLength = miInputSourceCharacterLength
                    .InputDestinationCharaterLength = miInputDestinationCharacterLength
                    .InputExtraColumnCharaterLength = miInputExtraColumnCharacterLength
                    .ExtraColumnCaption = msExtraColumnCaption
                    .ShowTransFileSelection = mbShowTransFileSelection
                    .ShowSourceLookup = mbShowSourceLookup
                    .SeperatorCharater = msSeperatorCharater
                    ' The form gets the table built by the read above, which is also the table
                    ' that a later save from the form writes.
                    .TranslationDatatable = moTranslationDatatable
                    .GetBACKUPOfTransFile = mbGetBACKUPofTransFile

                    ' Any enum value other than AsStringType is mapped to System.Double.
                    If muSetSourceDataType = SetDataType.AsStringType Then
                        .SetSourceDataType = Type.GetType("System.String")
                    Else
                        .SetSourceDataType = Type.GetType("System.Double")
                    End If
                    If muSetDestinationDataType = SetDataType.AsStringType Then
                        .SetDestinationDataType = Type.GetType("System.String")
                    Else
                        .SetDestinationDataType = Type.GetType("System.Double")
                    End If
                    If muSetExtraColumnDataType = SetDataType.AsStringType Then
                        .SetExtraColumnDataType = Type.GetType("System.String")
                    Else
                        .SetExtraColumnDataType = Type.GetType("System.Double")
                    End If


                    .LookUpObect = moLookupObject
                    ' Set before ShowDialog, so True means the dialog was displayed, not that the
                    ' user saved anything.
                    bFunctionPassed = True
                    .ShowDialog()
                End With

            End If
        Catch excep As Exception
            moException.HandleException(excep)
        Finally
            ' The cleanup runs whether or not the read succeeded. Removing handlers that were
            ' never added does nothing, and the form is disposed so the next call starts with a
            ' new one.
            mbShowTransFileDataInGrid = False
            If Not (moFrmTranslationSetup Is Nothing) Then
                RemoveHandler moFrmTranslationSetup.SaveTranslationFileData, AddressOf HandlerForSaveTranslation
                RemoveHandler moFrmTranslationSetup.ChangeFileForTranslation, AddressOf HandlerForReadTranslation
                moFrmTranslationSetup.Dispose()
                moFrmTranslationSetup = Nothing
            End If
            ShowTranslationForm = bFunctionPassed
        End Try

    End Function


    ''' <summary>
    ''' The Boolean result is discarded, so the form learns the outcome only through the error text
    ''' on the form or in ErrorMessage.
    ''' </summary>
    Private Sub HandlerForSaveTranslation()
        SaveDataInTranslationFile()
    End Sub

    ''' <summary>
    ''' Because the form exists, this read takes its path from the form when the form's flag asks
    ''' for a different file, and it pushes the new table back into the form.
    ''' </summary>
    Private Sub HandlerForReadTranslation()
        ReadDatafromTranslationFile()
    End Sub

    ''' <summary>
    ''' Returns True when no row of the current table has the same Source value, including when the
    ''' table is empty. The read uses it so that only the first line with a given source is kept.
    ''' </summary>
    Private Function CheckDuplicateDataInFile(ByVal sSourceValue As String) As Boolean
        Dim bFunctionPassed As Boolean = True
        Dim nRowsIndex As Integer = 0
        Dim oRowDesc() As DataRow = Nothing
        Dim sSelection As String = ""

        Try
            If Not (moTranslationDatatable Is Nothing) Then
                If moTranslationDatatable.Rows.Count > 0 Then
                    For nRowsIndex = 0 To moTranslationDatatable.Rows.Count - 1
                        ' Prefixing "" makes a Nothing value compare as an empty string. The
                        ' quoted value is matched against the Source column by a DataTable.Select
                        ' filter.
                        sSelection = "Source=" & moGlobalGen.QuotedString("" & sSourceValue, False)
                        oRowDesc = moTranslationDatatable.Select(sSelection)

                        If Not (oRowDesc Is Nothing) Then
                            If oRowDesc.Length > 0 Then
                                bFunctionPassed = False
                                Exit For
                            Else
                                bFunctionPassed = True
                            End If
                        End If

                    Next nRowsIndex
                End If
            End If

        Catch excep As Exception
            moException.HandleException(excep)
        Finally
            CheckDuplicateDataInFile = bFunctionPassed
        End Try
    End Function

    ''' <summary>
    ''' Returns False when an enabled field is longer than its limit. Each check applies only when
    ''' its flag is on and its limit is above 0. For example, with ValidateSource on and a limit of
    ''' 5, "ABCDEF|x" fails on the 6-character source and the line is skipped.
    ''' </summary>
    Private Function ValidateDataAsPerInputLength(ByVal sTransValues() As String) As Boolean

        ValidateDataAsPerInputLength = True
        Try
            If sTransValues.Length >= 2 Then
                If ValidateDataAsPerInputLength = True Then
                    'Set the validation message for length greater than input character length
                    If mbValidateSource = True Then
                        If miInputSourceCharacterLength > 0 Then
                            If sTransValues(0).Length > miInputSourceCharacterLength Then
                                ValidateDataAsPerInputLength = False
                            End If
                        End If
                    End If
                End If

                If ValidateDataAsPerInputLength = True Then
                    If mbValidateDestination = True Then
                        If miInputDestinationCharacterLength > 0 Then
                            If sTransValues(1).Length > miInputDestinationCharacterLength Then
                                ValidateDataAsPerInputLength = False
                            End If
                        End If

                    End If
                End If

                If ValidateDataAsPerInputLength = True Then
                    If mbAddExtraColumn = True Then
                        If miInputExtraColumnCharacterLength > 0 Then
                            ' A line with only two fields passes this check even when the extra
                            ' column is enabled.
                            If sTransValues.Length > 2 Then
                                If sTransValues(2).Length > miInputExtraColumnCharacterLength Then
                                    ValidateDataAsPerInputLength = False
                                End If
                            End If
                        End If
                    End If
                End If

            End If

        Catch excep As Exception
            moException.HandleException(excep)
        Finally
            ValidateDataAsPerInputLength = ValidateDataAsPerInputLength
        End Try
    End Function

    ''' <summary>
    ''' Used for saves without a form. It needs path, name, extension, separator and a table, but
    ''' none of the captions. The first failure sets ErrorMessage and turns off the later checks.
    ''' </summary>
    Private Function ValidationTranslationSetupForSaveOnly() As Boolean
        ValidationTranslationSetupForSaveOnly = True
        Try
            If ValidationTranslationSetupForSaveOnly = True Then
                If msDefaultTransFilePath = "" Then
                    'DefaultTransFilePath Property must be set before function is called
                    msErrorMessage = GetLangString(153)
                    ValidationTranslationSetupForSaveOnly = False
                End If
            End If

            If ValidationTranslationSetupForSaveOnly = True Then
                If msTranslationFileNameWithoutExtension = "" Then
                    'TranslationFileNameWithoutExtension must be set before function is called
                    msErrorMessage = GetLangString(154)
                    ValidationTranslationSetupForSaveOnly = False
                End If
            End If

            If ValidationTranslationSetupForSaveOnly = True Then
                If msTranslationFileExtension = "" Then
                    'TranslationFileExtension must be set before function is called
                    msErrorMessage = GetLangString(155)
                    ValidationTranslationSetupForSaveOnly = False
                End If
            End If

            If ValidationTranslationSetupForSaveOnly = True Then
                If msSeperatorCharater = "" Then
                    'SeperatorCharater must be set before function is called
                    msErrorMessage = GetLangString(156)
                    ValidationTranslationSetupForSaveOnly = False
                End If
            End If

            If ValidationTranslationSetupForSaveOnly = True Then
                ' Only Nothing is rejected here; a table with no rows passes and makes the save
                ' return False without writing.
                If moTranslationDatatable Is Nothing Then
                    'Translation datatable must be set before function is called
                    msErrorMessage = GetLangString(192)
                    ValidationTranslationSetupForSaveOnly = False
                End If
            End If
        Catch excep As Exception
            moException.HandleException(excep)
        End Try
    End Function

    ''' <summary>
    ''' Creates the exception and helper objects that every other method uses. Source and
    ''' destination validation are on by default, but they do nothing until their length limits are
    ''' set above 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        moException = New cException()
        moGlobalGen = New cGlobalGen()
        mbAddExtraColumn = False
        mbShowSourceLookup = False
        mbValidateSource = True
        mbValidateDestination = True
        mbShowTransFileSelection = False
        mbShowTransFileDataInGrid = False

        muSetDestinationDataType = SetDataType.AsStringType
        muSetSourceDataType = SetDataType.AsStringType
        muSetExtraColumnDataType = SetDataType.AsStringType
    End Sub
End Class
