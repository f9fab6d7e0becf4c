Imports Xunit

' A message built from language texts with other words around it reads right.
Public Class LanguageTextsTests

    ' frmFeedbankReport's New refuses a format name already in its list with texts 538 and 537 around the name; the
    ' loader trims every text, so 538 ends in a colon rather than a space.
    <Fact>
    Public Sub FeedbankReport_NewFormatNameInUse()
        StartJobs()
        Dim aoForms As New List(Of Form), oAnswer As Action(Of Form) = Sub(f)
                                                                          aoForms.Add(f)
                                                                          If f.GetType().Name = "frmInputBoxDialog" Then Reply(f, DialogResult.OK, "Dairy format")
                                                                      End Sub
        Using oForm As New TalriLio.frmFeedbankReport
            oForm.Show()
            Answered(Sub() Invoke(oForm, "mnuNew_Click"), oAnswer)
            Assert.Equal({"frmInputBoxDialog[]", "MessageBoxForm[This report format name is already in use:Dairy format" & vbCrLf & "Please enter a different name.]"},
                         Answered(Sub() Invoke(oForm, "mnuNew_Click"), oAnswer))
        End Using
        aoForms.ForEach(Sub(f) f.Dispose())
    End Sub
End Class
