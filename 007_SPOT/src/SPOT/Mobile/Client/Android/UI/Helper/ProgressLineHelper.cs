/*
 * Drives a thin progress line for an operation in flight. Construction finds the line in the
 * activity, starts a 10-second decelerating animation toward 98 and makes the line visible.
 * HideProgressBarHolder either hides it at once or first animates it to full. Dispose hides it
 * immediately, so a using block removes the line when the work ends. With a null activity or no
 * line view, every method does nothing.
 */
using Android.App;
using Android.Widget;
using Android.Views.Animations;
using Android.Animation;
using System;

namespace SPOT.Mobile.Client.Android.UI.Helper
{
    public class ProgressLineHelper : IDisposable
    {
        private ProgressBar _progressBarLine;
        private ObjectAnimator _animator;

        public ProgressLineHelper(Activity view)
        {
            if (view == null)
                return;

            _progressBarLine = view.FindViewById<ProgressBar>(Resource.Id.line_progress);

            if (_progressBarLine != null)
            {
                // Stops at 98, so the bar never looks finished until HideProgressBarHolder(true)
                // takes it to 100.
                _animator = ObjectAnimator.OfInt(_progressBarLine, "progress", 0, 98);
                _animator.SetDuration(10000);
                _animator.SetInterpolator(new DecelerateInterpolator(2.5f));
                _animator.Start();
                ShowProgressBarHolder();
            }
        }

        public void Dispose()
        {
            HideProgressBarHolder(false);
        }

        public void HideProgressBarHolder(bool finishAnimation)
        {
            // Skips when the line is already gone, so repeated calls do nothing.
            if ((_progressBarLine != null) && (_progressBarLine.Visibility != global::Android.Views.ViewStates.Gone))
            {
                if (finishAnimation)
                {
                    // Restarts the same animator from the current progress to 100 over 500 ms,
                    // accelerating, and hides the line when the animation ends.
                    _animator.Cancel();
                    _animator.SetIntValues(_progressBarLine.Progress, 100);
                    _animator.SetInterpolator(new AccelerateInterpolator(2.5f));
                    _animator.SetDuration(500);
                    _animator.AnimationEnd += (s, e) => { _progressBarLine.Visibility = global::Android.Views.ViewStates.Gone; };
                    _animator.Start();
                }
                else
                {
                    _progressBarLine.Visibility = global::Android.Views.ViewStates.Gone;
                }
            }
        }

        private void ShowProgressBarHolder()
        {
            if (_progressBarLine != null)
            {
                _progressBarLine.Visibility = global::Android.Views.ViewStates.Visible;
            }
        }

    }
}
