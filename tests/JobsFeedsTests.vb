Imports System.IO
Imports Xunit
Imports LanriVex

' Issue 20, jobs 9 and 10 (e-mail, composites), each through its form on JobSetup's start-up,
' with a mill M1 and two feeds added through cMill and cFeed_Master.
Public Class JobsFeedsTests
    Private ReadOnly msFeedbank As String = "FB" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "jf" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        StartJobs()
        Dim oMill As New cMill, oFeeds As New cFeed_Master, i As Integer
        Assert.True(oMill.AddMill(i, "M1"), oMill.ErrorMessage)
        oMill.IsMillSetAsDefault(i) = True
        Assert.True(oMill.SaveMills(), oMill.ErrorMessage)
        For Each sFeed As String In {"Corn", "Soy"}
            oFeeds.AddFeed(i, sFeed, sFeed & "1", "M1")
            oFeeds.FeedType(i) = "Energy"
            oFeeds.FeedPrice(i) = 100
            oFeeds.FeedChemicalComponent(i).General_DM = 80
            oFeeds.IsFeedEdited(i) = True
        Next
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
    End Sub

    ' Runs oAction while a timer hands each form it opens, once, to oAnswer; returns their type names.
    Private Shared Function Answering(ByVal oAction As Action, ByVal oAnswer As Action(Of Form)) As List(Of String)
        Dim aoBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList, asNames As New List(Of String)
        Using oTimer As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler oTimer.Tick, Sub()
                                        Dim oForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) Not aoBefore.Contains(f) AndAlso f.Visible)
                                        If oForm Is Nothing Then Return
                                        aoBefore.Add(oForm)
                                        asNames.Add(oForm.GetType().Name)
                                        oForm.BeginInvoke(New Action(Sub() oAnswer(oForm)))
                                    End Sub
            oAction()
        End Using
        Return asNames
    End Function

    ' Types sText into an input box and accepts it; answers Yes to a message box.
    Private Shared Sub Reply(ByVal oForm As Form, ByVal sText As String)
        If TypeOf oForm Is TalriLio.frmInputBoxDialog Then
            CType(Field(oForm, "txtInputValue"), TextBox).Text = sText
            CType(Field(oForm, "btnOk"), Button).PerformClick()
        Else
            oForm.DialogResult = DialogResult.Yes
        End If
    End Sub

    ' Ticks each row's check box in column sCol as a user's click does: the cell made current, then its content clicked.
    Private Shared Sub Tick(ByVal oGrid As DataGridView, ByVal sCol As String)
        For Each oRow As DataGridViewRow In oGrid.Rows
            oGrid.CurrentCell = oRow.Cells(sCol)
            GetType(DataGridView).GetMethod("OnCellContentClick", AnyMember).Invoke(oGrid, {New DataGridViewCellEventArgs(oGrid.CurrentCell.ColumnIndex, oRow.Index)})
        Next
    End Sub

    ' Types sText into a grid cell as a user does: a key pressed in the cell's editor, then the cell's value changed.
    ' (Mono's grid keeps its current cell on a row the form's rebuild removed: the grid is kept from opening edits itself.)
    Private Shared Sub Type(ByVal oGrid As DataGridView, ByVal iRow As Integer, ByVal sCol As String, ByVal sText As String)
        If oGrid.CurrentCellAddress <> New Point(oGrid.Columns(sCol).Index, iRow) Then oGrid.CurrentCell = oGrid.Rows(iRow).Cells(sCol)
        oGrid.BeginEdit(True)
        GetType(Control).GetMethod("OnKeyPress", AnyMember).Invoke(oGrid.EditingControl, {New KeyPressEventArgs(sText.Last)})
        oGrid.CancelEdit()
        oGrid.EndEdit()
        oGrid.CurrentCell.Value = sText
    End Sub

    Private Shared Function Composites() As cComposite_Master
        Composites = New cComposite_Master With {.MillIDToGetComposites = "M1"}
        Dim oTable As DataTable = Composites.GetCompositeLookupDataset().Tables(0)
        Composites.CompositeDataToGetComposites = oTable
        Composites.GetComposites(False)
    End Function

    ' Job 10: a composite of both feeds made and saved, exported to XF1, XML and TAGS, then deleted.
    <Fact>
    Public Sub Composites_MadeExportedAndDeleted()
        Using oForm As New TalriLio.frmComposites
            oForm.Show()
            Assert.Equal({"frmInputBoxDialog"}, Answering(Sub() CType(Field(oForm, "mnuNewComposite"), ToolStripItem).PerformClick(), Sub(f) Reply(f, "C1")))
            CType(Field(oForm, "txtComposite"), TextBox).Text = "Mix"
            Invoke(oForm, "txtComposite_Validating", Nothing, New ComponentModel.CancelEventArgs)
            Dim oMaster As DataGridView = CType(Field(oForm, "grdMasterFeedbank"), DataGridView)
            Tick(oMaster, "Select")
            CType(Field(oForm, "btnAddFeedToComposite"), Button).PerformClick()
            Dim oGrid As DataGridView = CType(Field(oForm, "grdFeedDetails"), DataGridView)
            oGrid.EditMode = DataGridViewEditMode.EditProgrammatically
            Dim oSetAmount As CheckBox = CType(Field(oForm, "chkSetAmount"), CheckBox)
            oSetAmount.Checked = True
            Type(oGrid, 1, "FED_FeedAmout", "400")
            Type(oGrid, 0, "FED_FeedAmout", "600")
            Assert.Empty(Answering(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick(), Sub(f) f.Close()))
            Assert.Equal(60.0F, Composites().FeedDetails(0).FeedPercentageValue_AsFed(0), 3)
            Using oExport As New TalriLio.frmExportComposite
                oExport.Show()
                CType(Field(oExport, "optAllComposites"), RadioButton).Checked = True
                For Each sType As String In {"XF1", "XML", "TAGS"}
                    CType(Field(oExport, "opt" & sType), RadioButton).Checked = True
                    CType(Field(oExport, "lblFileToExport"), Label).Text = Path.Combine(msDir, sType & If(sType = "XF1", ".XF1", ".XML"))
                    Assert.Empty(Answering(Sub() Invoke(oExport, "btnExport_Click"), Sub(f) f.Close()))
                    Assert.Contains("Mix", File.ReadAllText(Path.Combine(msDir, sType & If(sType = "XF1", ".XF1", ".XML"))))
                Next
            End Using
            Assert.Single(Answering(Sub() CType(Field(oForm, "mnuDelete"), ToolStripItem).PerformClick(), Sub(f) Reply(f, "")))
            Assert.Equal(0, Composites().NoOfCompositesInMasterFeedbank)
        End Using
    End Sub

    ' Job 9: a user feedbank e-mailed through the Outlook stand-in, which leaves the mail in its Outbox.
    <Fact>
    Public Sub EmailFeedbank_SendsMailWithFeedbank()
        Dim oFeedbank As New cFeedbank, i As Integer
        Assert.True(oFeedbank.CreateFeedbank(i, msFeedbank), oFeedbank.ErrorMessage)
        Dim sOutbox As String = Path.Combine(Path.GetDirectoryName(GetType(Microsoft.Office.Interop.Outlook.Folder).Assembly.Location), "Outbox")
        Dim asBefore() As String = If(Directory.Exists(sOutbox), Directory.GetFiles(sOutbox), {})
        Using oForm As New TalriLio.frmEmailFeedbank
            oForm.Show()
            CType(Field(oForm, "txtEmailId"), TextBox).Text = "farm@test.example"
            Assert.Empty(Answering(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick(), Sub(f) f.Close()))
        End Using
        Dim sMail As String = File.ReadAllText(Assert.Single(Directory.GetFiles(sOutbox).Except(asBefore)))
        Assert.Contains("To: farm@test.example", sMail)
        Assert.Contains("filename=" & msFeedbank & ".jalnenex_feedbank", sMail)
    End Sub
End Class
