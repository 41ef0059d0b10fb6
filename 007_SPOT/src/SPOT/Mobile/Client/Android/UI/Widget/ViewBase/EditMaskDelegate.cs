using System;
using System.Linq;
using Android.Text;
using Android.Widget;
using SPOT.Mobile.Client.Core.Common;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// Keeps a field's text in the shape of its mask as the person types (an expiry date or a postal code);
    /// Delegate is the field's TextChanged handler.
    /// </summary>
    public class EditMaskDelegate
    {
        public enum EditMaskType
        {
            ExpireDate,
            PostCode
        }

        private readonly string[] _masks;
        private readonly EditMaskType _type;
        private bool _formatting;

        public EditMaskDelegate(string mask, EditMaskType type) : this(new[] { mask }, type)
        {
        }

        public EditMaskDelegate(string[] masks, EditMaskType type)
        {
            _masks = masks;
            _type = type;
        }

        protected EditMaskDelegate()
        {
        }

        public EventHandler<TextChangedEventArgs> Delegate => OnTextChanged;

        private void OnTextChanged(object sender, TextChangedEventArgs args)
        {
            if (_formatting || !(sender is TextView view))
            {
                return;
            }

            var text = view.Text;
            var masked = Format(text);
            if (masked == null || masked == text)
            {
                return;
            }

            _formatting = true;
            try
            {
                view.Text = masked;
                (view as EditText)?.SetSelection(masked.Length);
            }
            finally
            {
                _formatting = false;
            }
        }

        protected virtual string Format(string text)
        {
            return _type == EditMaskType.ExpireDate
                ? MaskHelper.ExpireDate(text, _masks.FirstOrDefault())
                : MaskHelper.PostalCode(text, _masks);
        }
    }
}
