' Serves as the application's startup module. It holds the global settings and constants the rest
' of the program reads, along with the Sub Main entry point. main first checks that no other copy
' is running and rotates the log file. It then loads the language, picks and opens the database
' (showing a settings form when needed), and sets up the report database. After that it loops: it
' runs a long chain of database update steps, then shows the company, login and main screens,
' until gbExitApplication is set. BackupMaster relies on LanriVex.cInit.Database having been set
' up by that startup sequence, so it is called only after the update chain succeeds. ShowDBModify
' translates a PriroZo.cDatabase description into the settings DBModifyNet.cModifyDatabase expects
' and starts its modification run.
Imports System.IO
Imports System.Data.OleDb
Imports ElsaNix
Imports PriroZo.mCommonGlobals
Imports LanriVex
Imports System.Management

Partial Public Module mGlobal
#Region "JALNENEX Global Declaration for Dll"

    Private msMasterDatabaseName As String = "\Database\SAMPLE Master Feedbank.jalnenex_mfb"
    ''' <summary>
    ''' main appends this to Application.StartupPath, so the leading backslash is required to get a
    ''' valid path. The result becomes cInit.DefaultUserFeedbankPath.
    ''' </summary>
    Private msUserDatabaseName As String = "\Database\SAMPLE Feedbank.jalnenex_feedbank"

    ''' <summary>
    ''' Controls the main loop in main. Inside this module it is set to True only when a startup
    ''' update step fails. Because it is Friend, other code in the assembly can also set it to end
    ''' the loop.
    ''' </summary>
    Friend gbExitApplication As Boolean = False
    Friend goUSerLog As cUserLog = Nothing
    Private msSSIReport_MasterMDB As String = "\Database\JALNENEXReportSetup_Master.mdb"
    Private Const msSSIReport_ClientMDB As String = "\Database\JALNENEXReportSetup.mdb"
    Private Const miMinHeight As Integer = 370
    Private Const miMinWidth As Integer = 730
    Friend gsPermissions() As String
    Friend Const gsKey_LoggedInUser As String = "AppUserId"
    Friend gsDBVersion As String = ""
    'for new Master Feedbank 
    Friend gsMasterFeedbankPassword As String = "<MASTER_FEEDBANK_PASSWORD>"
    'for Feedbank Library Master
    Friend gsLibraryFeedbankPassword As String = "<LIBRARY_FEEDBANK_PASSWORD>"
    Private moGlobalGen As New PriroZo.cGlobalGen
    ''' <summary>
    ''' Shared handler for both Catch blocks in this module. Exceptions are passed to
    ''' HandleException and are not rethrown.
    ''' </summary>
    Private moException As New PriroZo.cException

    'matrix performance
    Friend gDataTable_NutrientMaxLimits As DataTable = Nothing
    Friend CompanyID As String = ""


#End Region

#Region "JALNENEX Global Declaration for Sub Programs"
    Public Const gsProgramId As String = "AMTSAPP"
    'sentinel manager 
    Public Const gsDLLProgramId As String = "AMTSDLL"

#End Region
    ''' <summary>
    ''' This is copied into LanriVex.mGlobal.gnFeedbankVersion at startup, so the library sees a
    ''' change to it only after that assignment runs.
    ''' </summary>
    Friend gnFeedbankVersion As Integer = 18




#Region "JALNENEX Global Declaration for Sub Programs"
    Public Const giNoOfSecurity As Integer = 100 'In the new implementation of v15.0 for express solutions, it is desired to bring the total security to 100
    'Can be used to check, which nutrient is going to bypass while executing Financial Income.
    Public Const msFeedType_Additive As String = "ADDITIVE"
    Public Const msFeedType_AminoAcid As String = "AMINO ACID"
    Public Const msFeedType_AnimalProtein As String = "ANIMAL PROTEIN"
    Public Const msFeedType_CommercialFat As String = "COMMERCIAL FAT"
    Public Const msFeedType_CommercialMinVit As String = "COMMERCIAL MIN/VIT"
    Public Const msFeedType_CommercialProtein As String = "COMMERCIAL PROTEIN"
    Public Const msFeedType_Composite As String = "COMPOSITE"
    Public Const msFeedType_Energy As String = "ENERGY"
    Public Const msFeedType_Fat As String = "FAT"
    Public Const msFeedType_GrainTypeForage As String = "GRAIN TYPE FORAGE"
    Public Const msFeedType_HayCropForage As String = "HAY CROP FORAGE"
    Public Const msFeedType_MinVit As String = "MIN/VIT"
    Public Const msFeedType_PlantProtein As String = "PLANT PROTEIN"
    Public Const msFeedType_TropicalEnergy As String = "TROPICAL ENERGY"
    Public Const msFeedType_TropicalGrainForage As String = "TROPICAL GRAIN FORAGE"
    Public Const msFeedType_TropicalHayCropForage As String = "TROPICAL HAY CROP FORAGE"
    Public Const msFeedType_TropicalProtein As String = "TROPICAL PROTEIN"
    Public Const msFeedType_CalfLiquidFeed As String = "CALF LIQUID FEED"
#End Region

    Public Internet_Connection_Present As Boolean
    ''' <summary>
    ''' Stays empty until main fills it from the language table. For that reason, messages shown
    ''' before that point, such as the already-running notice, use a literal caption instead.
    ''' </summary>
    Public gsMessageBox_Title As String = ""
    ''' <summary>
    ''' Filled during startup from the "DebugEquations" key in the config file, read right after the
    ''' database type key.
    ''' </summary>
    Public gsDebugEquations As String = ""

    Public gbDatabaseStartUp As Boolean
    Public gsDatabaseType As String
    ''' <summary>
    ''' main sets this from the "DatabaseType" config key. It checks it again after
    ''' frmDatabaseSettings closes and opens the database only when the value is not
    ''' DataSourceType.NotSet. ShowDBModify and BackupMaster do not read it, but main uses it to
    ''' decide whether the Access backup runs.
    ''' </summary>
    Public guUserSelectedDatabase As DataSourceType

    ''' <summary>
    ''' Windows Forms needs the UI thread in a single-threaded apartment for dialogs and OLE
    ''' features. The attribute must be on the entry method to take effect.
    ''' </summary>
    <STAThread()>
    Public Sub main()
        ' bStartup carries the overall go/no-go result through each stage of startup. Each stage
        ' runs only while it is True, and any False leads to the termination branch at the end of
        ' the method.
        Dim bStartup As Boolean = True
        Dim sMsg As String = ""
        Dim bTestConfig As Boolean = True
        Dim bSupressError As Boolean = True
        Dim sUserDatabasePath As String = ""
        Dim sAppPath As String = ""

        'perform check automatically
        CheckAppConfigFile()

        ' The process list includes this process, so a count above 1 means another process with
        ' the same name is running. Matching is by process name only. In that case sMsg keeps the
        ' notice, every later stage is skipped, and the notice is shown before Application.Exit.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1 Then
            sMsg = "JALNENEX Feedbank Manager is already running and probably minimized." & vbCrLf & "Please check taskbar."
            bStartup = False
        End If

        'Nutrient file move path start
        Dim sMyDocumentsPath As String = ""
        If bStartup = True Then
            ' Builds a per-user folder under My Documents and creates it if absent. The same path
            ' is later passed to BackupMaster, which adds a Backup subfolder beneath it.
            sMyDocumentsPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            sMyDocumentsPath = sMyDocumentsPath & "\JALNENEX"
            If System.IO.Directory.Exists(sMyDocumentsPath) = False Then
                System.IO.Directory.CreateDirectory(sMyDocumentsPath)

            End If
            sAppPath = Application.StartupPath
            ' Keeps exactly one earlier log. The old backup is deleted first because File.Copy
            ' without an overwrite flag throws when the destination exists. The current log is
            ' then copied over and deleted, so this run writes to a fresh file.
            If File.Exists(sAppPath & "\JALNENEXBackup.LOG") = True Then
                File.Delete(sAppPath & "\JALNENEXBackup.LOG")
            End If
            If File.Exists(sAppPath & "\JALNENEX.LOG") = True Then
                ' Copy followed by delete acts as a move, so JALNENEX.LOG is absent and this run
                ' starts a fresh log.
                File.Copy(sAppPath & "\JALNENEX.LOG", sAppPath & "\JALNENEXBackup.LOG")
                File.Delete(sAppPath & "\JALNENEX.LOG")
            End If
            ' Both libraries are pointed at the same log file. The path must be set before
            ' Check_License and the language and database steps so that anything they log lands in
            ' the new file.
            PriroZo.mGlobal.LogFilePath = sAppPath & "\JALNENEX.LOG"
            cInit.LogFilePath = sAppPath & "\JALNENEX.LOG"
            LanriVex.mGlobal.gnFeedbankVersion = mGlobal.gnFeedbankVersion

            'Checking License
            Check_License()
            If bStartup = True Then
                ' bStartup is reset here and becomes True again only when the database properties
                ' are applied successfully. Every other outcome below leaves it False and routes
                ' through the settings form or the exit path.
                bStartup = False
                ' If InitMyLanguage fails, the database settings form is not shown. sMsg gets the
                ' language error, and the application ends with that message.
                If InitMyLanguage() = True Then
                    If SetComponentLanguage(sMsg) = True Then
                        ' The text stored at language entry 35 is passed back into GetLangString
                        ' as a second lookup. That result becomes the caption used by later
                        ' message boxes in this module.
                        gsMessageBox_Title = GetLangString(GetLangString(35))
                        Dim sReadDatabase As String = ""
                        ' Only "2" (Access) and "1" (SQL Server) change the selection. Any other
                        ' value, or no value, leaves guUserSelectedDatabase as it was, so the
                        ' settings form below decides instead.
                        GetKeyValueFromConfig("DatabaseType", sReadDatabase)
                        If sReadDatabase = "2" Then
                            guUserSelectedDatabase = DataSourceType.Access
                        ElseIf sReadDatabase = "1" Then
                            guUserSelectedDatabase = DataSourceType.SQLServer
                        End If
                        GetKeyValueFromConfig("DebugEquations", gsDebugEquations)
                        ' With a database type known from config, SetDatabaseProperties is tried
                        ' directly. Success skips the settings form entirely.
                        If guUserSelectedDatabase <> DataSourceType.NotSet Then
                            If SetDatabaseProperties(sMsg) = True Then
                                bStartup = True
                            Else
                                bStartup = False
                                ' The error is shown here and sMsg is cleared. This way the
                                ' settings form gets a clean message slot and the text is not
                                ' shown again by the exit branch.
                                MessageBox.Show(sMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                sMsg = ""
                            End If
                        End If
                    Else
                        ' If SetComponentLanguage fails, bStartup stays False, so the settings
                        ' form below is still shown. A later SetDatabaseProperties call can
                        ' overwrite or clear this message.
                        sMsg = "Error occured while getting language file for JALNENEX Feedbank Manager."
                    End If
                    ' Reached when no usable database type was configured, when applying it
                    ' failed, or when SetComponentLanguage failed. The modal form is shown, and
                    ' its outcome is read back through guUserSelectedDatabase.
                    If bStartup = False Then
                        Dim oDBSelection As New frmDatabaseSettings
                        ShowFormWithProperties(oDBSelection, True)
                        ' If the form closes with the type still NotSet, bStartup stays False. The
                        ' application then exits, showing a message only if sMsg is non-empty.
                        If guUserSelectedDatabase <> DataSourceType.NotSet Then
                            If SetDatabaseProperties(sMsg) = True Then
                                bStartup = True

                            Else
                                ' On a second failure sMsg is cleared, so the exit branch shows
                                ' nothing and the application closes without a message.
                                sMsg = ""
                                bStartup = False
                            End If
                        End If
                    End If
                Else
                    sMsg = "Error occured while getting language file for JALNENEX Feedbank Manager."
                End If
            End If
        End If

        If bStartup = True Then
            ' The report database must pass CheckSSIReportData before the feed database work
            ' begins. On failure, the sMsg it leaves is shown by the exit branch.
            If CheckSSIReportData(sMsg) = True Then
                ' The report component always uses an Access database under Database in the
                ' startup folder, whatever the user chose for the main database.
                cReport.Database.DatabaseType = DataSourceType.Access
                cReport.Database.MDBPath = Application.StartupPath & "\Database\JALNENEXReportSetup.mdb"
                ' Reading frmMainScreen.Icon goes through the My.Forms default instance, which
                ' creates that form now if none exists. The instance is later replaced when main
                ' sets it to Nothing after showing it.
                cReport.ReportIcon = frmMainScreen.Icon
                bStartup = True
            Else
                bStartup = False
            End If
        End If

        If bStartup = True Then
            ' The user database path and the application path are published to cInit before the
            ' colour settings, batch weight and nutrient checks run.
            sUserDatabasePath = Application.StartupPath & msUserDatabaseName
            cInit.ApplicationPath = Application.StartupPath
            cInit.DefaultUserFeedbankPath = sUserDatabasePath
            Call PriroZo.cColorSetting.GetColorSettings()
            Call GetTotalBatchWeight()
            'Code has been written to check the Nutrient.Dat file is deleted or Modified
            CheckNutrientMaxValueDatFile()
            ' The loop repeats while gbExitApplication is False. Only a failing step in this
            ' method sets it, so after the login or main screen closes normally the whole chain
            ' below runs again and the login or company screen is shown again.
            While gbExitApplication = False
                ' The steps form a strict sequence: each runs only if every earlier one returned
                ' True, so a later step can rely on changes made by earlier ones. Every step
                ' shares sMsg, which carries any failure text to the matching Else branch.
                If ValidateAllDatbases(sMsg) = True Then

                    ' These steps run on every pass of the loop, not only on the first start. Each
                    ' one is entered again whenever the main screen closes without
                    ' gbExitApplication being set.
                    If UpdateMasterFeedbank_Biotin_Choline_Values(sMsg) = True Then
                        If UpdateDefaultValuesToPurchasedFlag(sMsg) = True Then
                            If AddNewFeedType(sMsg) = True Then
                                If AlterFeedsTableMFFeed_JALNENEX_ID(sMsg) = True Then
                                    If AlterFeedsTableMFDisplay_Nutrient_Specs(sMsg) = True Then
                                        If AlterCompositeFeedsDataTableMFFeed_JALNENEX_ID(sMsg) = True Then
                                            If AlterCompositeFeedsDataJALNENEX_Source_IDToJALNENEX_SourceID(sMsg) = True Then
                                                If UpdateDefaultJALNENEXSourceIDAndName(sMsg) = True Then
                                                    If UpdateTAGToBlank(sMsg) = True Then
                                                        If UpdateDefaultTAGAndProductType(sMsg) = True Then
                                                            If UpdateNewNutrientValues(sMsg) = True Then
                                                                If UpdateDefaultProductTypeInFeeds(sMsg) = True Then
                                                                    If UpdateDefaultLangIDInFeedbankReportFormat(sMsg) = True Then
                                                                        If UpdateJALNENEXSourceIDNameAndCreateDate(sMsg) = True Then
                                                                            If InsertDefaultProductTypesForSQL(sMsg) = True Then
                                                                                If UpdateDHAAndEPAValuesToPerTFA(sMsg) = True Then
                                                                                    If UpdateDHAAndEPAValuesToPerTFA0(sMsg) = True Then

                                                                                        If UpdateMasterFeedbank_IDFAs_Values(sMsg) = True Then
                                                                                            If UpdateDefaultValuesToNewNutrient(sMsg) = True Then
                                                                                                If UpdateOtherLipidValues(sMsg) = True Then
                                                                                                    If UpdateStringColumnsAllowZeroLength(sMsg) = True Then
                                                                                                        'To Update Plant_Code With Parent_Mill_Code
                                                                                                        If UpdatePlantCodeWithMillID(sMsg) = True Then
                                                                                                            If UpdateStringColumnsDisAllowNullSQL(sMsg) = True Then
                                                                                                                If UpdateDisplayFormulaInCompositeFeedsData(sMsg) = True Then
                                                                                                                    If Update0ToLeucineIsoValine(sMsg) = True Then
                                                                                                                        If UpdateDefaultAmountsForFeeds(sMsg) = True Then
                                                                                                                            ' A new cUserLog is assigned to cInit.UserLog on
                                                                                                                            ' each pass, after all update steps have succeeded
                                                                                                                            ' and before company details and program settings
                                                                                                                            ' are loaded.
                                                                                                                            cInit.UserLog = New cUserLog
                                                                                                                            cCompany.GetCompanyDetails()
                                                                                                                            cProgramSettings.GetProgramSettings()
                                                                                                                            ' An empty CompanyId takes the first-run path
                                                                                                                            ' through frmInitialCompScreen instead of the login
                                                                                                                            ' form. If the company is still empty after that
                                                                                                                            ' dialog, neither the backup nor the main screen
                                                                                                                            ' runs, and the loop comes back to this test.
                                                                                                                            If cCompany.CompanyId = "" Then
                                                                                                                                My.Forms.frmInitialCompScreen.ShowDialog()
                                                                                                                                ' Setting a My.Forms default instance to Nothing
                                                                                                                                ' disposes it, so the next access creates a new
                                                                                                                                ' form. This is needed because the loop can show
                                                                                                                                ' these forms more than once.
                                                                                                                                My.Forms.frmInitialCompScreen = Nothing
                                                                                                                                ' Program settings are read a second time because
                                                                                                                                ' the company record has only just been created by
                                                                                                                                ' the dialog.
                                                                                                                                If cCompany.CompanyId <> "" Then
                                                                                                                                    cProgramSettings.GetProgramSettings()
                                                                                                                                    ' The backup copies an Access database file, so it
                                                                                                                                    ' runs only for Access. It happens after login or
                                                                                                                                    ' company setup and before the main screen opens.
                                                                                                                                    If guUserSelectedDatabase = DataSourceType.Access Then
                                                                                                                                        BackupMaster(sMyDocumentsPath)
                                                                                                                                    End If
                                                                                                                                    My.Forms.frmMainScreen.ShowDialog()
                                                                                                                                    My.Forms.frmMainScreen = Nothing
                                                                                                                                End If
                                                                                                                            Else
                                                                                                                                cProgramSettings.GetProgramSettings()
                                                                                                                                My.Forms.frmLogin.ShowDialog()
                                                                                                                                ' The main screen opens only after a successful
                                                                                                                                ' login. After a failed or cancelled login, the form
                                                                                                                                ' is released and the loop runs the whole chain
                                                                                                                                ' again.
                                                                                                                                If My.Forms.frmLogin.IsLoginSuccessfull Then
                                                                                                                                    If guUserSelectedDatabase = DataSourceType.Access Then
                                                                                                                                        BackupMaster(sMyDocumentsPath)
                                                                                                                                    End If
                                                                                                                                    My.Forms.frmMainScreen.ShowDialog()
                                                                                                                                    My.Forms.frmMainScreen = Nothing
                                                                                                                                End If
                                                                                                                                My.Forms.frmLogin = Nothing
                                                                                                                            End If
                                                                                                                        Else
                                                                                                                            ' The same pattern follows each step in the chain. A
                                                                                                                            ' False result stops the loop by setting
                                                                                                                            ' gbExitApplication. The step's message is shown
                                                                                                                            ' with a termination note only when sMsg is
                                                                                                                            ' non-empty; otherwise the application ends without
                                                                                                                            ' a message.
                                                                                                                            gbExitApplication = True
                                                                                                                            If sMsg <> "" Then
                                                                                                                                sMsg = sMsg & vbCrLf & "Application Will be terminated"
                                                                                                                                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    Else
                                                                                                                        gbExitApplication = True
                                                                                                                        If sMsg <> "" Then
                                                                                                                            sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                                            MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                Else
                                                                                                                    gbExitApplication = True
                                                                                                                    If sMsg <> "" Then
                                                                                                                        sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                                        MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                                    End If
                                                                                                                End If
                                                                                                            Else
                                                                                                                gbExitApplication = True
                                                                                                                If sMsg <> "" Then
                                                                                                                    sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                                    MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                                End If
                                                                                                            End If
                                                                                                        Else
                                                                                                            gbExitApplication = True
                                                                                                            If sMsg <> "" Then
                                                                                                                sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                            End If
                                                                                                        End If
                                                                                                    Else
                                                                                                        gbExitApplication = True
                                                                                                        If sMsg <> "" Then
                                                                                                            sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                            MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                        End If
                                                                                                    End If
                                                                                                Else
                                                                                                    gbExitApplication = True
                                                                                                    If sMsg <> "" Then
                                                                                                        sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                        MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                    End If
                                                                                                End If
                                                                                            Else
                                                                                                gbExitApplication = True
                                                                                                If sMsg <> "" Then
                                                                                                    sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                    MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            gbExitApplication = True
                                                                                            If sMsg <> "" Then
                                                                                                sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                            End If
                                                                                        End If
                                                                                    Else
                                                                                        gbExitApplication = True
                                                                                        If sMsg <> "" Then
                                                                                            sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                            MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    gbExitApplication = True
                                                                                    If sMsg <> "" Then
                                                                                        sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                        MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                    End If
                                                                                End If
                                                                            Else
                                                                                gbExitApplication = True
                                                                                If sMsg <> "" Then
                                                                                    sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                    MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                                End If
                                                                            End If
                                                                        Else
                                                                            gbExitApplication = True
                                                                            If sMsg <> "" Then
                                                                                sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                            End If
                                                                        End If
                                                                    Else
                                                                        gbExitApplication = True
                                                                        If sMsg <> "" Then
                                                                            sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                            MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                        End If
                                                                    End If
                                                                Else
                                                                    gbExitApplication = True
                                                                    If sMsg <> "" Then
                                                                        sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                        MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                    End If
                                                                End If
                                                            Else
                                                                gbExitApplication = True
                                                                If sMsg <> "" Then
                                                                    sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                    MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                                End If
                                                            End If

                                                        Else
                                                            gbExitApplication = True
                                                            If sMsg <> "" Then
                                                                sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                            End If
                                                        End If
                                                    Else
                                                        gbExitApplication = True
                                                        If sMsg <> "" Then
                                                            sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                            MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                        End If
                                                    End If
                                                Else
                                                    gbExitApplication = True
                                                    If sMsg <> "" Then
                                                        sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                        MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                    End If
                                                End If
                                            Else
                                                gbExitApplication = True
                                                If sMsg <> "" Then
                                                    sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                    MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End If
                                            End If
                                        Else
                                            gbExitApplication = True
                                            If sMsg <> "" Then
                                                sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            End If
                                        End If
                                    Else
                                        gbExitApplication = True
                                        If sMsg <> "" Then
                                            sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                            MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If
                                    End If
                                Else
                                    gbExitApplication = True
                                    If sMsg <> "" Then
                                        sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                        MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    End If
                                End If
                            Else
                                gbExitApplication = True
                                If sMsg <> "" Then
                                    sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                    MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                        Else
                            gbExitApplication = True
                            If sMsg <> "" Then
                                sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    Else
                        gbExitApplication = True
                        If sMsg <> "" Then
                            sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                            MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                Else
                    ' Reached when ValidateAllDatbases fails, so none of the update steps run on
                    ' that pass.
                    gbExitApplication = True
                    If sMsg <> "" Then
                        sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                        MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End While

            ' Reached only after gbExitApplication is True. It ends the message loop on this
            ' thread after the modal forms above have closed.
            Application.ExitThread()
        Else
            ' This branch covers every stage before the loop: the already-running check, language,
            ' database selection and report setup. An empty sMsg means the failure was already
            ' reported or cleared, so the application exits silently.
            If sMsg <> "" Then
                sMsg = sMsg & vbCrLf & "Apllication Will be terminated"
                MessageBox.Show(sMsg, "JALNENEX Feedbank Manager", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Application.Exit()
        End If
    End Sub
    


    ''' <summary>
    ''' Called from main only for Access databases, after login or company setup. It reads the
    ''' source path from LanriVex.cInit.Database.MDBPath, which holds a value only after
    ''' SetDatabaseProperties has run.
    ''' </summary>
    Private Sub BackupMaster(ByVal sMyDocumentsPath As String)
        Dim bStartup As Boolean
        ' Copies the database file named by LanriVex.cInit.Database.MDBPath into a Backup
        ' folder under the given path, with the current time in the file name. Errors are logged
        ' and reported but never stop startup.
        Dim _Directory_Info As IO.DirectoryInfo
        Dim _File_Info As IO.FileInfo
        Dim sSourceFilePath As String = ""
        Dim sBackupDirectory As String = ""
        Dim sDestinationFilePath As String = ""
        Dim sJALNENEXBackupFileName As String = ""
        Dim sFileWithoutExtention As String = ""
        _File_Info = Nothing
        Try
            ' With a Nothing path the whole backup is skipped, and no folder or file is touched.
            If sMyDocumentsPath IsNot Nothing Then
                sBackupDirectory = sMyDocumentsPath & "\Backup"
                _Directory_Info = New IO.DirectoryInfo(sBackupDirectory)
                ' The Backup folder is created only when it does not already exist. The empty Then
                ' branch leaves an existing folder as it is.
                If _Directory_Info.Exists Then
                Else
                    _Directory_Info.Create()
                End If

                sSourceFilePath = LanriVex.cInit.Database.MDBPath
                _File_Info = New IO.FileInfo(sSourceFilePath)
                sFileWithoutExtention = IO.Path.GetFileNameWithoutExtension(sSourceFilePath)
                ' The name is the source name, then the current time in parentheses, then the
                ' source extension. hh is the 12-hour clock with no AM/PM marker, so a run at 2 in
                ' the afternoon and one at 2 in the morning of the same day produce the same name.
                ' The existing-file branch below handles that case.
                sDestinationFilePath = sBackupDirectory & "\" & sFileWithoutExtention & "(" & Format(Now(), "MM-dd-yyyy hhmmss") & ")" & _File_Info.Extension
                If File.Exists(sDestinationFilePath) Then
                    ' An existing file with the same name is deleted only when CheckFileAttributes
                    ' returns True. Otherwise bStartup becomes False and the copy is skipped
                    ' without any message.
                    If CheckFileAttributes(sDestinationFilePath, "") = True Then
                        File.Delete(sDestinationFilePath)
                        bStartup = True
                    Else
                        bStartup = False
                    End If
                Else
                    bStartup = True
                End If
                If bStartup = True Then
                    ' This two-argument File.Copy throws if the destination exists, which is why
                    ' any same-named file is removed first. A locked or missing source lands in
                    ' the Catch block.
                    IO.File.Copy(sSourceFilePath, sDestinationFilePath)
                End If
            End If
        Catch ex As Exception
            ' The exception is logged through moException, then a language-table message (entry
            ' 541) is shown. Control returns to main either way.
            moException.HandleException(ex)
            MessageBox.Show(GetLangString(541), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _Directory_Info = Nothing
            _File_Info = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Sets up DBModifyNet for one database and starts its modification run. Access databases are
    ''' described by folder, file and password; SQL Server databases by server, login, password,
    ''' database name and trusted-connection flag.
    ''' </summary>
    Public Sub ShowDBModify(ByVal oDatbase As PriroZo.cDatabase, ByVal bForUserFeedbank As Boolean)
        Dim sDatabaseFilePath As String
        Dim sDatabasefile As String
        Dim oModDB As DBModifyNet.cModifyDatabase
        Dim sDatFilePath As String = ""
        Try
            oModDB = New DBModifyNet.cModifyDatabase
            'The value of ENUM enumDatabaseType is changed becouse of changes is DBModifyNet.dll 
            If oDatbase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                ' DatabaseType is set through the class rather than through oModDB, so it applies
                ' to cModifyDatabase as a whole. It must match the connection details given to the
                ' instance below.
                DBModifyNet.cModifyDatabase.DatabaseType = DBModifyNet.mGlobal.EnumDatabaseType.Access
                ' The library takes the folder and the file name separately. For an MDBPath of
                ' C:\App\Database\Feeds.mdb, DatabaseFilePath becomes C:\App\Database and
                ' DatabaseFile becomes Feeds.mdb.
                sDatabaseFilePath = IO.Path.GetDirectoryName(oDatbase.MDBPath)
                sDatabasefile = oDatbase.DatabaseName
                oModDB.DatabaseFilePath = sDatabaseFilePath
                oModDB.DatabaseFile = IO.Path.GetFileName(oDatbase.MDBPath)
                oModDB.Password = oDatbase.DatabasePassword
            ElseIf oDatbase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.SQLServer Then
                ' For SQL Server the database name goes into DatabaseFile. The password comes from
                ' SQLPassword, not from DatabasePassword as on the Access path.
                DBModifyNet.cModifyDatabase.DatabaseType = DBModifyNet.mGlobal.EnumDatabaseType.SqlServer
                oModDB.ServerName = oDatbase.DatabaseServer
                oModDB.Password = oDatbase.SQLPassword
                oModDB.LoginId = oDatbase.SQLLoginId
                oModDB.DatabaseFile = oDatbase.DatabaseName
                oModDB.TrustedConnnection = oDatbase.TrustedConnection
            End If
            ' ShowAll is applied for both database types before the definition file is chosen.
            oModDB.ShowDatabaseTypes = DBModifyNet.mGlobal.EnumShowDatabaseTypes.ShowAll
            ' The definition file depends on the target. The master database uses AMTSMODIFY.DAT
            ' for Access and AMTSMODIFY_SQL.dat for any other type. The user feedbank always uses
            ' AMTSUSERFeedbankMODIFY.DAT, whatever its type. All three are looked up in the
            ' Database folder under the startup path.
            If Not bForUserFeedbank Then


                If oDatbase.DatabaseType = PriroZo.mCommonGlobals.DataSourceType.Access Then
                    sDatFilePath = Application.StartupPath & "\Database\AMTSMODIFY.DAT"
                Else
                    sDatFilePath = Application.StartupPath & "\Database\AMTSMODIFY_SQL.dat"
                End If
            Else
                sDatFilePath = Application.StartupPath & "\Database\AMTSUSERFeedbankMODIFY.DAT"
            End If
           
            ' DatFilePath is assigned only when the chosen file exists. If it is missing, oModDB
            ' keeps whatever default it already had.
            If File.Exists(sDatFilePath) Then
                oModDB.DatFilePath = sDatFilePath

            End If
            ' A False result from StartDBModification shows the library's ErrMessage, but only
            ' when that text is non-empty. Exceptions go to moException instead.
            If oModDB.StartDBModification(True) = False Then
                If oModDB.ErrMessage <> "" Then
                    MsgBox(oModDB.ErrMessage)
                End If
            End If

            oModDB = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
End Module
