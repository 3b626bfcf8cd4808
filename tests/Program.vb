Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

''' <summary>
''' Self-running test program: started without arguments, so frmMain_Load finds an empty
''' Command(). Every test runs on this one (UI) thread.
''' </summary>
Module Program
    Private ReadOnly Out As IO.TextWriter = Console.Out

    <STAThread>
    Function Main() As Integer
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        Dim settings As New Dictionary(Of String, Object) From {
            {NUnit.FrameworkPackageSettings.RunOnMainThread, True},
            {NUnit.FrameworkPackageSettings.NumberOfTestWorkers, 0}}
        runner.Load(GetType(Program).Assembly, settings)
        Dim result As ITestResult = runner.Run(New Listener, TestFilter.Empty)
        Out.WriteLine(result.PassCount & " passed, " & result.FailCount & " failed")
        ' Mono's registry starts a 3 s flush timer for every key written and closed. Let them run out:
        ' Mono can abort its timer thread in the middle of sorting them at exit and then crash.
        Threading.Thread.Sleep(3500)
        Return If(result.FailCount = 0 AndAlso result.PassCount > 0, 0, 1)
    End Function

    Private Class Listener
        Implements ITestListener
        Public Sub TestStarted(test As ITest) Implements ITestListener.TestStarted
        End Sub
        Public Sub TestFinished(result As ITestResult) Implements ITestListener.TestFinished
            If result.HasChildren Then Return
            Out.WriteLine(result.ResultState.Status.ToString().ToUpper() & " " & result.FullName)
            If result.ResultState.Status = TestStatus.Failed Then
                Out.WriteLine(result.Message & vbLf & result.StackTrace)
            End If
            Out.Flush()
        End Sub
        Public Sub TestOutput(output As TestOutput) Implements ITestListener.TestOutput
            Out.Write(output.Text)
        End Sub
        Public Sub SendMessage(message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class
End Module
