Imports System.IO
Imports Xunit
Imports LanriVex

' E-mail and composites, each through its form on JobSetup's start-up,
' with a mill M1 and two feeds added through cMill and cFeed_Master.
Public Class JobsFeedsTests
    Private ReadOnly msFeedbank As String = "FB" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly msDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "jf" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub New()
        StartJobs()
        AddDefaultMill("Main") ' a name apart from its ID: composite files name mills by ID
        Dim oFeeds As New cFeed_Master, i As Integer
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
            Click(oRow.Cells(sCol))
        Next
    End Sub

    Private Shared Function Composites() As cComposite_Master
        Composites = New cComposite_Master With {.MillIDToGetComposites = "M1"}
        Dim oTable As DataTable = Composites.GetCompositeLookupDataset().Tables(0)
        Composites.CompositeDataToGetComposites = oTable
        Composites.GetComposites(False)
    End Function

    ' Makes and saves in oForm the composite "Mix" of Corn 600 and Soy 400 as fed.
    Private Shared Sub MakeMix(ByVal oForm As TalriLio.frmComposites)
        Assert.Equal({"frmInputBoxDialog"}, Answering(Sub() CType(Field(oForm, "mnuNewComposite"), ToolStripItem).PerformClick(), Sub(f) Reply(f, "C1")))
        CType(Field(oForm, "txtComposite"), TextBox).Text = "Mix"
        Invoke(oForm, "txtComposite_Validating", Nothing, New ComponentModel.CancelEventArgs)
        Tick(CType(Field(oForm, "grdMasterFeedbank"), DataGridView), "Select")
        CType(Field(oForm, "btnAddFeedToComposite"), Button).PerformClick()
        SetAmounts(oForm, "600", "400")
        Assert.Empty(Answering(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick(), Sub(f) f.Close()))
    End Sub

    ' Sets feed rows 0 and 1's as-fed amounts in frmComposites' grid as a user does in set-amount mode.
    Private Shared Sub SetAmounts(ByVal oForm As TalriLio.frmComposites, ByVal sFirst As String, ByVal sSecond As String)
        Dim oGrid As DataGridView = CType(Field(oForm, "grdFeedDetails"), DataGridView)
        CType(Field(oForm, "chkSetAmount"), CheckBox).Checked = True
        TypeIn(oGrid, 1, oGrid.Columns("FED_FeedAmout").Index, sSecond)
        Application.DoEvents() ' the form's redraw, which waits until the grid has moved, as the message loop runs it
        TypeIn(oGrid, 0, oGrid.Columns("FED_FeedAmout").Index, sFirst)
        Application.DoEvents()
    End Sub

    ' Exports all composites through frmExportComposite as sType to sFile; returns sFile.
    Private Shared Function Export(ByVal sType As String, ByVal sFile As String) As String
        Using oExport As New TalriLio.frmExportComposite
            oExport.Show()
            CType(Field(oExport, "optAllComposites"), RadioButton).Checked = True
            CType(Field(oExport, "opt" & sType), RadioButton).Checked = True
            CType(Field(oExport, "lblFileToExport"), Label).Text = sFile
            Assert.Empty(Answering(Sub() Invoke(oExport, "btnExport_Click"), Sub(f) f.Close()))
        End Using
        Return sFile
    End Function

    ' A composite of both feeds made and saved, exported to XF1, XML and TAGS, then deleted.
    <Fact>
    Public Sub Composites_MadeExportedAndDeleted()
        Using oForm As New TalriLio.frmComposites
            oForm.Show()
            MakeMix(oForm)
            Assert.Equal(60.0F, Composites().FeedDetails(0).FeedPercentageValue_AsFed(0), 3)
            For Each sType As String In {"XF1", "XML", "TAGS"}
                Assert.Contains("Mix", File.ReadAllText(Export(sType, Path.Combine(msDir, sType & If(sType = "XF1", ".XF1", ".XML")))))
            Next
            Assert.Single(Answering(Sub() CType(Field(oForm, "mnuDelete"), ToolStripItem).PerformClick(), Sub(f) Reply(f, "")))
            Assert.Equal(0, Composites().NoOfCompositesInMasterFeedbank)
        End Using
    End Sub

    ' The composite opened again through its lookup, an amount changed and saved.
    <Fact>
    Public Sub Composites_EditedAndSaved()
        Using oForm As New TalriLio.frmComposites
            oForm.Show()
            MakeMix(oForm)
        End Using
        Using oForm As New TalriLio.frmComposites
            oForm.Show()
            Assert.Equal({"frmLookup"}, Answering(Sub() CType(Field(oForm, "btnSelectComposite"), Button).PerformClick(), Sub(f)
                Invoke(f, "mnuSelectAll_Click")
                Invoke(f, "btnAccept_Click")
            End Sub))
            SetAmounts(oForm, "300", "700")
            Assert.Empty(Answering(Sub() CType(Field(oForm, "btnAccept"), Button).PerformClick(), Sub(f) f.Close()))
        End Using
        Assert.Equal(30.0F, Composites().FeedDetails(0).FeedPercentageValue_AsFed(0), 3)
    End Sub

    ' The composite exported to XML by frmExportComposite, then imported through frmImportComposites
    ' with one feed (Soy) renamed to one the master lacks, which frmMissingFeedsIncomposites maps to Soy.
    <Fact>
    Public Sub Composites_Imported()
        Dim sFile As String = Path.Combine(msDir, "Mix.XML")
        Using oForm As New TalriLio.frmComposites
            oForm.Show()
            MakeMix(oForm)
            Export("XML", sFile)
            Assert.Single(Answering(Sub() CType(Field(oForm, "mnuDelete"), ToolStripItem).PerformClick(), Sub(f) Reply(f, "")))
        End Using
        File.WriteAllText(sFile, File.ReadAllText(sFile).Replace("<Name>Soy</Name>", "<Name>Oat</Name>"))
        Using oImport As New TalriLio.frmImportComposites
            oImport.GetType().GetProperty("SelectedMillID", AnyMember).SetValue(oImport, "M1")
            oImport.Show()
            CType(Field(oImport, "optXML"), RadioButton).Checked = True
            Assert.Equal({"DialogForm[]"}, Answered(Sub() Invoke(oImport, "btnSelectFile_Click"), Sub(f) JobSetup.Reply(f, DialogResult.OK, sFile, "Open")))
            Tick(CType(Field(oImport, "grdFeedsImported"), DataGridView), "Select")
            Assert.Equal({"frmMissingFeedsIncomposites[]", "frmLookup[]"}, Answered(Sub() Invoke(oImport, "lnkMissingFeeds_LinkClicked", Nothing, Nothing), Sub(f)
                If TypeOf f Is PriroZo.frmLookup Then Pick(f, "Soy") : Return
                GetType(Form).GetMethod("OnActivated", AnyMember).Invoke(f, {EventArgs.Empty}) ' Xvfb has no window manager to activate it
                Invoke(f, "grdFeedLibrary_CellContentClick", Field(f, "grdFeedLibrary"), New DataGridViewCellEventArgs(6, 0))
                Invoke(f, "btnAccept_Click")
            End Sub))
            Assert.Empty(Answered(Sub() Invoke(oImport, "btnImport_Click")))
        End Using
        Dim oComposites As cComposite_Master = Composites()
        Assert.Equal("Mix", oComposites.CompositeName(0))
        Assert.Equal({"Corn", "Oat"}, {oComposites.FeedDetails(0).FeedName(0), oComposites.FeedDetails(0).FeedName(1)})
    End Sub

    ' With no default mill, a file's feed with no mill that mills M1 and M2 both hold gets, in
    ' frmMatchingFeeds, the mill the user picks (M2), which the imported composite keeps.
    <Fact>
    Public Sub Composites_ImportedWithMatchingFeed()
        Dim oMill As New cMill, oFeeds As New cFeed_Master, i As Integer, sFile As String = Path.Combine(msDir, "Mix.XML")
        oMill.GetMills(True)
        oMill.IsMillSetAsDefault(0) = False
        Assert.True(oMill.AddMill(i, "M2") AndAlso oMill.SaveMills(), oMill.ErrorMessage)
        oFeeds.AddFeed(i, "Corn", "Corn1", "M2")
        oFeeds.FeedType(i) = "Energy"
        oFeeds.IsFeedEdited(i) = True
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
        File.WriteAllText(sFile, "<JALNENEX.FBM.Composites><Composite><Name>Mix</Name><Source/><Source_ID>C1</Source_ID><Mill_ID/><Independent_Working_Price/><Working_Price/>" &
                          "<Feeds><Feed><Name>Corn</Name><Source/><Source_ID>Corn1</Source_ID><Mill_ID/><DM_Per>100</DM_Per></Feed></Feeds></Composite></JALNENEX.FBM.Composites>")
        Using oImport As New TalriLio.frmImportComposites
            oImport.GetType().GetProperty("SelectedMillID", AnyMember).SetValue(oImport, "M1")
            oImport.Show()
            CType(Field(oImport, "optXML"), RadioButton).Checked = True
            Assert.Equal({"DialogForm[]"}, Answered(Sub() Invoke(oImport, "btnSelectFile_Click"), Sub(f) JobSetup.Reply(f, DialogResult.OK, sFile, "Open")))
            Tick(CType(Field(oImport, "grdFeedsImported"), DataGridView), "Select")
            Assert.True(CType(Field(oImport, "lnkMatchinFeed"), LinkLabel).Visible)
            Assert.Equal({"frmMatchingFeeds[]"}, Answered(Sub() Invoke(oImport, "lnkMatchinFeed_LinkClicked", Nothing, Nothing), Sub(f)
                Dim oGrid As DataGridView = CType(Field(f, "grdSelectedFeeds"), DataGridView)
                oGrid.CurrentCell = oGrid.Rows(0).Cells("MillID") ' which opens the row's combo of mills (EditOnEnter)
                CType(oGrid.EditingControl, ComboBox).SelectedIndex = 1
                Invoke(f, "btnAccept_Click")
            End Sub))
            Assert.Empty(Answered(Sub() Invoke(oImport, "btnImport_Click")))
        End Using
        Dim oFeed As cCompositeFeed = Composites().FeedDetails(0)
        Assert.Equal({"Corn", "M2"}, {oFeed.FeedName(0), oFeed.FeedMillID(0)})
    End Sub

    ' Ticks the row of a lookup that shows sName and accepts it.
    Private Shared Sub Pick(ByVal oLookup As Form, ByVal sName As String)
        Dim oGrid As DataGridView = CType(Field(oLookup, "grdLookup"), DataGridView)
        oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells.Cast(Of DataGridViewCell).Any(Function(c) "" & c.Value = sName)).Cells(CInt(Field(oLookup, "miSelect"))).Value = True
        Invoke(oLookup, "btnAccept_Click")
    End Sub

    ' A user feedbank e-mailed through the Outlook stand-in, which leaves the mail in its Outbox.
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

    ' A file of two composites, the grid sorted by name (descending) and only the first row (Beta)
    ' ticked: Beta is imported with its own feed, and Alpha is not.
    <Fact>
    Public Sub Composites_ImportedFromSortedGrid()
        Dim sFile As String = Path.Combine(msDir, "Mixes.XML"), sXml As String = "<JALNENEX.FBM.Composites>"
        For Each asMix As String() In {({"Alpha", "Corn"}), ({"Beta", "Soy"})}
            sXml &= "<Composite><Name>" & asMix(0) & "</Name><Source/><Source_ID>" & asMix(0) & "1</Source_ID><Mill_ID/><Independent_Working_Price/><Working_Price/>" &
                    "<Feeds><Feed><Name>" & asMix(1) & "</Name><Source/><Source_ID>" & asMix(1) & "1</Source_ID><Mill_ID>M1</Mill_ID><DM_Per>100</DM_Per></Feed></Feeds></Composite>"
        Next
        File.WriteAllText(sFile, sXml & "</JALNENEX.FBM.Composites>")
        Using oImport As New TalriLio.frmImportComposites
            oImport.GetType().GetProperty("SelectedMillID", AnyMember).SetValue(oImport, "M1")
            oImport.Show()
            CType(Field(oImport, "optXML"), RadioButton).Checked = True
            Assert.Equal({"DialogForm[]"}, Answered(Sub() Invoke(oImport, "btnSelectFile_Click"), Sub(f) JobSetup.Reply(f, DialogResult.OK, sFile, "Open")))
            Dim oGrid As DataGridView = CType(Field(oImport, "grdFeedsImported"), DataGridView)
            oGrid.Sort(oGrid.Columns("CompName"), System.ComponentModel.ListSortDirection.Descending)
            Assert.Equal("Beta", oGrid.Rows(0).Cells("CompName").Value)
            Click(oGrid.Rows(0).Cells("Select"))
            Assert.Empty(Answered(Sub() Invoke(oImport, "btnImport_Click")))
        End Using
        Dim oComposites As cComposite_Master = Composites()
        Assert.Equal(1, oComposites.NoOfCompositesInMasterFeedbank)
        Assert.Equal({"Beta", "Soy"}, {oComposites.CompositeName(0), oComposites.FeedDetails(0).FeedName(0)})
    End Sub
    ' A changed composite's close answered Cancel (by its caption: Mono's No button also carries DialogResult
    ' Cancel) keeps the form open with its feeds; No then closes it.
    <Fact>
    Public Sub Composites_CancelledCloseKeepsChanges()
        Using oForm As New TalriLio.frmComposites
            oForm.Show()
            MakeMix(oForm)
            SetAmounts(oForm, "500", "500")
            Assert.Single(Answered(Sub() oForm.Close(), Sub(f) JobSetup.Reply(f, DialogResult.Cancel, Nothing, "Cancel")))
            Assert.False(oForm.IsDisposed)
            Assert.Equal("500", CDbl(CType(Field(oForm, "grdFeedDetails"), DataGridView).Rows(0).Cells("FED_FeedAmout").Value).ToString())
            Assert.Single(Answered(Sub() oForm.Close(), Sub(f) JobSetup.Reply(f, DialogResult.No, Nothing, "No")))
            Assert.True(oForm.IsDisposed)
        End Using
    End Sub
End Class
