/*
 * Holds one menu entry's icon, caption, selection handler and visibility; entries start visible.
 */
using System;
using Android.Graphics;

namespace SPOT.Mobile.Client.Android.UI.Menu
{
    public class MenuItem
    {
        public Bitmap Icon { get; set; }
        public string Text { get; set; }
        public EventHandler OnSelected { get; set; }
        public bool Visible { get; set; } = true;
    }
}
