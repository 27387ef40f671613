' Holds one job read from job.xml: its IJob instance, its schedule and its async thread.
' JobQueueManager uses it to decide when to run the job again and whether it is still running.
Imports Sysazo.Incentive.Model
Imports System.Threading

Public Class JobItem
    Private m_strName As String
    Private m_strTypeName As String
    Private m_strStatus As String
    ''' <summary>
    ''' Minutes between runs. A job whose interval is -1 is never loaded, and a value that could not
    ''' be parsed becomes 0, so the job is due on every pass.
    ''' </summary>
    Private m_intInterval As Integer
    ''' <summary>
    ''' Set at load time and after each start, so the first run comes one interval after startup.
    ''' </summary>
    Private m_datLastRun As DateTime
    Private m_objInstance As IJob
    ''' <summary>
    ''' True when job.xml gives "1" or "true"; the job then runs on its own thread instead of
    ''' blocking the pass.
    ''' </summary>
    Private m_blnAsync As Boolean
    ''' <summary>
    ''' Nothing until the first async run; a live thread stops the job from being started again.
    ''' </summary>
    Private m_objThread As Thread

    Private m_strUsername, m_strPassword As String

    ''' <summary>
    ''' Set by StopJob once the "Waiting for" line has been printed, so later loops update that line
    ''' in place.
    ''' </summary>
    Friend m_blnMessagePrinted As Boolean


    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property

    Public Property TypeName() As String
        Get
            Return m_strTypeName
        End Get
        Set(ByVal Value As String)
            m_strTypeName = Value
        End Set
    End Property
    Public Property Interval() As Integer
        Get
            Return m_intInterval
        End Get
        Set(ByVal Value As Integer)
            m_intInterval = Value
        End Set
    End Property

    Public Property LastRun() As DateTime
        Get
            Return m_datLastRun
        End Get
        Set(ByVal Value As DateTime)
            m_datLastRun = Value
        End Set
    End Property
    Public Property Instance() As IJob
        Get
            Return m_objInstance
        End Get
        Set(ByVal Value As IJob)
            m_objInstance = Value
        End Set
    End Property

    Public Property Async() As Boolean
        Get
            Return m_blnAsync
        End Get
        Set(ByVal Value As Boolean)
            m_blnAsync = Value
        End Set
    End Property

    Public Property RunningThread() As Thread
        Get
            Return m_objThread
        End Get
        Set(ByVal Value As Thread)
            m_objThread = Value
        End Set
    End Property

End Class
