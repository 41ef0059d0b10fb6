using Android.OS;
using SPOT.App.Android.Handlers;
using SPOT.App.Android.Scandit;
using SPOT.App.Core;
using Xamarin.Forms.Platform.Android;

namespace SPOT.App.Android
{
    public class MainActivity : FormsAppCompatActivity
    {
        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            Forms.Init(this, savedInstanceState);
            SPOTApp.ScanditHandler = new ScanditHandler();
            SPOTApp.LicenseBackupHandler = new LicenseBackupHandler(this);
            LoadApplication(new App());
        }
    }
}
