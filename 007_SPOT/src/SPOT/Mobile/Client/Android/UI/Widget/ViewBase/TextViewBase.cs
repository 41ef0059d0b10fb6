using Android.Content;
using Android.Graphics;
using Android.Util;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// The app's text view: a TextView that can show a part of its text in the bold font (and in another colour).
    /// </summary>
    public class TextViewBase : TextView
    {
        public TextViewBase(Context context) : base(context)
        {
        }

        public TextViewBase(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public void SetBoldPartText(string boldPart)
        {
            if (string.IsNullOrEmpty(boldPart))
            {
                return;
            }

            SetText(new TextFormatBuilder(Text).SetStringWithBoldPart(boldPart, Context.Assets).Build(), BufferType.Spannable);
        }

        public void SetBoldPartText(string boldPart, Color color)
        {
            if (string.IsNullOrEmpty(boldPart))
            {
                return;
            }

            SetText(new TextFormatBuilder(Text)
                .SetStringWithBoldPart(boldPart, Context.Assets)
                .SetStringOtherColor(boldPart, color, Context.Assets)
                .Build(), BufferType.Spannable);
        }
    }
}
