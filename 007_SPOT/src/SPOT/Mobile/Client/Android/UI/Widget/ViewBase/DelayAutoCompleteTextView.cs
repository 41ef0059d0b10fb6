using Android.Content;
using Android.OS;
using Android.Util;
using Android.Views;
using Android.Widget;

namespace SPOT.Mobile.Client.Android.UI.Widget.ViewBase
{
    /// <summary>
    /// An AutoCompleteTextView that filters only once typing has paused, showing its loading indicator while it waits and filters.
    /// </summary>
    public class DelayAutoCompleteTextView : AutoCompleteTextView
    {
        private const int AutoCompleteDelay = 750;

        private readonly Handler _handler = new Handler();
        private ProgressBar _loadingIndicator;
        private bool _withoutSearch;

        public DelayAutoCompleteTextView(Context context) : base(context)
        {
        }

        public DelayAutoCompleteTextView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public void SetLoadingIndicator(ProgressBar progressBar)
        {
            _loadingIndicator = progressBar;
        }

        public void SetTextWithoutSearch(string text)
        {
            _withoutSearch = true;
            try
            {
                Text = text;
            }
            finally
            {
                _withoutSearch = false;
            }
            DismissDropDown();
        }

        protected override void PerformFiltering(Java.Lang.ICharSequence text, int keyCode)
        {
            if (_withoutSearch)
            {
                return;
            }

            if (_loadingIndicator != null)
            {
                _loadingIndicator.Visibility = ViewStates.Visible;
            }
            _handler.RemoveCallbacksAndMessages(null);
            _handler.PostDelayed(() => base.PerformFiltering(text, keyCode), AutoCompleteDelay);
        }

        public override void OnFilterComplete(int count)
        {
            if (_loadingIndicator != null)
            {
                _loadingIndicator.Visibility = ViewStates.Gone;
            }
            base.OnFilterComplete(count);
        }
    }
}
