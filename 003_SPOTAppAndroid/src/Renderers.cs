using SPOT.App.Android.Controls;
using SPOT.App.Controls;
using Xamarin.Forms;

[assembly: ExportRenderer(typeof(CustomButton), typeof(CustomImageButtonRenderer))]
[assembly: ExportRenderer(typeof(DropShadowFrame), typeof(DropShadowFrameRenderer))]
[assembly: ExportRenderer(typeof(ExtendedRadButton), typeof(ExtendedRadButtonRenderer))]
