using System;
using System.Collections.Generic;
using Android.Content;
using Android.Util;
using Android.Widget;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// An EditWithIcon whose field offers a drop-down list of choices (AutoCompleteItem) that the caller fills;
    /// picking one raises SelectItem and leaves the typed text as it is.
    /// </summary>
    public class AutoCompleteWithIcon : EditWithIcon
    {
        private List<AutoCompleteItem> _items = new List<AutoCompleteItem>();

        public AutoCompleteWithIcon(Context context) : base(context)
        {
        }

        public AutoCompleteWithIcon(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public event Action<AutoCompleteItem> SelectItem;

        private AutoCompleteTextView TextView => (AutoCompleteTextView)EditText;

        protected override EditText CreateEditText(Context context)
        {
            return new ChoiceTextView(context);
        }

        public void Init()
        {
            TextView.ItemClick += (sender, args) => SelectItem?.Invoke(_items[args.Position]);
        }

        public void ShowDropDown(List<AutoCompleteItem> items)
        {
            _items = items;
            TextView.Adapter = new ArrayAdapter<AutoCompleteItem>(Context, global::Android.Resource.Layout.SimpleDropDownItem1Line, items);
            TextView.ShowDropDown();
        }

        public void Dismiss()
        {
            TextView.DismissDropDown();
        }

        // The list is the caller's, not a filter of the typed text, and a choice does not replace the text.
        private class ChoiceTextView : AutoCompleteTextView
        {
            public ChoiceTextView(Context context) : base(context)
            {
            }

            public override bool EnoughToFilter()
            {
                return false;
            }

            protected override void ReplaceText(Java.Lang.ICharSequence text)
            {
            }
        }
    }
}
