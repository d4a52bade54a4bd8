<Assembly: Xunit.TestCollectionOrderer("AQT.Tests.ByNameOrderer", "AQT.Tests")>
<Assembly: Xunit.TestCaseOrderer("AQT.Tests.ByNameOrderer", "AQT.Tests")>
''' <summary>
''' Runs this assembly's tests in this process, started with no arguments: the program under test
''' reads the command line at start-up (a test host's own arguments would start it as a batch
''' command), so it must see the empty command line a user's start gives it. Prints the closing
''' line "N passed, N failed" and exits non-zero when a test failed.
''' </summary>
Module TestMain

    ''' <summary>
    ''' Ends the process at once: the program's windows are never disposed, and Mono's finalizers for
    ''' them fail at a normal shutdown after the run has ended.
    ''' </summary>
    Private Declare Sub ExitNow Lib "libc.so.6" Alias "_exit" (ByVal status As Integer)

    Function Main() As Integer
        Dim passed, failed, skipped As Integer
        Dim done As New Threading.ManualResetEvent(False)
        Dim runner = Xunit.Runners.AssemblyRunner.WithoutAppDomain(GetType(TestMain).Assembly.Location)
        ' AQT_TESTS runs only the tests whose names hold one of its comma-separated parts.
        Dim only = Environment.GetEnvironmentVariable("AQT_TESTS")
        ' AQT_RESULTS names a file that keeps one "passed"/"failed" line for each finished test: a run that
        ' goes on after a crashed one skips the tests it holds and counts them in its closing line.
        Dim results = Environment.GetEnvironmentVariable("AQT_RESULTS")
        Dim finished As New Dictionary(Of String, String)
        If results <> "" AndAlso IO.File.Exists(results) Then
            For Each line In IO.File.ReadAllLines(results)
                Dim resultAndName = line.Split(vbTab(0))
                finished(resultAndName(1)) = resultAndName(0)
            Next
        End If
        passed = finished.Values.Where(Function(r) r = "passed").Count()
        failed = finished.Values.Where(Function(r) r = "failed").Count()
        runner.TestCaseFilter = Function(tc) (only = "" OrElse only.Split(","c).Any(Function(part) tc.DisplayName.Contains(part))) AndAlso Not finished.ContainsKey(tc.DisplayName)
        runner.OnTestPassed = Sub(info)
                                  Threading.Interlocked.Increment(passed)
                                  If results <> "" Then IO.File.AppendAllText(results, "passed" & vbTab & info.TestDisplayName & vbLf)
                              End Sub
        runner.OnTestSkipped = Sub(info) Threading.Interlocked.Increment(skipped)
        runner.OnTestFailed = Sub(info)
                                            Threading.Interlocked.Increment(failed)
                                            If results <> "" Then IO.File.AppendAllText(results, "failed" & vbTab & info.TestDisplayName & vbLf)
                                            Console.WriteLine("FAILED " & info.TestDisplayName & ": " & info.ExceptionMessage & vbLf & info.ExceptionStackTrace)
                                        End Sub
        runner.OnExecutionComplete = Sub(info) done.Set()
        runner.Start(parallel:=False)
        done.WaitOne()
        Console.WriteLine(passed & " passed, " & failed & " failed" & If(skipped > 0, ", " & skipped & " skipped", ""))
        Console.Out.Flush()
        ExitNow(If(failed = 0 And passed > 0, 0, 1))
        Return 0
    End Function

End Module

''' <summary>
''' Runs the test classes and their tests in the order of their names, so that every machine runs
''' them in the same order (the runner's own order follows the assembly's path).
''' </summary>
Public Class ByNameOrderer
    Implements Xunit.ITestCollectionOrderer, Xunit.Sdk.ITestCaseOrderer

    Public Function OrderTestCollections(collections As IEnumerable(Of Xunit.Abstractions.ITestCollection)) As IEnumerable(Of Xunit.Abstractions.ITestCollection) Implements Xunit.ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName, StringComparer.Ordinal)
    End Function

    Public Function OrderTestCases(Of TTestCase As Xunit.Abstractions.ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements Xunit.Sdk.ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.DisplayName, StringComparer.Ordinal)
    End Function

End Class
