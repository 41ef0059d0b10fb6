/*
 * Forwards raw touch events of the native button to the ExtendedRadButton element: a press calls
 * OnCustomPressed, while a release, button release or cancel calls OnCustomReleased.
 */
using System;

using Android.Content;

using Telerik.XamarinForms.InputRenderer.Android;
using Xamarin.Forms.Platform.Android;
using SPOT.App.Controls;
using Xamarin.Forms;
using Android.Views;

namespace SPOT.App.Android.Controls
{
    class ExtendedRadButtonRenderer : Telerik.XamarinForms.InputRenderer.Android.ButtonRenderer
    {
        public ExtendedRadButtonRenderer(Context context) : base(context)
        {
        }

        protected override void OnElementChanged(ElementChangedEventArgs<Xamarin.Forms.Button> e)
        {
            base.OnElementChanged(e);
            ExtendedRadButton extended = e.NewElement as ExtendedRadButton;
            // A new handler is added each time an element is attached, and each handler keeps the
            // element it was given.
            Control.Touch += delegate (object sender, global::Android.Views.View.TouchEventArgs args) {
                // Leaving the event unhandled lets the native button still process the touch
                // itself, such as its clicks and pressed state.
                args.Handled = false;
                if (args.Event.Action == MotionEventActions.Down)
                {
                    extended.OnCustomPressed();
                }
                else if (args.Event.Action == MotionEventActions.Up)
                {
                    extended.OnCustomReleased();
                }
                else if (args.Event.Action == MotionEventActions.ButtonRelease)
                {
                    extended.OnCustomReleased();
                }
                else if (args.Event.Action == MotionEventActions.Cancel)
                {
                    extended.OnCustomReleased();
                }
            };
        }
        
    }
}
