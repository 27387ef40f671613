Imports System.IO
Imports Sysazo.Incentive.Model

' SiteTests swaps Mono's configuration system while its class starts; a test reading the
' configuration meanwhile would find none, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Counts its runs; a job of the test job.xml.
''' </summary>
Public Class CountingJob
    Implements IJob

    Public Shared Runs As Integer

    Public ReadOnly Property Status As String Implements IJob.Status
        Get
            Return "Idle"
        End Get
    End Property

    Public Sub TimerStart() Implements IJob.TimerStart
    End Sub

    Public Sub Execute() Implements IJob.Execute
        Runs += 1
    End Sub
End Class

''' <summary>
''' Fails on each run; a job of the test job.xml.
''' </summary>
Public Class FailingJob
    Implements IJob

    Public ReadOnly Property Status As String Implements IJob.Status
        Get
            Return "Idle"
        End Get
    End Property

    Public Sub TimerStart() Implements IJob.TimerStart
    End Sub

    Public Sub Execute() Implements IJob.Execute
        Throw New InvalidOperationException("broken job")
    End Sub
End Class

''' <summary>
''' The job manager reading job.xml under the incentivepath of the test config and running its jobs.
''' </summary>
Public Class JobQueueManagerTests

    <Fact>
    Public Sub ProcessJob_ReportsUnknownTypeAndFailedJob_AndRunsTheOthers()
        Dim strSettings As String = Path.Combine(System.Configuration.ConfigurationManager.AppSettings("incentivepath"), "App_Data", "settings")
        Directory.CreateDirectory(strSettings)
        IO.File.WriteAllText(Path.Combine(strSettings, "job.xml"), String.Format(
            "<jobs><job name=""Unknown"" type=""Sysazo.Incentive.Logic.NoSuchJob, Sysazo.Incentive"" interval=""5"" />" &
            "<job name=""Failing"" type=""{0}"" interval=""5"" /><job name=""Counting"" type=""{1}"" interval=""5"" /></jobs>",
            GetType(FailingJob).FullName & ", " & GetType(FailingJob).Assembly.GetName().Name,
            GetType(CountingJob).FullName & ", " & GetType(CountingJob).Assembly.GetName().Name))

        Dim objOutput As New StringWriter
        Dim objConsole As TextWriter = Console.Out
        Console.SetOut(objOutput)
        Try
            Dim objManager As New JobQueueManager
            objManager.StartJob()
            objManager.CommandLine = True
            objManager.ProcessJob()
        Finally
            Console.SetOut(objConsole)
        End Try

        Assert.Equal(1, CountingJob.Runs)
        Assert.Contains("Could not instantiate Sysazo.Incentive.Logic.NoSuchJob", objOutput.ToString())
        Assert.Contains("Job Failing failed", objOutput.ToString())

        ' Without job.xml the console run ends, with no jobs to wait for.
        IO.File.Delete(Path.Combine(strSettings, "job.xml"))
        Console.SetOut(New StringWriter)
        Try
            Dim objManager As New JobQueueManager
            objManager.StartJob()
            objManager.CommandLine = True
            objManager.ProcessJob()
            objManager.StopJob()
        Finally
            Console.SetOut(objConsole)
        End Try
    End Sub
End Class
