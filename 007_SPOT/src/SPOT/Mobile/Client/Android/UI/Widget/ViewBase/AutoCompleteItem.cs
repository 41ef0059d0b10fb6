namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// One choice in an AutoCompleteWithIcon's drop-down list.
    /// </summary>
    public class AutoCompleteItem
    {
        public string Text { get; set; }

        public override string ToString()
        {
            return Text;
        }
    }
}
