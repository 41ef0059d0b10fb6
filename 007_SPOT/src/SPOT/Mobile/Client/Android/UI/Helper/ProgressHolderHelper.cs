/*
 * Shows a dimming progress overlay for the life of a using block. The constructor finds the
 * activity's progressBarHolder frame and fades it in to half opacity, and Dispose fades it out and
 * hides it. With a null activity, or a layout without that frame, each step does nothing.
 */
using System;
using Android.App;
using Android.Views;
using Android.Views.Animations;
using Android.Widget;

namespace SPOT.Mobile.Client.Android.UI.Helper
{
    public class ProgressHolderHelper : IDisposable
    {
        private AlphaAnimation _inAnimation;
        private AlphaAnimation _outAnimation;
        private readonly FrameLayout _progressBarHolder;

        public ProgressHolderHelper(Activity view)
        {
            if (view == null)
            {
                return;
            }

            _progressBarHolder = view.FindViewById<FrameLayout>(Resource.Id.progressBarHolder);
            ShowProgressBarHolder();
        }

        public void Dispose()
        {
            HideProgressBarHolder();
        }

        public void HideProgressBarHolder()
        {
            if (_progressBarHolder == null)
            {
                return;
            }

            // Skipped when the frame is already gone, so hiding it a second time does not replay
            // the fade.
            if (_progressBarHolder.Visibility != ViewStates.Gone)
            {
                _outAnimation = new AlphaAnimation(0.5f, 0f) { Duration = 200 };
                _progressBarHolder.Animation = _outAnimation;
                _progressBarHolder.Visibility = ViewStates.Gone;
            }
        }

        private void ShowProgressBarHolder()
        {
            if (_progressBarHolder == null)
            {
                return;
            }

            _inAnimation = new AlphaAnimation(0f, 0.5f) { Duration = 200 };
            _progressBarHolder.Animation = _inAnimation;
            _progressBarHolder.Visibility = ViewStates.Visible;
        }
    }
}
