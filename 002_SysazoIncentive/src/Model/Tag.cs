namespace Sysazo.Incentive.Model
{
    /// <summary>
    /// A tag name with its usage count; Weight (1 to 5) places it in a tag cloud.
    /// </summary>
    public class Tag
    {
        public string Name { get; set; }
        public int Count { get; set; }
        public int Weight { get; set; }
    }
}
