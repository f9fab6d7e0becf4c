Imports System.IO
Imports Xunit
Imports LanriVex

' frmLookup's check box clicked by a user under Mono, in the lookup of frmMissingFeeds (an import's feed
' that no master feed matches), on JobSetup's start-up with a default mill M1 and master feeds Corn and Soy.
Public Class MonoGridsTests
    <Fact>
    Public Sub MissingFeeds_FeedTickedInLookupComesBack()
        StartJobs()
        AddDefaultMill()
        Dim oFeeds As New cFeed_Master, i As Integer, sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")), sPicked As String = Nothing
        For Each sFeed As String In {"Corn", "Soy"}
            oFeeds.AddFeed(i, sFeed, "S" & sFeed, "M1")
            oFeeds.FeedType(i) = "Energy"
            oFeeds.IsFeedEdited(i) = True
        Next
        Assert.True(oFeeds.SaveFeedDetails(), oFeeds.ErrorMessage)
        File.WriteAllText(sFile & ".XML", "<FormulationML><IngredientList><Ingredient><IngredientCode>SWheat</IngredientCode><IngredientDescription>Wheat</IngredientDescription><PlantCode>M1</PlantCode></Ingredient></IngredientList></FormulationML>")
        File.WriteAllText(sFile & ".FBM", "CP|CP|%|*2|" & mGlobal.GetLangString(29))
        Using oForm As New TalriLio.frmImportData
            oForm.Show()
            Field(oForm, "optXML").Checked = True
            Field(oForm, "lblSelectedFile").Text = sFile & ".XML"
            Field(oForm, "lblMappingFile").Text = sFile & ".FBM"
            Assert.Empty(Answered(Sub() Invoke(oForm, "btnLoad_Click")))
            ' Wheat's lookup opened with a click, Soy's box clicked and the lookup accepted.
            Assert.Equal({"frmMissingFeeds[]", "frmLookup[]"}, Answered(Sub() Invoke(oForm, "lnklblMissMatch_LinkClicked", Nothing, Nothing), Sub(f)
                Dim oGrid As DataGridView = Field(f, If(TypeOf f Is PriroZo.frmLookup, "grdLookup", "grdFeedLibrary"))
                If TypeOf f Is PriroZo.frmLookup Then
                    MouseClick(oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) "Soy".Equals(r.Cells(0).Value)).Cells(CInt(Field(f, "miSelect"))))
                    CType(Field(f, "mnuAccept"), ToolStripItem).PerformClick()
                Else
                    MouseClick(oGrid(6, 0))
                    sPicked = "" & oGrid(3, 0).Value
                    CType(Field(f, "btnAccept"), Button).PerformClick()
                End If
            End Sub))
        End Using
        Assert.Equal("Soy", sPicked)
    End Sub
End Class
