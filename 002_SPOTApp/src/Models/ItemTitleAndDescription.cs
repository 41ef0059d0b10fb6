namespace SPOT.App.Models
{
    public class ItemTitleAndDescription
    {
        public string ID { get; set; }
        public string Title { get; set; }
        public string Description { get; set; }
    }
}
