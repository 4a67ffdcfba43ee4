Imports NUnit.Framework.Api
Imports NUnit.Framework.Interfaces
Imports NUnit.Framework.Internal

''' <summary>
''' Runs the tests of this assembly from its own folder (the build folder), where the device finds its
''' equipment and data files, and ends with "N passed, N failed".
''' </summary>
Module Runner
    ' NUnit takes over Console while tests run, so results go to the stdout the run began with.
    ReadOnly Out As IO.TextWriter = Console.Out

    Function Main() As Integer
        Dim runner As New NUnitTestAssemblyRunner(New DefaultTestAssemblyBuilder())
        runner.Load(GetType(Runner).Assembly, New Dictionary(Of String, Object))
        Dim result As ITestResult = runner.Run(New Listener, TestFilter.Empty)
        Console.WriteLine($"{result.PassCount} passed, {result.FailCount} failed")
        Return If(result.FailCount = 0, 0, 1)
    End Function

    Private Class Listener
        Implements ITestListener

        Public Sub TestStarted(test As ITest) Implements ITestListener.TestStarted
        End Sub

        Public Sub TestFinished(result As ITestResult) Implements ITestListener.TestFinished
            If Not result.HasChildren Then Out.WriteLine($"{result.ResultState.Status}: {result.FullName} {result.Message} {result.StackTrace}")
        End Sub

        Public Sub TestOutput(output As TestOutput) Implements ITestListener.TestOutput
        End Sub

        Public Sub SendMessage(message As TestMessage) Implements ITestListener.SendMessage
        End Sub
    End Class
End Module
