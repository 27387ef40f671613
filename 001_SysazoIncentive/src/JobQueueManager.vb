' Loads job definitions from job.xml under the configured "incentivepath", creates each job type
' by reflection, and runs the jobs on request. StartJob must come first, because it builds the job
' list through InitJobs. ProcessJob then starts each due job, either inline or on its own thread.
' StopJob, in console mode, polls those threads and shows each job's Status until all have
' finished. WriteInfo prints every message to the console and, when asked, also writes it to the
' Application event log.
Imports System.Threading
Imports System.IO
Imports System.Xml
Imports Sysazo.Incentive.Model
Imports System.Configuration
Imports System.Diagnostics

Public Class JobQueueManager
    Private m_objEvent As New EventLog
    Private m_strWebPath As String

    Private m_blnVerbose As Boolean

    Private m_objJobList As List(Of JobItem)


    Public CommandLine As Boolean

    Public Sub New()
        m_objEvent.Source = "IncentiveJobManager"
        m_objEvent.Log = "Application"

        m_strWebPath = ConfigurationManager.AppSettings.Get("incentivepath")

        ' Only the exact value "1" turns on verbose logging.
        If ConfigurationManager.AppSettings.Get("verbose") = "1" Then
            m_blnVerbose = True
        End If
        If m_blnVerbose Then
            WriteInfo("JobQueueManager instantiated.", True)
        End If

    End Sub

    Public Sub StartJob()
        Try
            WriteInfo("Incentive Job Manager version " & My.Application.Info.Version.ToString(4), False)
            WriteInfo(My.Application.Info.Copyright, False)
            WriteInfo("", False)
            WriteInfo("Starting up.", False)
        Catch ex As Exception
            m_objEvent.WriteEntry("error " & ex.Message, EventLogEntryType.Error)
        End Try

        InitJobs()
    End Sub

    ''' <summary>
    ''' The waiting loop runs only in console mode. A service stop returns at once and leaves async
    ''' threads running.
    ''' </summary>
    Public Sub StopJob()
        Dim blnStopped As Boolean
        Dim intRowPos As Integer
        Dim dictPosition As New Dictionary(Of Integer, String)
        Dim strPosition As String
        If CommandLine AndAlso m_objJobList IsNot Nothing Then
            WriteInfo("Waiting for jobs to finish...", False)
            WriteInfo("", False)
            Do
                blnStopped = True

                For i As Integer = 0 To m_objJobList.Count - 1
                    If Not m_objJobList(i).RunningThread Is Nothing Then
                        If m_objJobList(i).RunningThread.IsAlive Then
                            blnStopped = False
                            If Not m_objJobList(i).m_blnMessagePrinted Then
                                strPosition = String.Format("Waiting for '{0}'", m_objJobList(i).Name)
                                ' Stores the message length and console row as "length|row". For a
                                ' job named "Mail", "Waiting for 'Mail'" is 18 characters long, so
                                ' its status is later written from column 19 on that row.
                                dictPosition.Add(i, strPosition.Length.ToString & "|" & Console.CursorTop.ToString)
                                m_objJobList(i).m_blnMessagePrinted = True
                                Console.WriteLine(strPosition)
                            Else
                                Console.SetCursorPosition(CInt(dictPosition(i).Split("|"c)(0)) + 1, CInt(dictPosition(i).Split("|"c)(1)))
                                ' The trailing spaces overwrite any longer status text left from
                                ' an earlier write.
                                Console.Write(m_objJobList(i).Instance.Status & Strings.Space(20))
                                Console.SetCursorPosition(0, intRowPos)
                            End If

                            ' intRowPos tracks the lowest row used, so the cursor returns below
                            ' all the status lines.
                            If Console.CursorTop > intRowPos Then intRowPos = Console.CursorTop

                            ' give the thread the chance to stop
                            Thread.Sleep(3000)
                        End If
                    End If
                Next
            Loop While Not blnStopped
        End If
        WriteInfo("All jobs stopped. Exiting.", False)
    End Sub

    ''' <summary>
    ''' Runs each job whose interval (in minutes) has passed since its last run, every job in console
    ''' mode; a job whose thread is still running is left alone.
    ''' </summary>
    Public Sub ProcessJob()
        If m_objJobList Is Nothing Then Return

        For Each objItem As JobItem In m_objJobList
            ' A job is due if its interval has passed since LastRun, or always in console mode.
            ' For example, with Interval 15 and LastRun 10:00, it is due at 10:15 or later. A job
            ' with a live thread is skipped in either case.
            If (CommandLine OrElse Now >= objItem.LastRun.AddMinutes(objItem.Interval)) _
               AndAlso (objItem.RunningThread Is Nothing OrElse Not objItem.RunningThread.IsAlive) Then
                ' A per-iteration local is captured by the lambda, so each thread runs its own
                ' item.
                Dim objJob As JobItem = objItem
                If objItem.Async Then
                    objItem.RunningThread = New Thread(Sub() RunJob(objJob))
                    objItem.RunningThread.Start()
                Else
                    RunJob(objItem)
                End If
                ' For async jobs this records the start time; for inline jobs it records the
                ' finish time.
                objItem.LastRun = Now
            End If
        Next
    End Sub

    Private Sub RunJob(ByVal objItem As JobItem)
        Try
            ' An exception from one job is logged, and the remaining jobs in the pass still run.
            objItem.Instance.Execute()
        Catch ex As Exception
            WriteInfo("Job " & objItem.Name & " failed. Will continue to process other jobs.", ex, True, EventLogEntryType.Error)
        End Try
    End Sub

    Private Sub WriteInfo(ByVal strMessage As String, ByVal blnToEventLog As Boolean)
        WriteInfo(strMessage, Nothing, blnToEventLog, EventLogEntryType.Information)
    End Sub

    Private Sub WriteInfo(ByVal strMessage As String, ByVal objException As Exception, ByVal blnToEventLog As Boolean, ByVal EventType As EventLogEntryType)
        If objException IsNot Nothing Then
            ' The exception text and stack trace are appended to the message, so the console and
            ' the event log both get them.
            strMessage &= " Exception:" & objException.Message & " Strack trace:" & objException.StackTrace
        End If
        Console.WriteLine(strMessage)
        If blnToEventLog Then
            Try
                ' Event log errors are ignored, so logging can never stop job processing.
                m_objEvent.WriteEntry(strMessage, EventType)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub InitJobs()
        If m_blnVerbose Then
            WriteInfo("Initializing jobs.", True)
        End If

        Dim doc As XmlDocument
        Dim objItem As JobItem

        If IO.File.Exists(m_strWebPath & "\App_Data\settings\job.xml") Then
            doc = New XmlDocument()
            Try
                doc.Load(m_strWebPath & "\App_Data\settings\job.xml")
            Catch ex As Exception
                WriteInfo("Unable to open job.xml", ex, True, EventLogEntryType.Error)
                ' On a missing or unreadable file the list stays Nothing, so ProcessJob does
                ' nothing and StopJob does not wait.
                Return
            End Try
        Else
            WriteInfo("Can not find file job.xml. ", Nothing, True, EventLogEntryType.Error)
            Return
        End If

        m_objJobList = New List(Of JobItem)


        'initialize the jobs

        Dim objElement As XmlElement
        ' "//job" matches job elements at any depth in the document.
        For Each objElement In doc.SelectNodes("//job")
            objItem = New JobItem
            objItem.Name = objElement.GetAttribute("name")
            objItem.TypeName = objElement.GetAttribute("type")
            Integer.TryParse(objElement.GetAttribute("interval"), objItem.Interval)
            If objElement.GetAttribute("async") = "1" Or objElement.GetAttribute("async") = "true" Then
                objItem.Async = True
            Else
                objItem.Async = False
            End If

            Try
                ' An unknown type name makes Type.GetType return Nothing, and CreateInstance then
                ' throws. This is caught here, and the job is left out.
                objItem.Instance = CType(Activator.CreateInstance(Type.GetType(objItem.TypeName)), IJob)
            Catch ex As Exception
                WriteInfo("Could not instantiate " & objItem.TypeName & ". Will continue to process other jobs.", ex, True, EventLogEntryType.Error)
            End Try

            ' A job is kept only if its instance was created and its interval is not -1.
            ' TimerStart is called once, right after the job is added.
            If (Not m_objJobList Is Nothing) AndAlso (Not objItem.Instance Is Nothing) AndAlso (objItem.Interval <> -1) Then
                objItem.LastRun = Now
                m_objJobList.Add(objItem)
                objItem.Instance.TimerStart()
            End If
        Next
    End Sub
End Class
