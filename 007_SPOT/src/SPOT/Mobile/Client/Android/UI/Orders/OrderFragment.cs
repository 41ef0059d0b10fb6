/*
 * Serves as the base for each order-list tab. It inflates the subclass layout, adds a column
 * header styled from settings and an empty footer to the ListView, then fetches orders for the
 * subclass filter and flattens them into rows. For each store there is a store row, then each
 * sorted order row, and after an order a locker row when the ready-orders summary has that
 * invoice. The built list becomes Model and is bound through RestoreFromModel. Static factories
 * map a layout resource id to the concrete fragment and to its tab caption, icons and colours.
 */
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.OrderDetail;
using SPOT.Mobile.Client.Android.UI.Orders.Adapter;
using SPOT.Mobile.Client.Android.UI.Orders.Model;
using SPOT.Mobile.Client.Android.UI.Widget.Adapter;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Order;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.UI.Orders
{
    /// <summary>
    /// Subclasses supply the layout, header captions, filter, extra row fields and sort order;
    /// Model holds the flattened row list.
    /// </summary>
    public abstract class OrderFragment : RestoreFragment<List<IListRowItem>>
    {
        OrderService _client;

        protected ListView LvOrders;

        private OrderAdapter orderAdapter;

        protected abstract int LayoutResourceId { get; }

        protected abstract ListHeader OrderHeader { get; }

        protected abstract InvoiceFilterType InvoiceFilterType { get; }

        protected abstract void FillAdditionFields(OrderItem invoice, ListRowItem rowItem);
        protected abstract List<OrderItem> SortOrderItems(List<OrderItem> items);

        /// <summary>
        /// Copies the fields every tab shows, then lets the subclass fill its own, such as a
        /// formatted date.
        /// </summary>
        protected virtual ListRowItem MapToListRowItem(OrderItem invoice, Guid storeId)
        {
            var obj = new ListRowItem
            {
                InvoiceID = invoice.InvoiceID,
                StoreId = storeId,
                InvoiceNumber = invoice.InvoiceKey,
                Price = invoice.Price,
                PcsCount = invoice.PieceCount,
                CurrentStatusID = invoice.CurrentStatusID
            };
            FillAdditionFields(invoice, obj);
            return obj;
        }

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            _client = VELRENIAApp.Services.Order;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            // attachToRoot is false because the fragment manager adds the returned view to the
            // container itself.
            var root = inflater.Inflate(LayoutResourceId, container, false);

            LvOrders = root.FindViewById<ListView>(Resource.Id.LvOrders);
            return root;
        }

        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);
            // The lifecycle override must return void, so the order load goes on after this method
            // has handed control back to the framework.
            await InitializeView();
        }

        protected async Task InitializeView()
        {
            // The header and footer are added before the load sets the adapter, because on older
            // Android versions a ListView only accepts header views before it has an adapter.
            SetHeader();

            LvOrders.AddFooterView(new View(Context));

            await RequestWrapper.ExecuteRequest(Activity, LoadOrder);
        }

        private async Task LoadOrder(ProgressHolderHelper progressHolder)
        {
            try
            {
                // The callback receives orders grouped by store plus the ready-orders summary, and
                // rebuilds Model from scratch each time it runs.
                await VELRENIAApp.Services.Order.GetOrdersAsync(InvoiceFilterType, (orderByStores, readyOrdersSummary) =>
                {
                    Model = new List<IListRowItem>();
                    foreach (var orderByStore in orderByStores)
                    {
                        Model.Add(new ListRowContainer
                        {
                            StoreId = orderByStore.StoreID,
                            Name = orderByStore.Name
                        });
                        // Example: a store with invoices A and B, where only B has a locker entry,
                        // yields the rows store, A, B, locker(B).
                        var datas = SortOrderItems(orderByStore.OrderItems).SelectMany(item =>
                        {
                            var result = new List<IListRowItem>();
                            var qq = MapToListRowItem(item, orderByStore.StoreID);
                            result.Add(qq);

                            // Matches by InvoiceID and takes the first hit. A null summary,
                            // lockers or orders list just means no locker row.
                            var rr = readyOrdersSummary?.Lockers?.Orders?.FirstOrDefault(i => i.InvoiceID == item.InvoiceID);

                            if (rr != null)
                            {
                                result.Add(new ListRowLocker
                                {
                                    LockerBank = rr.LockerBankKey,
                                    LockerNumber = rr.LockerKey,
                                    LockerPIN = rr.CustomerLockerPIN
                                });
                            }

                            return result;
                        }).ToList();

                        Model.AddRange(datas);
                    }
                    // Subclasses may append rows after all stores and before the list is bound.
                    SetAdditonRows(Model, readyOrdersSummary);
                    RestoreFromModel();
                });
            }
            catch (SPOTAPILoginException ex)
            {
                // A login failure during the request logs the user out. Other exceptions are not
                // caught here.
                LogoutHandler.PerformLogout(Activity, ex);
            }
        }

        protected virtual void SetAdditonRows(List<IListRowItem> rows, GetReadyOrdersSummaryResponse readyOrdersSummary) { }

        protected void SetHeader()
        {
            var root = LayoutInflater.From(Context).Inflate(Resource.Layout.Orders_ListHeader, null);

            var lblPriceHeader = root.FindViewById<TextView>(Resource.Id.lblPriceHeader);
            var lblDateHeader = root.FindViewById<TextView>(Resource.Id.lblDateHeader);
            var lblInvoiceHeader = root.FindViewById<TextView>(Resource.Id.lblInvoiceHeader);

            // With the price column hidden, the date header aligns to the end and takes the body
            // margin as right padding.
            var isPriceVisible = !Settings.Views.Orders.PriceHidden;
            lblPriceHeader.Visibility = isPriceVisible ? ViewStates.Visible : ViewStates.Gone;
            lblDateHeader.Gravity = isPriceVisible ? GravityFlags.Start : GravityFlags.End;
            lblDateHeader.SetPadding(0, 0, isPriceVisible ? 0 : Resources.GetDimensionPixelSize(Resource.Dimension.body_margin), 0);

            root.SetBackgroundColor(Settings.Views.Orders.TableHeaderBackgroundColor.Color());
            ResourceHelpers.SetFrameworkLabelAttributes(lblInvoiceHeader,
                OrderHeader.InvoiceNumberName,
                Settings.Views.Orders.TableHeaderFont,
                Settings.Views.Orders.TableHeaderForegroundColor);
            ResourceHelpers.SetFrameworkLabelAttributes(lblDateHeader,
                OrderHeader.DateName,
                Settings.Views.Orders.TableHeaderFont,
                Settings.Views.Orders.TableHeaderForegroundColor);
            ResourceHelpers.SetFrameworkLabelAttributes(lblPriceHeader,
                OrderHeader.PriceName,
                Settings.Views.Orders.TableHeaderFont,
                Settings.Views.Orders.TableHeaderForegroundColor);

            LvOrders.AddHeaderView(root);
        }

        /// <summary>
        /// Builds a new adapter over Model, or over an empty list if nothing has loaded yet.
        /// Tapping a row opens its order detail with the invoice id, number and piece count.
        /// </summary>
        protected override void RestoreFromModel()
        {
            orderAdapter = new OrderAdapter(Context, Model ?? new List<IListRowItem>())
            {
                ClickAction = item => { OrderDetailActivity.Open(Context, item.InvoiceID.ToString(), item.InvoiceNumber, item.PcsCount); }
            };

            // Lets subclasses style extra rows through OrderAdapterOnInitAdditionRow, which does
            // nothing here.
            orderAdapter.InitAdditionRow += OrderAdapterOnInitAdditionRow;
            LvOrders.Adapter = orderAdapter;
        }

        protected virtual void OrderAdapterOnInitAdditionRow(View convertView, int index)
        {
        }

        /// <summary>
        /// Maps the tab's layout id to its fragment class. An unknown id throws, so a new tab needs
        /// a case here and in CreateTabPageSourceItem.
        /// </summary>
        internal static OrderFragment NewInstance(ITabPageSourceItem model)
        {
            OrderFragment result;

            switch (model.LayoutResourceId)
            {
                case Resource.Layout.Orders_Fragment_InProcess:
                    result = new OrderInProcessFragment();
                    break;
                case Resource.Layout.fragment_ready_pickup:
                    result = new OrderReadyForPickupFragment();
                    break;
                case Resource.Layout.fragment_picked_up:
                    result = new OrderPickedUpFragment();
                    break;
                default:
                    throw new Exception("LayoutResourceId not implement in OrderFragment");
            }
            return result;
        }

        /// <summary>
        /// Builds the tab's look from settings: a caption and two icon bitmaps per layout id,
        /// tinted with the selected and the standard foreground colour, plus shared colours and
        /// font. An unknown id throws.
        /// </summary>
        public static ITabPageSourceItem CreateTabPageSourceItem(int layoutResourceId)
        {
            string title;
            global::Android.Graphics.Bitmap imageSelected;
            global::Android.Graphics.Bitmap imageUnSelected;
            switch (layoutResourceId)
            {
                case Resource.Layout.Orders_Fragment_InProcess:
                    title = Settings.Views.Orders.InProcessCaption;
                    imageSelected = Settings.Views.Orders.InProcessSelectedIcon.BitmapWithTint(Settings.Views.Orders.TabEntrySelectedForegroundColor.Color());
                    imageUnSelected = Settings.Views.Orders.InProcessUnselectedIcon.BitmapWithTint(Settings.Views.Orders.TabEntryStandardForegroundColor.Color());
                    break;
                case Resource.Layout.fragment_ready_pickup:
                    title = Settings.Views.Orders.ReadyCaption;
                    imageSelected = Settings.Views.Orders.ReadySelectedIcon.BitmapWithTint(Settings.Views.Orders.TabEntrySelectedForegroundColor.Color());
                    imageUnSelected = Settings.Views.Orders.ReadyUnselectedIcon.BitmapWithTint(Settings.Views.Orders.TabEntryStandardForegroundColor.Color());
                    break;
                case Resource.Layout.fragment_picked_up:
                    title = Settings.Views.Orders.ReturnedCaption;
                    imageSelected = Settings.Views.Orders.ReturnedSelectedIcon.BitmapWithTint(Settings.Views.Orders.TabEntrySelectedForegroundColor.Color());
                    imageUnSelected = Settings.Views.Orders.ReturnedUnselectedIcon.BitmapWithTint(Settings.Views.Orders.TabEntryStandardForegroundColor.Color());
                    break;
                default:
                    throw new Exception("LayoutResourceId not implement in OrderFragment");
            }

            return new TabPageSourceItem
            {
                Title = title,
                LayoutResourceId = layoutResourceId,
                ImageSelected = imageSelected,
                ImageUnSelected = imageUnSelected,
                LabelDefault = Settings.Views.Orders.TabEntryStandardForegroundColor,
                LabelSelected = Settings.Views.Orders.TabEntrySelectedForegroundColor,
                BackgroundDefault = Settings.Views.Orders.TabEntryStandardBackgroundColor,
                BackgroundSelected = Settings.Views.Orders.TabEntrySelectedBackgroundColor,
                LabelFont = Settings.Views.Orders.TabEntryFont
            };
        }

        /// <summary>
        /// The invoice and price captions come from settings, and the caller supplies the date
        /// caption.
        /// </summary>
        public ListHeader GetOrderHeaderHeader(string dateName)
        {
            return new ListHeader
            {
                InvoiceNumberName = Settings.Views.Orders.InvoiceNumberHeader,
                PriceName = Settings.Views.Orders.PriceHeader,
                DateName = dateName
            };
        }

        protected override void Dispose(bool disposing)
        {
            // Unhooks the row event from the adapter currently bound to the list, so that adapter
            // no longer refers to this fragment.
            if (LvOrders?.Adapter is OrderAdapter orderAdapter)
            {
                orderAdapter.InitAdditionRow -= OrderAdapterOnInitAdditionRow;
            }
            
            base.Dispose(disposing);
        }
    }
}
