' Runs as a Windows service that drives a JobQueueManager on a one-minute timer, or with the
' "-cmd" argument runs every job once in the console and then exits. In service mode OnStart
' creates the manager and starts the timer; each Elapsed tick processes due jobs and then restarts
' the timer. OnStop stops the timer and releases the manager. The timer handler and OnStop share
' m_objLock, so a stop cannot happen while a pass is running.
Imports System.Threading
Imports Microsoft.VisualBasic
Imports System.ServiceProcess

Public Class IncentiveJobManager

    Inherits System.ServiceProcess.ServiceBase

    Private components As System.ComponentModel.IContainer

    Private m_objQueueMan As JobQueueManager
    Private m_objEvent As New EventLog
    Private WithEvents m_objTimer As New System.Timers.Timer
    Private ReadOnly m_objLock As New Object
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <MTAThread()> _
    Shared Sub Main(ByVal args As String())
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' Creating an event source needs administrative rights; a failure is ignored, and later
        ' log writes may then fail.
        If Not System.Diagnostics.EventLog.SourceExists("IncentiveJobManager") Then
            Try
                System.Diagnostics.EventLog.CreateEventSource( _
                   "IncentiveJobManager", "Application")
            Catch ex As Exception

            End Try
        End If

        If args.Length() > 0 AndAlso args(0) = "-cmd" Then
            Dim m_objQueueMan As New JobQueueManager
            m_objQueueMan.StartJob()
            ' CommandLine is set before ProcessJob so that every job runs regardless of its
            ' interval, and so that StopJob waits for async threads before the process exits.
            m_objQueueMan.CommandLine = True
            m_objQueueMan.ProcessJob()
            m_objQueueMan.StopJob()
        Else
            ReDim ServicesToRun(0)

            ServicesToRun(0) = New IncentiveJobManager
            ServicesToRun(0).AutoLog = False

            ServiceBase.Run(ServicesToRun)
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.ServiceName = "IncentiveJobManager"
    End Sub

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        m_objEvent.Source = "IncentiveJobManager"
        m_objEvent.Log = "Application"

        ' With AutoReset off, each tick fires once, and the handler restarts the timer after
        ' ProcessJob returns. The next pass therefore comes 60000 ms (one minute) after the
        ' previous pass ends, and passes never overlap.
        m_objTimer.AutoReset = False
        m_objTimer.Interval = 60000

    End Sub

    Private Sub m_objTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_objTimer.Elapsed
        SyncLock m_objLock
            ' A tick queued just before OnStop may still run after the manager is cleared, so it
            ' checks for Nothing and exits.
            If m_objQueueMan Is Nothing Then Exit Sub
            m_objTimer.Stop()
            m_objQueueMan.ProcessJob()
            m_objTimer.Start()
        End SyncLock
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        m_objEvent.WriteEntry(String.Format("Incentive JobManager {0} started.", My.Application.Info.Version.ToString(4), EventLogEntryType.Information))
        m_objQueueMan = New JobQueueManager
        m_objQueueMan.StartJob()
        m_objTimer.Start()
    End Sub

    Protected Overrides Sub OnStop()
        SyncLock m_objLock
            m_objTimer.Stop()
            m_objQueueMan.StopJob()
            m_objQueueMan = Nothing
        End SyncLock
        m_objEvent.WriteEntry("Incentive JobManager stopped", EventLogEntryType.Information)
    End Sub

End Class
