using Android.Content;
using Android.Graphics;
using Android.Util;
using Android.Views;
using Android.Widget;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// An input field with an icon before it and a border line: built in code from an ImageView, an EditText and a view (id border).
    /// </summary>
    public class EditWithIcon : LinearLayout
    {
        public EditWithIcon(Context context) : this(context, null)
        {
        }

        public EditWithIcon(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Orientation = Orientation.Horizontal;

            Icon = new ImageView(context);
            EditText = CreateEditText(context);
            Border = new View(context) { Id = Resource.Id.border };

            AddView(Icon);
            AddView(EditText);
            AddView(Border);
        }

        public ImageView Icon { get; }

        public EditText EditText { get; }

        protected View Border { get; }

        public string Text
        {
            get => EditText.Text;
            set => EditText.Text = value;
        }

        public string Hint
        {
            get => EditText.Hint;
            set => EditText.Hint = value;
        }

        public bool ControlEnabled
        {
            get => EditText.Enabled;
            set
            {
                EditText.Enabled = value;
                Icon.Enabled = value;
            }
        }

        // A field that is not editable keeps its look but takes no typing.
        public bool Editable
        {
            get => EditText.Focusable;
            set
            {
                EditText.Focusable = value;
                EditText.FocusableInTouchMode = value;
            }
        }

        protected virtual EditText CreateEditText(Context context)
        {
            return new EditText(context);
        }

        public void SetHintColor(Color color)
        {
            EditText.SetHintTextColor(color);
        }

        public void SetTextColor(Color color)
        {
            EditText.SetTextColor(color);
        }

        public void SetTypeface(Typeface typeface, TypefaceStyle style)
        {
            EditText.SetTypeface(typeface, style);
        }

        public void SetTextSize(ComplexUnitType unit, float size)
        {
            EditText.SetTextSize(unit, size);
        }
    }
}
