/*
 * Base for the sign-up pages: a factory builds the page that matches a layout id, and every page
 * shares one SignUpModel kept in SignUpSharedPreference. A page loads that model and calls
 * RestoreFromModel when its view is created while visible, or later when it becomes visible.
 * Submit and OnSaveInstanceState run SetModel, then SetPartialSignupData, then write the model
 * back. Subclasses supply those three hooks and may override ValidateFragment.
 */
using System;
using System.Threading.Tasks;
using Android.OS;
using Android.Views;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.UI.SignUp.Interface;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    public abstract class SignUpPageFragment : FragmentWithContextProperty
    {
        /// <summary>
        /// Maps the layout id to a concrete page; any id not listed throws.
        /// </summary>
        public static SignUpPageFragment NewInstance(IButtomNavigationModel model)
        {
            switch (model.ViewResourceId)
            {
                case Resource.Layout.fragment_signup_page_welcome:
                    return new SignUpPageWelcomeFragment();
                case Resource.Layout.fragment_signup_page_address:
                    return new SignUpHomeAddressFragment();
                case Resource.Layout.fragment_signup_page_service_service:
                    return new SignUpPageSelectServiceFragment();
                case Resource.Layout.fragment_signup_page_service_store:
                    return new SignUpPageSelectStoreFragment();
                case Resource.Layout.fragment_signup_page_service_almostdone:
                    return new SignUpPageServiceAlmostDoneFragment();
                case Resource.Layout.fragment_signup_page_address_main:
                    return new SignUpPageAddressFragment();
                case Resource.Layout.fragment_signup_page_confirm:
                    return new SignUpPageConfirmFragment();
            }

            throw new Exception("ViewResourceId not implement in SignUpPageFragment");
        }
        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);
            // The preference helper must exist before any load, because GetModelAndRestore reads
            // through it.
            _sharedPreference = new SignUpSharedPreference(Context);

            // A page created while not visible skips loading here and loads later through the
            // UserVisibleHint setter.
            if (UserVisibleHint)
            {
                _customerService = VELRENIAApp.Services.Customer;
                GetModelAndRestore();
            }
        }

        /// <summary>
        /// Stores the model as a JSON string in the bundle under the ArgumentModel key.
        /// </summary>
        static private void SaveModelInBundle(SignUpModel model, Bundle arguments)
        {
            var str = JsonConvert.SerializeObject(model);
            arguments.PutString(ArgumentModel, str);
        }
        static protected string ArgumentModel = "Argument_Model";
        protected SignUpSharedPreference _sharedPreference;
        protected CustomerService _customerService;
        protected SignUpModel model { get; set; }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            // Falls back to the welcome layout; concrete pages override this with their own.
            return inflater.Inflate(Resource.Layout.fragment_signup_page_welcome, container, false);
        }

        public override bool UserVisibleHint
        {
            get => base.UserVisibleHint;
            set
            {
                base.UserVisibleHint = value;
                // Reloads each time the page becomes visible so it shows what other pages saved;
                // the IsAdded check skips fragments not yet attached, which OnViewCreated then
                // covers.
                if (value && IsAdded)
                {
                    GetModelAndRestore();
                }
            }
        }


        public async Task<SubmitResult> Submit()
        {
            // The page's inputs are saved before validation, so ValidateFragment checks the
            // updated model.
            SetAndSaveModel();
            return await ValidateFragment();
        }
        public virtual async Task<SubmitResult> ValidateFragment()
        {
            // Default result is always valid; pages with their own rules override this.
            return await Task.FromResult(SubmitResult.CreateValidResult());
        }

        public override void OnSaveInstanceState(Bundle outState)
        {
            base.OnSaveInstanceState(outState);
            // Only the visible page writes, so pages not shown do not write their copies over the
            // shared model.
            if (UserVisibleHint)
            {
                SetAndSaveModel();
            }
        }

        public abstract void SetPartialSignupData();

        public SaveSignUpAttemptArgs GetSignupModel()
        {
            // Needs model to be loaded already.
            return model.SignUpAttempt;
        }

        protected virtual void GetModelAndRestore()
        {
            model = _sharedPreference.GetModel();
            RestoreFromModel();
        }
        public void SaveModel()
        {
            _sharedPreference.SetModel(model);
        }
        /// <summary>
        /// Order matters: SetModel copies the page's inputs, SetPartialSignupData fills the attempt
        /// data, and only then is the whole model persisted.
        /// </summary>
        protected virtual void SetAndSaveModel()
        {
            SetModel();
            SetPartialSignupData();
            SaveModel();
        }
        protected abstract void RestoreFromModel();
        protected abstract void SetModel();
    }
}
