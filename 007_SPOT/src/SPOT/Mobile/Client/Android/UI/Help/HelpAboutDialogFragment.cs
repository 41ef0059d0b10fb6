/*
 * Builds the About dialog from settings and app build data. A factory puts the customer key into
 * the fragment's argument bundle, and view creation reads it back from there. View creation
 * inflates the layout and fills four labels: a caption, the product name with the app version, the
 * release date, and the customer key. Because the key lives in Arguments and not in a field, the
 * system keeps it when it recreates the fragment.
 */
using Android.App;
using Android.OS;
using Android.Views;
using Android.Widget;

using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services;
using System;

namespace SPOT.Mobile.Client.Android.UI.Help
{
    public class HelpAboutDialogFragment : DialogFragment
    {
        /// <summary>
        /// Bundle key under which NewInstance stores the customer key and OnCreateView reads it
        /// back.
        /// </summary>
        private static readonly string ARG_CUSTOMER_KEY = "key";
        private AppSettings Settings = AndroidApp.Settings;

        /// <summary>
        /// Use this instead of the constructor so that Arguments exists. A directly constructed
        /// fragment has null Arguments, and OnCreateView would throw when it reads the key.
        /// </summary>
        public static HelpAboutDialogFragment NewInstance(string _customerKey)
        {
            HelpAboutDialogFragment fragment = new HelpAboutDialogFragment();
            fragment.Arguments = new Bundle();
            fragment.Arguments.PutString(ARG_CUSTOMER_KEY, _customerKey);
            return fragment;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.FragmentHelpAbout, container, false);
            // The caption uses the alert title font and color, while the three value lines below
            // use the alert message styling.
            view.FindViewById<TextView>(Resource.Id.aboutCaption).SetFrameworkLabelAttributes(Settings.Views.Help.AboutCaption, Settings.Views.General.AlertAppearance.AlertTitleFont, Settings.Views.General.AlertAppearance.AlertTitleColor);
            // Tokens in the product name are resolved first, then a space and the app version are
            // appended.
            view.FindViewById<TextView>(Resource.Id.versionValue).SetFrameworkLabelAttributes(Settings.Views.Help.AboutProductNameCaption.ValueWithResolvedTokens() + " " + AndroidApp.VELRENIAApp.Version, Settings.Views.General.AlertAppearance.AlertMessageFont, Settings.Views.General.AlertAppearance.AlertMessageColor);
            // The build date is formatted with the culture's short date pattern "d".
            view.FindViewById<TextView>(Resource.Id.releasedDateValue).SetFrameworkLabelAttributes($"{Settings.Views.Help.AboutReleasedDateCaption.Value} {AndroidApp.VELRENIAApp.BuildInfo.BuildDate:d}", Settings.Views.General.AlertAppearance.AlertMessageFont, Settings.Views.General.AlertAppearance.AlertMessageColor);
            // The caption and key are joined with a colon. A key missing from the bundle comes
            // back null and shows as empty text after the colon.
            view.FindViewById<TextView>(Resource.Id.customerKeyValue).SetFrameworkLabelAttributes($"{Settings.Views.Help.AboutCustomerKeyCaption.Value}: { Arguments.GetString(ARG_CUSTOMER_KEY)}", Settings.Views.General.AlertAppearance.AlertMessageFont, Settings.Views.General.AlertAppearance.AlertMessageColor);
            return view;
        }
    }
}
