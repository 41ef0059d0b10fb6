/*
 * Lets the user choose one of up to three services during sign-up: store counter, route or locker.
 * Each option is a RelativeLayout row whose Selected flag is the selection state; every change
 * clears all rows before highlighting one, so at most one is ever selected. Row visibility follows
 * settings flags, and the locker row also depends on customer-connect settings fetched
 * asynchronously. SetModel and RestoreFromModel convert between the selected row and
 * CleaningServiceType. ValidateFragment checks the model, and SetPartialSignupData writes service
 * codes into the sign-up attempt.
 */
#region

using Android.Graphics;
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Validators;
using System;
using System.Threading.Tasks;

#endregion

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    public class SignUpPageSelectServiceFragment : SignUpPageFragment
    {
        protected TextViewBase _selectServiceText;
        private RelativeLayout _rlCounter;
        private RelativeLayout _rlRoute;
        private RelativeLayout _rlLocker;

        /// <summary>
        /// One validator instance is reused for every ValidateFragment call.
        /// </summary>
        private readonly SignUpServiceSelectorModelValidator _validator =
            new SignUpServiceSelectorModelValidator();

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container,
            Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.fragment_signup_select_service, container, false);
            ResourceHelpers.SetFrameworkImage(
               view.FindViewById<ImageView>(Resource.Id.logo),
               FragmentWithContextProperty.Settings.Views.General.CompanyLogo);

            ResourceHelpers.SetFrameworkLabelAttributes(
               view.FindViewById<TextView>(Resource.Id.title),
               FragmentWithContextProperty.Settings.Views.Menu.MenuCaption,
               FragmentWithContextProperty.Settings.Views.General.MenuSubtitleFont,
               FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            _selectServiceText = view.FindViewById<TextViewBase>(Resource.Id.tv_category_service);

            // The subtitle starts with the empty-string setting; RestoreFromModel later fills it
            // with text containing the user's first name.
            ResourceHelpers.SetFrameworkLabelAttributes(_selectServiceText,
               FragmentWithContextProperty.Settings.Views.General.EmptyString,
                FragmentWithContextProperty.Settings.Views.General.ViewSubtitleFont,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            //>>Store Icon & Label
            ResourceHelpers.SetFrameworkImage(
               view.FindViewById<ImageView>(Resource.Id.iv_service),
               FragmentWithContextProperty.Settings.Views.Signup.StoreServiceIcon,
               FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            ResourceHelpers.SetFrameworkLabelAttributes(
               view.FindViewById<TextView>(Resource.Id.tv_service),
               FragmentWithContextProperty.Settings.Views.Signup.StoreServiceCaption,
               FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
               FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            //>> Route Icon & Label 
            ResourceHelpers.SetFrameworkImage(
               view.FindViewById<ImageView>(Resource.Id.iv_ic_route),
               FragmentWithContextProperty.Settings.Views.Signup.RouteServiceIcon,
               FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            ResourceHelpers.SetFrameworkLabelAttributes(
               view.FindViewById<TextView>(Resource.Id.tv_route),
               FragmentWithContextProperty.Settings.Views.Signup.RouteServiceCaption,
               FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
               FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            //>>Locker Service 
            view.FindViewById(Resource.Id.rl_locker).Visibility = ViewStates.Gone;
            // The locker row is hidden before this check, so it appears only if the flag is on and
            // ShowLockerService later reveals it. Because ShowLockerService is async void,
            // OnCreateView returns without waiting for the settings request.
            if (FragmentWithContextProperty.Settings.Views.Signup.LockerServiceEnabled.Value)
            {
                ShowLockerService(view);
            }
          

            //>>ControlsInit.
            _rlCounter = view.FindViewById<RelativeLayout>(Resource.Id.rl_counter);
            _rlRoute = view.FindViewById<RelativeLayout>(Resource.Id.rl_route);
            _rlLocker = view.FindViewById<RelativeLayout>(Resource.Id.rl_locker);
           
            if (!FragmentWithContextProperty.Settings.Views.Signup.StoreServiceEnabled.Value)
            {
                _rlCounter.Visibility = ViewStates.Gone;
            }

            if (!FragmentWithContextProperty.Settings.Views.Signup.RouteServiceEnabled.Value)
            {
                _rlRoute.Visibility = ViewStates.Gone;
            }

            // The locker flag was already checked above; this repeats the hide through the field
            // reference.
            if (!FragmentWithContextProperty.Settings.Views.Signup.LockerServiceEnabled.Value)
            {
                _rlLocker.Visibility = ViewStates.Gone;
            }
           
            return view;
        }

        // The locker service is offered unless the settings, awaited on the UI thread, turn it off.
        private async void ShowLockerService(View view)
        {
            var value = (await GetCustomerConnectSettings())?.Signup?.AllowLockerDelivery;
            // A missing or empty AllowLockerDelivery value counts as allowed, as does "1"; any
            // other value, e.g. "0", keeps the row hidden.
            if (string.IsNullOrEmpty(value) || value == "1")
            {
                view.FindViewById(Resource.Id.rl_locker).Visibility = ViewStates.Visible;
                ResourceHelpers.SetFrameworkImage(
                    view.FindViewById<ImageView>(Resource.Id.iv_ic_locker),
                    FragmentWithContextProperty.Settings.Views.Signup.LockerServiceIcon,
                    FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

                ResourceHelpers.SetFrameworkLabelAttributes(
                    view.FindViewById<TextView>(Resource.Id.tv_locker),
                    FragmentWithContextProperty.Settings.Views.Signup.LockerServiceCaption,
                    FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                    FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            }
        }

        /// <summary>
        /// Reads settings with CachePolicy.PreferOffline. If the callback yields no
        /// CustomerConnectSettings, an empty object is substituted, whose null AllowLockerDelivery
        /// the caller treats as allowed. The caller also copes with a null return through ?..
        /// </summary>
        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
        {
            GetSettingsReturnObject_CustomerConnectSettings settings = null;
            await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
            {
                await FragmentWithContextProperty.VELRENIAApp.Services.Customer.GetSettings((response) =>
                  {
                      settings = response?.CustomerConnectSettings;
                  }, CachePolicy.PreferOffline);

                if (settings == null)
                    settings = new GetSettingsReturnObject_CustomerConnectSettings();

            });

            return settings; 
        }

        /// <summary>
        /// Click handlers are attached here because the row fields are assigned in OnCreateView,
        /// which runs first.
        /// </summary>
        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);
            _rlCounter.Click += ServiceOnClick;
            _rlRoute.Click += ServiceOnClick;
            _rlLocker.Click += ServiceOnClick;

        }

        protected override void RestoreFromModel()
        {
            SignUpServiceSelectorModel serviceSelector = model.ServiceSelector;
            RelativeLayout selected = null;
            // Undefined or any unlisted type leaves selected null, and SetSelected(null, true)
            // then just clears every row.
            switch (serviceSelector.CleaningServiceType)
            {
                case CleaningServiceType.Locker:
                    selected = _rlLocker;
                    break;
                case CleaningServiceType.Route:
                    selected = _rlRoute;
                    break;
                case CleaningServiceType.Counter:
                    selected = _rlCounter;
                    break;
            }

            SetSelected(selected, true);
            _selectServiceText.Text = String.Format(FragmentWithContextProperty.Settings.Views.Signup.SelectServiceText.Value, model.UserInfo.FirstName);
            // The first name followed by a comma is the part to emphasise, so it must match how
            // the SelectServiceText template places the name.
            _selectServiceText.SetBoldPartText(model.UserInfo.FirstName + ",", FragmentWithContextProperty.Settings.Views.General.PrimaryColor.Color());
        }

        /// <summary>
        /// Starts from Undefined, so no selected row yields Undefined. The checks run in the order
        /// counter, route, locker, and at most one can match because SetSelected keeps a single row
        /// selected.
        /// </summary>
        protected override void SetModel()
        {
            model.ServiceSelector.CleaningServiceType = CleaningServiceType.Undefined;
            if (_rlCounter.Selected)
            {
                model.ServiceSelector.CleaningServiceType = CleaningServiceType.Counter;
                return;
            }
            if (_rlRoute.Selected)
            {
                model.ServiceSelector.CleaningServiceType = CleaningServiceType.Route;
                return;
            }
            if (_rlLocker.Selected)
            {
                model.ServiceSelector.CleaningServiceType = CleaningServiceType.Locker;
                return;
            }

        }


        /// <summary>
        /// Validates model.ServiceSelector rather than the rows, so the rows' state is reflected
        /// only once SetModel has copied it.
        /// </summary>
        public override Task<SubmitResult> ValidateFragment()
        {
            return Task.FromResult(new SubmitResult(this._validator.Validate(FragmentWithContextProperty.Settings, this.model.ServiceSelector), false));
        }

        private void ServiceOnClick(object sender, EventArgs eventArgs)
        {
            SetSelected((RelativeLayout)sender);
        }

        /// <summary>
        /// Works as a toggle: tapping the selected row deselects all rows, and tapping another row
        /// selects it. The property pattern is false for null.
        /// </summary>
        private void SetSelected(RelativeLayout selector)
        {
            bool selected = selector is { Selected: true };
            SetSelected(selector, !selected);
        }

        /// <summary>
        /// Every row is cleared and made transparent first. Only a non-null selector with selected
        /// true is then marked and given the selected-entry background colour.
        /// </summary>
        private void SetSelected(RelativeLayout selector, bool selected)
        {
            _rlCounter.Selected = false;
            _rlCounter.SetBackgroundColor(Color.Transparent);
            _rlRoute.Selected = false;
            _rlRoute.SetBackgroundColor(Color.Transparent);
            _rlLocker.Selected = false;
            _rlLocker.SetBackgroundColor(Color.Transparent);

            if (selected && selector != null)
            {
                selector.Selected = true;
                selector.SetBackgroundColor(FragmentWithContextProperty.Settings.Views.General.TableAppearance.TableEntrySelectedBackgroundColor.Color());
            }
        }

        /// <summary>
        /// Counter maps to ServiceType "RETAIL" and route to "DELIVERY"; locker leaves ServiceType
        /// empty and sets Locker to "Y". The enum name, e.g. "Route", is appended to whatever
        /// Comments already holds. With no row selected, both fields stay empty.
        /// </summary>
        public override void SetPartialSignupData()
        {
            model.SignUpAttempt.ServiceType = string.Empty;
            model.SignUpAttempt.Locker = string.Empty;

            if (_rlCounter.Selected)
            {
                model.SignUpAttempt.ServiceType = "RETAIL";
                model.SignUpAttempt.Comments += CleaningServiceType.Counter.ToString();
                return;
            }
            if (_rlRoute.Selected)
            {
                model.SignUpAttempt.ServiceType = "DELIVERY";
                model.SignUpAttempt.Comments += CleaningServiceType.Route.ToString();
                return;
            }
            if (_rlLocker.Selected)
            {
                model.SignUpAttempt.ServiceType = string.Empty;
                model.SignUpAttempt.Comments += CleaningServiceType.Locker.ToString();
                model.SignUpAttempt.Locker = "Y";
                return;
            }
        }
    }
}
