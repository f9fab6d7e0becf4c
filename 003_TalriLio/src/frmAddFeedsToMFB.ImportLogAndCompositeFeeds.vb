' Holds the form's import-log writers and the routine that copies a composite's feeds into the
' master feed bank. Five writers each build a fresh cLogDetails on the shared moLog field. Each
' appends one localized line about a composite, feed or mill entry and its source ID to
' AddFeedToMasterFeedBank.Log in the application path, then clears moLog in Finally. Three of
' those writers also raise mbWriteLog. SaveFeedsInComposite matches library feeds to a composite's
' feeds, picks a mill, then adds new feeds to a local cFeed_Master or updates the form-level
' moFeedFromMaster, and saves. The remaining handlers pick and validate the feed library and show
' the same log file.
#Region " Imports "

Imports LanriVex
Imports PriroZo

#End Region

Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

#Region ""

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Records a composite that could not be found, as text strings 762 and 599, the name, string
    ''' 763, then the source ID. Unlike the entry writers, it leaves mbWriteLog unchanged.
    ''' </summary>
    Private Sub WriteNotFoundCompositesToLog(ByVal sCompositeName As String, _
                                            ByVal sSourceID As String)

        Try

            moLog = New cLogDetails
            moLog.AppendToFile = True
            moLog.LogFileName = cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLog.ApplicationName = "JALNENEX"
            moLog.AppProcessType = cLogDetails.ProcessType.Other

            Dim logOpen As Boolean = moLog.OpenLogFile
            moLog.WriteLineIntoLogfile(mGlobal.GetLangString(762) & " " & mGlobal.GetLangString(599) & " " & _
                                       sCompositeName & " " & mGlobal.GetLangString(763) & " " & sSourceID, False)
            moLog.CloseLogFile()

        Catch ex As Exception
            ' A failure anywhere in opening, writing or closing goes to the form's exception
            ' handler, and the Finally below still releases moLog so the next writer starts from a
            ' new object.
            moException.HandleException(ex)
        Finally
            moLog = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records a duplicate composite with the same layout as the not-found writer but string 836
    ''' first, and adds string 838 on a second line via vbCrLf. It also leaves mbWriteLog unchanged.
    ''' </summary>
    Private Sub WriteDupliacteCompositesToLog(ByVal sCompositeName As String, _
                                           ByVal sSourceID As String)

        Try

            moLog = New cLogDetails
            moLog.AppendToFile = True
            moLog.LogFileName = cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLog.ApplicationName = "JALNENEX"
            moLog.AppProcessType = cLogDetails.ProcessType.Other

            Dim logOpen As Boolean = moLog.OpenLogFile
            moLog.WriteLineIntoLogfile(mGlobal.GetLangString(836) & " " & mGlobal.GetLangString(599) & " " & _
                                       sCompositeName & " " & mGlobal.GetLangString(763) & " " & sSourceID & vbCrLf & mGlobal.GetLangString(838), False)
            moLog.CloseLogFile()

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            moLog = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records a feed entry that could not be found, using string 761 as the lead text.
    ''' </summary>
    Private Sub WriteNotFoundEntriesToLog(ByVal sName As String, _
                                          ByVal sSourceID As String)

        Try

            moLog = New cLogDetails
            moLog.AppendToFile = True
            moLog.LogFileName = cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLog.ApplicationName = "JALNENEX"
            moLog.AppProcessType = cLogDetails.ProcessType.Other

            Dim logOpen As Boolean = moLog.OpenLogFile
            moLog.WriteLineIntoLogfile(mGlobal.GetLangString(761) & " " & mGlobal.GetLangString(599) & " " & _
                                       sName & " " & mGlobal.GetLangString(763) & " " & sSourceID, False)
            moLog.CloseLogFile()
            ' The flag is raised only after the write and close finish, because an exception in
            ' either jumps past this line.
            mbWriteLog = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            moLog = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records a mill entry that could not be found, using string 837 as the lead text, and raises
    ''' mbWriteLog the same way as the entry writer above.
    ''' </summary>
    Private Sub WriteNotFoundMillEntriesToLog(ByVal sName As String, _
                                        ByVal sSourceID As String)

        Try

            moLog = New cLogDetails
            moLog.AppendToFile = True
            moLog.LogFileName = cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLog.ApplicationName = "JALNENEX"
            moLog.AppProcessType = cLogDetails.ProcessType.Other

            Dim logOpen As Boolean = moLog.OpenLogFile
            moLog.WriteLineIntoLogfile(mGlobal.GetLangString(837) & " " & mGlobal.GetLangString(599) & " " & _
                                       sName & " " & mGlobal.GetLangString(763) & " " & sSourceID, False)
            moLog.CloseLogFile()
            mbWriteLog = True

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            moLog = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Records a feed whose nutrient values were rejected, as string 760, the feed name, string
    ''' 763, the source ID and string 785.
    ''' </summary>
    Private Sub WriteFeedWithIncorrectNutrientValues(ByVal sFeedName As String, _
                                                     ByVal sSourceID As String)

        Try

            moLog = New cLogDetails
            moLog.AppendToFile = True
            moLog.LogFileName = cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLog.ApplicationName = "JALNENEX"
            moLog.AppProcessType = cLogDetails.ProcessType.Other

            Dim logOpen As Boolean = moLog.OpenLogFile
            moLog.WriteLineIntoLogfile(mGlobal.GetLangString(760) & " " & mGlobal.GetLangString(599) & " " & _
                                       sFeedName & " " & mGlobal.GetLangString(763) & " " & sSourceID & " " & mGlobal.GetLangString(785), False)
            ' Here the flag is set before CloseLogFile, so it stays True even if closing the file
            ' throws.
            mbWriteLog = True
            moLog.CloseLogFile()

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            moLog = Nothing
        End Try
    End Sub


#End Region

#Region "Event Trigger Functions"

    'select the file from Feed Library
    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click
        Try

            ' Selection runs first, and validation then checks the file that selection left
            ' behind.
            SelectFeedLibrary()

            If ValidateFeedLibraryFile() = False Then

                ' A rejected file clears the feed-type choice, the grid and the path label. It
                ' also stores an empty string under the default-library key, so the bad file is
                ' not offered again.
                cmbFeedType.SelectedIndex = -1
                grdFeedLibrary.Rows.Clear()
                MessageBox.Show(mGlobal.GetLangString(579), mGlobal.gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                lblSelectFeeLibrary.Text = ""
                mGlobal.SaveKeyToConfig(msDefaultFeedLibrary, "")
                btnImportAll.Enabled = False
                btnViewLog.Enabled = False
                mbWriteLog = False
            Else
                ' A valid file stores the label text as the default library and enables Import
                ' All.
                btnImportAll.Enabled = True
                mGlobal.SaveKeyToConfig(msDefaultFeedLibrary, lblSelectFeeLibrary.Text)
                ' Both branches disable View Log and reset mbWriteLog, so log state from a
                ' previous library does not carry over to the new one.
                btnViewLog.Enabled = False
                mbWriteLog = False
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the feeds of a composite to the master feed bank or updates the existing ones
    ''' </summary>
    ''' <param name="oFeedsFromComposite"></param>
    ''' <param name="iCompIndex"></param>
    ''' <param name="oCompositeToAdd"></param>
    ''' <history>
    '''   Added MillID validation, adding feed with Default mill , if feed mill not exists 11/14/2007
    ''' </history>
    Private Function SaveFeedsInComposite(ByVal oFeedsFromComposite As cFeed_Master, _
                                          ByVal iCompIndex As Integer, _
                                          ByVal oCompositeToAdd As cComposite_Master) As Boolean
       
        Dim oFeed As cCompositeFeed
        Dim oFeed_Master As cFeed_Master = Nothing
        Dim iFeed As Integer = 0
        Dim iMillIndex As Integer = 0
        Dim iCurrentIndex As Integer = 0
        Dim bFeedAdded As Boolean = False
        Dim bAddFeed As Boolean = False
        Dim bUpdateFeed As Boolean = False
        Dim oMill As cMill = Nothing
        Dim oMillRows() As DataRow = Nothing
        Dim dtMill As DataTable = Nothing
        Dim sFeedMillID As String = ""
        Dim bIsSkip As Boolean = False
        Try


            ' The mill table is loaded once per call. If GetMills fails, dtMill stays Nothing and
            ' every matched feed falls back to msDefaultMill.
            If IsNothing(oMill) Then oMill = New cMill
            If Not IsNothing(oMill) Then
                If dtMill Is Nothing Then
                    If oMill.GetMills(True) Then
                        dtMill = oMill.MillData
                    End If
                End If
            End If
            ' With no library feeds passed in, nothing is matched or saved and the function
            ' returns False.
            If Not IsNothing(oFeedsFromComposite) Then

                ' oFeed holds the composite's own feeds. oFeed_Master is a new master-feedbank
                ' collection filled from the composite's feed table, and feeds not yet in the bank
                ' are added to it.
                oFeed = oCompositeToAdd.FeedDetails(iCompIndex)
                oFeed_Master = New cFeed_Master
                oFeed_Master.SourceToGetFeeds = LanriVex.mGlobal.SourceForFeed.FromMasterFeedbank
                oFeed_Master.FeedsDataToGetFeeds = oCompositeToAdd.FeedsDataTableInComposite(iCompIndex)
                oFeed_Master.GetFeedDetails()

                ' Every library feed is compared with every feed of the composite. A match needs
                ' both the name and the source to be equal.
                For iFeed = 0 To CInt(oFeedsFromComposite.NoOfFeedsInMasterFeedBank)
                    For iMillIndex = 0 To oCompositeToAdd.FeedDetails(iCompIndex).NoOfFeedsInComposites - 1

                        If oFeed.FeedName(iMillIndex) = oFeedsFromComposite.FeedName(iFeed) And _
                            oFeed.FeedSource(iMillIndex) = oFeedsFromComposite.FeedSource(iFeed) Then
                            If Not dtMill Is Nothing Then
                                ' The mill comes from the composite, not the individual feed, so
                                ' all matches in one composite share it. For example, if the
                                ' composite's mill ID has no row in dtMill, the feed is filed
                                ' under msDefaultMill.
                                oMillRows = dtMill.Select("Mill_ID=" & moGlobalGen.QuotedString(oCompositeToAdd.CompositeMillID(iCompIndex), False))

                                If oMillRows.Length > 0 Then
                                    sFeedMillID = oCompositeToAdd.CompositeMillID(iCompIndex)
                                Else
                                    sFeedMillID = msDefaultMill
                                End If

                            Else
                                sFeedMillID = msDefaultMill
                            End If

                            ' The feed is looked up by name, chosen mill and source ID. An
                            ' existing feed with iCurrentIndex above -1 is updated in place. A
                            ' feed that is not found, or found without a usable index, is added
                            ' instead.
                            If moFeedFromMaster.IsFeedExits(oFeed.FeedName(iMillIndex), sFeedMillID, oFeed.FeedSourceID(iMillIndex), iCurrentIndex) Then
                                If iCurrentIndex > -1 Then
                                    bAddFeed = False
                                    If mbImportAllClicked = False Then
                                        bIsSkip = True
                                    End If

                                Else
                                    bAddFeed = True
                                End If
                            Else
                                bAddFeed = True
                            End If

                            If bAddFeed = True Then

                                ' The fields written below all go to slot iCurrentIndex of
                                ' oFeed_Master, the entry just added.
                                oFeed_Master.AddFeed(iCurrentIndex, oFeed.FeedName(iMillIndex), oFeed.FeedSourceID(iMillIndex), sFeedMillID)

                                lblStatus.Text = mGlobal.GetLangString(546) & " " & oFeedsFromComposite.FeedName(iFeed) & " in Composite " & oCompositeToAdd.CompositeName(iCompIndex)
                                ' The library's chemical component is copied both to the
                                ' composite's feed and to the new master entry.
                                oFeed.FeedChemicalComponent(iMillIndex) = oFeedsFromComposite.FeedChemicalComponent(iFeed)
                                oFeed_Master.FeedChemicalComponent(iCurrentIndex) = oFeedsFromComposite.FeedChemicalComponent(iFeed)

                                ' Prices are stored in English units. An English-unit setting
                                ' copies the price unchanged, and any other setting converts it
                                ' with ConvertValueToEnglishUnit for price.
                                If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
                                    oFeed_Master.FeedPrice(iCurrentIndex) = oFeedsFromComposite.FeedPrice(iFeed)
                                Else
                                    oFeed_Master.FeedPrice(iCurrentIndex) = oFeedsFromComposite.ConvertValueToEnglishUnit(oFeedsFromComposite.FeedPrice(iFeed), LanriVex.mGlobal.ConverionFor.ForPrice)
                                End If

                                oFeed_Master.FeedType(iCurrentIndex) = oFeedsFromComposite.FeedType(iFeed)
                                oFeed_Master.IsFeedEdited(iCurrentIndex) = True
                                oFeed_Master.LastEditedBy(iCurrentIndex) = cInit.CurrentLoggedInUser
                                oFeed_Master.FeedPassword(iCurrentIndex) = oFeedsFromComposite.FeedPassword(iFeed)

                                cFeedbankSettings.GetDefaultSettings()

                                ' The stored lock flag is the inverse of the setting:
                                ' LockedFor_Editing True leaves the feed unlocked, and False locks
                                ' it.
                                If cFeedbankSettings.LockedFor_Editing = True Then
                                    oFeed_Master.IsFeedLockedForEditing(iCurrentIndex) = False
                                Else
                                    oFeed_Master.IsFeedLockedForEditing(iCurrentIndex) = True
                                End If

                                oFeed.IsFeedPurchased(iCurrentIndex) = oFeedsFromComposite.IsFeedPurchased(iFeed)
                                ' Lab, sample, tag and alternate IDs come from the composite's
                                ' feed, not the library feed. The date fields keep only the date
                                ' part.
                                oFeed_Master.FeedLab(iCurrentIndex) = oFeed.FeedLab(iMillIndex)
                                oFeed_Master.FeedLabSampleID(iCurrentIndex) = oFeed.FeedLabSampleID(iMillIndex)
                                oFeed_Master.SampleSubmissionDate(iCurrentIndex) = oFeed.SampleSubmissionDate(iMillIndex).Date
                                oFeed_Master.TAG_ID(iCurrentIndex) = oFeed.TAG_ID(iMillIndex)
                                oFeed_Master.ALT_ID_1(iCurrentIndex) = oFeed.ALT_ID_1(iMillIndex)
                                oFeed_Master.ALT_ID_2(iCurrentIndex) = oFeed.ALT_ID_2(iMillIndex)
                                oFeed_Master.ALT_ID_3(iCurrentIndex) = oFeed.ALT_ID_3(iMillIndex)
                                oFeed_Master.ALT_ID_4(iCurrentIndex) = oFeed.ALT_ID_4(iMillIndex)
                                oFeed_Master.AMTSID(iCurrentIndex) = oFeed.AMTSID(iMillIndex)
                                oFeed_Master.JALNENEX_Name(iCurrentIndex) = oFeed.JALNENEX_Name(iMillIndex)
                                oFeed_Master.JALNENEX_CreateDate(iCurrentIndex) = oFeed.JALNENEX_CreateDate(iMillIndex).Date

                            Else
                                ' An existing feed is updated in the shared moFeedFromMaster at
                                ' its found index, so the change lives in the form-level
                                ' collection, not in oFeed_Master.
                                moFeedFromMaster.IsFeedEdited(iCurrentIndex) = True
                                moFeedFromMaster.FeedChemicalComponent(iCurrentIndex) = oFeedsFromComposite.FeedChemicalComponent(iFeed)
                                ' The same English-unit price rule as in the add branch applies
                                ' here.
                                If cProgramSettings.CurrentUnit = LanriVex.mGlobal.Units.English_Label Then
                                    moFeedFromMaster.FeedPrice(iCurrentIndex) = oFeedsFromComposite.FeedPrice(iFeed)
                                Else
                                    moFeedFromMaster.FeedPrice(iCurrentIndex) = oFeedsFromComposite.ConvertValueToEnglishUnit(oFeedsFromComposite.FeedPrice(iFeed), LanriVex.mGlobal.ConverionFor.ForPrice)
                                End If

                                moFeedFromMaster.FeedType(iCurrentIndex) = oFeedsFromComposite.FeedType(iFeed)
                                moFeedFromMaster.IsFeedEdited(iCurrentIndex) = True
                                moFeedFromMaster.LastEditedBy(iCurrentIndex) = cInit.CurrentLoggedInUser
                                moFeedFromMaster.FeedPassword(iCurrentIndex) = oFeedsFromComposite.FeedPassword(iFeed)

                                cFeedbankSettings.GetDefaultSettings()

                                ' The same inverted lock rule as in the add branch applies here.
                                If cFeedbankSettings.LockedFor_Editing = True Then
                                    moFeedFromMaster.IsFeedLockedForEditing(iCurrentIndex) = False
                                Else
                                    moFeedFromMaster.IsFeedLockedForEditing(iCurrentIndex) = True
                                End If

                                oFeed.IsFeedPurchased(iCurrentIndex) = oFeedsFromComposite.IsFeedPurchased(iFeed)
                                moFeedFromMaster.FeedLab(iCurrentIndex) = oFeed.FeedLab(iMillIndex)
                                moFeedFromMaster.FeedLabSampleID(iCurrentIndex) = oFeed.FeedLabSampleID(iMillIndex)
                                moFeedFromMaster.SampleSubmissionDate(iCurrentIndex) = oFeed.SampleSubmissionDate(iMillIndex).Date
                                moFeedFromMaster.TAG_ID(iCurrentIndex) = oFeed.TAG_ID(iMillIndex)
                                moFeedFromMaster.ALT_ID_1(iCurrentIndex) = oFeed.ALT_ID_1(iMillIndex)
                                moFeedFromMaster.ALT_ID_2(iCurrentIndex) = oFeed.ALT_ID_2(iMillIndex)
                                moFeedFromMaster.ALT_ID_3(iCurrentIndex) = oFeed.ALT_ID_3(iMillIndex)
                                moFeedFromMaster.ALT_ID_4(iCurrentIndex) = oFeed.ALT_ID_4(iMillIndex)
                                moFeedFromMaster.JALNENEX_CreateDate(iCurrentIndex) = oFeed.JALNENEX_CreateDate(iMillIndex).Date

                                ' Unlike the add branch, an updated feed takes AMTSID and
                                ' JALNENEX_Name from the library feed, not from the composite
                                ' feed.
                                moFeedFromMaster.AMTSID(iCurrentIndex) = oFeedsFromComposite.AMTSID(iFeed)
                                moFeedFromMaster.JALNENEX_Name(iCurrentIndex) = oFeedsFromComposite.JALNENEX_Name(iFeed)
                            End If

                        End If

                    Next
                Next

                ' oFeed_Master is saved on every pass. With Import All, moFeedFromMaster is saved
                ' as well, and bFeedAdded then holds only that second result.
                bFeedAdded = oFeed_Master.SaveFeedDetails()
                If mbImportAllClicked = True Then
                    bFeedAdded = moFeedFromMaster.SaveFeedDetails()
                End If

                oFeed = Nothing
            End If

        Catch ex As Exception
            ' Any exception turns the result into False, even if a save had already succeeded.
            bFeedAdded = False
            moException.HandleException(ex)
        Finally
            ' Setting the result in Finally means both the normal and the exception path return
            ' bFeedAdded.
            SaveFeedsInComposite = bFeedAdded
        End Try
    End Function

    ''' <summary>
    ''' Opens the same log file that the writers append to, through ShowLogFile, using the same
    ''' name, application and process type settings.
    ''' </summary>
    Private Sub btnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewLog.Click

        Try

            moLog = New cLogDetails
            moLog.AppendToFile = False
            moLog.LogFileName = cInit.ApplicationPath & "\AddFeedToMasterFeedBank.Log"
            moLog.ApplicationName = "JALNENEX"
            moLog.AppProcessType = cLogDetails.ProcessType.Other
            moLog.ShowLogFile()

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            ' moLog is cleared so a later writer does not reuse this display object.
            moLog = Nothing
        End Try
    End Sub
#End Region

End Class
