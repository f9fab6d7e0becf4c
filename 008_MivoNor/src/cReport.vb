' Loads and saves report layout definitions and per-application customer settings kept in database
' tables, as part of the cReport class. A read runs ReadReport, then ValidateReportRead, then a
' query joining tblReportName to tblGeneral. ReadGeneralProperties fills the logos, page settings
' and four text elements through SetTextElementProperties, and ReadSections and
' ReadCustomerSettings follow. SaveReport validates, then wraps SaveAsDefault, SaveGeneralData and
' SaveSections in one transaction that is committed only when all three succeed. Every method here
' opens the Shared moDatabase connection itself and closes it in Finally, and reports failure by
' returning False with the reason left in msErrorMsg.
Option Strict Off
Option Explicit On

Imports C1.C1Preview
Imports System.Collections.ObjectModel
Imports System.Data.OleDb
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports PriroZo

Partial Public Class cReport

#Region "Declarations"

  ''' <summary>
  ''' Key of the loaded report, taken from the ReportId column by ReadReport and again by
  ''' ReadGeneralProperties.
  ''' </summary>
  Private mlReportId As Long
  ''' <summary>
  ''' True only when the SystemReport column of the loaded report is exactly "Y"; any other text,
  ''' including lower case "y", gives False.
  ''' </summary>
  Private mbMasterTemplate As Boolean
  ''' <summary>
  ''' True only when the IsDefault column of the loaded report is exactly "Y".
  ''' </summary>
  Private mbDefault As Boolean
  ''' <summary>
  ''' Parsed from the PageLocation text; a value other than "None", "Header" or "Footer" leaves the
  ''' previous setting in place.
  ''' </summary>
  Private muPageNoLocation As EnumPageNoLocation
  ''' <summary>
  ''' Parsed from the DateLocation text, which only recognises "None" and "Header"; any other text
  ''' keeps the previous value.
  ''' </summary>
  Private muDateLocation As EnumDateLocation
  ''' <summary>
  ''' Maximum logo size read from GraphicsMaxWidth and GraphicsMaxHeight, passed to
  ''' SetGraphicsProperties for both report logos.
  ''' </summary>
  Private mnLogoWidth As Single
  Private mnLogoHeight As Single
  ''' <summary>
  ''' Set to OLD_RCD after ReadGeneralProperties succeeds; SaveReport calls SetStatus only after a
  ''' commit.
  ''' </summary>
  Private muStatus As ModifyStatus
  ''' <summary>
  ''' These customer settings are Shared, so every cReport instance sees the values last read by
  ''' ReadCustomerSettings, and SaveCustSettings writes those same values back.
  ''' </summary>
  Private Shared msUserName As String
  Private Shared msCustHeader As String
  Private Shared msCustComments As String
  Private Shared msCustLogoFileName As String
  Private Shared msCustLogoAlign As String
  'Added for Maint Mode
  Private Shared moDatabase As cDatabase

  'Used during RollBack 
  Private mbDefaultTemplateChanged As Boolean

#End Region

#Region "Properities"
  ''' <summary>
  ''' Cleared at the start of ReadReport and set to the report type only when the read succeeds, so
  ''' after a failed read it stays empty.
  ''' </summary>
  Private msCurrentReportDefinition As String
#End Region

  ''' <summary>
  ''' Validates, then saves the default flag, the general data and the sections inside a single
  ''' transaction, returning True only if every step succeeds.
  ''' </summary>
  Public Function SaveReport() As Boolean
    Dim bInTrans As Boolean
    Dim sMsg As String
    Dim bAns As Boolean

    Try
      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

      sMsg = mGlobal.GetLangString(352)
      RaiseEvent ShowStatus(sMsg)

      ' Validation runs before any connection is opened; if it fails, no database work happens and
      ' the Finally block still closes the connection.
      bAns = ValidateReportSave()
      If bAns Then
        If moDatabase.OpenConnection Then
          moDatabase.BeginTrans()
          bInTrans = True

          ' SaveAsDefault runs first. If it fails, neither the general data nor the sections are
          ' written, and the transaction is rolled back.
          bAns = SaveAsDefault()

          If bAns Then
            bAns = SaveGeneralData()
            If bAns Then bAns = SaveSections()
          End If

          ' Commit only when all three save steps returned True, so a partial save is never kept;
          ' SetStatus runs only after a successful commit.
          If bAns Then
            moDatabase.CommitTrans()
            SetStatus()
          Else
            moDatabase.RollbackTrans()
          End If

          ' Cleared so that the Catch block below does not roll back a transaction that has
          ' already been committed or rolled back.
          bInTrans = False

        Else
          msErrorMsg = moDatabase.ErrorMsg
          bAns = False
        End If
      End If

    Catch ex As Exception
      bAns = False
      ' An exception thrown between BeginTrans and the commit or rollback above lands here with
      ' bInTrans still True, and the open transaction is undone.
      If bInTrans Then
        moDatabase.RollbackTrans()
        bInTrans = False
      End If

      msErrorMsg = mGlobal.GetLangString(322)
      'for non VB error handling log
      If moException.WriteToLog Then
        msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(308)
      End If
      moException.HandleException(ex)
    Finally
      moDatabase.CloseConnection()

      sMsg = ""
      RaiseEvent ShowStatus(sMsg)
      System.Windows.Forms.Cursor.Current = Cursors.Default
      ' The result is set in Finally, so the caller receives bAns on both the success path and the
      ' exception path.
      SaveReport = bAns
    End Try
  End Function

  ''' <summary>
  ''' Writes the five Shared customer settings over the tblCustomerSettings row for the current
  ''' application name, returning True only when a row was updated with no error text.
  ''' </summary>
  Public Function SaveCustSettings() As Boolean

    Try

      Dim bAns As Boolean
      Dim lRows As Long
      Dim bInTrans As Boolean
      Dim bRollBackTrans As Boolean
      Dim sSql As String

      If ValidateCommonForAbbReport() Then
        ' Every value goes through moGlobalGen.QuotedString before it is placed into the UPDATE
        ' text.
        sSql = "UPDATE  tblCustomerSettings  " &
               "SET UserName=" & moGlobalGen.QuotedString(msUserName, False) &
               ",Header=" & moGlobalGen.QuotedString(msCustHeader, False) &
               ",Comments=" & moGlobalGen.QuotedString(msCustComments, False) &
               ",CustomerLogoFile=" & moGlobalGen.QuotedString(msCustLogoFileName, False) &
               ",CustomerLogoAlignment=" & moGlobalGen.QuotedString(msCustLogoAlign, False) &
               " WHERE Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

        With moDatabase

          bAns = .OpenConnection

          If bAns Then

            SaveCustSettings = False
            bInTrans = True
            bRollBackTrans = False

            ' The result is the number of rows changed. Zero or less means no
            ' tblCustomerSettings row matched the application name.
            lRows = CType(.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteNonQuery, sSql), Long)
            If lRows <= 0 Then
              bAns = False
              bRollBackTrans = True
              ' When no row matched and the database reports no error text, msErrorMsg is left as
              ' it was, and the method still returns False.
              If .ErrorMsg = "" Then
              Else
                msErrorMsg = .ErrorMsg
              End If
            Else
              ' A positive row count only counts as success when the database also reports no
              ' error text.
              If .ErrorMsg = "" Then
                bAns = True
              Else
                bRollBackTrans = True
              End If
            End If

            ' A zero row count or error text leads to RollbackTrans and False; otherwise
            ' CommitTrans runs and the result is True.
            If bInTrans Then
              If bRollBackTrans Then
                .RollbackTrans()
                bAns = False
              Else
                .CommitTrans()
                bAns = True
              End If
            End If
          Else
            msErrorMsg = .ErrorMsg
          End If ' open connection
        End With
        SaveCustSettings = bAns
      Else
        'Not bans
        SaveCustSettings = False
      End If

    Catch ex As Exception
      moException.HandleException(ex)
    Finally
      moDatabase.CloseConnection()
      SaveCustSettings = SaveCustSettings
    End Try
  End Function

  ''' <summary>
  ''' Adds to moReportList one entry for each report name of the current report type and
  ''' application, and succeeds only when that list ends up non-empty.
  ''' </summary>
  Friend Function ReadReportList() As Boolean

    Dim sReportName As String
    Dim sReportType As String
    Dim sMsg As String
    Dim bAns As Boolean
    Dim sSql As String

    Try

      Dim bOpenedConnection As Boolean
      Dim oReportList As structReportList = New structReportList


      'moved cursorwait to before the status event
      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

      sMsg = mGlobal.GetLangString(353)
      RaiseEvent ShowStatus(sMsg)

      ' ValidateCommon must pass before the connection is opened; on failure bAns stays False and
      ' the method returns False.
      bAns = ValidateCommon()
      If bAns Then

        bOpenedConnection = moDatabase.OpenConnection()
        If bOpenedConnection Then

          sSql = "SELECT ReportName,ReportType" & _
                " FROM tblReportName " & _
                " WHERE ReportType=" & moGlobalGen.QuotedString(msReportType, False) & _
                " AND Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

          Dim oDataReader As IDataReader = moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteReader, sSql)

          If moDatabase.ErrorMsg = "" Then
            ' Each field is reset to "" before it is read, so a value from the previous row cannot
            ' carry over into a row whose column is missing.
            While oDataReader.Read
              sReportName = ""
              sReportType = ""

              moDatabase.Reader_GetFieldValue(oDataReader, sReportName, "ReportName")
              moDatabase.Reader_GetFieldValue(oDataReader, sReportType, "ReportType")
              ' Rows with an empty name or an empty type are skipped rather than added as blank
              ' entries.
              If Not sReportName = "" And Not sReportType = "" Then
                moReportList.Add(New structReportList(sReportName, sReportType))
              End If
            End While

            ' This method does not clear moReportList, so the count check also includes any
            ' entries already in the list before the call.
            If moReportList.Count > 0 Then
              bAns = True
            Else
              bAns = False
              msErrorMsg = mGlobal.GetLangString(341)
            End If

          Else
            bAns = False
            msErrorMsg = moDatabase.ErrorMsg
          End If

          ' The reader is closed here, before Finally closes the connection.
          If Not oDataReader Is Nothing Then
            oDataReader.Close()
            oDataReader = Nothing
          End If
        Else
          bAns = False
          msErrorMsg = moDatabase.ErrorMsg
        End If
      End If
      ReadReportList = bAns

    Catch ex As Exception
      bAns = False
      msErrorMsg = mGlobal.GetLangString(342)
      'for non VB error handling log
      If moException.WriteToLog Then
        msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(308)
      End If
      moException.HandleException(ex)
    Finally

      moDatabase.CloseConnection()

      sMsg = ""
      RaiseEvent ShowStatus(sMsg)
      System.Windows.Forms.Cursor.Current = Cursors.Default
      ReadReportList = bAns
    End Try

  End Function

  ''' <summary>
  ''' Loads one report definition. The header row is read with ReadGeneralProperties, then the
  ''' sections with ReadSections, then the customer settings with ReadCustomerSettings. If anything
  ''' fails, the report name and type are appended to msErrorMsg.
  ''' </summary>
  Public Function ReadReport() As Boolean
    Dim oDataReader As IDataReader
    Dim sDefaultFlag As String = ""
    Dim sSystemReport As String = ""
    Dim sMsg As String
    Dim bAns As Boolean

    Try


      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

      sMsg = mGlobal.GetLangString(354)
      RaiseEvent ShowStatus(sMsg)

      ' Cleared first, so a failed read never leaves the previous report type marked as current.
      msCurrentReportDefinition = ""

      Dim bOpenedConnection As Boolean

      'ValidateData
      bAns = ValidateReportRead()
      If bAns Then

        sMsg = mGlobal.GetLangString(355) & " " & msReportType
        RaiseEvent ShowStatus(sMsg)

        With moDatabase
          bOpenedConnection = .OpenConnection
          If bOpenedConnection Then

            'Get the general properties
            Dim sSql As String
            ' In maintenance mode the report is looked up by its name. Otherwise the name is
            ' ignored and the row flagged IsDefault='Y' for the type is used, and msReportName is
            ' then overwritten from that row.
            If mGlobal.gbMaintenanceMode Then
              sSql = "SELECT tblGeneral.*,tblReportName.ReportName,tblReportName.SystemReport,tblReportName.IsDefault " & _
                    " FROM tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId=tblGeneral.ReportId " & _
                    " WHERE tblReportName.ReportType=" & moGlobalGen.QuotedString(msReportType, False) & " AND tblReportName.ReportName=" & moGlobalGen.QuotedString(msReportName, False) & " AND tblReportName.Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

            Else
              sSql = "SELECT tblGeneral.*,tblReportName.ReportName,tblReportName.SystemReport,tblReportName.IsDefault " & _
                    " FROM tblReportName INNER JOIN tblGeneral ON tblReportName.ReportId=tblGeneral.ReportId " & _
                    " WHERE tblReportName.ReportType=" & moGlobalGen.QuotedString(msReportType, False) & " AND tblReportName.IsDefault='Y' AND tblReportName.Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)
            End If

            oDataReader = moDatabase.ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteReader, sSql)

            ' Error text from the query turns the read into a failure, even though the reader is
            ' still read-checked and closed below.
            If .ErrorMsg <> "" Then
              msErrorMsg = .ErrorMsg
              bAns = False
            End If

            If bAns Then
              ' Only the first matching row is used; if there is no row at all, message 343 is
              ' returned.
              If oDataReader.Read Then
                .Reader_GetFieldValue(oDataReader, msReportName, "ReportName")
                .Reader_GetFieldValue(oDataReader, mlReportId, "ReportId")
                .Reader_GetFieldValue(oDataReader, sSystemReport, "SystemReport")
                .Reader_GetFieldValue(oDataReader, sDefaultFlag, "IsDefault")

                If sSystemReport = "Y" Then
                  mbMasterTemplate = True
                Else
                  mbMasterTemplate = False
                End If

                If sDefaultFlag = "Y" Then
                  mbDefault = True
                Else
                  mbDefault = False
                End If

                ' ReadGeneralProperties takes the same reader positioned on this row, so it must
                ' run before the reader is closed below.
                bAns = ReadGeneralProperties(oDataReader)
                If bAns Then
                  muStatus = ModifyStatus.OLD_RCD
                End If
              Else
                bAns = False
                msErrorMsg = mGlobal.GetLangString(343)
              End If
            End If

            If Not oDataReader Is Nothing Then
              oDataReader.Close()
              oDataReader = Nothing
            End If

            ' ReadSections runs only after the header row has been read and the reader closed.
            If bAns Then
              bAns = ReadSections()
              mbDefaultTemplateChanged = False
            End If
          Else
            msErrorMsg = .ErrorMsg
            bAns = False
          End If 'open connection
        End With 'DAtabase
      End If

      If bAns Then
        msCurrentReportDefinition = msReportType
        ' A False result from ReadCustomerSettings leaves bAns True, so the report read still
        ' counts as successful.
        If ReadCustomerSettings() Then
          bAns = True
        End If
      End If


      ReadReport = bAns

    Catch ex As Exception
      bAns = False
      msErrorMsg = mGlobal.GetLangString(318)
      'for non VB error handling log
      If moException.WriteToLog Then
        msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(308)
      End If
      moException.HandleException(ex)
    Finally

      moDatabase.CloseConnection()

      ' On failure the context is appended: with name "Sales" and type "Monthly", msErrorMsg gains
      ' two lines, message 73 followed by 'Sales' and message 74 followed by 'Monthly'.
      If Not bAns Then
        If Not msReportName = "" Then
          msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(73) & " '" & msReportName & "'"
        End If
        If Not msReportType = "" Then
          msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(74) & " '" & msReportType & "'"
        End If
      End If

      sMsg = ""
      RaiseEvent ShowStatus(sMsg)
      System.Windows.Forms.Cursor.Current = Cursors.Default
      ReadReport = bAns
    End Try

  End Function


  ''' <summary>
  ''' Reads the tblCustomerSettings row for the current application into the Shared fields, then
  ''' loads the customer logo through SetGraphicsProperties.
  ''' </summary>
  Public Function ReadCustomerSettings() As Boolean

    Dim oDataReader As IDataReader
    Dim bAns As Boolean
    Dim sMsg As String
    Dim sSql As String

    Try
      ' Starts as False, so an early exit returns failure; the value actually returned is bAns,
      ' assigned in Finally.
      ReadCustomerSettings = False
      Dim bOpenedConnection As Boolean

      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

      bAns = ValidateCommonForAbbReport()
      If bAns Then

        sMsg = mGlobal.GetLangString(355) & " " & msApplicationName
        RaiseEvent ShowStatus(sMsg)

        sSql = "SELECT * " & _
              " FROM tblCustomerSettings " & _
              " WHERE Application_Name=" & moGlobalGen.QuotedString(msApplicationName, False)

        With moDatabase
          bOpenedConnection = .OpenConnection
          If bOpenedConnection Then

            oDataReader = .ExecuteQuery(PriroZo.mCommonGlobals.CommandType.ExecuteReader, sSql)

            If .ErrorMsg <> "" Then
              msErrorMsg = .ErrorMsg
              bAns = False
            Else
              bAns = True
            End If

            If bAns Then
              ' Only the first row for the application is used; when there is none, message 343 is
              ' set and False is returned.
              If oDataReader.Read Then

                .Reader_GetFieldValue(oDataReader, msUserName, "UserName")
                .Reader_GetFieldValue(oDataReader, msCustHeader, "Header")
                .Reader_GetFieldValue(oDataReader, msCustComments, "Comments")
                .Reader_GetFieldValue(oDataReader, msCustLogoFileName, "CustomerLogoFile")
                .Reader_GetFieldValue(oDataReader, msCustLogoAlign, "CustomerLogoAlignment")

                ' The customer logo is sized with fixed values 2 and 2 rather than with
                ' mnLogoHeight and mnLogoWidth, and its result becomes the method's result.
                bAns = SetGraphicsProperties(moCustLogo, msCustLogoFileName, msCustLogoAlign, 2, 2)
                If bAns Then
                End If
              Else
                'No Data
                bAns = False
                msErrorMsg = mGlobal.GetLangString(343)
              End If
            End If

            If Not oDataReader Is Nothing Then
              oDataReader.Close()
              oDataReader = Nothing
            End If

          Else
            msErrorMsg = .ErrorMsg
            bAns = False
          End If
        End With 'Database
      End If

    Catch ex As Exception
      ' The exception is not logged or turned into a message here; the return value is whatever
      ' bAns held when the exception was thrown.
      ReadCustomerSettings = bAns

    Finally
      moDatabase.CloseConnection()

      sMsg = ""
      RaiseEvent ShowStatus(sMsg)
      System.Windows.Forms.Cursor.Current = Cursors.Default
      ReadCustomerSettings = bAns
    End Try

  End Function

  ''' <summary>
  ''' Requires ValidateCommon to pass and, in maintenance mode only, a non-empty report name,
  ''' because only that mode looks the report up by name.
  ''' </summary>
  Private Function ValidateReportRead() As Boolean
    Dim bAns As Boolean

    Try
      bAns = True

      If Not ValidateCommon() Then
        bAns = False
      Else
        ' Outside maintenance mode an empty name is accepted, since ReadReport then picks the
        ' default report for the type.
        If msReportName = "" And mGlobal.gbMaintenanceMode Then
          bAns = False
          msErrorMsg = mGlobal.GetLangString(100)
        End If
      End If

      ValidateReportRead = bAns

    Catch ex As Exception
      bAns = False
      msErrorMsg = mGlobal.GetLangString(312)
      'for non VB error handling log
      If moException.WriteToLog Then
        msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(308)
      End If
      moException.HandleException(ex)
    Finally
      ValidateReportRead = bAns
    End Try

  End Function

  ''' <summary>
  ''' Reads the layout columns of the current row in a fixed chain: logo 1, logo 2, page settings,
  ''' title, page header, page footer, then comments. Each step runs only when the previous one
  ''' returned True.
  ''' </summary>
  Private Function ReadGeneralProperties(ByVal oDataReader As IDataReader) As Boolean

    Try
      Dim bAns As Boolean
      Dim sPageLocation As String = ""
      Dim sDateLocation As String = ""
      Dim sFileName As String = ""
      Dim sFileNamePath As String = ""
      Dim sFileAlign As String = ""

      Dim sBold As String
      Dim sFontName As String = ""
      Dim lFontColor As Long
      Dim iFontSize As Integer
      Dim sPortrait As String = ""
      Dim sLeftMargin As Single
      Dim sRightMargin As Single
      Dim sTopMargin As Single
      Dim sBottomMargin As Single
      Dim sText As String = ""
      Dim sItalic As String
      Dim moFont As cFont
      Dim oDefaultFont As Font = Nothing

      Try
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor


        '**********************************************************************************************************************************
        ' "GeneralProperties"
        '**********************************************************************************************************************************
        moFont = New cFont
        'get font
        bAns = moFont.GetFont(oDefaultFont)

        With moDatabase
          .Reader_GetFieldValue(oDataReader, mlReportId, "ReportID")
          .Reader_GetFieldValue(oDataReader, msReportDescription, "ReportDesc")
          .Reader_GetFieldValue(oDataReader, sPageLocation, "PageLocation")
          ' Text that matches none of the cases leaves muPageNoLocation unchanged from any earlier
          ' read.
          Select Case sPageLocation
            Case "None"
              muPageNoLocation = EnumPageNoLocation.None
            Case "Header"
              muPageNoLocation = EnumPageNoLocation.Header
            Case "Footer"
              muPageNoLocation = EnumPageNoLocation.Footer
          End Select

          .Reader_GetFieldValue(oDataReader, sDateLocation, "DateLocation")
          Select Case sDateLocation
            Case "None"
              muDateLocation = EnumDateLocation.None
            Case "Header"
              muDateLocation = EnumDateLocation.Header
          End Select

          .Reader_GetFieldValue(oDataReader, mnLogoHeight, "GraphicsMaxHeight")
          .Reader_GetFieldValue(oDataReader, mnLogoWidth, "GraphicsMaxWidth")

          .Reader_GetFieldValue(oDataReader, sFileNamePath, "GraphicsFileName")
          ' When the stored logo path is missing, the file is looked for in the application
          ' startup folder under the name returned by mGlobal.ExtractFileName; if it is not there
          ' either, the path becomes "" and no file is used.
          If Not File.Exists(sFileNamePath) Then
            sFileName = mGlobal.ExtractFileName(sFileNamePath)
            sFileNamePath = Application.StartupPath & "\" & sFileName
            If Not File.Exists(sFileNamePath) Then sFileNamePath = ""
          End If
          .Reader_GetFieldValue(oDataReader, sFileAlign, "GraphicsFileAlign")

          ' Logo 1 uses the fallback path above; logo 2 below is given the stored
          ' GraphicsFileName2 path without that check.
          bAns = SetGraphicsProperties(moLogo1, sFileNamePath, sFileAlign, mnLogoHeight, mnLogoWidth)

          If bAns Then

            .Reader_GetFieldValue(oDataReader, sFileNamePath, "GraphicsFileName2")
            .Reader_GetFieldValue(oDataReader, sFileAlign, "GraphicsFileAlign2")

            bAns = SetGraphicsProperties(moLogo2, sFileNamePath, sFileAlign, mnLogoHeight, mnLogoWidth)

            If bAns Then

              '************************************************************************************************************************************
              ' "PageSettings"
              '************************************************************************************************************************************
              .Reader_GetFieldValue(oDataReader, sPortrait, "PrintPortrait")
              ' The margins are read as Single despite the s prefix and passed straight to
              ' SetPageSettings.
              .Reader_GetFieldValue(oDataReader, sLeftMargin, "MarginLeft")
              .Reader_GetFieldValue(oDataReader, sRightMargin, "MarginRight")
              .Reader_GetFieldValue(oDataReader, sTopMargin, "MarginTop")
              .Reader_GetFieldValue(oDataReader, sBottomMargin, "MarginBottom")

              ' A failed SetPageSettings skips the title and every later block.
              bAns = SetPageSettings(moPageSettings, sPortrait, sLeftMargin, sRightMargin, sTopMargin, sBottomMargin)

              '*************************************************************************************************************************************
              '*********************************************************************************************************************************
              'ReportHeader
              '*************************************************************************************************************************************
              .Reader_GetFieldValue(oDataReader, sText, "Title")
              .Reader_GetFieldValue(oDataReader, sFontName, "TitleFontName")
              .Reader_GetFieldValue(oDataReader, iFontSize, "TitleFontSize")
              .Reader_GetFieldValue(oDataReader, sBold, "TitleBold")
              .Reader_GetFieldValue(oDataReader, sItalic, "TitleItalic")
              .Reader_GetFieldValue(oDataReader, sFileAlign, "TitleAlign")
              .Reader_GetFieldValue(oDataReader, lFontColor, "TitleColor")

              ' A stored name of one space means no font was chosen. A size of zero, which is what
              ' the comparison with Nothing tests, is replaced by the default size: 8.25 becomes 8
              ' through CInt.
              If sFontName = " " Then sFontName = oDefaultFont.Name
              If iFontSize = Nothing Then iFontSize = CInt(oDefaultFont.Size)

              ' The title is only set when the page settings succeeded.
              If bAns Then bAns = SetTextElementProperties(moReportHeader, sText, sFontName, iFontSize, sBold, sItalic, lFontColor, sFileAlign)
              If bAns Then

                'PageHeader
                '*************************************************************************************************************************
                .Reader_GetFieldValue(oDataReader, sText, "Header")

                ' The same locals are reused for each text block, so each block must read all of
                ' its own columns before calling SetTextElementProperties.
                .Reader_GetFieldValue(oDataReader, sFontName, "HeaderFontName")
                .Reader_GetFieldValue(oDataReader, iFontSize, "HeaderFontSize")
                .Reader_GetFieldValue(oDataReader, sBold, "HeaderBold")
                .Reader_GetFieldValue(oDataReader, sItalic, "HeaderItalic")
                .Reader_GetFieldValue(oDataReader, sFileAlign, "HeaderAlign")
                .Reader_GetFieldValue(oDataReader, lFontColor, "HeaderColor")

                If sFontName = " " Then sFontName = oDefaultFont.Name
                If iFontSize = Nothing Then iFontSize = CInt(oDefaultFont.Size)

                bAns = SetTextElementProperties(moPageHeader, sText, sFontName, iFontSize, sBold, sItalic, lFontColor, sFileAlign)

                If bAns Then
                  '**************************************************************************************************************************
                  'PageFooter
                  '**************************************************************************************************************************
                  .Reader_GetFieldValue(oDataReader, sText, "Footer")

                  .Reader_GetFieldValue(oDataReader, sFontName, "FooterFontName")
                  .Reader_GetFieldValue(oDataReader, iFontSize, "FooterFontSize")
                  .Reader_GetFieldValue(oDataReader, sBold, "FooterBold")
                  .Reader_GetFieldValue(oDataReader, sItalic, "FooterItalic")
                  .Reader_GetFieldValue(oDataReader, sFileAlign, "FooterAlign")
                  .Reader_GetFieldValue(oDataReader, lFontColor, "FooterColor")

                  If sFontName = " " Then sFontName = oDefaultFont.Name
                  If iFontSize = Nothing Then iFontSize = CInt(oDefaultFont.Size)

                  bAns = SetTextElementProperties(moPageFooter, sText, sFontName, iFontSize, sBold, sItalic, lFontColor, sFileAlign)


                  If bAns Then
                    '***************************************************************************************************************************************************
                    'ReportFooter
                    '****************************************************************************************************************************************************
                    .Reader_GetFieldValue(oDataReader, sText, "Comments")
                    .Reader_GetFieldValue(oDataReader, sFontName, "CommentsFontName")
                    .Reader_GetFieldValue(oDataReader, iFontSize, "CommentsFontSize")
                    .Reader_GetFieldValue(oDataReader, sBold, "CommentsBold")
                    .Reader_GetFieldValue(oDataReader, sItalic, "CommentsItalic")
                    .Reader_GetFieldValue(oDataReader, sFileAlign, "CommentsAlign")
                    .Reader_GetFieldValue(oDataReader, lFontColor, "CommentsColor")

                    If sFontName = " " Then sFontName = oDefaultFont.Name
                    If iFontSize = Nothing Then iFontSize = CInt(oDefaultFont.Size)

                    bAns = SetTextElementProperties(moReportFooter, sText, sFontName, iFontSize, sBold, sItalic, lFontColor, sFileAlign)

                  End If
                End If
              End If
            End If
          End If
        End With
      Catch ex As Exception
        bAns = False
        msErrorMsg = mGlobal.GetLangString(318)
        'for non VB error handling log
        If moException.WriteToLog Then
          msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(308)
        End If
        moException.HandleException(ex)
      Finally
        ' The result is assigned in Finally, so a False from any stage, or from the Catch block,
        ' is returned without reaching the later stages.
        ReadGeneralProperties = bAns
        System.Windows.Forms.Cursor.Current = Cursors.Default
      End Try
    Finally

    End Try

  End Function

  ''' <summary>
  ''' Copies the text, font, alignment and colour onto the given text element, returning False if
  ''' any step throws.
  ''' </summary>
  Private Function SetTextElementProperties(ByRef moTextElement As cTextElement, ByVal sText As String, ByVal sFontName As String, ByVal iFontSize As Integer, ByVal sBold As String, ByVal sItalic As String, ByVal lColor As Long, ByVal sAlign As String) As Boolean

    Try

      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

      With moTextElement
        .Text = sText


        SetFontProperties(.Font, sFontName, iFontSize, sBold, sItalic)

        ' Alignment text other than "Left", "Center" or "Right" leaves the element's current
        ' alignment.
        Select Case sAlign
          Case "Left"
            .Align = Alignments.LeftAlign
          Case "Center"
            .Align = Alignments.CenterAlign
          Case "Right"
            .Align = Alignments.RightAlign
        End Select

        ' The stored Long is read as a 32-bit ARGB value, with alpha in the top byte: 255 gives
        ' alpha 0, red 0, green 0 and blue 255. A Long outside the Int32 range makes CInt throw,
        ' which returns False.
        .Color = Color.FromArgb(CInt(lColor))

      End With
      SetTextElementProperties = True

    Catch ex As Exception
      ' Only message 313 is recorded here, with 308 appended when logging is on; the exception is
      ' not passed to moException.HandleException.
      SetTextElementProperties = False
      msErrorMsg = mGlobal.GetLangString(313)
      'for non VB error handling log
      If moException.WriteToLog Then
        msErrorMsg = msErrorMsg & vbNewLine & mGlobal.GetLangString(308)
      End If
    Finally
      System.Windows.Forms.Cursor.Current = Cursors.Default
    End Try

  End Function

End Class
