/*
 * Sign-up page for choosing a home store, hosting a SelectStoresFragment as a child in its
 * container. Picking a store asks SignUpActivity to move to the next page. The selected store's
 * id, when it parses as a Guid, is written to model.HomeStore.StoreId by SetModel and to
 * SignUpAttempt.RouteID by SetPartialSignupData. ValidateFragment checks HomeStore with
 * SignUpHomeStoreModelValidator.
 */
using System;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.UI.SignUp.Model;
using SPOT.Mobile.Client.Android.UI.Stores;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using ZXing.Mobile;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;
using SPOT.Mobile.Client.Core.UI.SignUp.Validators;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    public class SignUpPageSelectStoreFragment : SignUpPageFragment
    {
        private SelectStoresFragment _fragment;
        private readonly SignUpHomeStoreModelValidator _validator = new SignUpHomeStoreModelValidator();

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, global::Android.OS.Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.fragment_signup_page_service_store, container, false);
            // Hides that toolbar button in the activity while this page's view is created.
            Activity.FindViewById(Resource.Id.btnToolbarActivityChangeLocationHsiev).Visibility = ViewStates.Gone;
            return view;
        }

        public override void OnViewCreated(View view, global::Android.OS.Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);
            _fragment = new SelectStoresFragment();
            _fragment.SortStores = true;
            // The id passed in is not read here; the selection is read back from the child in
            // SetModel and SetPartialSignupData.
            _fragment.selectStoreCallback = (storeId) =>
            {
                ((SignUpActivity)Activity).OnNextClick();
            };
            // Replace keeps only one store list in the container.
            ChildFragmentManager.BeginTransaction()
                .Replace(Resource.Id.flSignUpPageSelectStores, _fragment)
                .Commit();

            // Relies on model having been loaded by base.OnViewCreated, which happens only when
            // the page is visible.
            var storeModel = model.HomeStore;
            _fragment.SetSelectedStore(storeModel.StoreId.ToString());
        }


        public override void OnDestroyView()
        {
            base.OnDestroyView();
            // Removes whatever fragment sits in the store container, as found through
            // FragmentManager.
            var existingFragment = FragmentManager.FindFragmentById(Resource.Id.flSignUpPageSelectStores);
            if (existingFragment != null)
                FragmentManager.BeginTransaction().Remove(existingFragment).Commit();
        }

        protected override void RestoreFromModel()
        {
            var storeModel = model.HomeStore;
            // The null check covers a restore triggered through UserVisibleHint before
            // OnViewCreated has created the child.
            _fragment?.SetSelectedStore(storeModel.StoreId.ToString());
        }

        public override void OnActivityResult(int requestCode, Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
            // Activity results are passed on to the child store list.
            _fragment?.OnActivityResult(requestCode, resultCode, data);
        }

        protected override void SetModel()
        {
            var currentStoreId = _fragment.GetSelectedStore()?.CustomerStoreId;
            // A missing id, or one that is not a Guid such as "abc", leaves StoreId unchanged.
            if (currentStoreId != null && Guid.TryParse(currentStoreId, out Guid storeId))
            {
                model.HomeStore.StoreId = storeId;
            }
        }

        public override void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] global::Android.Content.PM.Permission[] grantResults)
        {
            _fragment.OnRequestPermissionsResult(requestCode, permissions, grantResults);
        }

        public override Task<SubmitResult> ValidateFragment()
        {
            // Submit runs SetModel first, so this checks the store just selected; the false flag
            // goes to SubmitResult as given.
            var validationResuls = _validator.Validate(Settings, model.HomeStore);
            return Task.FromResult(new SubmitResult(validationResuls, false));
        }
        
        public override void SetPartialSignupData()
        {
            // Same parsing as SetModel, but the result goes into the sign-up attempt's RouteID.
            var currentStoreId = _fragment.GetSelectedStore()?.CustomerStoreId;
            if (currentStoreId != null && Guid.TryParse(currentStoreId, out Guid storeId))
            {
                model.SignUpAttempt.RouteID = storeId;
            }
        }
    }
}
