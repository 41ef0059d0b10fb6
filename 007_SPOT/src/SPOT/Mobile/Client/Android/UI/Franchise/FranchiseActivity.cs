/*
 * Resets the app's cached data and settings, then shows the franchise screen as the only activity
 * in a fresh task. Open does the reset and launch, and OnCreate lays out the screen with the
 * configured background image.
 */
namespace SPOT.Mobile.Client.Android.UI.Franchise
{
    using global::Android.App;
    using global::Android.Content;  
    using global::Android.OS;
    using global::Android.Widget;
    using Code;
    using UI.StoreLocator;
    using global::Android.Views; 

    [Activity(Label = "FranchiseActivity")]
    public class FranchiseActivity : BaseAppCompatActivity
    {
        public static void Open(Context context)
        {
            VELRENIAApp.SPOTAPIManager.ClearCache();
            VELRENIAApp.Services.Storage.ClearLocalStorage();
            VELRENIAApp.Services.MetaStore.ClearMetastoreCache();
            VELRENIAApp.ResetSettings();
            VELRENIAApp.InitializeSettings(null);
            VELRENIAApp.InitializeAPIClients();
            var intent = new Intent(context, typeof(FranchiseActivity));
            // ClearTask with NewTask removes every activity already in the task, so back
            // navigation cannot return to screens built from the settings just cleared.
            intent.AddFlags(ActivityFlags.ClearTask | ActivityFlags.NewTask);
            context.StartActivity(intent);
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.Franchise);
            ResourceHelpers.SetFrameworkImage(
                FindViewById<RelativeLayout>(Resource.Id.StoreTypeBaseView),
                Settings.Views.General.BackgroundImage);        
        }
    }
}
