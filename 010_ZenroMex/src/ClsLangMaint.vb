Option Strict Off
Option Explicit On
Public Class ClsLangMaint
  ''' <summary>
  ''' One language slot: display name, language ID, and the font name, size and character set to
  ''' apply when that language is current. Slots live in mLangDefinition at indexes 1 through
  ''' miTOTALLANGUAGES.
  ''' </summary>
  Private Structure LangDetails
    Dim sLangName As String
    Dim sLangID As String
    Dim sFontName As String
    Dim nFontSize As Single
    Dim nFontCharSet As Single
  End Structure

  ''' <summary>
  ''' Set by LanguageSelection or LanguageSetup before the dialog is shown, and read back through
  ''' ModeOfOperation.
  ''' </summary>
  Public Enum OperationMode
    iSelection = 1
    iSetup = 2
  End Enum

  Private Const miLENOFLANGNAME As Integer = 36
  Private Const miLENOFLANGID As Integer = 3
  ''' <summary>
  ''' Number of language slots. mLangDefinition is dimensioned to this value, so indexes 0 to 14
  ''' exist, but every loader and search in this class starts at slot 1.
  ''' </summary>
  Private Const miTOTALLANGUAGES As Integer = 14
  ''' <summary>
  ''' Slot index of the default language. Loaders fall back to it when no start pointer is stored,
  ''' and DeleteLanguage never clears this in-memory slot.
  ''' </summary>
  Private Const miLANG_DEFINITION As Integer = 1
  Private Const miCHANGE_LANG As Integer = 2
  ''' <summary>
  ''' Font size written for the built-in English slot and used whenever English defaults are
  ''' applied.
  ''' </summary>
  Private Const miFONT_MINSIZE As Integer = 8
  Private Const miFONT_MAXSIZE As Integer = 12
  ''' <summary>
  ''' Prefix for INI section names, so slot 3 is stored under section LANG3.
  ''' </summary>
  Private Const msLANGSECTIONPREFIX As String = "LANG"
  ''' <summary>
  ''' Key holding the 1-based slot index of the language chosen at startup. It is an appSettings key
  ''' in config mode, or a key under the INI section "Startup".
  ''' </summary>
  Private Const msSTARTLANGSECTION As String = "StartLangPtr"
  ''' <summary>
  ''' Slot table filled by LoadLangDefinitions. The indexed properties, SaveLangDefinition,
  ''' DeleteLanguage and SetCurrentLangPointer all index into it, so it must be loaded first.
  ''' </summary>
  Private mLangDefinition() As LangDetails
  ''' <summary>
  ''' 1-based index of the current slot. It is 0 until LoadLangDefinitions runs, and that method's
  ''' Finally forces it to at least 1.
  ''' </summary>
  Private mnCurLangPtr As Integer
  ''' <summary>
  ''' In config mode the slot number is appended to each of these key names (LangName3). In INI mode
  ''' the bare name is used inside the slot's LANGn section.
  ''' </summary>
  Private Const msLANGNAMEKEY As String = "LangName"
  Private Const msLANGIDKEY As String = "LangId"
  Private Const msFONTNAMEKEY As String = "FontName"
  Private Const msFONTSIZEKEY As String = "FontSize"
  Private Const msFONTCHARSETKEY As String = "FontCharSet"
  Private Shared moExcelExport As Object
  Private moGlobalGen As New cGlobalGen()
  Private msErrorMessage As String = ""
  ''' <summary>
  ''' Built by CreateDataTable and filled by CreateLangArrNew, with one row per message record.
  ''' </summary>
  Public mFillDataTable As System.Data.DataTable
  Public msLangFileID As String
  ''' <summary>
  ''' Set by CreateLangArrNew to the uppercased file ID, the file path, the 8-character header label
  ''' and the version formatted to two decimals.
  ''' </summary>
  Public msDisplayString As String
  Public mnVersionNo As Single
  Private Shared moFormIcon As System.Windows.Forms.Form
  ''' <summary>
  ''' When True, the next SaveLanguageFile uses the program ID as the header ID and resets this flag
  ''' to False.
  ''' </summary>
  Public mbCreateNewFile As Boolean
  Private mbAddLanguage As Boolean
  ''' <summary>
  ''' Message count. mMessageRcd is dimensioned with this value as its upper bound, and index 0 is
  ''' never filled by the loaders.
  ''' </summary>
  Private miLangMsgCnt As Integer

  ''' <summary>
  ''' These Shared fields hold the current language, its font and the storage settings for all
  ''' instances. Setting FontName or LanguageID on one instance therefore changes them for every
  ''' instance, while msLangName is kept per instance.
  ''' </summary>
  Private Shared msSysFont As String
  Private Shared mnFontChar As Single
  Private Shared mnFontSize As Single
  Private Shared msLangId As String
  Private Shared msPrevLangId As String
  Private msLangName As String
  Private Shared msLangFilePath As String
  Private msLangFile As String
  Private msAppProgID As String
  Private Shared msClientConfigPath As String
  ''' <summary>
  ''' Holds an OperationMode value as a plain Integer, and ModeOfOperation converts it back.
  ''' </summary>
  Private Shared miModeOfOp As Integer
  Private Shared moColorSettings As Object
  Private Shared moSpellCheck As Object
  ''' <summary>
  ''' INI file name. The methods join it to msLangFilePath with a backslash.
  ''' </summary>
  Private Const msLANGINIFileName As String = "CLANGSETUP.INI"
  Private msINIFilePath As String = ""
  Private moException As New cException
  ''' <summary>
  ''' Set to True only when CreateLangArrNew has fallen back successfully to the previous language
  ''' ID. Nothing in this class resets it.
  ''' </summary>
  Private Shared mbPrevLangLoaded As Boolean = False
  Private Shared mbHideAddLangButton As Boolean = False
  ''' <summary>
  ''' Selects storage for language slots. False uses appSettings in the configuration at
  ''' msClientConfigPath; True uses CLANGSETUP.INI under the language file path.
  ''' </summary>
  Private Shared mbReadWriteLANGSettingsToINI As Boolean = False
  ''' <summary>
  ''' One message as held in memory. The writer pads Message to 80 characters, which encodes as 160
  ''' bytes of UTF-16 in the file.
  ''' </summary>
  Public Structure MessageRcd
    Dim MessageID As Short
    Dim MessageDate As Date
    <VBFixedString(80), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=80)> Dim Message() As Char
    Dim ChgFlg As Short
  End Structure
  Private mMessageRcd() As MessageRcd
  Friend WriteOnly Property Exception() As cException
    Set(ByVal value As cException)
      moException = value
    End Set
  End Property

  Public Shared Property ExcelExport() As Object
    Get
      ExcelExport = moExcelExport
    End Get
    Set(ByVal Value As Object)
      moExcelExport = Value
    End Set
  End Property
  Public Property Messages() As MessageRcd()
    Get
      Return mMessageRcd
    End Get
    Set(ByVal value As MessageRcd())
      mMessageRcd = value
    End Set
  End Property
  Public WriteOnly Property LanguageFile() As String
    Set(ByVal Value As String)
      msLangFile = Value
    End Set
  End Property

  Public Shared Property FormIcon() As System.Windows.Forms.Form
    Get
      Return moFormIcon
    End Get
    Set(ByVal Value As System.Windows.Forms.Form)
      moFormIcon = Value
    End Set
  End Property

  Public Shared WriteOnly Property HideAddLangButton() As Boolean
    Set(ByVal value As Boolean)
      mbHideAddLangButton = value
    End Set
  End Property

  Public Property ProgramID() As String
    Get
      ProgramID = msAppProgID
    End Get
    Set(ByVal Value As String)
      msAppProgID = Value
    End Set
  End Property
  ''' <summary>
  ''' Default indexed property. iIndex must lie within 0..UBound(mMessageRcd), or the array access
  ''' throws.
  ''' </summary>
  Default Friend Property MessageDate(ByVal iIndex As Integer) As Date
    Get
      MessageDate = mMessageRcd(iIndex).MessageDate
    End Get
    Set(ByVal Value As Date)
      mMessageRcd(iIndex).MessageDate = Value
    End Set
  End Property
  Friend Property MessageId(ByVal iIndex As Integer) As Short
    Get
      MessageId = mMessageRcd(iIndex).MessageID
    End Get
    Set(ByVal Value As Short)
      mMessageRcd(iIndex).MessageID = Value
    End Set
  End Property
  Friend Property Message(ByVal iIndex As Integer) As String
    Get
      ' Trim strips the space padding that the file format adds to each 80-character message.
      Message = Trim(mMessageRcd(iIndex).Message)
    End Get
    Set(ByVal Value As String)
      ' Under Option Strict Off the string is converted to a Char array at its own length. Padding
      ' to 80 happens only when SaveLanguageFile writes the record.
      mMessageRcd(iIndex).Message = Value
    End Set
  End Property
  Friend Property VersionNo() As Single
    Get
      VersionNo = mnVersionNo
    End Get
    Set(ByVal Value As Single)
      mnVersionNo = Value
    End Set
  End Property
  Friend Property FontCharSet(ByVal iIndex As Integer) As Short
    Get
      FontCharSet = mLangDefinition(iIndex).nFontCharSet
    End Get
    Set(ByVal Value As Short)
      ' Out-of-range values are silently ignored, so the slot keeps its previous character set.
      If Value >= 0 And Value <= 255 Then
        mLangDefinition(iIndex).nFontCharSet = Value
      End If
    End Set
  End Property
  Public Property FontCharSet() As Short
    Get
      ' The shared value is held as a Single and narrowed to Short on return.
      Return mnFontChar
    End Get
    Set(ByVal Value As Short)
      If Value >= 0 And Value <= 255 Then
        mnFontChar = Value
      End If
    End Set
  End Property
  Friend Property FontName(ByVal iIndex As Integer) As String
    Get
      FontName = mLangDefinition(iIndex).sFontName
    End Get
    Set(ByVal Value As String)
      mLangDefinition(iIndex).sFontName = Value
    End Set
  End Property
  Public Property FontName() As String
    Get
      FontName = msSysFont
    End Get
    Set(ByVal Value As String)
      msSysFont = Value
    End Set
  End Property
  Friend Property FontSize(ByVal iIndex As Integer) As Single
    Get
      FontSize = mLangDefinition(iIndex).nFontSize
    End Get
    Set(ByVal Value As Single)
      mLangDefinition(iIndex).nFontSize = Value
    End Set
  End Property
  Public Property FontSize() As Single
    Get
      FontSize = mnFontSize
    End Get
    Set(ByVal Value As Single)
      mnFontSize = Value
    End Set
  End Property
  Public Property LanguageFilePath() As String
    Get
      LanguageFilePath = msLangFilePath
    End Get
    Set(ByVal Value As String)
      msLangFilePath = Value
    End Set
  End Property
  Friend Property MessageCount() As Short
    Get
      MessageCount = miLangMsgCnt
    End Get
    Set(ByVal Value As Short)
      ' Assigning 0 stores 1 instead, so the count read back is never 0 after a set.
      miLangMsgCnt = Value
      If miLangMsgCnt = 0 Then
        miLangMsgCnt = 1
      End If
    End Set
  End Property

  Public Property LanguageID() As String
    Get
      LanguageID = msLangId
    End Get
    Set(ByVal Value As String)
      msLangId = Value
    End Set
  End Property
  Friend Property LanguageID(ByVal iIndex As Integer) As String
    Get
      LanguageID = mLangDefinition(iIndex).sLangID
    End Get
    Set(ByVal Value As String)
      mLangDefinition(iIndex).sLangID = Value
    End Set
  End Property
  Public Property PrevLanguageID() As String
    Get
      PrevLanguageID = msPrevLangId
    End Get
    Set(ByVal Value As String)
      msPrevLangId = Value
    End Set
  End Property

  Public ReadOnly Property PrevLangLoaded() As Boolean
    Get
      PrevLangLoaded = mbPrevLangLoaded
    End Get
  End Property
  Public Property LanguageName() As String
    Get
      LanguageName = msLangName
    End Get
    Set(ByVal Value As String)
      msLangName = Value
    End Set
  End Property
  Friend Property LanguageName(ByVal iIndex As Integer) As String
    Get
      LanguageName = mLangDefinition(iIndex).sLangName
    End Get
    Set(ByVal Value As String)
      mLangDefinition(iIndex).sLangName = Value
    End Set
  End Property
  Friend ReadOnly Property CurrentLangPointer() As Single
    Get
      ' Returns the Integer slot pointer widened to Single.
      CurrentLangPointer = mnCurLangPtr
    End Get
  End Property
  Public Property LanguageFileID() As String
    Get
      LanguageFileID = msLangFileID
    End Get
    Set(ByVal Value As String)
      msLangFileID = Value
    End Set
  End Property

  Public Property ColorSettings() As Object
    Get
      ColorSettings = moColorSettings
    End Get
    Set(ByVal Value As Object)
      moColorSettings = Value
    End Set
  End Property


  Public Property SpellCheck() As Object
    Get
      SpellCheck = moSpellCheck
    End Get
    Set(ByVal Value As Object)
      moSpellCheck = Value
    End Set
  End Property
  Public WriteOnly Property ClientConfigPath() As String
    Set(ByVal Value As String)
      msClientConfigPath = Value
    End Set
  End Property

  Friend ReadOnly Property TotalLanguages() As Integer
    Get
      TotalLanguages = miTOTALLANGUAGES
    End Get
  End Property

  Public Property AllowAddLanguage() As Boolean
    Set(value As Boolean)
      mbAddLanguage = value
    End Set
    Get
      Return mbAddLanguage
    End Get
  End Property

  Public ReadOnly Property ModeOfOperation() As OperationMode
    Get
      Return miModeOfOp
    End Get
  End Property


  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = msErrorMessage
    End Get
  End Property

  Public Shared WriteOnly Property ReadWriteLANGSettingsToINI() As Boolean
    Set(ByVal value As Boolean)
      mbReadWriteLANGSettingsToINI = value
    End Set
  End Property

  Friend Sub AddLanguageId()
    ' Grows the array by one record and keeps the upper bound equal to the count. For example, a
    ' count of 10 becomes upper bound 11 with count 11.
    ReDim Preserve mMessageRcd(miLangMsgCnt + 1)
    miLangMsgCnt = miLangMsgCnt + 1
  End Sub
  Friend Sub UpdateMessageId()
    ' Re-fits mMessageRcd to the current miLangMsgCnt while keeping existing records. Call it
    ' after changing MessageCount.
    ReDim Preserve mMessageRcd(miLangMsgCnt)
  End Sub

  Public Sub ShowEditor()
    Try
      Dim m_frmLangMaint As New frmLangMaint
      m_frmLangMaint.ShowDialog()
      m_frmLangMaint = Nothing
    Catch excep As Exception
      moException.HandleException(excep)
    End Try
  End Sub

  Public Sub New()
    ' New instances allow adding languages unless a caller turns it off.
    mbAddLanguage = True
  End Sub

  ''' <summary>
  ''' Fills the slot table from appSettings or from the INI file, depending on the storage flag. The
  ''' Finally block then guarantees slot 1 and the current pointer, and copies the current slot into
  ''' the shared current-language fields. Run this before any other slot method.
  ''' </summary>
  Public Sub LoadLangDefinitions()
    Try
      Dim iLangCnt As Integer
      Dim iLangTotal As Integer
      Dim nFontChar As Single
      Dim nFontSize As Single
      ' Reallocating clears every slot, so a slot that is missing from storage ends up empty
      ' rather than keeping old data.
      ReDim mLangDefinition(miTOTALLANGUAGES)
      Dim sLangName As String
      Dim sFontName As String
      Dim sLangId As String
      Dim sKey As String
      Dim sSection As String
      Dim sLangStartPtr As String
      Dim keys() As String
      If Not mbReadWriteLANGSettingsToINI Then
        If System.IO.File.Exists(msClientConfigPath) Then
          Dim config As System.Configuration.Configuration
          config = System.Configuration.ConfigurationManager.OpenExeConfiguration(msClientConfigPath)
          ' Fill settings
          Dim col As System.Configuration.KeyValueConfigurationCollection
          col = config.AppSettings.Settings
          keys = col.AllKeys
          System.Array.Sort(keys) 'sorting keys array so that binary search can be done.
          ' BinarySearch returns a negative number when the key is absent, so ">= 0" means the key
          ' exists. This depends on the Sort just above.
          iLangTotal = System.Array.BinarySearch(keys, msSTARTLANGSECTION)
          If iLangTotal >= 0 Then
            sLangStartPtr = col(msSTARTLANGSECTION).Value
          Else
            sLangStartPtr = ""
          End If
          If sLangStartPtr = "" Then
            mnCurLangPtr = miLANG_DEFINITION
          Else
            ' A non-numeric stored pointer makes CInt throw. Control jumps to Catch and the
            ' Finally block then applies the defaults.
            mnCurLangPtr = CInt(sLangStartPtr)
          End If
          For iLangCnt = 1 To miTOTALLANGUAGES
            sKey = msLANGNAMEKEY & CStr(iLangCnt)
            iLangTotal = System.Array.BinarySearch(keys, sKey)
            If iLangTotal >= 0 Then
              sLangName = col(sKey).Value
            Else
              sLangName = ""
            End If
            ' A slot with no name is skipped entirely and keeps the empty fields left by the
            ' ReDim.
            If sLangName <> "" Then
              sKey = msFONTNAMEKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sFontName = col(sKey).Value
              Else
                sFontName = ""
              End If
              sKey = msFONTCHARSETKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sLangStartPtr = col(sKey).Value
                If sLangStartPtr <> "" Then
                  nFontChar = CSng(col(sKey).Value)
                Else
                  ' A blank or missing character set becomes 0.
                  nFontChar = 0
                End If
              Else
                nFontChar = 0
              End If
              sKey = msFONTSIZEKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sLangStartPtr = col(sKey).Value
                If sLangStartPtr <> "" Then
                  nFontSize = CSng(sLangStartPtr)
                Else
                  ' A blank or missing size becomes 8, so the zero check further down only fires
                  ' for a stored value of "0".
                  nFontSize = 8
                End If
              Else
                nFontSize = 8
              End If
              sKey = msLANGIDKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sLangId = col(sKey).Value
              Else
                sLangId = ""
              End If
              ' An empty font name inherits the current shared font. On a first load, when
              ' msSysFont is still empty, the name stays empty.
              If sFontName = "" Then
                sFontName = msSysFont
              End If
              If nFontSize = 0 Then
                nFontSize = mnFontSize
              End If
              mLangDefinition(iLangCnt).sLangID = sLangId
              mLangDefinition(iLangCnt).sLangName = sLangName
              mLangDefinition(iLangCnt).nFontCharSet = nFontChar
              mLangDefinition(iLangCnt).nFontSize = nFontSize
              mLangDefinition(iLangCnt).sFontName = sFontName
            End If
          Next iLangCnt
          col = Nothing
        Else
          ' This branch runs when no file exists at msClientConfigPath. It repeats the same key
          ' lookup against whatever configuration OpenExeConfiguration returns for that path.
          Dim config As System.Configuration.Configuration
          config = System.Configuration.ConfigurationManager.OpenExeConfiguration(msClientConfigPath)
          Dim col As System.Configuration.KeyValueConfigurationCollection
          col = config.AppSettings.Settings
          keys = col.AllKeys
          System.Array.Sort(keys) 'sorting keys array so that binary search can be done.
          iLangTotal = System.Array.BinarySearch(keys, msSTARTLANGSECTION)
          If iLangTotal >= 0 Then
            sLangStartPtr = col(msSTARTLANGSECTION).Value
          Else
            sLangStartPtr = ""
          End If
          If sLangStartPtr = "" Then
            mnCurLangPtr = miLANG_DEFINITION
          Else
            mnCurLangPtr = CInt(sLangStartPtr)
          End If
          For iLangCnt = 1 To miTOTALLANGUAGES
            sKey = msLANGNAMEKEY & CStr(iLangCnt)
            iLangTotal = System.Array.BinarySearch(keys, sKey)
            If iLangTotal >= 0 Then
              sLangName = col(sKey).Value
            Else
              sLangName = ""
            End If
            If sLangName <> "" Then
              sKey = msFONTNAMEKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sFontName = col(sKey).Value
              Else
                sFontName = ""
              End If
              sKey = msFONTCHARSETKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sLangStartPtr = col(sKey).Value
                If sLangStartPtr <> "" Then
                  nFontChar = CSng(col(sKey).Value)
                Else
                  nFontChar = 0
                End If
              Else
                nFontChar = 0
              End If
              sKey = msFONTSIZEKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sLangStartPtr = col(sKey).Value
                If sLangStartPtr <> "" Then
                  nFontSize = CSng(sLangStartPtr)
                Else
                  nFontSize = 8
                End If
              Else
                nFontSize = 8
              End If
              sKey = msLANGIDKEY & CStr(iLangCnt)
              iLangTotal = System.Array.BinarySearch(keys, sKey)
              If iLangTotal >= 0 Then
                sLangId = col(sKey).Value
              Else
                sLangId = ""
              End If
              If sFontName = "" Then
                sFontName = msSysFont
              End If
              If nFontSize = 0 Then
                nFontSize = mnFontSize
              End If
              mLangDefinition(iLangCnt).sLangID = sLangId
              mLangDefinition(iLangCnt).sLangName = sLangName
              mLangDefinition(iLangCnt).nFontCharSet = nFontChar
              mLangDefinition(iLangCnt).nFontSize = nFontSize
              mLangDefinition(iLangCnt).sFontName = sFontName
            End If
          Next iLangCnt
          col = Nothing
        End If
      Else
        ' INI mode. The INI path is stored in msINIFilePath here and reused later by
        ' SaveLangDefinition and SetCurrentLangPointer.
        msINIFilePath = msLangFilePath & "\" & msLANGINIFileName
        If System.IO.File.Exists(msINIFilePath) Then 'if file exists then read the settings
          sLangStartPtr = GetINIFileSettings(msINIFilePath, "Startup", msSTARTLANGSECTION, "")
          If sLangStartPtr = "" Then
            mnCurLangPtr = miLANG_DEFINITION
          Else
            mnCurLangPtr = CInt(sLangStartPtr)
          End If
          For iLangCnt = 1 To miTOTALLANGUAGES

            sSection = msLANGSECTIONPREFIX & CStr(iLangCnt)
            sLangName = GetINIFileSettings(msINIFilePath, sSection, msLANGNAMEKEY, "")
            If sLangName <> "" Then
              sLangId = GetINIFileSettings(msINIFilePath, sSection, msLANGIDKEY, "")
              sFontName = GetINIFileSettings(msINIFilePath, sSection, msFONTNAMEKEY, "")
              ' A named slot must also carry numeric FontCharSet and FontSize values. CSng of the
              ' empty default throws, which ends the whole load in Catch.
              nFontChar = CSng(GetINIFileSettings(msINIFilePath, sSection, msFONTCHARSETKEY, ""))
              nFontSize = CSng(GetINIFileSettings(msINIFilePath, sSection, msFONTSIZEKEY, ""))
              If sFontName = "" Then
                sFontName = msSysFont
              End If
              If nFontSize = 0 Then
                nFontSize = mnFontSize
              End If
              mLangDefinition(iLangCnt).sLangID = sLangId
              mLangDefinition(iLangCnt).sLangName = sLangName
              mLangDefinition(iLangCnt).nFontCharSet = nFontChar
              mLangDefinition(iLangCnt).nFontSize = nFontSize
              mLangDefinition(iLangCnt).sFontName = sFontName
            End If
          Next iLangCnt
        Else
          ' With no INI file present, this writes a default file holding one English slot and
          ' start pointer 1. The table itself stays empty here, and the Finally block fills slot 1
          ' with the same values.
          WriteINIFileSettings(msINIFilePath, "Startup", msSTARTLANGSECTION, CStr(miLANG_DEFINITION))

          WriteINIFileSettings(msINIFilePath, "LANG1", msLANGIDKEY, "ENG")
          WriteINIFileSettings(msINIFilePath, "LANG1", msLANGNAMEKEY, "English")
          WriteINIFileSettings(msINIFilePath, "LANG1", msFONTNAMEKEY, "MS Sans Serif")
          WriteINIFileSettings(msINIFilePath, "LANG1", msFONTSIZEKEY, CStr(miFONT_MINSIZE))
          WriteINIFileSettings(msINIFilePath, "LANG1", msFONTCHARSETKEY, CStr(0))
        End If
      End If
    Catch excep As Exception
      moException.HandleException(excep)
    Finally
      ' Finally runs even after an exception, so slot 1 always ends up holding a language. An
      ' empty configuration, for example, yields slot 1 = ENG, size 8, charset 0.
      If mLangDefinition(miLANG_DEFINITION).sLangID = "" Then
        mLangDefinition(miLANG_DEFINITION).sLangID = "ENG"
        mLangDefinition(miLANG_DEFINITION).sLangName = "English"
        mLangDefinition(miLANG_DEFINITION).sFontName = "MS Sans Serif"
        mLangDefinition(miLANG_DEFINITION).nFontSize = miFONT_MINSIZE
        mLangDefinition(miLANG_DEFINITION).nFontCharSet = 0
      End If

      ' The pointer is still 0 only if nothing set it, such as when an exception occurred before
      ' the pointer was read.
      If mnCurLangPtr = 0 Then
        mnCurLangPtr = miLANG_DEFINITION
      End If

      ' If the start pointer names an empty slot, the shared fields get the English defaults
      ' rather than blanks.
      msLangId = mLangDefinition(mnCurLangPtr).sLangID
      If msLangId = "" Then
        msLangId = "ENG"
        msLangName = "English"
        msSysFont = "MS Sans Serif"
        mnFontChar = 0
        mnFontSize = miFONT_MINSIZE
      Else
        ' Get the parameters for the langid.
        msLangId = mLangDefinition(mnCurLangPtr).sLangID
        msLangName = mLangDefinition(mnCurLangPtr).sLangName
        msSysFont = mLangDefinition(mnCurLangPtr).sFontName
        mnFontChar = mLangDefinition(mnCurLangPtr).nFontCharSet
        mnFontSize = mLangDefinition(mnCurLangPtr).nFontSize
      End If
    End Try
  End Sub

  'this sub launches the language selection form only in selection mode
  Public Sub LanguageSelection()
    Dim oLangDefSetup As New frmLangDefSetup
    ' The mode is set before ShowDialog, so it is already in place while the modal form runs.
    miModeOfOp = OperationMode.iSelection
    If moFormIcon IsNot Nothing Then
      oLangDefSetup.FormIcon = moFormIcon
    Else
      ' When no icon form has been supplied, the dialog is passed itself.
      oLangDefSetup.FormIcon = oLangDefSetup
    End If

    oLangDefSetup.ShowDialog()
  End Sub

  'This sub launched the language selection in setup mode
  Public Sub LanguageSetup()
    Dim oLangDefSetup As New frmLangDefSetup
    miModeOfOp = OperationMode.iSetup
    If moFormIcon IsNot Nothing Then
      oLangDefSetup.FormIcon = moFormIcon
    Else
      oLangDefSetup.FormIcon = oLangDefSetup
    End If
    ' Only setup mode forwards the hide-add-language flag to the form.
    oLangDefSetup.HideAddLangButton = mbHideAddLangButton
    oLangDefSetup.ShowDialog()
  End Sub

  ''' <summary>
  ''' Copies the shared current-language fields into one slot and persists it. With bNew the target
  ''' is the first slot with an empty ID; otherwise it is the first slot whose ID equals msLangId.
  ''' For example, with slots 1-3 in use and bNew True, slot 4 receives the language and keys
  ''' LangId4 through FontCharSet4. If no slot matches, nothing is changed.
  ''' </summary>
  Friend Sub SaveLangDefinition(ByVal bNew As Boolean)
    Try
      Dim iLangCnt As Integer
      Dim iLangTotal As Integer
      Dim config As System.Configuration.Configuration
      Dim sKey As String
      Dim keys() As String
      Dim sCurLangId As String
      Dim sSection As String
      If bNew Then
        sCurLangId = ""
      Else
        sCurLangId = msLangId
      End If
      If Not mbReadWriteLANGSettingsToINI Then 'this part if values are stored into .dll.config
        config = System.Configuration.ConfigurationManager.OpenExeConfiguration(msClientConfigPath)

        ' Fill settings
        Dim col As System.Configuration.KeyValueConfigurationCollection

        ' Populate values
        keys = config.AppSettings.Settings.AllKeys
        System.Array.Sort(keys) 'sorting keys array so that binary search can be done.

        For iLangCnt = 1 To miTOTALLANGUAGES
          If mLangDefinition(iLangCnt).sLangID = sCurLangId Then
            mLangDefinition(iLangCnt).sLangID = msLangId
            mLangDefinition(iLangCnt).sLangName = msLangName
            mLangDefinition(iLangCnt).sFontName = msSysFont
            mLangDefinition(iLangCnt).nFontSize = mnFontSize
            mLangDefinition(iLangCnt).nFontCharSet = mnFontChar
            sKey = msLANGIDKEY & CStr(iLangCnt)
            iLangTotal = System.Array.BinarySearch(keys, sKey)
            col = config.AppSettings.Settings

            ' Only the LangId key is tested. When it exists, the other four keys are updated
            ' through the indexer on the assumption that they are present alongside it.
            If iLangTotal >= 0 Then   ' If found, update
              col(msLANGIDKEY & CStr(iLangCnt)).Value = msLangId
              col(msLANGNAMEKEY & CStr(iLangCnt)).Value = msLangName
              col(msFONTNAMEKEY & CStr(iLangCnt)).Value = msSysFont
              col(msFONTSIZEKEY & CStr(iLangCnt)).Value = CStr(mnFontSize)
              col(msFONTCHARSETKEY & CStr(iLangCnt)).Value = CStr(mnFontChar)
            Else  ' If not found, add key and value
              col.Add(msLANGIDKEY & CStr(iLangCnt), msLangId)
              col.Add(msLANGNAMEKEY & CStr(iLangCnt), msLangName)
              col.Add(msFONTNAMEKEY & CStr(iLangCnt), msSysFont)
              col.Add(msFONTSIZEKEY & CStr(iLangCnt), CStr(mnFontSize))
              col.Add(msFONTCHARSETKEY & CStr(iLangCnt), CStr(mnFontChar))
            End If
            col = Nothing
            Exit For
          End If
        Next iLangCnt
        ' Save runs whether or not a matching slot was found.
        config.Save()
        config = Nothing
      Else
        ' LoadLangDefinitions sets this path in INI mode; this line covers a save made before any
        ' load.
        If msINIFilePath = "" Then 'if ini file path is blank then update it
          msINIFilePath = msLangFilePath & "\" & msLANGINIFileName
        End If
        For iLangCnt = 1 To miTOTALLANGUAGES 'Loop through all available items to get at which index the language ID matches.
          If mLangDefinition(iLangCnt).sLangID = sCurLangId Then 'When we find the matching index
            mLangDefinition(iLangCnt).sLangID = msLangId
            mLangDefinition(iLangCnt).sLangName = msLangName
            mLangDefinition(iLangCnt).sFontName = msSysFont
            mLangDefinition(iLangCnt).nFontSize = mnFontSize
            mLangDefinition(iLangCnt).nFontCharSet = mnFontChar
            sSection = msLANGSECTIONPREFIX & CStr(iLangCnt) 'sSection will be resolved to LANG & iLangCnt
            WriteINIFileSettings(msINIFilePath, sSection, msLANGIDKEY, msLangId) 'Write Language ID
            WriteINIFileSettings(msINIFilePath, sSection, msLANGNAMEKEY, msLangName) 'Write Language Name
            WriteINIFileSettings(msINIFilePath, sSection, msFONTNAMEKEY, msSysFont)
            WriteINIFileSettings(msINIFilePath, sSection, msFONTSIZEKEY, CStr(mnFontSize))
            WriteINIFileSettings(msINIFilePath, sSection, msFONTCHARSETKEY, CStr(mnFontChar))
            Exit For 'exit the for loop
          End If
        Next iLangCnt
      End If
    Catch excep As Exception
      moException.HandleException(excep)
    End Try
  End Sub

  ''' <summary>
  ''' Removes the slot whose ID equals the current msLangId. Config mode clears the first matching
  ''' slot from slot 2 on and removes its five keys. INI mode rebuilds the file from the in-memory
  ''' slots without that language.
  ''' </summary>
  Public Sub DeleteLanguage()
    Try
      Dim iLangCnt As Integer
      Dim iLangTotal As Integer
      Dim config As System.Configuration.Configuration
      Dim sLangName As String
      Dim sSection As String
      Dim sLangId As String
      Dim keys() As String = Nothing
      If Not mbReadWriteLANGSettingsToINI Then
        ' The loop starts at slot 2, so slot 1 is never cleared in config mode.
        For iLangCnt = miLANG_DEFINITION + 1 To miTOTALLANGUAGES
          If mLangDefinition(iLangCnt).sLangID = msLangId Then
            mLangDefinition(iLangCnt).sLangID = ""
            mLangDefinition(iLangCnt).sLangName = ""
            mLangDefinition(iLangCnt).sFontName = ""
            mLangDefinition(iLangCnt).nFontSize = 0
            mLangDefinition(iLangCnt).nFontCharSet = 0
            config = System.Configuration.ConfigurationManager.OpenExeConfiguration(msClientConfigPath)

            ' Fill settings
            Dim col As System.Configuration.KeyValueConfigurationCollection
            col = config.AppSettings.Settings

            col.Remove(msLANGIDKEY & CStr(iLangCnt))
            col.Remove(msLANGNAMEKEY & CStr(iLangCnt))
            col.Remove(msFONTNAMEKEY & CStr(iLangCnt))
            col.Remove(msFONTSIZEKEY & CStr(iLangCnt))
            col.Remove(msFONTCHARSETKEY & CStr(iLangCnt))
            col = Nothing
            config.Save()
            config = Nothing
            Exit For
          End If
        Next iLangCnt
      Else
        msINIFilePath = msLangFilePath & "\" & msLANGINIFileName
        If System.IO.File.Exists(msINIFilePath) Then
          ' Collects the ID of each named INI section into keys, indexed by slot number, before
          ' deleting the file. Example: LANG1..LANG3 hold ENG, FRA and DEU, and FRA is deleted.
          ' keys becomes {Nothing, ENG, FRA, DEU}, and the recreated file holds LANG1 ENG and
          ' LANG3 DEU with startup pointer 1.
          ReDim keys(0)
          For iLangCnt = miLANG_DEFINITION To miTOTALLANGUAGES
            sSection = msLANGSECTIONPREFIX & CStr(iLangCnt)
            sLangName = GetINIFileSettings(msINIFilePath, sSection, msLANGNAMEKEY, "")
            If sLangName <> "" Then
              sLangId = GetINIFileSettings(msINIFilePath, sSection, msLANGIDKEY, "")
              ReDim Preserve keys(iLangCnt)
              keys.SetValue(sLangId, iLangCnt)
            End If
          Next iLangCnt
          System.IO.File.Delete(msLangFilePath & "\CLANGSETUP.INI")
        End If
        ' The startup pointer is reset to slot 1 on every INI delete, wherever the current
        ' language was.
        WriteINIFileSettings(msINIFilePath, "Startup", msSTARTLANGSECTION, CStr(miLANG_DEFINITION))
        For iLangCnt = miLANG_DEFINITION To keys.Length - 1
          If msLangId <> keys(iLangCnt) Then
            ' Slot details are taken from the in-memory table, matched by ID, so each language is
            ' rewritten under its original LANGn section number.
            For iLangTotal = miLANG_DEFINITION To miTOTALLANGUAGES
              If mLangDefinition(iLangTotal).sLangID = keys(iLangCnt) Then
                sSection = msLANGSECTIONPREFIX & CStr(iLangTotal)
                WriteINIFileSettings(msINIFilePath, sSection, msLANGIDKEY, mLangDefinition(iLangTotal).sLangID)
                WriteINIFileSettings(msINIFilePath, sSection, msLANGNAMEKEY, mLangDefinition(iLangTotal).sLangName)
                WriteINIFileSettings(msINIFilePath, sSection, msFONTNAMEKEY, mLangDefinition(iLangTotal).sFontName)
                WriteINIFileSettings(msINIFilePath, sSection, msFONTSIZEKEY, CStr(mLangDefinition(iLangTotal).nFontSize))
                WriteINIFileSettings(msINIFilePath, sSection, msFONTCHARSETKEY, CStr(mLangDefinition(iLangTotal).nFontCharSet))
                Exit For
              End If
            Next iLangTotal
          End If
        Next iLangCnt
        ' The in-memory slot is cleared only after the file has been rewritten, because the
        ' rewrite loop needs the table entries.
        For iLangCnt = miLANG_DEFINITION + 1 To miTOTALLANGUAGES
          If mLangDefinition(iLangCnt).sLangID = msLangId Then
            mLangDefinition(iLangCnt).sLangID = ""
            mLangDefinition(iLangCnt).sLangName = ""
            mLangDefinition(iLangCnt).sFontName = ""
            mLangDefinition(iLangCnt).nFontSize = 0
            mLangDefinition(iLangCnt).nFontCharSet = 0
            Exit For
          End If
        Next iLangCnt

      End If
    Catch excep As Exception
      moException.HandleException(excep)
    End Try
  End Sub
  ''' <summary>
  ''' Makes the first slot whose ID equals sLangId current and persists its index as the start
  ''' pointer. It then copies the slot's ID, font name, size and character set into the shared
  ''' fields; msLangName is not updated. If no slot matches, nothing changes.
  ''' </summary>
  Friend Sub SetCurrentLangPointer(ByVal sLangId As String)
    Try
      Dim iLangCnt As Integer
      Dim iLangTotal As Integer
      Dim config As System.Configuration.Configuration
      Dim keys() As String

      ' Add a new key and value if it doesn't exist
      For iLangCnt = miLANG_DEFINITION To miTOTALLANGUAGES
        'Selecting the correct language
        If mLangDefinition(iLangCnt).sLangID = sLangId Then
          mnCurLangPtr = iLangCnt
          If Not mbReadWriteLANGSettingsToINI Then
            config = System.Configuration.ConfigurationManager.OpenExeConfiguration(msClientConfigPath)

            ' Fill settings
            Dim col As System.Configuration.KeyValueConfigurationCollection
            col = config.AppSettings.Settings

            ' Populate values
            keys = col.AllKeys
            System.Array.Sort(keys) 'sorting keys array so that binary search can be done.
            iLangTotal = System.Array.BinarySearch(keys, msSTARTLANGSECTION)
            If iLangTotal >= 0 Then   ' If found, update
              col(msSTARTLANGSECTION).Value = CStr(iLangCnt)
            Else  ' If not found, add
              col.Add(msSTARTLANGSECTION, CStr(iLangCnt))
            End If
            col = Nothing
            config.Save()
            config = Nothing
          Else
            ' INI mode relies on msINIFilePath having been set by an earlier load, save or delete.
            WriteINIFileSettings(msINIFilePath, "Startup", msSTARTLANGSECTION, CStr(mnCurLangPtr))
          End If
          ' Get the parameters for the langid.
          msLangId = mLangDefinition(mnCurLangPtr).sLangID
          msSysFont = mLangDefinition(mnCurLangPtr).sFontName
          mnFontSize = mLangDefinition(mnCurLangPtr).nFontSize
          mnFontChar = mLangDefinition(mnCurLangPtr).nFontCharSet
          Exit For
        End If
      Next iLangCnt
    Catch excep As Exception
      moException.HandleException(excep)
    End Try
  End Sub


  ''' <summary>
  ''' Builds the "Language" table with four columns. Id is a unique, read-only Int16. Date is
  ''' read-only. Message holds at most 80 characters and is unique only for ENG, so for English a
  ''' repeated message text makes Rows.Add throw, which CreateLangArrNew catches.
  ''' </summary>
  Public Sub CreateDataTable(ByVal sLangID As String)
    mFillDataTable = New System.Data.DataTable
    mFillDataTable = New System.Data.DataTable("Language")

    Dim dtc As New System.Data.DataColumn

    'add column to table
    With dtc
      .DataType = System.Type.GetType("System.Int16")
      .ColumnName = "Id"
      .ReadOnly = True
      .Unique = True
    End With
    mFillDataTable.Columns.Add(dtc)

    dtc = New System.Data.DataColumn
    'add column to table
    With dtc
      .DataType = System.Type.GetType("System.DateTime")
      .ColumnName = "Date"
      .ReadOnly = True
      .Unique = False
      ' The default is evaluated once, when the column is created, and is not re-read for each
      ' row.
      .DefaultValue = Now.Date
    End With
    mFillDataTable.Columns.Add(dtc)

    'add column to table
    dtc = New System.Data.DataColumn
    With dtc
      .DataType = System.Type.GetType("System.String")
      .ColumnName = "Message"
      .MaxLength = 80 ' MsgLen
      .ReadOnly = False
      If UCase(sLangID) = "ENG" Then
        .Unique = True
      Else
        .Unique = False
      End If
    End With
    mFillDataTable.Columns.Add(dtc)

    'add column to table
    dtc = New System.Data.DataColumn
    With dtc
      .DataType = System.Type.GetType("System.String")
      .ColumnName = "Compare Message"
      .MaxLength = 80 ' MsgLen
      .Unique = False
    End With

    mFillDataTable.Columns.Add(dtc)
  End Sub

  ''' <summary>
  ''' Resolves a message reference. Non-numeric input is returned unchanged. A number up to the
  ''' message count returns that record trimmed, and anything above the count returns an empty
  ''' string. With 20 messages, "12" returns message 12 trimmed and "25" returns "".
  ''' </summary>
  Public Function GetLanguageString(ByRef valSearch As String) As String
    'given a numeric value of string this function will return the equivalent language string

    Dim sReturnValue As String = ""
    Dim iConvertedLangId As Short

    If Not IsNumeric(valSearch) Then 'If not a numeric value then
      sReturnValue = valSearch 'return it as is to the calling function
    Else
      iConvertedLangId = CShort(valSearch)
      If miLangMsgCnt = 0 Then 'if messageid count is 0 fetch it from the array
        ' When no count is set, the array's upper bound stands in for it, and this also stores
        ' that bound as the count.
        miLangMsgCnt = UBound(mMessageRcd)
      End If
      If iConvertedLangId <= miLangMsgCnt Then
        sReturnValue = Trim(mMessageRcd(CInt(valSearch)).Message)
      End If
    End If
    GetLanguageString = sReturnValue
  End Function
  ''' <summary>
  ''' Checks the program ID, language ID and file path in turn, showing a message box and returning
  ''' False on the first blank one. It then builds path\ProgIDLangID.lng and loads it through
  ''' CreateLangArr. For example, path "Lang", program "APP" and language "FRA" give
  ''' Lang\APPFRA.lng.
  ''' </summary>
  Function LoadLanguageFile() As Boolean
    Try
      If Trim(msAppProgID) = "" Then
        MsgBox("Language Application ID not defined", MsgBoxStyle.Exclamation, "Error - Program ID")
        Exit Function
      End If
      If Trim(msLangId) = "" Then
        MsgBox("Language ID not defined", MsgBoxStyle.Exclamation, "Error - Language ID")
        Exit Function
      End If
      ' check if LanguageFile Path is set to blank then raise error
      If Trim(msLangFilePath) = "" Then
        MsgBox("Language File Path not defined", MsgBoxStyle.Exclamation, "Error - Language File Path")
        Exit Function
      End If
      msLangFile = msLangFilePath & "\" & msAppProgID & msLangId & ".lng"
      LoadLanguageFile = InitilizeLangArray()
      Exit Function
    Catch excep As Exception
      moException.HandleException(excep)
    End Try

  End Function
  Friend Function InitilizeLangArray() As Boolean
    InitilizeLangArray = CreateLangArr()
  End Function
  Friend Function InitilizeLangArrayNew() As Boolean

    InitilizeLangArrayNew = CreateLangArrNew()
  End Function

  ''' <summary>
  ''' Same checks as LoadLanguageFile, but builds the .LANG name and loads through CreateLangArrNew.
  ''' This method has no Try block, so exceptions reach the caller.
  ''' </summary>
  Function LoadLanguageFileNewFormat() As Boolean

    If Trim(msAppProgID) = "" Then
      MsgBox("Language Application ID not defined", MsgBoxStyle.Exclamation, "Error - Program ID")
      Exit Function
    End If
    If Trim(msLangId) = "" Then
      MsgBox("Language ID not defined", MsgBoxStyle.Exclamation, "Error - Language ID")
      Exit Function
    End If
    ' check if LanguageFile Path is set to blank then raise error
    If Trim(msLangFilePath) = "" Then
      MsgBox("Language File Path not defined", MsgBoxStyle.Exclamation, "Error - Language File Path")
      Exit Function
    End If
    msLangFile = msLangFilePath & "\" & msAppProgID & msLangId & ".LANG"

    LoadLanguageFileNewFormat = InitilizeLangArrayNew()

  End Function

  ''' <summary>
  ''' Writes mMessageRcd as a binary file in this order: the 2-character marker "32", an 8-character
  ''' file ID, the 8-character label "Version:", VersionNo as a Single, the Integer message count,
  ''' then each record's Short ID, Date and 160 message bytes. It returns True only when at least
  ''' one non-blank message was written.
  ''' </summary>
  Public Function SaveLanguageFile() As Boolean

    Dim iLangFile As Integer
    Dim iLangMsg As Integer

    Dim iBytePos As Integer
    Dim sData As String
    Dim sFld As String
    Dim sDataFld As String
    ' Dimension a byte array to hold the messages!!!
    Dim bMsgs(159) As Byte
    ' Default return value
    SaveLanguageFile = False

    If mbCreateNewFile Then
      msLangFileID = msAppProgID
      mbCreateNewFile = False
    End If

    If Trim(msLangFile) = "" Or Trim(msLangFileID) = "" Then
      Exit Function
    End If

    iBytePos = 0
    ' The InStr here is a case-insensitive (text) comparison, so a .lng name is saved as .lang;
    ' for example APPFRA.lng becomes APPFRA.lang.
    iBytePos = InStr(1, msLangFile, ".lng", CompareMethod.Text)
    If Not iBytePos = 0 Then
      msLangFile = Mid(msLangFile, 1, iBytePos - 1) & ".lang"
    End If

    'delete the language file
    Try
      ' The old file is deleted first so that no stale bytes remain past the new end. A missing
      ' file is ignored.
      Kill(msLangFile)
    Catch
    End Try

    Try
      iLangFile = FreeFile()
      FileOpen(iLangFile, msLangFile, OpenMode.Binary)

      ' Scans down from the top to drop trailing blank messages. With 50 records where 48-50 are
      ' blank, 47 messages are written.
      iLangMsg = UBound(mMessageRcd)
      Do While iLangMsg >= 1

        If Len(LTrim(mMessageRcd(iLangMsg).Message)) > 0 Then
          Exit Do
        End If
        iLangMsg = iLangMsg - 1
      Loop

      If iLangMsg >= 1 Then
        sData = "32"
        FilePut(iLangFile, sData)

        ' The ID is cut to 8 characters and left-aligned in an 8-character field so the header
        ' keeps a fixed width.
        msLangFileID = Left(Trim(msLangFileID), 8)
        sFld = Space(8)
        sFld = LSet(msLangFileID, Len(sFld))
        FilePut(iLangFile, sFld)

        sDataFld = Left("Version:", 8)
        sFld = Space(8)
        sFld = LSet(sDataFld, Len(sFld))
        FilePut(iLangFile, sFld)
        FilePut(iLangFile, VersionNo)

        ' The count is written as an Integer, matching the Integer that both readers load it into.
        FilePut(iLangFile, iLangMsg)
        For iLangCnt As Integer = 1 To iLangMsg
          FilePut(iLangFile, mMessageRcd(iLangCnt).MessageID)
          FilePut(iLangFile, mMessageRcd(iLangCnt).MessageDate)
          sData = New String(mMessageRcd(iLangCnt).Message)
          sFld = Space(80)
          ' Padding or truncating to exactly 80 characters makes the UTF-16 bytes exactly 160,
          ' which matches the readers' 160-byte buffer.
          sFld = LSet(sData, Len(sFld))
          sData = sFld
          bMsgs = System.Text.Encoding.Unicode.GetBytes(sData)
          FilePut(iLangFile, bMsgs)
        Next iLangCnt
        FileClose({iLangFile})
        SaveLanguageFile = True
      Else
        FileClose({iLangFile})
        ' If every message is blank, no file is left behind and the result stays False.
        Kill(msLangFile)
      End If
    Catch ex As Exception
      ' Any error closes the file and returns False without rethrowing.
      If iLangFile > 0 Then
        FileClose({iLangFile})
      End If
    End Try
  End Function

  ''' <summary>
  ''' Reads the older .lng layout: a 2-character marker, an 8-character file ID and the Integer
  ''' count, with no label or version in between, followed by the records. It fills mMessageRcd, and
  ''' when the file is missing it can fall back once to English.
  ''' </summary>
  Private Function CreateLangArr() As Boolean

    Dim iLangFileID As Short
    Dim iLangMsg As Short
    Dim iMsgId As Short
    Dim iLangMsgCnt As Integer

    Dim iBytePos As Integer
    Dim lMsgDate As Date
    Dim sLangFile As String
    Dim sData As String
    ' Dimension a byte array to hold the messages!!!
    Dim bMsgs(159) As Byte

    ' default is false
    CreateLangArr = False

    Try
      msErrorMessage = ""

      sLangFile = UCase(moGlobalGen.GetFilename(msLangFilePath, (msAppProgID & msLangId & ".LNG")))

      ' The file ID defaults to the language ID and is replaced by the header value when the file
      ' exists.
      msLangFileID = msLangId

      If Dir(msLangFile) <> "" Then

        iLangFileID = FreeFile()

        FileOpen(iLangFileID, msLangFile, OpenMode.Binary, OpenAccess.Read)

        sData = Space(2)
        FileGet(iLangFileID, sData)
        sData = Space(8)
        FileGet(iLangFileID, sData)
        msLangFileID = Trim(sData)

        FileGet(iLangFileID, iLangMsgCnt)
        miLangMsgCnt = iLangMsgCnt

        ' A zero count is treated as corruption. The array is reset to two empty records and
        ' msLangFile is cleared.
        If miLangMsgCnt = 0 Then
          msErrorMessage = msLangFile & "  Language File Corrupted"
          MsgBox(msLangFile & "  Language File Corrupted")
          ReDim mMessageRcd(1)

          CreateLangArr = False
          msLangFile = ""
          FileClose({iLangFileID})
          Exit Function
        Else
          CreateLangArr = True

          ReDim mMessageRcd(miLangMsgCnt)

          For iLangMsg = 1 To miLangMsgCnt
            FileGet(iLangFileID, iMsgId)
            FileGet(iLangFileID, lMsgDate)
            FileGet(iLangFileID, bMsgs)
            sData = System.Text.Encoding.Unicode.GetString(bMsgs)
            ' The record ID comes from its position in the file; the stored ID read into iMsgId is
            ' not used.
            mMessageRcd(iLangMsg).MessageID = iLangMsg
            mMessageRcd(iLangMsg).Message = sData
            mMessageRcd(iLangMsg).MessageDate = lMsgDate

            ' Reading stops at end of file, leaving any remaining records empty.
            If EOF(iLangFileID) Then
              Exit For
            End If
          Next iLangMsg
        End If

      Else
        ' the Language File was not found, defualt to English
        ' and set mnCurLangPtr to the English language.
        If Not (mnCurLangPtr = 1) Then
          MsgBox(msLangFile & vbCrLf & "Language file not found. English file will be used")
          mnCurLangPtr = 1
          msLangId = "ENG"
          If Me.LoadLanguageFile() Then
            SetCurrentLangPointer(msLangId)
            CreateLangArr = True
          End If
        Else
          msErrorMessage = msLangFile & vbCrLf & "Language File Not Found."
          MsgBox(msLangFile & vbCrLf & "Language File Not Found.")
          CreateLangArr = False
        End If

      End If
      FileClose({iLangFileID})
      FileClose({iBytePos})
    Catch excep As Exception
      If iLangFileID > 0 Then
        FileClose({iLangFileID})
      End If
      moException.HandleException(excep)
    End Try
  End Function

  ''' <summary>
  ''' Reads the layout written by SaveLanguageFile into mMessageRcd and mFillDataTable. For a
  ''' non-English file it appends English messages beyond the file's count. When rows were replaced
  ''' or added it rewrites the file. When the file is missing it tries the previous language, then
  ''' English.
  ''' </summary>
  Private Function CreateLangArrNew() As Boolean

    Dim iLangFileID As Short
    Dim iLangMsg As Short
    Dim iMsgId As Short
    Dim bUpdate As Boolean

    Dim iBytePos As Integer
    Dim sData As String
    ' Dimension a byte array to hold the messages!!!
    Dim bMsgs(159) As Byte
    Dim nFileVersion As Single
    Dim msCreateDate As String
    ' default is false
    CreateLangArrNew = False
    Dim msLangFileEnglish As String
    Dim iLangFileIDEnglish As Short
    Dim dtr As System.Data.DataRow
    Dim iLangMsgCnt As Integer
    Dim lSessionDate As Date
    Try
      bUpdate = False
      msErrorMessage = ""

      msLangFileID = msLangId
      ' When the path contains this marker text (case-sensitive comparison), everything from the
      ' marker on is replaced, so that file name is loaded regardless of the language ID.
      iBytePos = InStr(msLangFile, "EXSOL", vbBinaryCompare)
      If iBytePos > 0 Then
        msLangFile = Left(msLangFile, iBytePos - 1) & "EXSOLENG.LANG"
      End If

      If Dir(msLangFile) <> "" Then

        iLangFileID = FreeFile()

        FileOpen(iLangFileID, msLangFile, OpenMode.Binary, OpenAccess.Read)

        sData = Space(2)
        FileGet(iLangFileID, sData)
        sData = Space(8)

        FileGet(iLangFileID, sData)
        msLangFileID = Trim(sData)
        sData = Space(8)

        FileGet(iLangFileID, sData)
        FileGet(iLangFileID, VersionNo)
        ' The version is shown with two decimals; 1.5 becomes "1.50".
        msCreateDate = Format((VersionNo), "#0.00")
        ' At this point sData holds the 8-character header label.
        msDisplayString = UCase(msLangFileID) & " :" & msLangFile & " " & sData & " " & msCreateDate
        FileGet(iLangFileID, iLangMsgCnt)
        miLangMsgCnt = iLangMsgCnt

        If miLangMsgCnt = 0 Then
          MsgBox(msLangFile & "  Language File Corrupted")

          ReDim mMessageRcd(1)
          CreateLangArrNew = False
          msLangFile = ""
          FileClose({iLangFileID})
          Exit Function
        Else
          CreateLangArrNew = True
          ' The table is rebuilt on every load, so rows from an earlier load are discarded.
          CreateDataTable(msLangId)
          ReDim mMessageRcd(miLangMsgCnt)
          For iLangMsg = 1 To miLangMsgCnt
            FileGet(iLangFileID, iMsgId)
            FileGet(iLangFileID, lSessionDate)
            FileGet(iLangFileID, bMsgs)
            sData = System.Text.Encoding.Unicode.GetString(bMsgs)
            ' Rows.Add throws on a uniqueness violation, such as a repeated English message text
            ' or a second blank one. The Catch replaces the text with a marker carrying the index,
            ' for example "*** 17", stores it in the record, adds the row and sets bUpdate so the
            ' file is rewritten.
            Try
              With mMessageRcd(iLangMsg)
                dtr = mFillDataTable.NewRow
                .MessageID = iLangMsg
                .Message = CType(sData, Char())
                .MessageDate = lSessionDate
                dtr.Item("Id") = iLangMsg
                dtr.Item("Date") = lSessionDate
                dtr.Item("Message") = Trim(sData)
                mFillDataTable.Rows.Add(dtr)
              End With
            Catch ex As Exception
              ' A message box is shown for every row that fails to add.
              MsgBox(ex.Message)

              If Trim(sData) = "" Then
                dtr.Item("Message") = "*** " & iLangMsg
                mFillDataTable.Rows.Add(dtr)
                mMessageRcd(iLangMsg).Message = dtr.Item("Message")
                bUpdate = True
              Else
                dtr.Item("Message") = "*** Duplicate message found hence Removed " & iLangMsg
                mFillDataTable.Rows.Add(dtr)
                mMessageRcd(iLangMsg).Message = dtr.Item("Message")
                bUpdate = True
              End If
            End Try

            If EOF(iLangFileID) Then
              Exit For
            End If
          Next iLangMsg

          ' For a non-English file, messages beyond its count are taken from the English file.
          ' Example: French has 100 messages and English has 120. Records 101-120 are copied, the
          ' count becomes 120, and bUpdate causes the French file to be rewritten with 120
          ' messages.
          If UCase(msLangId) <> "ENG" Then
            msLangFileEnglish = moGlobalGen.GetFilename(msLangFilePath, (msAppProgID & "ENG.LANG"))

            If Dir(msLangFileEnglish) <> "" Then
              iLangFileIDEnglish = FreeFile()

              FileOpen(iLangFileIDEnglish, msLangFileEnglish, OpenMode.Binary, OpenAccess.Read)

              ' The English header is read only to move the reader forward to the count and
              ' records.
              sData = Space(2)
              FileGet(iLangFileIDEnglish, sData)
              sData = Space(8)

              FileGet(iLangFileIDEnglish, sData)
              sData = Space(8)

              FileGet(iLangFileIDEnglish, sData)
              FileGet(iLangFileIDEnglish, nFileVersion)
              FileGet(iLangFileIDEnglish, iLangMsgCnt)

              If iLangMsgCnt > miLangMsgCnt Then
                ReDim Preserve mMessageRcd(iLangMsgCnt)
                For iLangMsg = 1 To iLangMsgCnt
                  FileGet(iLangFileIDEnglish, iMsgId)
                  FileGet(iLangFileIDEnglish, lSessionDate)
                  FileGet(iLangFileIDEnglish, bMsgs)

                  ' Records up to the current count are read and discarded purely to advance the
                  ' file position.
                  If iLangMsg > miLangMsgCnt Then
                    sData = System.Text.Encoding.Unicode.GetString(bMsgs)
                    Try
                      With mMessageRcd(iLangMsg)
                        dtr = mFillDataTable.NewRow
                        .MessageID = iLangMsg
                        .Message = CType(sData, Char())
                        .MessageDate = lSessionDate
                        dtr.Item("Id") = iLangMsg
                        dtr.Item("Date") = lSessionDate
                        dtr.Item("Message") = Trim(sData)
                        mFillDataTable.Rows.Add(dtr)
                        bUpdate = True
                      End With
                    Catch ex As Exception
                      If Trim(sData) = "" Then
                        dtr.Item("Message") = "*** " & iLangMsg
                        mFillDataTable.Rows.Add(dtr)
                        mMessageRcd(iLangMsg).Message = dtr.Item("Message")
                        bUpdate = True
                      Else
                        dtr.Item("Message") = "*** Duplicate message found hence Removed " & iLangMsg
                        mFillDataTable.Rows.Add(dtr)
                        mMessageRcd(iLangMsg).Message = dtr.Item("Message")
                        bUpdate = True
                      End If

                    End Try
                  End If

                  If EOF(iLangFileIDEnglish) Then
                    Exit For
                  End If

                Next iLangMsg
                ' The count is raised only after the append loop. The array was already resized to
                ' the English count, so any records the loop did not reach stay empty.
                miLangMsgCnt = iLangMsgCnt
              End If

              FileClose({iLangFileIDEnglish})
            End If
          End If
          ' AcceptChanges marks every loaded row as unchanged, so later edits are tracked against
          ' the loaded state.
          mFillDataTable.AcceptChanges()
        End If

      Else
        ' the Language File was not found, defualt to English
        ' and set mnCurLangPtr to the English language.

        If msPrevLangId = vbNullString OrElse msLangId = msPrevLangId Then
          'nothing to do
        Else
          ' Tries the previous language first. On success it sets PrevLangLoaded, makes that slot
          ' current and still returns False, so callers can tell a fallback from a direct load.
          msLangId = msPrevLangId
          If Me.LoadLanguageFileNewFormat() Then
            mbPrevLangLoaded = True
            SetCurrentLangPointer(msLangId)
            CreateLangArrNew = False
            Exit Function
          End If
        End If
        ' English is the last fallback. Setting the pointer to 1 before the nested call means a
        ' missing English file ends here instead of recursing again.
        If Not (mnCurLangPtr = 1) Then
          mnCurLangPtr = 1
          msLangId = "ENG"
          If Me.LoadLanguageFileNewFormat() Then
            SetCurrentLangPointer(msLangId)
            CreateLangArrNew = True
          Else
            msErrorMessage = msLangFile & vbCrLf & "Language File Not Found."
            MsgBox(msLangFile & vbCrLf & "Language File Not Found.")
            CreateLangArrNew = False
          End If
        Else
          msErrorMessage = msLangFile & vbCrLf & "Language File Not Found."
          MsgBox(msLangFile & vbCrLf & "Language File Not Found.")
          CreateLangArrNew = False
        End If

      End If
      FileClose({iLangFileID})

      ' The rewrite happens after the reader has closed, because SaveLanguageFile deletes and
      ' recreates the same file.
      If bUpdate Then
        SaveLanguageFile()
      End If
    Catch excep As Exception
      ' Closes whichever of the two file numbers was allocated before handing the exception to
      ' moException.
      If iLangFileID > 0 Then
        FileClose({iLangFileID})
      End If
      If iLangFileIDEnglish > 0 Then
        FileClose({iLangFileIDEnglish})
      End If
      moException.HandleException(excep)
    End Try


  End Function
End Class
