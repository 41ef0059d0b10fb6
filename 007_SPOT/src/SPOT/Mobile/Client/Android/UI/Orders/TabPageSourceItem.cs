/*
 * Settable bag of tab appearance data implementing ITabPageSourceItem: title, layout id, separate
 * selected and unselected icons, label and background colors for the selected and default states,
 * and the label font.
 */
using Android.Graphics;
using SPOT.Mobile.Client.Android.UI.Widget.Adapter;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Orders
{
    public class TabPageSourceItem : ITabPageSourceItem
    {
        public string Title { get; set; }
        
        public int LayoutResourceId { get; set; }

        public Bitmap ImageSelected { get; set; }
        public Bitmap ImageUnSelected { get; set; }

        public ColorProperty LabelSelected { get; set; }
        public ColorProperty LabelDefault { get; set; }
        public ColorProperty BackgroundSelected { get; set; }
        public ColorProperty BackgroundDefault { get; set; }

        public FontProperty LabelFont { get; set; }
    }
}
