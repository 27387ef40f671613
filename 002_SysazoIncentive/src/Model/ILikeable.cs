namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// Something users can like (content, feed items, user statuses); Likes counts them.
    /// </summary>
    public interface ILikeable
    {
        int Likes { get; }
    }
}
