using System;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Stores.Adapter;
using SPOT.Mobile.Client.Android.UI.Stores.Model;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Stores.Helpers;
using Uri = Android.Net.Uri;

namespace SPOT.Mobile.Client.Android.UI.Stores
{
    /// <summary>
    /// The stores that StoresActivity is given: the customer's home store, then the others,
    /// each with its hours, a call and directions.
    /// </summary>
    public class StoresFragment : FragmentWithContextProperty
    {
        private readonly StoresHelper _storesHelper = new StoresHelper();
        private GetStoreListReturnObject _storeList;
        private StoresAdapter _adapter;

        public GetStoreListReturnObject StoreList
        {
            get => _storeList;
            set
            {
                _storeList = value;
                ShowStores();
            }
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.stores_fragment, container, false);
            _adapter = new StoresAdapter(Context, new List<ListRowContainer>());
            view.FindViewById<ListView>(Resource.Id.lvStores).Adapter = _adapter;
            ShowStores();
            return view;
        }

        private void ShowStores()
        {
            if (_adapter == null || _storeList == null)
            {
                return;
            }

            var masks = Settings.System.Locality.PhoneMasks.Items?.Where(i => !string.IsNullOrEmpty(i.Mask.Value)).Select(i => i.Mask.Value).ToArray() ?? new string[0];
            var customerStoreId = VELRENIAApp.Services.Customer.GetCustomerStoreID();

            // StoresAdapter finds a group by its StoreGroupId as the index in this list.
            var primary = new ListRowContainer { StoreGroupId = 0, StoreGroupName = Settings.Views.Stores.TablePrimaryLocationHeader.Value };
            var others = new ListRowContainer { StoreGroupId = 1, StoreGroupName = Settings.Views.Stores.TableOtherLocationsHeader.Value };
            foreach (var store in _storeList.Where(s => s != null))
            {
                var isPrimary = store.StoreID == customerStoreId;
                (isPrimary ? primary : others).StoreEntries.Add(MapToListRowItem(new StoreEntry(store, _storesHelper, masks), isPrimary));
            }

            _adapter.Update(new List<ListRowContainer> { primary, others });
        }

        private ListRowItem MapToListRowItem(StoreEntry store, bool isPrimary)
        {
            var color = (isPrimary ? Settings.Views.Stores.StorePrimaryPINColor : Settings.Views.Stores.StoreNonPrimaryPINColor).Color();
            return new ListRowItem
            {
                CustomerStoreId = store.CustomerStoreId,
                Name = store.Name,
                Contact = store.Contact,
                Address = store.Address,
                City = store.City,
                State = store.State,
                Zip = store.Zip,
                Phone = store.Phone,
                HoursAll = store.HoursAll,
                HoursToday = store.HoursToday,
                GeoLatitude = store.GeoLatitude,
                GeoLongitude = store.GeoLongitude,
                TitleColor = color,
                MapPinImage = Settings.Views.General.MapPin.BitmapWithTint(color),
                Action = OnStoreAction
            };
        }

        // 1: hours, 2: call, 3: directions (the buttons of StoresAdapter's rows).
        private void OnStoreAction(ListRowItem item, int action)
        {
            var stores = Settings.Views.Stores;
            switch (action)
            {
                case 1:
                    var store = _storeList.FirstOrDefault(s => s?.StoreID.ToString() == item.CustomerStoreId);
                    if (store?.HoursOfOperationList != null && store.HoursOfOperationList.Count != 0)
                    {
                        StoresHoursDialog.CreateDialog(store.HoursOfOperationList, store.HolidaySchedule?.Entries, Context, stores.StoreHoursPopupTitle.Value, string.Empty,
                            new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, (o, dialog) => dialog.Dismiss())).Show();
                    }
                    else
                    {
                        DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = stores.StoreHoursPopupTitle.Value,
                            Text = item.HoursAll?.Trim(),
                            TextGravity = GravityFlags.Left,
                            ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
                        }, Activity);
                    }
                    break;
                case 2:
                    var number = item.Phone.NumericOnly();
                    if (!string.IsNullOrEmpty(number))
                    {
                        DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = stores.CallStorePopupTitle.Value,
                            Text = string.Format(stores.CallStorePopupCaption.Value, item.Name),
                            ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value,
                                (o, dialog) => StartActivity(new Intent(Intent.ActionDial, Uri.Parse("tel:" + number)))),
                            NegativeButton = DialogHelper.DialogHelperButtonArgs.CreateCancelButton()
                        }, Activity);
                    }
                    break;
                case 3:
                    DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                    {
                        Title = stores.DirectionsPopupTitle.Value,
                        Text = string.Format(stores.DirectionsPopupCaption.Value, item.Name),
                        ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value,
                            (o, dialog) => StartActivity(new Intent(Intent.ActionView, Uri.Parse(
                                FormattableString.Invariant($"geo:{item.GeoLatitude},{item.GeoLongitude}?q={Uri.Encode($"{item.Address} {item.City} {item.State} {item.Zip}".Trim())}"))))),
                        NegativeButton = DialogHelper.DialogHelperButtonArgs.CreateCancelButton()
                    }, Activity);
                    break;
            }
        }
    }
}
