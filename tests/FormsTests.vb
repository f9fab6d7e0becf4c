Imports System.IO
Imports System.Reflection
Imports Xunit

' Every form of the parts built beside the tests is made once, unshown, and disposed: each one's
' InitializeComponent reads its designer's resources (.resx) and so can't open without them. As in the
' program, they are opened after start-up and login (some read the user's permissions as they are built).
Public Class FormsTests
    <Fact>
    Public Sub EveryFormConstructs()
        ' As at a fresh start, so that start-up's SetComponentLanguage loads LanriVex's language too.
        PriroZo.cLangInitialize.LanguageLoaded = False : ElsaNix.cLangInitialize.LanguageLoaded = False
        StartJobs()
        Dim sDir As String = Path.GetDirectoryName(GetType(FormsTests).Assembly.Location)
        Dim lsFailed As New List(Of String)
        Dim iCount As Integer
        For Each sFile As String In Directory.GetFiles(sDir, "*.dll").Concat(Directory.GetFiles(sDir, "*.exe"))
            Dim oAssembly As Assembly = Assembly.LoadFrom(sFile)
            If Not oAssembly.GetReferencedAssemblies().Any(Function(n) n.Name = "System.Windows.Forms") Then Continue For
            For Each oType As Type In oAssembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(Form)) AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing)
                iCount += 1
                Try
                    CType(Activator.CreateInstance(oType), Form).Dispose()
                Catch ex As Exception
                    lsFailed.Add(oType.FullName & ": " & If(ex.InnerException, ex).Message)
                End Try
            Next
        Next
        Assert.True(iCount > 0 AndAlso lsFailed.Count = 0, "Forms that throw: " & String.Join("; ", lsFailed))
    End Sub
End Class
