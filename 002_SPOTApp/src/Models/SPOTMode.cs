namespace SPOT.App.Models
{
    public class SPOTMode
    {
        public string Name { get; set; }
    }
}
