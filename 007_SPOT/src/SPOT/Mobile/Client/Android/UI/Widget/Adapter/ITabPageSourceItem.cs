/*
 * Data for one tab page: its title and layout resource, a bitmap and label and background colours
 * for both the selected and unselected states, and the label font.
 */
using Android.Graphics;
using SPOT.AppFramework;


namespace SPOT.Mobile.Client.Android.UI.Widget.Adapter
{
    public interface ITabPageSourceItem
    {
        string Title { get; set; }
        int LayoutResourceId { get; set; }
        Bitmap ImageSelected { get; set; }
        Bitmap ImageUnSelected { get; set; }
        ColorProperty LabelSelected { get; set; }
        ColorProperty LabelDefault { get; set; }
        ColorProperty BackgroundSelected { get; set; }
        ColorProperty BackgroundDefault { get; set; }
        FontProperty LabelFont { get; set; }
    }
}
