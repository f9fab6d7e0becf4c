Imports System.Configuration
Imports System.IO
''' <summary>
''' Report header/footer settings edited by frmReportSetup. The values live in the appSettings of
''' the application's .exe.config under the ReportSetup* keys, as cColorSetting keeps the colours.
''' </summary>
Public Class cReportSetup

    Private Const msKEYPREFIX As String = "ReportSetup"
    Private Shared moException As New cException
    Private Shared moVisibleOptions As New Dictionary(Of EnumReportSetupOptions, Boolean)
    Private Shared moVisibleAlignOptions As New Dictionary(Of Alignments, Boolean)

    Public Shared Property Caption As String = ""
    Public Shared Property UserName As String = ""
    Public Shared Property HeaderInfo As String = ""
    Public Shared Property CustomerLogoFilePath As String = ""
    Public Shared Property CustomerLogoAlignment As Alignments = Alignments.LeftAlign
    Public Shared Property HeaderFont As Font
    Public Shared Property DetailFont As Font
    Public Shared Property HeaderFontColor As Color
    Public Shared Property DetailFontColor As Color
    Public Shared Property DisplayPageNo As Boolean
    Public Shared Property DisplayDate As Boolean
    Public Shared Property FormIcon As Form
    Public Shared Property ErrorMsg As String = ""

    ''' <summary>
    ''' An option that was never set is shown.
    ''' </summary>
    Public Shared Property VisibleReportSetupOptions(ByVal eOption As EnumReportSetupOptions) As Boolean
        Get
            Return Not moVisibleOptions.ContainsKey(eOption) OrElse moVisibleOptions(eOption)
        End Get
        Set(ByVal value As Boolean)
            moVisibleOptions(eOption) = value
        End Set
    End Property

    Public Shared Property VisibleCustomerLogoAlignOptions(ByVal eAlign As Alignments) As Boolean
        Get
            Return Not moVisibleAlignOptions.ContainsKey(eAlign) OrElse moVisibleAlignOptions(eAlign)
        End Get
        Set(ByVal value As Boolean)
            moVisibleAlignOptions(eAlign) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the stored settings; keys not yet in the file leave the current values.
    ''' </summary>
    Public Shared Function GetReportSettings() As Boolean
        Dim oSettings As KeyValueConfigurationCollection
        Dim oFontConverter As New FontConverter
        Try
            ' ConfigurationUserLevel.None opens the configuration file of the running executable,
            ' the same file that SaveReportSetup writes to.
            oSettings = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings
            ' The UserName key acts as a marker that settings have been saved. If another
            ' ReportSetup key is missing, that lookup returns Nothing and reading its Value
            ' throws. The Catch then returns False, and the properties already assigned keep their
            ' new values.
            If oSettings(msKEYPREFIX & "UserName") Is Nothing Then Return True
            UserName = oSettings(msKEYPREFIX & "UserName").Value
            HeaderInfo = oSettings(msKEYPREFIX & "HeaderInfo").Value
            CustomerLogoFilePath = oSettings(msKEYPREFIX & "CustomerLogoFilePath").Value
            ' The stored integer is converted back into the enum. Text that is not a number throws
            ' and is handled in the Catch.
            CustomerLogoAlignment = CInt(oSettings(msKEYPREFIX & "CustomerLogoAlignment").Value)
            ' An empty string means no font was saved, so the current font is kept.
            ' SaveReportSetup writes an empty string when the font is Nothing, so a missing font
            ' survives a save and load.
            If oSettings(msKEYPREFIX & "HeaderFont").Value <> "" Then HeaderFont = oFontConverter.ConvertFromInvariantString(oSettings(msKEYPREFIX & "HeaderFont").Value)
            If oSettings(msKEYPREFIX & "DetailFont").Value <> "" Then DetailFont = oFontConverter.ConvertFromInvariantString(oSettings(msKEYPREFIX & "DetailFont").Value)
            ' The colour is parsed back from its signed ARGB integer. Example: "-65536" gives
            ' opaque red. This reverses the ToArgb call in SaveReportSetup.
            HeaderFontColor = Color.FromArgb(CInt(oSettings(msKEYPREFIX & "HeaderFontColor").Value))
            DetailFontColor = Color.FromArgb(CInt(oSettings(msKEYPREFIX & "DetailFontColor").Value))
            ' CBool accepts the "True" or "False" text written by Boolean.ToString in
            ' SaveReportSetup.
            DisplayPageNo = CBool(oSettings(msKEYPREFIX & "DisplayPageNo").Value)
            DisplayDate = CBool(oSettings(msKEYPREFIX & "DisplayDate").Value)
            Return True
        Catch ex As Exception
            ErrorMsg = ex.Message
            moException.HandleException(ex)
            Return False
        End Try
    End Function

    Public Shared Function SaveReportSetup() As Boolean
        Dim oConfig As System.Configuration.Configuration
        Dim oFontConverter As New FontConverter
        ' All values are converted before the file is opened. If a conversion fails, nothing is
        ' written.
        Dim oValues As New Dictionary(Of String, String)
        Try
            oValues.Add("UserName", UserName)
            oValues.Add("HeaderInfo", HeaderInfo)
            oValues.Add("CustomerLogoFilePath", CustomerLogoFilePath)
            oValues.Add("CustomerLogoAlignment", CInt(CustomerLogoAlignment).ToString)
            ' Fonts use the invariant-culture converter in both directions, so stored text reads
            ' back the same under any regional settings.
            oValues.Add("HeaderFont", If(HeaderFont Is Nothing, "", oFontConverter.ConvertToInvariantString(HeaderFont)))
            oValues.Add("DetailFont", If(DetailFont Is Nothing, "", oFontConverter.ConvertToInvariantString(DetailFont)))
            oValues.Add("HeaderFontColor", HeaderFontColor.ToArgb.ToString)
            oValues.Add("DetailFontColor", DetailFontColor.ToArgb.ToString)
            oValues.Add("DisplayPageNo", DisplayPageNo.ToString)
            oValues.Add("DisplayDate", DisplayDate.ToString)

            oConfig = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            For Each sKey As String In oValues.Keys
                ' Removing the key first means each key ends up holding only the new value,
                ' whether or not it already existed.
                oConfig.AppSettings.Settings.Remove(msKEYPREFIX & sKey)
                oConfig.AppSettings.Settings.Add(msKEYPREFIX & sKey, oValues(sKey))
            Next
            ' The whole file is saved in one call. If the file cannot be written, the Catch sets
            ' ErrorMsg and returns False.
            oConfig.Save()
            Return True
        Catch ex As Exception
            ErrorMsg = ex.Message
            moException.HandleException(ex)
            Return False
        End Try
    End Function

    Public Shared Function CheckFileExists(ByVal sFileName As String) As Boolean
        ' File.Exists returns False rather than throwing for an empty path or one that cannot be
        ' accessed.
        Return File.Exists(sFileName)
    End Function

End Class
