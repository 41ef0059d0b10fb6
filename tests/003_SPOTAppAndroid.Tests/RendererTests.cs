using Android.Graphics;
using Android.Views;
using SPOT.App.Android.Controls;
using SPOT.App.Controls;
using Xamarin.Forms.Platform.Android;
using Xunit;
using Color = Xamarin.Forms.Color;

namespace SPOT.App.Android.Tests
{
    // Each renderer is made the way the platform makes it: the one registered for the element's type.
    public class RendererTests
    {
        readonly MainActivity context = new MainActivity();

        public RendererTests()
        {
            Forms.Init(context, null);
        }

        [Fact]
        public void CustomImageButtonRenderer_ScalesAndTintsItsImageAndSetsTextCaps()
        {
            var button = new CustomButton { ImageSource = "back.png", TintColor = Color.Black, TextAllCaps = true, WidthRequest = 40, HeightRequest = 30 };
            var renderer = Assert.IsType<CustomImageButtonRenderer>(Platform.CreateRendererWithContext(button, context));

            var image = renderer.Control.GetCompoundDrawables()[1];
            Assert.Equal((40, 30), (image.Bounds.Width(), image.Bounds.Height()));
            Assert.Equal(Color.Black.ToAndroid().ToArgb(), ((PorterDuffColorFilter)image.ColorFilter).Color.ToArgb());
            Assert.True(renderer.Control.IsAllCaps);

            button.TintColor = Color.Red;
            image = renderer.Control.GetCompoundDrawables()[1];
            Assert.Equal(Color.Red.ToAndroid().ToArgb(), ((PorterDuffColorFilter)image.ColorFilter).Color.ToArgb());

            // The default tint leaves the image as it is; the image follows the element.
            button.TintColor = Color.Default;
            button.ImageSource = "info.png";
            Assert.Null(renderer.Control.GetCompoundDrawables()[1].ColorFilter);
        }

        [Fact]
        public void DropShadowFrameRenderer_FollowsTheElevation()
        {
            var frame = new DropShadowFrame { Elevation = 3 };
            var renderer = Assert.IsType<DropShadowFrameRenderer>(Platform.CreateRendererWithContext(frame, context));
            Assert.Equal(3f, renderer.Elevation);

            frame.Elevation = 8;
            Assert.Equal(8f, renderer.Elevation);
        }

        [Fact]
        public void ExtendedRadButtonRenderer_ReportsPressedAndReleased()
        {
            var button = new ExtendedRadButton();
            var events = new System.Collections.Generic.List<string>();
            button.Pressed += (s, e) => events.Add("pressed");
            button.Released += (s, e) => events.Add("released");
            var renderer = Platform.CreateRendererWithContext(button, context);
            var control = ((Xamarin.Forms.Platform.Android.AppCompat.ButtonRenderer)renderer).Control;

            foreach (var action in new[] { MotionEventActions.Down, MotionEventActions.Up, MotionEventActions.Down, MotionEventActions.Cancel, MotionEventActions.Move })
            {
                control.DispatchTouchEvent(MotionEvent.Obtain(0, 0, action, 0, 0, MetaKeyStates.None));
            }
            Assert.Equal(new[] { "pressed", "released", "pressed", "released" }, events);
            // the touch goes on to the button itself, which clicks
            Assert.False(control.DispatchTouchEvent(MotionEvent.Obtain(0, 0, MotionEventActions.Up, 0, 0, MetaKeyStates.None)));
        }
    }
}
