/*
 * Hosts FreeCleaningReferralFragment and hands it data from the launching intent: the customer
 * deserialized from the "client" JSON extra and, when a contact was chosen, that contact's first
 * name, last name and email.
 */
using System;
using Android.App;

using Android.OS;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.FreeCleaning
{
    [Activity(Label = "FreeCleaningReferralActivity")]
    public class FreeCleaningReferralActivity : BaseAppCompatActivity
    {
        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Referral.ViewTitle.Value;
            base.OnCreate(savedInstanceState);

            SetContentView(Resource.Layout.FreeCleaningReferralActivityLayout);

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.spot_widget_id), Settings.Views.General.BackgroundImage);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            // The fragment comes from the layout, so after SetContentView its fields can be
            // written here, before its OnStart builds the title from the customer.
            var frgMessages = (FreeCleaningReferralFragment)FragmentManager.FindFragmentById(Resource.Id.freecleaning_referral_fragment);
            var customer = JsonConvert.DeserializeObject<GetCustomerReturnObject>(Intent.GetStringExtra("client"));
            frgMessages.customer = customer;
            // The three fields are filled only when a first name was passed; FreeCleaningFragment
            // passes none, so the form then starts empty.
            if (!string.IsNullOrEmpty(Intent.GetStringExtra("contactFirstName")))
            { 
                frgMessages._etRefFirstName.Text = Intent.GetStringExtra("contactFirstName");
                frgMessages._etRefLastName.Text = Intent.GetStringExtra("contactLastName");
                frgMessages._etRefEmail.Text = Intent.GetStringExtra("contactEmailAddress");
            }

            Window.SetSoftInputMode(SoftInput.AdjustPan | SoftInput.StateHidden);
        }

        protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
            GoBackToActivity(typeof(FreeCleaningActivity));
        }
    }
}
