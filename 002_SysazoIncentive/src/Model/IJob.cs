namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// A job of the job manager service. TimerStart is called once when the job is set up,
    /// Execute on each run; Status tells what the job is doing.
    /// </summary>
    public interface IJob
    {
        string Status { get; }
        void TimerStart();
        void Execute();
    }
}
