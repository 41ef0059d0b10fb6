using Android.Content;
using Android.Util;
using Android.Widget;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// A read-only field: an icon (ImageView) and a text (TextView), built in code.
    /// </summary>
    public class TextWithIcon : LinearLayout
    {
        public TextWithIcon(Context context) : this(context, null)
        {
        }

        public TextWithIcon(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Orientation = Orientation.Horizontal;

            ImageView = new ImageView(context);
            TextView = new TextView(context);

            AddView(ImageView);
            AddView(TextView);
        }

        public ImageView ImageView { get; }

        public TextView TextView { get; }

        public string Text
        {
            get => TextView.Text;
            set => TextView.Text = value;
        }
    }
}
