Imports Excel = Microsoft.Office.Interop.Excel
Imports system.Configuration
Imports System.IO
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' ComClass exposes only public instance members to COM clients, so COM callers reach
''' ShowColorEditor, the Apply methods, ButtonPosition and SetColorsForVbApplication, but none of
''' the Shared colour properties.
''' </summary>
<Microsoft.VisualBasic.ComClass(cColorSetting.ClassId, cColorSetting.InterfaceId, cColorSetting.EventsId)> _
Public Class cColorSetting
#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "D8F4E68C-A206-4767-A854-5202254829BD"
    Public Const InterfaceId As String = "AA466FA0-AF5E-4c1d-B81C-777F275C3439"
    Public Const EventsId As String = "363F8DC7-6DDF-4c52-9591-517D16474386"
#End Region

#Region "Properties for Setting Colors"
    ''' <summary>
    ''' Only ShowColorEditor reads this. For each setting flagged here it copies SetColorToVisible
    ''' into VisibleStatusForColors; settings not flagged keep their visibility.
    ''' </summary>
    Public Shared Property DefaultInVisibleColors(ByVal iIndex As mGlobal.EnumColorSettings) As Boolean
        Get
            Return mbDefaultInVisible(iIndex)
        End Get
        Set(ByVal Value As Boolean)
            mbDefaultInVisible(iIndex) = Value
        End Set
    End Property

    Public Shared Property SetColorToVisible(ByVal iIndex As mGlobal.EnumColorSettings) As Boolean
        Get
            Return mbSetVisible(iIndex)
        End Get
        Set(ByVal Value As Boolean)
            mbSetVisible(iIndex) = Value
        End Set
    End Property

    Private Shared moDifferenceColor As Color
    Public Shared Property DifferenceColor() As System.Drawing.Color
        Get
            Return moDifferenceColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDifferenceColor = Value
        End Set
    End Property

    Public Shared Property Default_DifferenceColor() As System.Drawing.Color
        Get
            Return moDefault_DifferenceCOlor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefault_DifferenceCOlor = Value
        End Set
    End Property

    'This Default Color Array store user settings color
    Private Shared moDefaultColor() As Color = {moDefaultOddColor, moDefaultEvenColor, moDefaultForeColor, moDefaultBackColor, moDefaultReadOnlyColumnForeColor, moDefaultReadOnlyColumnBackColor, moDefaultSortColumnHeaderColor, moDefaultUnSortColumnHeaderColor, moDefaultTextBoxForeColor, moDefaultTextBoxBackColor, moDefaultValueChangedColor, moDefaultAAChart_ActualAALevelBarColor, moDefaultAAChart_RecommLevelLineColor, moDefault_DifferenceCOlor}
    'This Default Color Property will set user settings color to this variable
    Public Shared Property DefaultColors(ByVal iIndex As Integer) As Color
        Get
            Return moDefaultColor(iIndex)
        End Get
        Set(ByVal Value As Color)
            moDefaultColor(iIndex) = Value
        End Set
    End Property

    'This Actual Color Array store actual color of slection by user in color editor
    Private Shared moColor() As Color = {moOddColor, moEvenColor, moForeColor, moBackColor, moReadOnlyColumnForeColor, moReadOnlyColumnBackColor, moSortColumnHeaderColor, moUnSortColumnHeaderColor, moTextBoxForeColor, moTextBoxBackColor, moValueChangedColor, moAAChart_ActualAALevelBarColor, moAAChart_RecommLevelLineColor, moDifferenceColor}
    'This Color Property will set actual selected color to this variable
    Public Shared Property Colors(ByVal iIndex As Integer) As Color
        Get
            Return moColor(iIndex)
        End Get
        Set(ByVal Value As Color)
            ' Color is a structure, so this array holds its own copies. Writing a slot does not
            ' change OddColor or the other named fields, and the next GetColorSettings replaces
            ' the slot from the file.
            moColor(iIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' SaveColorSettings writes these values, offset by one. OddColor (index 0) is saved from
    ''' SetColors(1) and DifferenceColor (index 13) from SetColors(14), so valid slots run 1 to 14.
    ''' Each value must be an ARGB integer, because GetColorSettings reads it back through CInt and
    ''' Color.FromArgb.
    ''' </summary>
    Public Shared Property SetColors(ByVal iIndex As Integer) As Integer
        Get
            Return miSetColor(iIndex)
        End Get
        Set(ByVal Value As Integer)
            miSetColor(iIndex) = Value
        End Set
    End Property

    'This Property get the total no of color changes done by editor
    Public Shared ReadOnly Property NoOfColorSet()
        Get
            Return miTotalColor
        End Get
    End Property

    ''' <summary>
    ''' Every New resets these shared flags to visible, with DifferenceColor hidden. Set them after
    ''' creating the instance that will show the editor.
    ''' </summary>
    Public Shared Property VisibleStatusForColors(ByVal iIndex As mGlobal.EnumColorSettings) As Boolean
        Get
            Return mbVisibleColors(iIndex)
        End Get
        Set(ByVal Value As Boolean)
            mbVisibleColors(iIndex) = Value
        End Set
    End Property

    'This Variable store the Error Message if occur
    Private Shared msErrMsg As String
    Public Shared Property ErrMessage()
        Get
            Return msErrMsg
        End Get
        Set(ByVal Value)
            msErrMsg = Value
        End Set
    End Property

    'This Property specifies the icon to display in the upper left corner when the current form is shown
    Private Shared moFormIcon As Form
    ''' <summary>
    ''' This is a Form, not an Icon. ShowColorEditor hands it to the editor and falls back to the
    ''' editor form itself when this is Nothing.
    ''' </summary>
    Public Shared Property FormIcon() As Form
        Get
            Return moFormIcon
        End Get
        Set(ByVal Value As Form)
            moFormIcon = Value
        End Set
    End Property

    'This Property specifies the OddColor of Datagrid
    Private Shared moOddColor As Color
    ''' <summary>
    ''' Every grid Apply method first calls GetColorSettings, which overwrites this and the other
    ''' named colours from the file (or from the VB set). A value assigned here is therefore
    ''' replaced before it is applied. The text box and value-change methods use it as it stands.
    ''' </summary>
    Public Shared Property OddColor() As System.Drawing.Color
        Get
            Return moOddColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moOddColor = Value
        End Set
    End Property

    'This Property specifies the EvenColor of Datagrid
    Private Shared moEvenColor As Color
    Public Shared Property EvenColor() As System.Drawing.Color
        Get
            Return moEvenColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moEvenColor = Value
        End Set
    End Property

    'This Property specifies the ForeColor of Datagrid
    Private Shared moForeColor As Color
    Public Shared Property ForeColor() As System.Drawing.Color
        Get
            Return moForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moForeColor = Value
        End Set
    End Property

    'This Property specifies the BackColor of Datagrid
    Private Shared moBackColor As Color
    Public Shared Property BackColor() As System.Drawing.Color
        Get
            Return moBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moBackColor = Value
        End Set
    End Property

    'This Property specifies the ForeColor of Readonly Datagrid Column
    Private Shared moReadOnlyColumnForeColor As Color
    Public Shared Property ReadOnlyColumnForeColor() As System.Drawing.Color
        Get
            Return moReadOnlyColumnForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moReadOnlyColumnForeColor = Value
        End Set
    End Property

    'This Property specifies the BackColor of Readonly Datagrid Column
    Private Shared moReadOnlyColumnBackColor As Color
    Public Shared Property ReadOnlyColumnBackColor() As System.Drawing.Color
        Get
            Return moReadOnlyColumnBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moReadOnlyColumnBackColor = Value
        End Set
    End Property

    'This Property specifies the ForeColor of Sorted DataGridColumn
    Private Shared moSortColumnHeaderColor As Color
    Public Shared Property SortColumnHeaderColor() As System.Drawing.Color
        Get
            Return moSortColumnHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moSortColumnHeaderColor = Value
        End Set
    End Property

    'This Property specifies the ForeColor of UnSorted DataGridColumn
    Private Shared moUnSortColumnHeaderColor As Color
    Public Shared Property UnSortColumnHeaderColor() As System.Drawing.Color
        Get
            Return moUnSortColumnHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moUnSortColumnHeaderColor = Value
        End Set
    End Property

    'This Property specifies the ForeColor of Textbox Control
    Private Shared moTextBoxForeColor As Color
    Public Shared Property TextBoxForeColor() As System.Drawing.Color
        Get
            Return moTextBoxForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moTextBoxForeColor = Value
        End Set
    End Property

    'This Property specifies the BackColor of TextBox Control
    Private Shared moTextBoxBackColor As Color
    Public Shared Property TextBoxBackColor() As System.Drawing.Color
        Get
            Return moTextBoxBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moTextBoxBackColor = Value
        End Set
    End Property

    'This Property specifies the ValueChange Color of(Textbox/DataGird) on ValueChange
    Private Shared moValueChangedColor As Color
    Public Shared Property ValueChangedColor() As System.Drawing.Color
        Get
            Return moValueChangedColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moValueChangedColor = Value
        End Set
    End Property

    ' This Property specifies the ChartEnums.AAChart_ActualAlevel Bar color in the AA  charts
    Private Shared moAAChart_ActualAALevelBarColor As Color
    Public Shared Property AAChart_ActualAALevelBarColor() As System.Drawing.Color
        Get
            Return moAAChart_ActualAALevelBarColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moAAChart_ActualAALevelBarColor = Value
        End Set
    End Property

    'This Property specifies the AAChart_RecommendedLevel line color in the AA charts
    Private Shared moAAChart_RecommLevelLineColor As Color
    Public Shared Property AAChart_RecommendedLevelLineColor() As System.Drawing.Color
        Get
            Return moAAChart_RecommLevelLineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moAAChart_RecommLevelLineColor = Value
        End Set
    End Property

    'This Property specifies the Default OddColor of Datagrid
    Private Shared moDefaultOddColor As Color
    Public Shared Property DefaultOddColor() As System.Drawing.Color
        Get
            Return moDefaultOddColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultOddColor = Value
        End Set
    End Property

    'This Property specifies the Default EvenColor of Datagrid
    Private Shared moDefaultEvenColor As Color
    Public Shared Property DefaultEvenColor() As System.Drawing.Color
        Get
            Return moDefaultEvenColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultEvenColor = Value
        End Set
    End Property

    'This Property specifies the Default ForeColor of Datagrid
    Private Shared moDefaultForeColor As Color
    Public Shared Property DefaultForeColor() As System.Drawing.Color
        Get
            Return moDefaultForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultForeColor = Value
        End Set
    End Property

    'This Property specifies the Default BackColor of Datagrid
    Private Shared moDefaultBackColor As Color
    Public Shared Property DefaultBackColor() As System.Drawing.Color
        Get
            Return moDefaultBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultBackColor = Value
        End Set
    End Property

    'This Property specifies the Default ForeColor of Readonly Datagrid Column
    Private Shared moDefaultReadOnlyColumnForeColor As Color
    Public Shared Property DefaultReadOnlyColumnForeColor() As System.Drawing.Color
        Get
            Return moDefaultReadOnlyColumnForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultReadOnlyColumnForeColor = Value
        End Set
    End Property

    'This Property specifies the Default BackColor of Readonly Datagrid Column
    Private Shared moDefaultReadOnlyColumnBackColor As Color
    Public Shared Property DefaultReadOnlyColumnBackColor() As System.Drawing.Color
        Get
            Return moDefaultReadOnlyColumnBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultReadOnlyColumnBackColor = Value
        End Set
    End Property

    'This Property specifies the Default ForeColor of Sorted DataGridColumn
    Private Shared moDefaultSortColumnHeaderColor As Color
    Public Shared Property DefaultSortColumnHeaderColor() As System.Drawing.Color
        Get
            Return moDefaultSortColumnHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultSortColumnHeaderColor = Value
        End Set
    End Property

    'This Property specifies the Default ForeColor of UnSorted DataGridColumn
    Private Shared moDefaultUnSortColumnHeaderColor As Color
    Public Shared Property DefaultUnSortColumnHeaderColor() As System.Drawing.Color
        Get
            Return moDefaultUnSortColumnHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultUnSortColumnHeaderColor = Value
        End Set
    End Property

    'This Property specifies the Default ForeColor of TextBox Control
    Private Shared moDefaultTextBoxForeColor As Color
    Public Shared Property DefaultTextBoxForeColor() As System.Drawing.Color
        Get
            Return moDefaultTextBoxForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultTextBoxForeColor = Value
        End Set
    End Property

    'This Property specifies the Default BackColor of TextBox Control
    Private Shared moDefaultTextBoxBackColor As Color
    Public Shared Property DefaultTextBoxBackColor() As System.Drawing.Color
        Get
            Return moDefaultTextBoxBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultTextBoxBackColor = Value
        End Set
    End Property

    'This Property specifies the Default ValueChange Color of(Textbox/DataGird) on ValueChange
    Private Shared moDefaultValueChangedColor As Color
    Public Shared Property DefaultValueChangedColor() As System.Drawing.Color
        Get
            Return moDefaultValueChangedColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultValueChangedColor = Value
        End Set
    End Property

    'This property specifies the Default AAChart_ActualAALevelBarColor
    Private Shared moDefaultAAChart_ActualAALevelBarColor As Color
    Public Shared Property DefaultAAChart_ActualAALevelBarColor() As System.Drawing.Color
        Get
            Return moDefaultAAChart_ActualAALevelBarColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultAAChart_ActualAALevelBarColor = Value
        End Set
    End Property

    'This property specifies the Default AAChart_RecommendedLevelLineColor 
    Private Shared moDefaultAAChart_RecommLevelLineColor As Color
    Public Shared Property DefaultAAChart_RecommendedLevelLineColor() As System.Drawing.Color
        Get
            Return moDefaultAAChart_RecommLevelLineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            moDefaultAAChart_RecommLevelLineColor = Value
        End Set
    End Property

    Private Shared moDefault_DifferenceCOlor As Color

    ''' <summary>
    ''' This is per instance, unlike the colours. New sets it to OnTop and ShowColorEditor passes it
    ''' to the editor.
    ''' </summary>
    Public WriteOnly Property ButtonPosition() As SetButtonsPosition
        Set(ByVal Value As SetButtonsPosition)
            muButtonsPosition = Value
        End Set
    End Property

    Private muButtonsPosition As SetButtonsPosition


    'This property contain the flag to set the color of the application as vb6 application
    Private Shared mbSetColorsForVbApplication As Boolean = False
    ''' <summary>
    ''' The backing field is Shared, so setting this on any instance changes what the shared
    ''' GetColorSettings loads for all callers.
    ''' </summary>
    Public Property SetColorsForVbApplication() As Boolean
        Get
            Return mbSetColorsForVbApplication
        End Get
        Set(ByVal Value As Boolean)
            mbSetColorsForVbApplication = Value
        End Set
    End Property

#End Region

#Region "Private Variables"
    ' The Configuration instance we use to save user settings
    Private Shared moConfig As System.Configuration.Configuration

    'these four array will store the key values as saved in configuration file,,
    Private Shared msDefaultColorKey() As String = {msDefaultOddColor, msDefaultEvenColor, msDefaultForeColor, msDefaultBackColor, msDefaultReadOnlyColumnForeColor, msDefaultReadOnlyColumnBackColor, msDefaultSortColumnHeaderColor, msDefaultUnSortColumnHeaderColor, msDefaultTextBoxForeColor, msDefaultTextBoxBackColor, msDefaultValueChangedColor, msDefaultAAChart_ActualAALevelBarColor, msDefaultAAChart_RecommLevelLineColor, msDefault_DifferenceColor}
    ''' <summary>
    ''' Position k here, in msDefaultColorKey, in both colour arrays and in the seed list of
    ''' GetColorSettings must name the same setting as the miIndex constant with value k. A new
    ''' colour has to go at the same position in all of them.
    ''' </summary>
    Private Shared msColorKey() As String = {msOddColor, msEvenColor, msForeColor, msBackColor, msReadOnlyColumnForeColor, msReadOnlyColumnBackColor, msSortColumnHeaderColor, msUnSortColumnHeaderColor, msTextBoxForeColor, msTextBoxBackColor, msValueChangedColor, msAAChart_ActualAALevelBarColor, msAAChart_RecommLevelLineColor, msDifferenceColor}

    'This variable store the total no of colors changed by editor both by color and name
    Private Shared miTotalColor = msDefaultColorKey.Length

    ' This is used to store whether a specific color is visible in the colors editor or not
    Private Shared mbVisibleColors(miTotalColor) As Boolean

    'This is used to check wheather a specific color is changed from its default color
    Private Shared miSetColor(miTotalColor) As Integer

#Region "Constant for Default Color Setting keys in Configuartion File"
    Private Const msDefaultOddColor As String = "DefaultOddColor"
    Private Const msDefaultEvenColor As String = "DefaultEvenColor"
    Private Const msDefaultForeColor As String = "DefaultForeColor"
    Private Const msDefaultBackColor As String = "DefaultBackColor"
    Private Const msDefaultReadOnlyColumnForeColor As String = "DefaultReadOnlyColumnForeColor"
    Private Const msDefaultReadOnlyColumnBackColor As String = "DefaultReadOnlyColumnBackColor"
    Private Const msDefaultSortColumnHeaderColor As String = "DefaultSortColumnHeaderColor"
    Private Const msDefaultUnSortColumnHeaderColor As String = "DefaultUnSortColumnHeaderColor"
    Private Const msDefaultTextBoxForeColor As String = "DefaultTextBoxForeColor"
    Private Const msDefaultTextBoxBackColor As String = "DefaultTextBoxBackColor"
    Private Const msDefaultValueChangedColor As String = "DefaultValueChangedColor"
    Private Const msDefaultAAChart_ActualAALevelBarColor As String = "DefaultAAChart_ActualAALevelBarColor"
    Private Const msDefaultAAChart_RecommLevelLineColor As String = "DefaultAAChart_RecommLevelLineColor"
    Private Const msDefault_DifferenceColor As String = "Default_DifferenceColor"
#End Region

#Region "COnstant for Color Setting keys in Configuartion File"
    Private Const msOddColor As String = "OddColor"
    Private Const msEvenColor As String = "EvenColor"
    Private Const msForeColor As String = "ForeColor"
    Private Const msBackColor As String = "BackColor"
    Private Const msReadOnlyColumnForeColor As String = "ReadOnlyColumnForeColor"
    Private Const msReadOnlyColumnBackColor As String = "ReadOnlyColumnBackColor"
    Private Const msSortColumnHeaderColor As String = "SortColumnHeaderColor"
    Private Const msUnSortColumnHeaderColor As String = "UnSortColumnHeaderColor"
    Private Const msTextBoxForeColor As String = "TextBoxForeColor"
    Private Const msTextBoxBackColor As String = "TextBoxBackColor"
    Private Const msValueChangedColor As String = "ValueChangedColor"
    Private Const msAAChart_ActualAALevelBarColor As String = "AAChart_ActualAALevelBarColor"
    Private Const msAAChart_RecommLevelLineColor As String = "AAChart_RecommLevelLineColor"
    Private Const msDifferenceColor As String = "DifferenceColor"

#End Region

    'These color indexes specify the underlying real settings in the program
    'When adding new elements to the arrays you must make ensure at which index(eg. miIndexNewColor) 
    'you add the setting name and default value.

    Private Const miIndexOddColor As Integer = 0
    Private Const miIndexEvenColor As Integer = 1
    Private Const miIndexForeColor As Integer = 2
    Private Const miIndexBackColor As Integer = 3
    Private Const miIndexReadOnlyColumnForeColor As Integer = 4
    Private Const miIndexReadOnlyColumnBackColor As Integer = 5
    Private Const miIndexSortColumnHeaderColor As Integer = 6
    Private Const miIndexUnSortColumnHeaderColor As Integer = 7
    Private Const miIndexTextBoxForeColor As Integer = 8
    Private Const miIndexTextBoxBackColor As Integer = 9
    Private Const miIndexValueChangedColor As Integer = 10
    Private Const miIndexAAChart_ActualAALevelBarColor As Integer = 11
    Private Const miIndexAAChart_RecommLevelLineColor As Integer = 12
    Private Const miIndex_DifferenceColor As Integer = 13

    'this flag tells default Invisible Colors
    Private Shared mbDefaultInVisible(miTotalColor) As Boolean
    ''' <summary>
    ''' These flag arrays are sized by miTotalColor (14), which is an upper bound, so indexes 0 to
    ''' 14 are valid. miTotalColor must stay declared above every array sized by it, because shared
    ''' fields initialise in declaration order.
    ''' </summary>
    Private Shared mbSetVisible(miTotalColor) As Boolean

    'Colors used when the colors are set as for a vb6 application
    Private Shared moOddColor_VB As Color = Color.White
    Private Shared moEvenColor_VB As Color = Color.Beige
    Private Shared moBackColor_VB As Color = Color.RoyalBlue
    Private Shared moForeColor_VB As Color = Color.White
    Private Shared moUnsortedColumnHeaderColor_VB As Color = Color.White
    Private Shared moSortedColumnHeaderColor_VB As Color = Color.Beige
    Private Shared moReadOnlyColumnForeColor_VB As Color = Color.LightYellow
    Private Shared moReadOnlyColumnBackColor_VB As Color = Color.Black

    Private Shared moException As New cException
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Returns True once colours are loaded. It returns False when the configuration cannot be
    ''' opened, or when a stored value makes CInt throw; the grid Apply methods then change nothing.
    ''' </summary>
    Public Shared Function GetColorSettings() As Boolean
        Dim blnCompleted As Boolean

        Dim poColorSettingsCollection As KeyValueConfigurationCollection

        ' These are seed ARGB values, one per colour position, used for both the default and the
        ' actual key when that key is missing. On first run the two sets therefore start equal,
        ' and 28 keys are written. Keys already present in the file keep their stored values.
        Dim aiSeedColors() As Integer = {-1, -1053218, _
                        -1, -13538619, _
                        -16777216, -52, _
                        -1, -1053218, _
                        -16777216, -1, _
                        -65536, -16776961, -8586240, _
                        -16776961}

        Dim liCount As Integer
        Dim liTempVar As Integer
        Dim lsSortedKeyCopy() As String
        Dim liIndexInConfigFile As Integer

        Try
            blnCompleted = False

            ' In VB mode the file is not opened at all.
            If Not mbSetColorsForVbApplication Then
                ' ConfigurationUserLevel.None opens the application's own .exe.config, not a
                ' per-user file, so every user of the installation shares these keys.
                moConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

                If Not moConfig Is Nothing Then
                    poColorSettingsCollection = moConfig.AppSettings.Settings
                    liTempVar = poColorSettingsCollection.AllKeys.Length

                    lsSortedKeyCopy = poColorSettingsCollection.AllKeys
                    ' Array.BinarySearch needs ascending order under the same comparer, so the key
                    ' list is sorted before any lookup.
                    Array.Sort(lsSortedKeyCopy)

                    'Add Default Color Setting Key In Configuration File
                    'to store defualt value for each colorsetting by user
                    For liCount = 0 To miTotalColor - 1
                        ' The lookup uses the key list from before this method added anything.
                        ' That works because no default key name equals an actual key name.
                        liIndexInConfigFile = Array.BinarySearch(lsSortedKeyCopy, msDefaultColorKey(liCount))
                        If liIndexInConfigFile < 0 Then
                            poColorSettingsCollection.Add(msDefaultColorKey(liCount), CStr(aiSeedColors(liCount)))
                        End If
                    Next

                    'Add ColorSetting Key In Configuration File
                    'to store Actual color selection by user
                    For liCount = 0 To miTotalColor - 1
                        liIndexInConfigFile = Array.BinarySearch(lsSortedKeyCopy, msColorKey(liCount))
                        If liIndexInConfigFile < 0 Then
                            poColorSettingsCollection.Add(msColorKey(liCount), CStr(aiSeedColors(liCount)))
                        End If
                    Next

                    ' Saved only when a key was added: under Mono an unchanged Save, after an earlier
                    ' save in the process, writes the config without its appSettings.
                    If poColorSettingsCollection.AllKeys.Length > liTempVar Then moConfig.Save()

                    ' The keys are reread and re-sorted because the loops above may have added
                    ' keys that the earlier sorted list does not contain.
                    liTempVar = poColorSettingsCollection.AllKeys.Length
                    lsSortedKeyCopy = poColorSettingsCollection.AllKeys  'Assign the Settingkeys to sortedStringArray
                    Array.Sort(lsSortedKeyCopy)

                    'Assign The Default Color Key Values To moColorDefault  Array 
                    For liCount = 0 To miTotalColor - 1
                        liIndexInConfigFile = Array.BinarySearch(lsSortedKeyCopy, msDefaultColorKey(liCount))
                        If liIndexInConfigFile >= 0 Then
                            ' A value that is not an integer makes CInt throw. The rest of the
                            ' load is skipped, the function returns False, and the arrays keep
                            ' whatever was filled so far.
                            moDefaultColor(liCount) = Color.FromArgb(CInt(poColorSettingsCollection.Item(lsSortedKeyCopy(liIndexInConfigFile)).Value))
                        End If
                    Next

                    'Assign the ColorKey Values to mocolor Array
                    For liCount = 0 To miTotalColor - 1
                        liIndexInConfigFile = Array.BinarySearch(lsSortedKeyCopy, msColorKey(liCount))
                        If liIndexInConfigFile >= 0 Then
                            moColor(liCount) = Color.FromArgb(CInt(poColorSettingsCollection.Item(lsSortedKeyCopy(liIndexInConfigFile)).Value))
                        End If
                    Next

                    ' The named fields are refreshed from the arrays, so after this call the named
                    ' properties and the arrays agree.
                    moDefaultOddColor = moDefaultColor(miIndexOddColor)
                    moDefaultEvenColor = moDefaultColor(miIndexEvenColor)
                    moDefaultForeColor = moDefaultColor(miIndexForeColor)
                    moDefaultBackColor = moDefaultColor(miIndexBackColor)
                    moDefaultReadOnlyColumnForeColor = moDefaultColor(miIndexReadOnlyColumnForeColor)
                    moDefaultReadOnlyColumnBackColor = moDefaultColor(miIndexReadOnlyColumnBackColor)
                    moDefaultSortColumnHeaderColor = moDefaultColor(miIndexSortColumnHeaderColor)
                    moDefaultUnSortColumnHeaderColor = moDefaultColor(miIndexUnSortColumnHeaderColor)
                    moDefaultTextBoxForeColor = moDefaultColor(miIndexTextBoxForeColor)
                    moDefaultTextBoxBackColor = moDefaultColor(miIndexTextBoxBackColor)
                    moDefaultValueChangedColor = moDefaultColor(miIndexValueChangedColor)
                    moDefaultAAChart_ActualAALevelBarColor = moDefaultColor(miIndexAAChart_ActualAALevelBarColor)
                    moDefaultAAChart_RecommLevelLineColor = moDefaultColor(miIndexAAChart_RecommLevelLineColor)
                    moDefault_DifferenceCOlor = moDefaultColor(miIndex_DifferenceColor)

                    moOddColor = moColor(miIndexOddColor)
                    moEvenColor = moColor(miIndexEvenColor)
                    moForeColor = moColor(miIndexForeColor)
                    moBackColor = moColor(miIndexBackColor)
                    moReadOnlyColumnForeColor = moColor(miIndexReadOnlyColumnForeColor)
                    moReadOnlyColumnBackColor = moColor(miIndexReadOnlyColumnBackColor)
                    moSortColumnHeaderColor = moColor(miIndexSortColumnHeaderColor)
                    moUnSortColumnHeaderColor = moColor(miIndexUnSortColumnHeaderColor)
                    moTextBoxForeColor = moColor(miIndexTextBoxForeColor)
                    moTextBoxBackColor = moColor(miIndexTextBoxBackColor)
                    moValueChangedColor = moColor(miIndexValueChangedColor)
                    moAAChart_ActualAALevelBarColor = moColor(miIndexAAChart_ActualAALevelBarColor)
                    moAAChart_RecommLevelLineColor = moColor(miIndexAAChart_RecommLevelLineColor)
                    moDifferenceColor = moColor(miIndex_DifferenceColor)

                    moConfig = Nothing
                    blnCompleted = True
                    GetColorSettings = blnCompleted
                    poColorSettingsCollection = Nothing
                End If
            Else

                ' Only these eight colours are replaced in VB mode. The text box, value-changed,
                ' chart and difference colours, and all defaults, keep whatever was loaded before.
                moOddColor = moOddColor_VB
                moEvenColor = moEvenColor_VB
                moReadOnlyColumnForeColor = moReadOnlyColumnForeColor_VB
                moReadOnlyColumnBackColor = moReadOnlyColumnBackColor_VB
                moForeColor = moForeColor_VB
                moBackColor = moBackColor_VB
                moSortColumnHeaderColor = moSortedColumnHeaderColor_VB
                moUnSortColumnHeaderColor = moUnsortedColumnHeaderColor_VB

                GetColorSettings = True
                Exit Function
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites only the fourteen actual colour keys, taking their values from SetColors. Default
    ''' keys are never touched. Returns False, without saving, when the file is read-only or cannot
    ''' be opened.
    ''' </summary>
    Public Shared Function SaveColorSettings() As Boolean
        Dim liRows As Integer

        Dim blnCompleted As Boolean
        Dim loSetting As System.Configuration.KeyValueConfigurationCollection
        Dim liConfigTotal As Integer
        Dim lsConfigSettingsName() As String
        Dim liArrayIndex As Integer
        Dim liIndex As Integer = 1  ' start index for miSetColor
        Dim lsDir As String

        Try
            blnCompleted = False

            ' Open the file which we'll save to the same directory 
            moConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)

            If Not moConfig Is Nothing Then
                ' Check whether file is not read-only
                lsDir = moConfig.FilePath
                ' A missing file skips the read-only check; Save will then create it.
                If File.Exists(lsDir) Then
                    If (File.GetAttributes(lsDir) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                        MsgBox(GetLangString(47) & " " & lsDir & " " & GetLangString(49) & vbCrLf & GetLangString(46) & " " & GetLangString(48), MsgBoxStyle.Information, GetLangString(23))
                        Exit Function
                    End If
                End If

                ' Get all configuration settings
                loSetting = moConfig.AppSettings.Settings
                '' Delete all application settings which starts with color
                liConfigTotal = loSetting.AllKeys.Length
                lsConfigSettingsName = loSetting.AllKeys
                Array.Sort(lsConfigSettingsName)

                ' Every actual colour key is removed first, so the add loop below writes all
                ' fourteen afresh, whatever the file held.
                For liRows = 0 To (miTotalColor - 1)
                    liArrayIndex = Array.BinarySearch(lsConfigSettingsName, msColorKey(liRows))
                    If liArrayIndex >= 0 Then
                        loSetting.Remove(lsConfigSettingsName(liArrayIndex))
                    End If
                Next

                liConfigTotal = loSetting.AllKeys.Length
                lsConfigSettingsName = loSetting.AllKeys
                Array.Sort(lsConfigSettingsName)

                ' Loop through all values and save to settings file

                For liRows = 0 To (miTotalColor - 1)
                    liArrayIndex = Array.BinarySearch(lsConfigSettingsName, msColorKey(liRows))
                    If liArrayIndex < 0 Then
                        ' liIndex runs one ahead of liRows. Row 0 (OddColor) stores SetColors(1),
                        ' and row 13 (DifferenceColor) stores SetColors(14).
                        loSetting.Add(msColorKey(liRows), CStr(miSetColor(liIndex)))
                    End If
                    liIndex = liIndex + 1
                Next

                loSetting = Nothing
                moConfig.Save()
                moConfig = Nothing

                blnCompleted = True
            Else
                blnCompleted = False
            End If

            SaveColorSettings = blnCompleted
            Exit Function

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' show the Colors  editor so that the user can manage the colors and store the same
    ''' in the config file for indefinitely reuse. 
    ''' </summary>
    Public Sub ShowColorEditor()
        Dim frm As frmColorSettings  ' Object variable	
        Dim i As Integer

        ' DifferenceColor is put into the default-invisible group, so the editor shows it only
        ' when SetColorToVisible is True for it.
        Try

            ' The Changes we are doing for Setting changes of UTILCallX In UTILCallDll started
            DefaultInVisibleColors(EnumColorSettings.DifferenceColor) = True
            ' The Changes we are doing for setting changes of UTILCallX In UTILCallDll ended

            'This for loop copy the Default Visibility of Colors name 
            'into actual visibility array after checking that wheather these colors are visible or not through API
            For i = 1 To miTotalColor
                ' In effect, a setting flagged default-invisible gets visibility equal to
                ' SetColorToVisible. Other settings keep the value from New or
                ' VisibleStatusForColors.
                If mbDefaultInVisible(i) And mbSetVisible(i) Then
                    ' That means a setting whose default status is invisible is hidden.
                    ' visibility cannot be set by user even via the config file.
                    mbVisibleColors(i) = True
                ElseIf (mbDefaultInVisible(i) And (mbSetVisible(i) = False)) Then
                    ' That means a setting whose invisibility is not bypassed 
                    ' via the config file: visibility cannot be set by user even via the config file.
                    mbVisibleColors(i) = False
                End If
            Next

            frm = New frmColorSettings
            frm.ShowInTaskbar = False
            frm.ButtonPosition = Me.muButtonsPosition

            ' With no icon form supplied, the editor is given itself as the icon source.
            If (moFormIcon Is Nothing) = False Then
                'sets the image of the formicon to as specified by the user
                frm.FormIcon = moFormIcon
            Else
                'sets the image of the formicon to as specified by the user to as specified by form
                frm.FormIcon = frm
            End If

            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' COM needs this public parameterless constructor. Because the flags are Shared, each new
    ''' instance resets visibility for all instances.
    ''' </summary>
    Public Sub New()
        Dim i As Integer

        For i = 0 To miTotalColor - 1
            mbVisibleColors(i) = True
            ' DifferenceColor starts hidden in the editor.
            If i = miIndex_DifferenceColor Then
                mbVisibleColors(i) = False
            End If
        Next

        Me.muButtonsPosition = SetButtonsPosition.OnTop
    End Sub

    ''' <summary>
    ''' Odd colour goes to ordinary rows, even colour to alternating rows. The BackColor and
    ''' ForeColor settings drive the selection colours, not ordinary cells. Every header gets the
    ''' unsorted colour; call ApplyColorSettings_AfterSortingColumn to mark the sorted one.
    ''' </summary>
    Public Sub ApplyColorSetting_ForGrid(ByVal grd As DataGridView)
        Dim liCol As Integer

        Try
            If GetColorSettings() = True Then
                With grd
                    ' With header visual styles on, the grid ignores header cell BackColor, so
                    ' this must be False before the header colours can show.
                    .EnableHeadersVisualStyles = False
                    .DefaultCellStyle.BackColor = moOddColor
                    .AlternatingRowsDefaultCellStyle.BackColor = moEvenColor
                    .DefaultCellStyle.SelectionBackColor = moBackColor
                    .DefaultCellStyle.SelectionForeColor = moForeColor

                    For liCol = 0 To grd.Columns.Count - 1
                        .Columns(liCol).HeaderCell.Style.BackColor = moUnSortColumnHeaderColor
                    Next
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the even colour on chosen rows instead of using AlternatingRowsDefaultCellStyle. An
    ''' iColorRow of zero makes Mod throw. Any exception stops
    ''' the loop and goes to HandleException, leaving later rows unchanged.
    ''' </summary>
    Public Sub ApplyColorSetting_ForGrid(ByVal grd As DataGridView, ByVal iColorRow As Integer)
        Dim liCol As Integer
        Dim liCount As Integer
        Dim liRowIndex As Integer

        Try
            If GetColorSettings() = True Then
                liCount = 0

                With grd
                    .EnableHeadersVisualStyles = False
                    .DefaultCellStyle.BackColor = moOddColor
                    .DefaultCellStyle.SelectionBackColor = moBackColor
                    .DefaultCellStyle.SelectionForeColor = moForeColor

                    ' This visits every index: 0, 1, 2 and so on.
                    For liRowIndex = 0 To .Rows.Count - 1
                        For liCol = 0 To .Columns.Count - 1
                            ' With iColorRow = 2, indexes 0, 2, 4 pass the test and rows 1, 3, 5
                            ' get the even colour. With iColorRow = 3, indexes 0, 3, 6 pass,
                            ' so rows 2, 5, 8 are painted.
                            If (liRowIndex Mod iColorRow) = 0 AndAlso liRowIndex + (iColorRow - 1) < .Rows.Count Then
                                .Rows(liRowIndex + (iColorRow - 1)).DefaultCellStyle.BackColor = moEvenColor
                            Else
                            End If
                            .Columns(liCol).HeaderCell.Style.BackColor = moUnSortColumnHeaderColor
                        Next
                        liCount = liCount + 1
                    Next
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only columns whose ReadOnly is True are coloured; other columns are left as they are.
    ''' </summary>
    Public Sub ApplyColorSettings_ForReadOnlyColumn(ByVal grd As DataGridView)
        Dim liIndex As Integer
        Dim liRowIndex As Integer

        Try
            If GetColorSettings() = True Then
                With grd
                    For liIndex = 0 To .Columns.Count - 1
                        If .Columns(liIndex).ReadOnly Then
                            For liRowIndex = 0 To .RowCount - 1
                                ' A cell's own style outranks the alternating-row style, which in
                                ' turn outranks the column default. This per-cell loop is what
                                ' makes existing alternate rows show the read-only back colour.
                                .Rows(liRowIndex).Cells(liIndex).Style.BackColor = moReadOnlyColumnBackColor
                            Next
                            ' Rows added later pick up these column defaults, except where an
                            ' alternating-row back colour outranks them.
                            .Columns(liIndex).DefaultCellStyle.ForeColor = moReadOnlyColumnForeColor
                            .Columns(liIndex).DefaultCellStyle.BackColor = moReadOnlyColumnBackColor
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An index outside the column range, such as -1, leaves every header in the unsorted colour.
    ''' </summary>
    Public Sub ApplyColorSettings_AfterSortingColumn(ByVal grd As DataGridView, ByVal iCurrentColHeaderIndex As Integer)
        Dim liCol As Integer

        Try
            If GetColorSettings() = True Then
                With grd
                    .EnableHeadersVisualStyles = False

                    For liCol = 0 To .Columns.Count - 1
                        If liCol = iCurrentColHeaderIndex Then
                            .Columns(iCurrentColHeaderIndex).HeaderCell.Style.BackColor = moSortColumnHeaderColor
                        Else
                            .Columns(liCol).HeaderCell.Style.BackColor = moUnSortColumnHeaderColor
                        End If
                    Next
                End With
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


#End Region

#Region "Private Methods"

    ''' <summary>
    ''' This does not call GetColorSettings, so it applies whatever colours are currently loaded.
    ''' Call it after a load.
    ''' </summary>
    Public Sub ApplyColor_ForTextBoxes(ByVal Container As Control)
        Dim Target As Control

        Try
            For Each Target In Container.Controls
                ' TypeOf also matches classes derived from TextBox. RichTextBox and MaskedTextBox
                ' derive from TextBoxBase, so they are skipped.
                If (TypeOf Target Is TextBox) Then
                    Target.ForeColor = moTextBoxForeColor
                    Target.BackColor = moTextBoxBackColor
                End If

                'If the Target control has controls of its own then recursively process them
                If Target.Controls.Count <> 0 Then
                    ' Nested containers are handled by recursion, so text boxes inside panels and
                    ' group boxes are reached too.
                    Call ApplyColor_ForTextBoxes(Target)
                End If
            Next Target
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub ValueChangeColor(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' sender is used late-bound, so any control wired to this handler gets the
            ' value-changed fore colour.
            sender.ForeColor = moValueChangedColor
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' TextChanged also fires when code assigns Text, so attach this after the form has been
    ''' filled, or loaded values will show as changed. Each call adds another handler, and the
    ''' handler keeps this instance alive as long as the text box lives.
    ''' </summary>
    Public Sub ApplyColor_ForValueChange(ByVal Container As Control)
        Dim Target As Control
        Dim ValueChangehEvt As System.EventHandler = New System.EventHandler(AddressOf ValueChangeColor)

        Try
            For Each Target In Container.Controls
                If (TypeOf Target Is TextBox) Then
                    AddHandler Target.TextChanged, ValueChangehEvt
                End If

                'If the Target control has controls of its own then recursively process them
                If Target.Controls.Count <> 0 Then
                    Call ApplyColor_ForValueChange(Target)
                End If
            Next Target
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the loaded value-changed colour without reloading. With no current cell, the
    ''' NullReferenceException goes to HandleException.
    ''' </summary>
    Public Sub ApplyColor_ForGridCellValueChange(ByVal grd As DataGridView)
        Try
            ' Setting the cell's own style keeps the colour on that cell after the current cell
            ' moves.
            grd.CurrentCell.Style.ForeColor = moValueChangedColor
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

End Class
