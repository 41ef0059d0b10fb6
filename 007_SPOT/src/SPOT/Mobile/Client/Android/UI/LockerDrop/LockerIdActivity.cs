using System;
using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder;
using SPOT.Mobile.Client.Android.UI.OrderDetail;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using LockerOrderModel = SPOT.Mobile.Client.Core.Services.SPOTAPI.Models.LockerOrder;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    /// <summary>
    /// The customer's orders waiting in lockers: the locker bank, the locker and its PIN, and how to pick them up.
    /// Opened by the widget, the locker push and the menu; a cold start from the first two starts the app.
    /// </summary>
    [Activity(Label = "LockerIdActivity")]
    public class LockerIdActivity : AuthorizeActivity
    {
        private ListView _lvOrders;

        protected override async void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(Settings == null ? null : savedInstanceState);

            if (Settings == null)
            {
                if (!await AndroidApp.GetApp())
                {
                    Finish();
                    return;
                }
            }

            Title = Settings.Views.LockerDropOff.LockerIdViewTitle.Value;
            IsReturnBack = true;

            SetContentView(Resource.Layout.LockerIdActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            FindViewById<TextView>(Resource.Id.tvLockerIdPrompt).SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.LockerIdPromptMessage,
                Settings.Views.General.ViewSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);

            _lvOrders = FindViewById<ListView>(Resource.Id.lvLockerOrders);
            _lvOrders.ItemClick += (sender, args) =>
            {
                var order = ((LockerOrdersAdapter)_lvOrders.Adapter)[args.Position];
                OrderDetailActivity.Open(this, order.InvoiceID.ToString(), order.InvoiceKey, order.InvoicePieceCount);
            };

            var btnScan = FindViewById<Button>(Resource.Id.btnScanLockerId);
            ResourceHelpers.SetFrameworkButtonAttributes(btnScan, Settings.Views.LockerDropOff.ScanEnterLockerIdButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            btnScan.Show(Settings.Views.Menu.LockerDropOffEnabled.Value);
            btnScan.Click += (sender, args) => StartActivity(new Intent(this, typeof(LockerOrderActivity)));

            await RequestWrapper.ExecuteRequest(this, async helper =>
            {
                try
                {
                    await VELRENIAApp.Services.Locker.GetLockerOrders(orders => RunOnUiThread(() =>
                    {
                        _lvOrders.Adapter = new LockerOrdersAdapter(this, orders?.Orders ?? new List<LockerOrderModel>());
                    }));
                }
                catch (SPOTAPILoginException e)
                {
                    LogoutHandler.PerformLogout(this, e);
                }
            });
        }

        private class LockerOrdersAdapter : BaseAdapter
        {
            private readonly Context _context;
            private readonly List<LockerOrderModel> _orders;

            public LockerOrdersAdapter(Context context, List<LockerOrderModel> orders)
            {
                _context = context;
                _orders = orders;
            }

            public LockerOrdersAdapter(IntPtr javaReference, JniHandleOwnership transfer) : base(javaReference, transfer)
            {
            }

            public LockerOrderModel this[int position] => _orders[position];

            public override int Count => _orders.Count;

            public override Java.Lang.Object GetItem(int position) => null;

            public override long GetItemId(int position) => position;

            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                var order = _orders[position];
                var table = Settings.Views.General.TableAppearance;
                var lockers = Settings.Views.LockerDropOff;
                var orders = Settings.Views.Orders;
                var view = convertView ?? LayoutInflater.From(_context).Inflate(Resource.Layout.locker_id_order_row, parent, false);

                view.FindViewById<TextView>(Resource.Id.tvLockerOrderBank).SetFrameworkLabelAttributes(order.LockerBankKey, table.TableEntryTitleFont, table.TableEntryTextColor1);
                var address = order.LockerBankAddress;
                var addressText = address == null ? string.Empty
                    : string.Join(", ", new[] { address.Address1, address.Address2, address.City, $"{address.State} {address.Zip}".Trim() }.Where(s => !string.IsNullOrWhiteSpace(s)));
                view.FindViewById<TextView>(Resource.Id.tvLockerOrderAddress).SetFrameworkLabelAttributes(addressText, table.TableSubTextFont, table.TableEntryTextColor2);
                view.FindViewById<TextView>(Resource.Id.tvLockerOrderLocker).SetFrameworkLabelAttributes($"{orders.LockerNumberLabel.Value}: {order.LockerKey}", table.TableSubTextFontBold, table.TableEntryTextColor2);
                var pin = view.FindViewById<TextView>(Resource.Id.tvLockerOrderPin);
                pin.SetFrameworkLabelAttributes($"{orders.LockerPINLabel.Value}: {order.CustomerLockerPIN}", table.TableSubTextFontBold, table.TableEntryTextColor2);
                pin.Show(!string.IsNullOrEmpty(order.CustomerLockerPIN));
                view.FindViewById<TextView>(Resource.Id.tvLockerOrderInvoice).SetFrameworkLabelAttributes(
                    $"{orders.InvoiceNumberHeader.Value} {order.InvoiceKey}, {order.InvoicePieceCount} {orders.OrderDetailsPiecesLabel.Value}", table.TableSubTextFont, table.TableEntryTextColor2);
                view.FindViewById<TextView>(Resource.Id.tvLockerOrderDirections).SetFrameworkLabelAttributes(
                    $"{lockers.LockerInteriorDirectionTitle.Value}: {(string.IsNullOrWhiteSpace(order.LockerBankInteriorDirections) ? lockers.InteriorDirectionNotSpecified.Value : order.LockerBankInteriorDirections)}",
                    table.TableSubTextFont, table.TableEntryTextColor2);
                view.FindViewById<TextView>(Resource.Id.tvLockerOrderInstructions).SetFrameworkLabelAttributes(
                    $"{lockers.LockerPickupInstructionsTitle.Value}: {(string.IsNullOrWhiteSpace(order.LockerBankPickupInstructions) ? lockers.LockerInstructionsNotSpecified.Value : order.LockerBankPickupInstructions)}",
                    table.TableSubTextFont, table.TableEntryTextColor2);
                view.Background = ResourceHelpers.GetTableEntryBackground(position % 2 != 0,
                    table.TableEntryEvenBackgroundGradientColor1, table.TableEntryEvenBackgroundGradientColor2,
                    table.TableEntryOddBackgroundGradientColor1, table.TableEntryOddBackgroundGradientColor2);

                return view;
            }
        }
    }
}
