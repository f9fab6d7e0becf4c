Imports System.Reflection

<Assembly: Xunit.TestFramework("Tests.SeparateLogs", "Tests")>

''' <summary>
''' Every part logs through its own My.Application.Log, and under Mono each of these opens the same
''' file (named after the running exe) and the second one fails with a sharing violation, where .NET
''' shares the file. Before any test runs, each part's log is given a file of its own.
''' </summary>
Public Class SeparateLogs
    Inherits Xunit.Sdk.XunitTestFramework

    Public Sub New(oSink As Xunit.Abstractions.IMessageSink)
        MyBase.New(oSink)
        For Each oName As AssemblyName In GetType(SeparateLogs).Assembly.GetReferencedAssemblies()
            Dim oProject As Type = Assembly.Load(oName).GetTypes().FirstOrDefault(Function(t) t.FullName.EndsWith(".My.MyProject"))
            If oProject Is Nothing Then Continue For
            Dim oApplication As Object = oProject.GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static)?.GetValue(Nothing)
            If oApplication IsNot Nothing Then oApplication.Log.DefaultFileLogWriter.BaseFileName = oName.Name
        Next
    End Sub
End Class
