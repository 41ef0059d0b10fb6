using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Franchise;
using SPOT.Mobile.Client.Android.UI.Intro;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;

namespace SPOT.Mobile.Client.Android.UI.StoreLocator
{
    /// <summary>
    /// The franchise's stores in FranchiseActivity, nearest first within the selection radius when the device knows where it is.
    /// Connecting to the chosen store fetches its app settings, keeps them as the metastore cache and starts the app again on them.
    /// </summary>
    public class StoreLocatorFragment : FragmentWithContextProperty
    {
        private GetStoreListReturnObject _stores;
        private List<GetStoreListReturnObjectItem> _shown = new List<GetStoreListReturnObjectItem>();
        private GetStoreListReturnObjectItem _selected;
        private GeoLocation _location;
        private FranchiseAdapter _adapter;
        private Button _btnConnect;

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var franchise = Settings.System.Franchise;
            var view = inflater.Inflate(Resource.Layout.franchise_store_locator, container, false);

            view.FindViewById<TextView>(Resource.Id.tvFranchiseWelcomeTitle).SetFrameworkLabelAttributes(franchise.FranchiseWelcomeTitle, Settings.Views.General.ViewTitleFont, Settings.Views.General.PrimaryColor);
            view.FindViewById<TextView>(Resource.Id.tvFranchiseSelectHomeStore).SetFrameworkLabelAttributes(franchise.FranchiseSelectHomeStoreText, Settings.Views.General.ViewSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);

            _adapter = new FranchiseAdapter(new List<FranchiseStoreItemViewModel>());
            _adapter.SelectAction += position =>
            {
                _selected = _shown[position];
                _btnConnect.Enabled = true;
                ShowStores();
            };
            view.FindViewById<ListView>(Resource.Id.lvFranchiseStores).Adapter = _adapter;

            _btnConnect = view.FindViewById<Button>(Resource.Id.btnFranchiseConnect);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnConnect, franchise.FranchiseConnectButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            _btnConnect.Enabled = false;
            _btnConnect.Click += (sender, args) => DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
            {
                Title = franchise.FranchisePopupTitle.Value,
                Text = franchise.FranchisePopupMessage.Value,
                ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, async (o, dialog) => await Connect(_selected)),
                NegativeButton = DialogHelper.DialogHelperButtonArgs.CreateCancelButton()
            }, Activity);

            return view;
        }

        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);
            await LoadStores();
            await LoadLocation();
        }

        private async Task LoadStores()
        {
            await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
            {
                await VELRENIAApp.Services.Franchise.GetFranchiseStoreList(
                    new GetFranchiseStoreListArgs { FranchiseKey = Settings.System.Franchise.FranchiseContainerAppLexicalKey.Value.NullIfEmpty() },
                    stores =>
                    {
                        _stores = stores;
                        ShowStores();
                    });
            }, LoadStores);
        }

        private async Task LoadLocation()
        {
            await VELRENIAApp.Services.Location.GetCurrentLocation(location =>
            {
                if (GeoLocation.IsNullOrEmpty(location))
                {
                    DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                    {
                        Title = Settings.System.Franchise.FranchiseModifyLocationPermissionsCaption.Value,
                        Text = Settings.System.Franchise.FranchiseModifyLocationPermissionsMessage.Value,
                        ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
                    }, Activity);
                    return;
                }

                _location = location;
                ShowStores();
                if (_stores != null && !_shown.Any())
                {
                    DialogHelper.ShowAlertDialog(Settings.System.Franchise.FranchiseServiceIsNotAvailableMessage.Value, Activity);
                }
            });
        }

        private void ShowStores()
        {
            if (_stores == null || IsDetached || !IsAdded)
            {
                return;
            }

            var franchise = Settings.System.Franchise;
            var masks = Settings.System.Locality.PhoneMasks.Items?.Where(i => !string.IsNullOrEmpty(i.Mask.Value)).Select(i => i.Mask.Value).ToArray() ?? new string[0];
            var radius = FormatHelper.MilesToMeters(franchise.FranchiseStoreSelectionRadiusInMiles.Value);

            var entries = _stores.Where(s => s != null)
                .Where(s => !franchise.FranchiseHideStoresWithoutLatLongs.Value || HasLocation(s))
                .Select(s => (Store: s, Distance: _location != null && HasLocation(s) ? FormatHelper.MilesToMeters(GeoLocationUtil.DistanceMilesHaversine(
                    _location.Latitude, _location.Longitude, (double)Place(s).GeoLatitude, (double)Place(s).GeoLongitude)) : (double?)null))
                .Where(e => _location == null || (e.Distance.HasValue && e.Distance.Value <= radius))
                .OrderBy(e => e.Distance ?? 0).ThenBy(e => e.Store.Ordinal)
                .ToList();

            if (!entries.Any(e => e.Store == _selected))
            {
                _selected = null;
                _btnConnect.Enabled = false;
            }

            _shown = entries.Select(e => e.Store).ToList();
            _adapter.SetData(entries.Select(e => new FranchiseStoreItemViewModel
            {
                StoreName = e.Store.StoreName,
                Contact = e.Store.ContactName,
                Address = new AddressModel
                {
                    Address1 = Place(e.Store)?.Address1 ?? string.Empty,
                    Address2 = Place(e.Store)?.Address2 ?? string.Empty,
                    City = Place(e.Store)?.City ?? string.Empty,
                    State = Place(e.Store)?.State ?? string.Empty,
                    Zip = Place(e.Store)?.Zip ?? string.Empty
                },
                Phone = MaskHelper.PhoneNumber(e.Store.PhysicalAddress?.Phone ?? string.Empty, masks),
                Description = string.IsNullOrWhiteSpace(e.Store.FranchiseStoreListInfo) ? null : e.Store.FranchiseStoreListInfo.Split('\n'),
                Distance = e.Distance,
                Selected = e.Store == _selected
            }).ToList());
        }

        private static GetStoreListReturnObjectItemAddress Place(GetStoreListReturnObjectItem store) => store.MapAddress ?? store.PhysicalAddress;

        private static bool HasLocation(GetStoreListReturnObjectItem store) => Place(store) != null && (Place(store).GeoLatitude != 0 || Place(store).GeoLongitude != 0);

        private async Task Connect(GetStoreListReturnObjectItem store)
        {
            var progressCaption = Activity.FindViewById<TextView>(Resource.Id.tvFranchiseActivityCaption);
            progressCaption?.SetFrameworkLabelAttributes(Settings.System.Franchise.FranchiseActivityCaption, Settings.Views.General.ViewSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);

            await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
            {
                List<MetaStoreNodeInstance> appSettings = null;
                await VELRENIAApp.Services.Franchise.GetFranchiseConstituentAppSettings(
                    new GetFranchiseConstituentAppSettingsArgs { ConstituentAppInstanceLexicalKey = store.AppIdentity },
                    result => appSettings = result);

                if (appSettings == null || appSettings.Count == 0)
                {
                    DialogHelper.ShowAlertDialog(Settings.System.Franchise.FranchiseServiceIsNotAvailableMessage.Value, Activity);
                    return;
                }

                await VELRENIAApp.Services.MetaStore.SaveMetastoreCacheAsync(new MetaStoreCache
                {
                    ContainerAppInstanceLexicalKey = Settings.System.Franchise.FranchiseContainerAppLexicalKey.Value,
                    ConstituentAppInstanceLexicalKey = store.AppIdentity,
                    MetaStoreNodeInstances = appSettings
                });

                // The splash finds the cache and starts the app on the store's settings.
                var intent = new Intent(Activity, typeof(QuickSplashActivity));
                intent.AddFlags(ActivityFlags.ClearTask | ActivityFlags.NewTask);
                StartActivity(intent);
            }, () => Connect(store));
        }
    }
}
