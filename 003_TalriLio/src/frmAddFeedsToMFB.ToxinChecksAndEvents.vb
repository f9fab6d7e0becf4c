' Screens feed component values against configured limits and handles the events of a form that
' moves feeds from a library grid into a master feed grid and then imports them. Both check
' functions compare fields of a cFeedChemicalComponent with a MaxLimit looked up by
' cChemicalCompEnum. The mycotoxin check rejects a feed at the first value above its limit. The
' bioavailability check instead zeroes each value above its limit. The event handlers share form
' state such as msDefaultMill, mbProcessComplete and library row Tags, and send every caught
' exception to moException.HandleException.
Imports LanriVex
Imports PriroZo

Partial Public Class frmAddFeedsToMFB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when all eighteen mycotoxin values are at or below their MaxLimit; a value
    ''' equal to its limit passes. Each check after the first is guarded by the flag, so once one
    ''' value fails, the remaining checks are skipped and the result stays False. Example: if
    ''' Aflatoxin_B1 is within its limit and Aflatoxin_B2 is above it, the flag turns False at the
    ''' second check and none of the sixteen later limits is looked up. The component's values are
    ''' left unchanged.
    ''' </summary>
    Private Function CheckMycotoxinComponentValue(ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

        Dim bUnderMycotoxinLimit As Boolean = True

        Try

            ' Limits are read from Mycotoxin_ChemicalComponents on every call. Any exception from
            ' a lookup or comparison ends in the Catch, which returns False.
            If oFeedChemicalComponent.Mycotoxin_Aflatoxin_B1 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_B1).MaxLimit Then
                bUnderMycotoxinLimit = True
            Else
                bUnderMycotoxinLimit = False
            End If

            ' Each later check runs only while every earlier value has passed; the same pattern
            ' repeats down to Zearalenone.
            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Aflatoxin_B2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_B2).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Aflatoxin_G1 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_G1).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Aflatoxin_G2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Aflatoxin_G2).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Citrinin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Citrinin).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_DON_15_Acetyl <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_DON_15_Acetyl).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_DON_3_Acetyl <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_DON_3_Acetyl).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Ergot <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Ergot).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Fumonisin_B1 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B1).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Fumonisin_B2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B2).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Fumonisin_B3 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Fumonisin_B3).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Mold <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Mold).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Ochratoxin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Ochratoxin).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Patulin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Patulin).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Slaframine <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Slaframine).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_T2 <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_T2).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Vomitoxin <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Vomitoxin).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

            If bUnderMycotoxinLimit = True Then
                If oFeedChemicalComponent.Mycotoxin_Zearalenone <= cChemicalComponent.Mycotoxin_ChemicalComponents(cChemicalCompEnum.Mycotoxin_Zearalenone).MaxLimit Then
                    bUnderMycotoxinLimit = True
                Else
                    bUnderMycotoxinLimit = False
                End If
            End If

        Catch ex As Exception
            bUnderMycotoxinLimit = False
            moException.HandleException(ex)
        Finally
            ' Set in Finally so a result is returned even after an exception. If a limit lookup
            ' throws, the Catch has set the flag False, so the feed is not within limits.
            CheckMycotoxinComponentValue = bUnderMycotoxinLimit
        End Try

    End Function

    ''' <summary>
    ''' Compares eighteen bioavailability values with their MaxLimit and overwrites any value above
    ''' its limit with 0.0 on the passed component, so the caller sees the corrected values
    ''' afterwards. Unlike the mycotoxin check, an over-limit value does not clear the flag; only
    ''' the Catch sets it False. Every value is therefore checked, and the result is True unless an
    ''' exception occurs. Example: if BioAvails_K exceeds its limit, K becomes 0.0 and Mg through ZN
    ''' are still checked.
    ''' </summary>
    Private Function CheckBioAvailComponentValue(
        ByRef oFeedChemicalComponent As cFeedChemicalComponent) As Boolean

        Dim bIsUnder100 As Boolean = True

        Try
            ' These limits come from BioAvails_ChemicalComponents, a separate collection from the
            ' mycotoxin limits, although it is indexed by the same enum type.
            If oFeedChemicalComponent.BioAvails_Ca <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Ca).MaxLimit Then
                bIsUnder100 = True
            Else
                ' The out-of-range value is replaced with zero rather than clamped to the limit,
                ' and the flag stays True.
                oFeedChemicalComponent.BioAvails_Ca = 0.0
            End If

            ' Outside an exception the flag is never False here, so each of the following checks
            ' always runs.
            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_CL <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CL).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_CL = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_CO <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CO).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_CO = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_CU <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_CU).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_CU = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_FE <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_FE).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_FE = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_I <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_I).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_I = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_INOUTTED_DCAD1 <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD1).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_INOUTTED_DCAD1 = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_INOUTTED_DCAD2 <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_INOUTTED_DCAD2).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_INOUTTED_DCAD2 = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_K <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_K).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_K = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_Mg <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Mg).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_Mg = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_Na <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_Na).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_Na = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_P <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_P).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_P = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_S <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_S).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_S = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_SE <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_SE).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_SE = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_VIT_A <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_A).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_VIT_A = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_VIT_D <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_D).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_VIT_D = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_VIT_E <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_VIT_E).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_VIT_E = 0.0
                End If
            End If

            If bIsUnder100 = True Then
                If oFeedChemicalComponent.BioAvails_ZN <= cChemicalComponent.BioAvails_ChemicalComponents(cChemicalCompEnum.BioAvails_ZN).MaxLimit Then
                    bIsUnder100 = True
                Else
                    oFeedChemicalComponent.BioAvails_ZN = 0.0
                End If
            End If

        Catch ex As Exception
            bIsUnder100 = False
            moException.HandleException(ex)
        Finally
            ' Returned from Finally as well, so a handled exception yields False (the values after
            ' the throw were not checked), and any values zeroed before it stay zeroed on the
            ' component.
            CheckBioAvailComponentValue = bIsUnder100
        End Try
    End Function

    ''' <summary>
    ''' Runs once when the form loads. InitializeCommonObjects sits outside the Try, so an exception
    ''' there goes to the caller rather than to moException. Inside the Try, the first step that
    ''' throws skips every step after it.
    ''' </summary>
    Private Sub frmAddFeedsToMFB_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '-------------------------------------------------------------------------------------------------------
        '   Purpose:    To initialize objects and set language for the screen
        '------------------------------------------------------------------------------------------
        InitializeCommonObjects()

        Try

            LoadFromLangFile()
            SetButtonStatus()
            SetFormProperties()

            Call mHandleFeedForm.FillMills(Nothing, moMillsData)
            AddColumnsToFeedFromLibraryGrid()
            AddColumnsToMasterFeedsGrid()
            ' The grid columns are created before FillFeedTypes. If filling the combo selects a
            ' type, cmbFeedType_SelectedIndexChanged runs GetFeedFromLibrary against grids that
            ' already have their columns.
            FillFeedTypes()
            AddHandlers()
            ' The default mill is read here and read again in btnAddToMasterFeedGrid_Click before
            ' feeds are assigned, so a value that changes after load is picked up there.
            msDefaultMill = GetDefaultMill()
            GetDefaultFeedLibrary()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows progress text raised by moFeedsFromLibrary. Refresh repaints the status strip at once,
    ''' and DoEvents processes pending messages so the text appears while the work is still running
    ''' on the UI thread. DoEvents also lets other queued events, such as clicks, run before that
    ''' work finishes.
    ''' </summary>
    Private Sub moFeedsFromLibrary_DisplayMessage(sMessage As String) Handles moFeedsFromLibrary.DisplayMessage

        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Ticks the Select cell of every library row, including feeds already added.
    ''' btnAddToMasterFeedGrid_Click later skips those through IsFeedExistsInGrid.
    ''' </summary>
    Private Sub btnSelectAll_Click(sender As Object, e As EventArgs)

        '-------------------------------------------------------------------------------------------------------
        '   Purpose: Select all feeds in grid
        '------------------------------------------------------------------------------------------

        Dim iIndex As Integer = 0

        Try

            For iIndex = 0 To grdFeedLibrary.RowCount - 1

                grdFeedLibrary.Rows(iIndex).Cells(msCol_Select).Value = True

            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Only clears the Select ticks; feeds already copied to the master grid stay there.
    ''' </summary>
    Private Sub btnUnSelectAll_Click(sender As Object, e As EventArgs)

        '-------------------------------------------------------------------------------------------------------
        '   Purpose: to unselect all feeds in grid
        '------------------------------------------------------------------------------------------
        Dim iIndex As Integer = 0

        Try

            For iIndex = 0 To grdFeedLibrary.RowCount - 1

                grdFeedLibrary.Rows(iIndex).Cells(msCol_Select).Value = False

            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Copies every ticked library feed that is not yet in the master grid through
    ''' AssignFeedToMasterGrd, then refreshes button states.
    ''' </summary>
    Private Sub btnAddToMasterFeedGrid_Click(sender As Object, e As EventArgs)

        Dim iRowIndex As Integer = 0

        Try

            ' Commits a pending edit first so a Select box the user has just ticked is counted;
            ' otherwise that cell would still report its previous value.
            If grdFeedLibrary.CurrentCell.IsInEditMode = True Then
                grdFeedLibrary.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If

            msDefaultMill = GetDefaultMill()

            For iRowIndex = grdFeedLibrary.RowCount - 1 To 0 Step -1

                ' The checkbox cell's FormattedValue is compared as the text "True", so only
                ' ticked rows match; unticked or empty cells do not.
                If grdFeedLibrary.Rows(iRowIndex).Cells(msCol_Select).FormattedValue = "True" Then

                    If Not IsFeedExistsInGrid(iRowIndex) Then
                        ' Concatenating with an empty string turns a Nothing feed index into ""
                        ' before it is passed on.
                        AssignFeedToMasterGrd(("" & grdFeedLibrary.Rows(iRowIndex).Cells(msCol_FeedIndex).Value), iRowIndex)
                        SetButtonStatus()
                    End If

                End If

            Next iRowIndex

            SetButtonStatus()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same ClearSelectedFeeds routine that btnImport_Click runs after a successful save.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click

        '-------------------------------------------------------------------------------------------------------
        '   Purpose: to remove all feeds from the master feed grid
        '------------------------------------------------------------------------------------------

        Try

            ClearSelectedFeeds()

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Validates the gathered feeds and saves composite feeds. When validation reported errors, it
    ''' also saves feed details, and it then sets the status text. ValidateSelectedGrids fills both
    ''' tables and both flags ByRef. When it returns False nothing is saved, but the log button can
    ''' still be enabled below.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click

        Dim oDT_ImportedComposites As DataTable = Nothing
        Dim oDT_CompositeErrors As DataTable = Nothing

        Dim bIsError As Boolean = False
        Dim bSkippedComposites As Boolean = False

        Try

            If ValidateSelectedGrids(oDT_ImportedComposites, oDT_CompositeErrors, bIsError, bSkippedComposites) = True Then
                If oDT_ImportedComposites Is Nothing = False Then
                    ' The error table is copied so that the IsCompSaved column added next does not
                    ' alter oDT_CompositeErrors, which goes to SaveComposites unchanged. Every
                    ' exported row then starts with IsCompSaved set to "N".
                    moDT_CompositeToImport = oDT_ImportedComposites
                    moDT_CompositeToExport = oDT_CompositeErrors.Copy()
                    moDT_CompositeToExport.Columns.Add("IsCompSaved")

                    For Each rowComposite As DataRow In moDT_CompositeToExport.Rows
                        rowComposite("IsCompSaved") = "N"
                    Next

                    ' The grids are cleared and import is disabled here only when the save
                    ' succeeded and validation reported no errors. When there were errors,
                    ' clearing depends on the feed-detail save below.
                    If SaveComposites(oDT_ImportedComposites, oDT_CompositeErrors, False) = True Then
                        If bIsError = False Then
                            moFeedToGetFromFeedLibrary.Rows.Clear()
                            btnImport.Enabled = False
                            ClearSelectedFeeds()
                        End If
                    Else

                    End If
                End If

                If bIsError Then

                    ' On a failed save with an ErrorMessage, the message is shown and the grids
                    ' are kept. A failure with an empty ErrorMessage is handled like success and
                    ' clears them.
                    If moFeedFromMaster.SaveFeedDetails() Then

                        moFeedToGetFromFeedLibrary.Rows.Clear()
                        btnImport.Enabled = False
                        ClearSelectedFeeds()

                    Else
                        ' not saved succefully
                        ' some unwanted things made composite nutrition feed to not save
                        ' so please check for error message and 
                        ' if it is not empty then show it on the screen

                        If moFeedFromMaster.ErrorMessage <> "" Then
                            MessageBox.Show(moFeedFromMaster.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            moFeedToGetFromFeedLibrary.Rows.Clear()
                            btnImport.Enabled = False
                            ClearSelectedFeeds()
                        End If

                    End If

                Else

                End If

                ' One of two language strings is chosen depending on whether validation skipped
                ' any composites. The status is set whenever validation passes, even if a save
                ' failed.
                If bSkippedComposites Then
                    lblStatus.Text = GetLangString(752)
                Else
                    lblStatus.Text = GetLangString(576)
                End If

            Else

            End If

            ' The log button is enabled whenever logging is on, whatever the validation or save
            ' results were.
            If mbWriteLog Then
                btnViewLog.Enabled = True
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same status display as moFeedsFromLibrary_DisplayMessage, here for messages raised by
    ''' moFeedFromMaster. DoEvents lets the strip repaint while that object is still working.
    ''' </summary>
    Private Sub moFeedFromMaster_DisplayMessage(sMessage As String) Handles moFeedFromMaster.DisplayMessage

        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Adds one feed when its Select cell is clicked; a RowIndex below zero is the header and is
    ''' ignored. The row Tag records that the feed was added. An untagged row is assigned, tagged
    ''' "A" and has its first cell's "+" text cleared, so a second click on the same row does
    ''' nothing.
    ''' </summary>
    Private Sub grdFeedLibrary_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdFeedLibrary.CellContentClick

        '-------------------------------------------------------------------------------------------------------
        '   Purpose: to select the feeds from library grid
        '------------------------------------------------------------------------------------------
        Dim bReturn As Boolean = False

        Try

            If e.RowIndex >= 0 Then

                If Me.grdFeedLibrary.Columns(e.ColumnIndex).Name = msCol_Select Then

                    If grdFeedLibrary.Rows(e.RowIndex).Tag = "" Then

                        AssignFeedToMasterGrd(grdFeedLibrary.CurrentRow.Cells(msCol_FeedIndex).Value, e.RowIndex)
                        grdFeedLibrary.Rows(e.RowIndex).Tag = "A"
                        grdFeedLibrary.Rows(e.RowIndex).Cells(0).Value = ""
                        btnSelectFile.Enabled = False
                    Else

                    End If

                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' SelectedIndex is -1 when nothing is selected, for example while the list is cleared or
    ''' refilled, and the library is not reloaded then.
    ''' </summary>
    Private Sub cmbFeedType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFeedType.SelectedIndexChanged

        If cmbFeedType.SelectedIndex > -1 Then
            GetFeedFromLibrary()
        End If

    End Sub

    ''' <summary>
    ''' Sending Tab on entering a read-only cell moves focus to the next cell. That cell's CellEnter
    ''' repeats the step, so the user stops only on editable cells.
    ''' </summary>
    Private Sub grdFeedLibrary_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdFeedLibrary.CellEnter

        If grdFeedLibrary.CurrentCell.ReadOnly Then
            System.Windows.Forms.SendKeys.Send("{tab}")
        End If

    End Sub

    ''' <summary>
    ''' Runs SetRowStatus on each text change in the editing TextBox. The grid reuses one editing
    ''' control across cells, so the handler is removed before it is added; otherwise each edit
    ''' would attach it again and it would run several times per change.
    ''' </summary>
    Private Sub grdFeedLibrary_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdFeedLibrary.EditingControlShowing

        '-------------------------------------------------------------------------------------------------------
        '   Purpose: to allow to enter numeric values only in Grid
        '------------------------------------------------------------------------------------------
        Dim txt As System.Windows.Forms.TextBox

        Try

            If TypeOf e.Control Is TextBox Then
                txt = CType(e.Control, TextBox)
                RemoveHandler txt.TextChanged, AddressOf SetRowStatus
                AddHandler txt.TextChanged, AddressOf SetRowStatus
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' A click in the remove column deletes that row through DeleteGridRow and refreshes button
    ''' states; clicks in other columns do nothing.
    ''' </summary>
    Private Sub grdSelectedFeeds_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdSelectedFeeds.CellClick

        '-------------------------------------------------------------------------
        ' Purpose      : Delete the Contact detail from the grid on the click
        '                of 'X' column.
        '-------------------------------------------------------------------------
        Try
            If Me.grdSelectedFeeds.Columns(e.ColumnIndex).Name = msCol_Remove Then
                DeleteGridRow(sender, e)
                SetButtonStatus()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Skips read-only cells the same way as grdFeedLibrary_CellEnter.
    ''' </summary>
    Private Sub grdSelectedFeeds_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdSelectedFeeds.CellEnter

        '-------------------------------------------------------------------------
        ' Purpose      : To move to the next column
        '-------------------------------------------------------------------------
        If Me.grdSelectedFeeds.CurrentCell.ReadOnly Then
            System.Windows.Forms.SendKeys.Send("{tab}")
        End If

    End Sub

    ''' <summary>
    ''' Runs CheckKeyISAllowd on each key press in the editing TextBox. Removing the handler first
    ''' keeps exactly one copy attached to the reused editing control.
    ''' </summary>
    Private Sub grdSelectedFeeds_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles grdSelectedFeeds.EditingControlShowing

        '-------------------------------------------------------------------------------------------------------
        '   Purpose: to allow to enter numeric values only in Grid
        '------------------------------------------------------------------------------------------------------
        Dim txt As System.Windows.Forms.TextBox

        If TypeOf e.Control Is TextBox Then
            txt = CType(e.Control, TextBox)
            RemoveHandler txt.KeyDown, AddressOf CheckKeyISAllowd
            AddHandler txt.KeyDown, AddressOf CheckKeyISAllowd
        End If

    End Sub

    ''' <summary>
    ''' Column 0 must be a button cell. If it is not, the cast throws and the exception is handled
    ''' without labelling the row.
    ''' </summary>
    Private Sub grdSelectedFeeds_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdSelectedFeeds.RowsAdded

        ' Add the 'X" remove contact icon in the 'Remove' column
        Dim cbCell As DataGridViewButtonCell

        Try
            cbCell = CType(Me.grdSelectedFeeds.Rows(e.RowIndex).Cells(0), DataGridViewButtonCell)

            cbCell.Value = "X"
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Labels column 0 of each new library row with "+", the text that
    ''' grdFeedLibrary_CellContentClick clears once the row's feed has been added.
    ''' </summary>
    Private Sub grdFeedLibrary_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles grdFeedLibrary.RowsAdded

        Dim cbCell As DataGridViewButtonCell

        Try
            cbCell = CType(Me.grdFeedLibrary.Rows(e.RowIndex).Cells(0), DataGridViewButtonCell)

            cbCell.Value = "+"
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' mbProcessComplete is reset on every key and set True only after an Enter search finishes.
    ''' txtSearchFor_Validating reads it so that leaving the box right after Enter does not search a
    ''' second time. If GetFeedFromLibrary throws, the flag stays False.
    ''' </summary>
    Private Sub txtSearchFor_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearchFor.KeyDown

        '-------------------------------------------------------------------------------------------------------
        '   Purpose: to get the relevent feeds from the grid
        '------------------------------------------------------------------------------------------
        Try

            mbProcessComplete = False

            If e.KeyCode = Keys.Enter Then
                GetFeedFromLibrary()
                mbProcessComplete = True
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Typing any non-blank text empties the library grid until a search runs on Enter or when
    ''' focus leaves the box. Emptying the box, or leaving only spaces, reloads the library at once.
    ''' </summary>
    Private Sub txtSearchFor_TextChanged(sender As Object, e As EventArgs) Handles txtSearchFor.TextChanged

        If Me.txtSearchFor.Text.Trim <> "" Then
            grdFeedLibrary.Rows.Clear()
        Else
            GetFeedFromLibrary()
        End If

    End Sub

    ''' <summary>
    ''' Searches when focus leaves the box with text in it and no Enter search has run since the
    ''' last key. Text of only spaces passes this test, unlike the Trim test in
    ''' txtSearchFor_TextChanged.
    ''' </summary>
    Private Sub txtSearchFor_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtSearchFor.Validating

        If mbProcessComplete = False Then
            If txtSearchFor.Text <> "" Then
                GetFeedFromLibrary()
            End If
        End If

    End Sub

    Private Sub frmAddFeedsToMFB_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

End Class
