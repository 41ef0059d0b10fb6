using SPOT.App.Common.Converters;
using SPOT.App.Controls;
using SPOT.App.Controls.RightMenu;
using SPOT.App.Models;
using SPOT.App.Views.Base;
using Telerik.XamarinForms.Primitives;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace SPOT.App.Views.Scan
{
    public partial class ScanPage : ContentPage
    {

    }
}
