/*
 * Shows the customer's ready orders for one store beside a map of that store, and lets them
 * announce when they will arrive for pickup. OnCreateView styles the labels and buttons from
 * settings, then waits for the first layout pass to size the map and request it. OnActivityCreated
 * loads the store list, locality settings, the ready-order summary and the payment status, in that
 * order. SetMapLocation runs from both paths but only places the store marker once the map, the
 * store and the sizing all exist, so whichever finishes last draws it. Pressing On My Way checks
 * the chosen arrival time against today's store hours before the pickup notice is sent.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Locations;
using Android.OS;
using Android.Runtime;
using Android.Support.V4.Content;
using Android.Views;
using Android.Widget;
using Android.Gms.Maps;
using Android.Gms.Maps.Model;
using Java.Lang.Reflect;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.AppWidget.Pickup;
using SPOT.Mobile.Client.Android.UI.CreditCard;
using SPOT.Mobile.Client.Android.UI.Orders;
using SPOT.Mobile.Client.Android.UI.Stores;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.MapView;
using SPOT.Mobile.Client.Core.UI.Order;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;

namespace SPOT.Mobile.Client.Android.UI.OnMyWay
{
    /// <summary>
    /// Keeps ReadyOrdersSummaryInfo as its Model and receives the map instance through
    /// IOnMapReadyCallback.OnMapReady after GetMapAsync.
    /// </summary>
    public class OnMyWayFragment : RestoreFragment<ReadyOrdersSummaryInfo>, IOnMapReadyCallback
    {
        /// <summary>
        /// Request code handed to StartActivityForResult when the credit card screen is opened.
        /// </summary>
        private readonly int _profileRequestCode = 10001;
        /// <summary>
        /// Arrival offsets in minutes, indexed by the number picker's value: picker index 3 means
        /// 30 minutes, and index 0 means the customer is already there. The picker's MaxValue is
        /// derived from this length, so both stay in step when entries are added.
        /// </summary>
        private readonly int[] _minutes = { 0, 5, 15, 30, 45, 60, 75, 90 };
        /// <summary>
        /// Matched against requestCode in OnRequestPermissionsResult to pick out the location
        /// permission reply.
        /// </summary>
        private int myPermissionsRequestLocation = 11111;

        /// <summary>
        /// Store the screen works on; SetStoreId sets it before loading, and OnActivityCreated
        /// fills it from the first store when it is still Guid.Empty.
        /// </summary>
        private Guid _storeId;

        /// <summary>
        /// Null until the store list arrives; the click handler treats null as "no hours known" and
        /// lets the request through.
        /// </summary>
        private GetStoreListReturnObjectItem _store;

        private MapView _mapView;
        private GoogleMap _googleMap;

        /// <summary>
        /// Set once the map height has been applied, so the GlobalLayout handler, which can fire
        /// many times, sizes and requests the map only once.
        /// </summary>
        private bool _mapSized = false;
        /// <summary>
        /// Set when the store marker has been placed, so repeated SetMapLocation calls do not move
        /// the camera or add a second marker.
        /// </summary>
        private bool _mapStore = false;

        /// <summary>
        /// Its Value is an index into _minutes, not a count of minutes.
        /// </summary>
        private NumberPicker _npIWillBeThereIn;
        private Button _btnOnMyWay;
        private Button _btnReadyDetail;
        private Button _btnAddUpdateCreditCard;

        private OrderService _orderService;
        private CustomerService _customerService;

        private TextView _tvOrderCountValue;
        private TextView _tvTotalDueValue;
        private TextView _tvPcsValue;

        /// <summary>
        /// Filled during OnActivityCreated before CheckPaymentStatus runs, which uses its currency
        /// symbol; null leaves the amount without a symbol.
        /// </summary>
        private LocalitySettingsReturnObject _localitySettings;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            // The services are taken here so they exist before OnActivityCreated starts its
            // requests.
            _orderService = FragmentWithContextProperty.VELRENIAApp.Services.Order;
            _customerService = FragmentWithContextProperty.VELRENIAApp.Services.Customer;
        }

        protected override void RestoreFromModel()
        {
            // Copies the summary into the three value labels; the labels are only assigned in
            // OnCreateView, so this must run after the view exists.
            _tvOrderCountValue.Text = Model.OrdersCount.ToString();
            _tvTotalDueValue.Text = Model.TotalBalance.ToString();
            _tvPcsValue.Text = Model.TotalPieceCount.ToString();
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            // Each label and button below gets its caption, font and colours from settings; the
            // three value labels start with the empty-string caption and are filled later by
            // RestoreFromModel.
            View view = inflater.Inflate(Resource.Layout.OnMyWay, container, false);

            view.FindViewById<TextView>(Resource.Id.lblIWillBeThereIn).SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.SelectTimeCaption,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontSemibold,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            view.FindViewById<TextView>(Resource.Id.lblinvoice).SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.OrdersInfoCaption,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                FragmentWithContextProperty.Settings.Views.OnMyWay.OrdersInfoBarTextColor);

            // The invoice caption doubles as a coloured bar, so it also gets a background colour
            // from settings.
            view.FindViewById<TextView>(Resource.Id.lblinvoice).SetBackgroundColor(FragmentWithContextProperty.Settings.Views.OnMyWay.OrdersInfoBarColor.Color());

            _btnOnMyWay = view.FindViewById<Button>(Resource.Id.btnOnMyWay);
            _btnOnMyWay.SetFrameworkButtonAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.OnMyWayButtonCaption,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            _btnReadyDetail = view.FindViewById<Button>(Resource.Id.btnReadyDetail);
            _btnReadyDetail.SetFrameworkButtonAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.ReadyOrdersButtonCaption,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.SecondaryButtonForeColor,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            _btnAddUpdateCreditCard = view.FindViewById<Button>(Resource.Id.btnNavigateAddUpdateCreditCard);
            _btnAddUpdateCreditCard.SetFrameworkButtonAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.CreditCardsButtonCaption,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            view.FindViewById<TextView>(Resource.Id.lblOrderCount).SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.OrderCountCaption,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            _tvOrderCountValue = view.FindViewById<TextView>(Resource.Id.tvOrderCountValue);
            _tvOrderCountValue.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.General.EmptyString,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontSemibold,
                FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            view.FindViewById<TextView>(Resource.Id.lblTtems).SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.PieceCountCaption,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            _tvPcsValue = view.FindViewById<TextView>(Resource.Id.tvPcsValue);
            _tvPcsValue.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.General.EmptyString,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontSemibold,
                FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            view.FindViewById<TextView>(Resource.Id.lblTotalDue).SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.OnMyWay.TotalDueCaption,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFont,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);

            _tvTotalDueValue = view.FindViewById<TextView>(Resource.Id.tvTotalDueValue);
            _tvTotalDueValue.SetFrameworkLabelAttributes(
                FragmentWithContextProperty.Settings.Views.General.EmptyString,
                FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontSemibold,
                FragmentWithContextProperty.Settings.Views.General.PrimaryColor);

            _mapView = view.FindViewById<MapView>(Resource.Id.maponmyway);
            // Maps are initialised and the MapView receives OnCreate before any map call; the same
            // MapView also gets the resume, save, low-memory and destroy callbacks further down.
            MapsInitializer.Initialize(Activity);
            _mapView.OnCreate(savedInstanceState);


            //Create the map when the size is know.
            if (_mapView.ViewTreeObserver.IsAlive)
            {
                // Runs after layout, when the fragment view has a real width; before that
                // View.Width would be zero and no height could be derived.
                _mapView.ViewTreeObserver.GlobalLayout += (sender, args) =>
                {
                    if (!_mapSized)
                    {
                        // The map height is derived from the fragment view's width and applied
                        // only when positive, otherwise the layout's own height stays.
                        int mapHeight = (int)MapViewAssist.GetMapHeightAsAFunctionOfWidth(View.Width);
                        if (mapHeight > 0)
                        {
                            _mapView.LayoutParameters.Height = mapHeight;
                        }
                        _mapSized = true;
                        // Requests the map only after sizing, so OnMapReady always sees _mapSized
                        // set and can place the marker at once if the store is already loaded.
                        _mapView.GetMapAsync(this);
                    }
                };
            }
            return view;
        }

        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            // The picker is set up before the click handler, which reads its Value.
            InitNumberPicker(view);
            _btnOnMyWay.Click += async (sender, args) =>
            {
                // A known store with no hours list skips every hours check and sends the request
                // directly.
                if (_store != null && _store.HoursOfOperationList == null)
                {
                    FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("on_my_way_event",
                        new Tuple<string, string>("value", "ON_MY_WAY"));

                    await OnMyWayRequest();
                    return;
                }

                bool storeIsOpen = false;

                if (_store != null)
                {
                    // Compared with each entry's Day string, so it relies on Day holding the
                    // English day name that DayOfWeek.ToString produces.
                    String currentDay = DateTime.Now.DayOfWeek.ToString();
                    DateTime now = DateTime.Now;
                    bool isHoliday = false;
                    if (_store.HolidaySchedule != null)
                    {
                        //Check if the store is closed for a holiday
                        isHoliday = _store.HolidaySchedule.IsHoliday(now);
                    }

                    // Only the time of day is kept, so all comparisons below are in ticks since
                    // midnight.
                    TimeSpan currentTime = new TimeSpan(now.Hour, now.Minute, now.Second);

                    // Looks for today's open entry; if none matches, or the arrival falls outside
                    // it, storeIsOpen stays false and the closed-store dialog follows.
                    foreach (StoreHours dayHours in _store.HoursOfOperationList)
                    {
                        if (dayHours.IsOpen && dayHours.Day.Equals(currentDay) && !isHoliday)
                        {
                            // Arrival time is now plus the chosen offset, kept as ticks since
                            // midnight; an arrival past midnight gives ticks above any same-day
                            // closing time and so counts as closed on arrival.
                            DateTime willBeThereIn = new DateTime(currentTime.Add(new TimeSpan(0, _minutes[_npIWillBeThereIn.Value], 0)).Ticks);

                            TimeSpan openTime = TimeSpan.Parse(dayHours.OpeningTime);
                            TimeSpan closingTime = TimeSpan.Parse(dayHours.ClosingTime);

                            // Only considered when the arrival is not before opening and the store
                            // has not already closed; otherwise the loop moves on to the next
                            // entry.
                            if (openTime.Ticks <= willBeThereIn.Ticks && closingTime.Ticks > currentTime.Ticks)
                            {
                                // Example: closing at 18:00 with an arrival at 18:10 reaches this
                                // branch and only shows the hours with a will-be-closed message,
                                // without sending anything.
                                if (willBeThereIn.Ticks > closingTime.Ticks)
                                {
                                    // not open when they are arriving
                                    ShowStoreHours(FragmentWithContextProperty.Settings.Views.OnMyWay.StoreIsWillBeClosedTitle.Value,
                                    FragmentWithContextProperty.Settings.Views.OnMyWay.StoreIsWillBeClosedMessage.Value);
                                    return;
                                }
                                else if ((willBeThereIn.AddMinutes(30)).Ticks > closingTime.Ticks)
                                {
                                    // about to close
                                    double minutesUntilClose = Math.Round(closingTime.TotalMinutes - currentTime.TotalMinutes);
                                    // The closing TimeSpan becomes a DateTime on day one only so
                                    // it can be formatted with the store-hours time format.
                                    string closingTimeFormatted = (new DateTime(closingTime.Ticks))
                                        .ToString(FragmentWithContextProperty.Settings.Views.Stores.StoreHoursTimeFormat.Value);
                                    string message = string.Format(FragmentWithContextProperty.Settings.Views.OnMyWay.StoreIsAboutToCloseMessage.Value, minutesUntilClose, closingTimeFormatted);

                                    //Default store info
                                    if (_store.HoursOfOperationList.Count == 0)
                                    {
                                        DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                                        {
                                            Title = FragmentWithContextProperty.Settings.Views.OnMyWay.StoreIsAboutToCloseTitle.Value,
                                            Text = message,
                                            ActiveButton = new DialogHelper.DialogHelperButtonArgs(
                                                FragmentWithContextProperty.Settings.Views.General.Buttons.ContinueButtonCaption.Value,
                                                async (o, dialog) =>
                                                {
                                                    dialog.Dismiss();

                                                    FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("on_my_way_event",
                                                        new Tuple<string, string>("value", "ON_MY_WAY"));

                                                    await OnMyWayRequest();
                                                }),
                                            NegativeButton = new DialogHelper.DialogHelperButtonArgs(
                                                FragmentWithContextProperty.Settings.Views.General.Buttons.CancelButtonCaption.Value,
                                                (o, dialog) =>
                                                {
                                                    dialog.Dismiss();
                                                })
                                        }, Context);
                                    }
                                    else
                                    {
                                        // Shows the weekly and holiday hours with the warning;
                                        // Continue logs the event and sends the request, while
                                        // Cancel only closes the dialog.
                                        StoresHoursDialog.CreateDialog(_store.HoursOfOperationList, _store.HolidaySchedule?.Entries, Context, FragmentWithContextProperty.Settings.Views.OnMyWay.StoreIsAboutToCloseTitle.Value, message, new DialogHelper.DialogHelperButtonArgs(
                                            FragmentWithContextProperty.Settings.Views.General.Buttons.ContinueButtonCaption.Value,
                                            async (o, dialog) =>
                                            {
                                                dialog.Dismiss();

                                                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("on_my_way_event",
                                                    new Tuple<string, string>("value", "ON_MY_WAY"));
                                                await OnMyWayRequest();
                                            }),
                                        new DialogHelper.DialogHelperButtonArgs(
                                                FragmentWithContextProperty.Settings.Views.General.Buttons.CancelButtonCaption.Value,
                                                (o, dialog) =>
                                                {
                                                    dialog.Dismiss();
                                                })).Show();
                                    }
                                    // Returns so the code after the loop does not send the request
                                    // a second time; sending is left to the dialog's Continue
                                    // button.
                                    return;
                                }
                                else
                                {
                                    //The store is open
                                    storeIsOpen = true;
                                }

                                // Stops at the first entry that accepts the arrival.
                                break;
                            }
                        }
                    }

                }
                else
                {
                    //Open display.
                    storeIsOpen = true;
                }

                // Reached when there is no store, when the arrival is comfortably inside today's
                // hours, or when no entry accepted it.
                if (storeIsOpen)
                {
                    FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("on_my_way_event",
                        new Tuple<string, string>("value", "ON_MY_WAY"));

                    await OnMyWayRequest();
                }
                else
                {
                    ShowStoreHours(FragmentWithContextProperty.Settings.Views.OnMyWay.StoreIsCurrentlyClosedTitle.Value,
                        FragmentWithContextProperty.Settings.Views.OnMyWay.StoreIsCurrentlyClosedMessage.Value);
                }

            };

            _btnReadyDetail.Click += (sender, args) =>
            {
                // Opens the order list limited to ready orders, titled with the orders view title.
                Intent intent = new Intent(Context, typeof(OrderActivity));
                OrderActivity.SetShowOnlyReadyOrderToIntent(intent);
                OrderActivity.SetTitleToIntent(intent, FragmentWithContextProperty.Settings.Views.Orders.ViewTitle.Value);
                StartActivity(intent);
            };

            _btnAddUpdateCreditCard.Click += (sender, args) =>
            {
                // Both extras are set to true before the credit card screen opens, and the result
                // comes back under _profileRequestCode.
                Intent intent = new Intent(Context, typeof(CreditCardActivity));
                intent.PutExtra(CreditCardActivity.ProcessDataIndependentlyArgs, true);
                intent.PutExtra(CreditCardActivity.WithSavingArgs, true);

                StartActivityForResult(intent, _profileRequestCode);
            };
        }


        void ShowStoreHours(string title, string message)
        {
            // Both callers reach this only with _store set. With an empty hours list a plain
            // dialog with a Cancel button is shown; otherwise the hours dialog appears with a
            // single OK button and no second button.
            if (_store.HoursOfOperationList.Count == 0)
            {
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = title,
                    Text = message,
                    NegativeButton = new DialogHelper.DialogHelperButtonArgs(
                    FragmentWithContextProperty.Settings.Views.General.Buttons.CancelButtonCaption.Value,
                    (o, dialog) =>
                    {
                        dialog.Dismiss();
                    })
                }, Context);
            }
            else
            {
                StoresHoursDialog.CreateDialog(_store.HoursOfOperationList, _store.HolidaySchedule?.Entries, Context, title, message, new DialogHelper.DialogHelperButtonArgs(
                FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption.Value,
                (o, dialog) =>
                {
                    dialog.Dismiss();
                }), null).Show();
            }
        }

        /// <summary>
        ///     Calls OnMyWay. Sends the time the customer will be in the store
        ///     to OnMyWay and handles any errors. Also updates the pickup widget
        ///     and shows a confirmation dialog.
        /// </summary>
        private async Task OnMyWayRequest()
        {
            // The offset is read before the request starts, so the value sent is the one chosen
            // when the request began.
            int selected = _minutes[_npIWillBeThereIn.Value];

            // Passes this method itself as the second argument; if the wrapper invokes it, the
            // picker is read again and the whole request repeats.
            await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
            {
                // start reuqest
                await _customerService.NotifyPickup(_storeId, selected);

                // Skips the widget update and the dialogs when IsNotReadyWork is true after the
                // await.
                if (IsNotReadyWork)
                {
                    return;
                }

                // show on my way dialog

                PickupWidget.Update(Activity);
                // The confirmation appears only after NotifyPickup has completed and the pickup
                // widget has been refreshed.
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = FragmentWithContextProperty.Settings.Views.OnMyWay.OnMyWayResponsePopupTitle.Value,
                    Text = FragmentWithContextProperty.Settings.Views.OnMyWay.OnMyWayResponsePopupMessage.Value,
                    ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption.Value)
                }, Context);
            },
            OnMyWayRequest);
        }

        /// <summary>
        /// Async void lifecycle override: base runs first, and the rest finishes later, inside the
        /// request wrapper.
        /// </summary>
        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);

            await RequestWrapper.ExecuteRequest(Activity, async helper =>
            {
                // With an empty list nothing changes, so _store stays null and the map keeps its
                // default position.
                await _orderService.GetStores(storeList =>
                {
                    if(storeList.Any())
                    {
                        if (_storeId != Guid.Empty)
                        {
                            // A set _storeId that is not in the list falls back to the first
                            // store, but _storeId itself keeps the unmatched value, which is then
                            // used for the summary and the pickup notice.
                            _store = storeList.FirstOrDefault(s => s.StoreID == _storeId) ?? storeList.First();
                        }
                        else
                        {
                            _store = storeList.First();
                            _storeId = _store.StoreID;
                        }
                    }
                });

                // Called here for the case where the map became ready before the store list
                // arrived.
                SetMapLocation();

                // Locality settings are loaded before the payment check because CheckPaymentStatus
                // reads the currency symbol from them.
                await FragmentWithContextProperty.VELRENIAApp.Services.Locality.GetLocalitySettings(response => _localitySettings = response, CachePolicy.UseCacheWireOnFailureWithBackoff);

                //Get ready orders for current customer
                ReadyOrdersSummaryInfo ordersSummary = null;
                // The summary is requested for the chosen store with the Delivery service type; a
                // missing response leaves it null.
                await _orderService.GetSummaryInfoForReadyOrdersByStore(_storeId, InvoiceServiceType.Delivery, response => ordersSummary = response);

                // A missing summary counts as a zero balance, and CheckPaymentStatus then returns
                // without a dialog.
                decimal paymentAmount = ordersSummary?.TotalBalance ?? decimal.Zero;
                CheckPaymentStatusParams checkParams = new CheckPaymentStatusParams { Amount = paymentAmount };

                CustomerPaymentStatus paymentStatus = null;
                await _customerService.CheckPaymentStatus(checkParams, response => paymentStatus = response);

                // A missing status response is replaced with a default instance so the check never
                // gets null.
                CheckPaymentStatus(paymentAmount, paymentStatus ?? new CustomerPaymentStatus());

                Model = ordersSummary;

                // Stops before touching the views when IsNotReadyWork is true; the summary is
                // still stored in Model.
                if (IsNotReadyWork)
                {
                    return;
                }

                RestoreFromModel();

                // The progress holder is hidden only on the path that reaches the end.
                helper.HideProgressBarHolder();
            });
        }

        /// <summary>
        /// Must be called before OnActivityCreated loads data; a later call does not reload the
        /// store or the summary.
        /// </summary>
        public void SetStoreId(Guid storeId)
        {
            _storeId = storeId;
        }

        private void InitNumberPicker(View view)
        {
            string minutesText = FragmentWithContextProperty.Settings.Views.OnMyWay.TimeIntervalMinutesCaption.Value;
            string hereText = FragmentWithContextProperty.Settings.Views.OnMyWay.TimeIntervalHereCaption.Value;

            // Builds one label per entry of _minutes: 0 becomes the "here" caption and 45 becomes
            // "45 " plus the minutes caption.
            var displayedValues = _minutes.Select(pickerValue => pickerValue > 0 ? string.Format("{0} {1}", pickerValue, minutesText)
              : hereText).ToList();

            _npIWillBeThereIn = (NumberPicker)view.FindViewById(Resource.Id.npIWillBeThereIn);
            _npIWillBeThereIn.MinValue = 0;
            // The picker's range is the label indexes 0 to 7, which is why its Value indexes
            // _minutes.
            _npIWillBeThereIn.MaxValue = displayedValues.Count - 1;

            _npIWillBeThereIn.SetDisplayedValues(displayedValues.ToArray());
            // Wrapping lets the wheel go from the last offset straight back to "here".
            _npIWillBeThereIn.WrapSelectorWheel = true;

            SetDividerColor(_npIWillBeThereIn);
            SetNumberPickerTextColor(_npIWillBeThereIn);
        }

        /// <summary>
        /// http://stackoverflow.com/questions/15087148/how-to-change-border-color-on-numberpicker
        /// </summary>
        private void SetDividerColor(NumberPicker picker)
        {
            try
            {
                // Replaces NumberPicker's private divider drawable through Java reflection; any
                // failure is swallowed and the default divider stays.
                Java.Lang.Reflect.Field f = Java.Lang.Class.FromType(typeof(NumberPicker)).GetDeclaredField("mSelectionDivider");
                f.Accessible = true;

                Drawable colorDrawable = ContextCompat.GetDrawable(Context, Resource.Drawable.number_picker_selection_divider);
                f.Set(picker, colorDrawable);
            }
            catch
            { }
        }

        /// <summary>
        /// http://stackoverflow.com/questions/11939915/change-text-color-of-numberpicker
        /// </summary>
        public void SetNumberPickerTextColor(NumberPicker numberPicker)
        {
            // Colours both the wheel's private paint and the EditText child, so the selected and
            // the scrolling values share the primary colour.
            var handler = Java.Lang.Class.FromType(typeof(NumberPicker));
            var count = numberPicker.ChildCount;
            for (int i = 0; i < count; i++)
            {
                View child = numberPicker.GetChildAt(i);
                // Only the first EditText child that succeeds is changed; the break ends the loop
                // after it.
                if (child is EditText)
                {
                    try
                    {
                        Java.Lang.Reflect.Field selectorWheelPaintField = handler.GetDeclaredField("mSelectorWheelPaint");
                        selectorWheelPaintField.Accessible = true;

                        Color selectedColor = FragmentWithContextProperty.Settings.Views.General.PrimaryColor.Color();
                        ((Paint)selectorWheelPaintField.Get(numberPicker)).Color = selectedColor;
                        ((EditText)child).SetTextColor(selectedColor);
                        numberPicker.Invalidate();
                    }
                    catch
                    {
                        // A reflection failure moves on to the next child instead of stopping.
                        continue;
                    }

                    break;
                }
            }
        }

        public void OnMapReady(GoogleMap googleMap)
        {
            // Keeps the map and tries to place the marker; if the store has not arrived yet, the
            // call after the store list does it.
            _googleMap = googleMap;
            SetMapLocation();
        }

        private async void SetMapLocation()
        {
            if (_googleMap != null)
            {
                // Fallback camera position used when the store has neither coordinates nor a
                // usable address, or the geocoder returns nothing.
                LatLng loc = new LatLng(40.7608, -111.891);

                // All three conditions are needed, and _mapStore is set before the await below so
                // a second call made during geocoding does not add another marker.
                if (_store != null && _mapSized && !_mapStore)
                {
                    _mapStore = true;

                    // Coordinates are used only when both are non-zero; otherwise the address is
                    // geocoded.
                    if (_store.MapAddress.GeoLatitude != 0 && _store.MapAddress.GeoLongitude != 0)
                    {
                        loc.Latitude = (double)_store.MapAddress.GeoLatitude;
                        loc.Longitude = (double)_store.MapAddress.GeoLongitude;
                    }
                    else if (!String.IsNullOrEmpty(_store.MapAddress.Address1) && !String.IsNullOrEmpty(_store.MapAddress.Zip))
                    {
                        using (var geocoder = new Geocoder(Context, Context.Resources.Configuration.Locale))
                        {
                            // Looks up at most one result for "address1,zip" in the device locale;
                            // with no result the fallback position stays.
                            IList<global::Android.Locations.Address> addresses = await geocoder.GetFromLocationNameAsync(_store.MapAddress.Address1 + "," + _store.MapAddress.Zip, 1);
                            if (addresses.Count > 0)
                            {
                                loc.Latitude = addresses[0].Latitude;
                                loc.Longitude = addresses[0].Longitude;
                            }
                        }
                    }

                    // Zoom 13 centres the camera on the store.
                    _googleMap.MoveCamera(CameraUpdateFactory.NewLatLngZoom
                        (loc, 13));

                    var marker = new MarkerOptions();
                    // A missing store name becomes an empty snippet.
                    marker.SetSnippet(_store.StoreName ?? "");
                    marker.SetPosition(loc);
                    // The pin bitmap from settings is tinted with the primary colour.
                    marker.SetIcon(BitmapDescriptorFactory.FromBitmap(FragmentWithContextProperty.Settings.Views.General.MapPin
                        .BitmapWithTint(FragmentWithContextProperty.Settings.Views.General.PrimaryColor.Color())));

                    _googleMap.AddMarker(marker);
                }
            }
        }

        public override void OnSaveInstanceState(Bundle outState)
        {
            base.OnSaveInstanceState(outState);
            // Lets the map save its own state into the same bundle it reads back in OnCreate.
            _mapView.OnSaveInstanceState(outState);
        }

        public override void OnLowMemory()
        {
            base.OnLowMemory();
            _mapView.OnLowMemory();
        }

        public override void OnResume()
        {
            base.OnResume();
            _mapView.OnResume();
        }

        public override void OnDestroy()
        {
            base.OnDestroy();
            _mapView.OnDestroy();
        }

        public void OnProviderDisabled(string provider)
        {
        }

        public void OnProviderEnabled(string provider)
        {
        }

        public void OnStatusChanged(string provider, [GeneratedEnum] Availability status, Bundle extras)
        {
        }

        /// <summary>
        /// Check permission results when the user chooses to decide for an action.
        /// </summary>
        public override void OnRequestPermissionsResult(int requestCode, string[] permissions, Permission[] grantResults)
        {
            // The base handler runs first; only the reply for the location request code is looked
            // at here.
            base.OnRequestPermissionsResult(requestCode, permissions, grantResults);
            // There can be multiple permission request. Need to know which one it
            // is now. requestCode helps identify it.
            if (requestCode == myPermissionsRequestLocation)
            {
                _ = grantResults[0];
            }
        }

        /// <summary>
        /// Show the payment amount dialog when the balance will not be cleared by the customer's payment methods.
        /// </summary>
        private void CheckPaymentStatus(decimal paymentAmount, CustomerPaymentStatus paymentStatus)
        {
            // A zero balance needs no payment dialog.
            if (paymentAmount == decimal.Zero) return;

            // No dialog is needed when the customer's payment methods cover the amount.
            if (paymentStatus.AmountWillClear) return;

            // Sums the available amount of every "Cash Credit" payment type and takes it off the
            // amount shown. Example: a balance of 42.50 and cash credit of 10 shows 32.5,
            // formatted with at most two decimals.
            decimal availableCash = paymentStatus.PaymentTypes.Where(t => t.PaymentType.Equals("Cash Credit"))
                .Sum(t => t.AvailableAmount);
            if (availableCash > decimal.Zero) paymentAmount -= availableCash;

            var formatPaymentAmount = $"{paymentAmount:0.##}";
            // The currency symbol is prefixed when locality settings were loaded; otherwise the
            // bare number is shown.
            var paymentInfo = (_localitySettings?.CurrencySymbol ?? string.Empty) + formatPaymentAmount;
            string message = String.Format(FragmentWithContextProperty.Settings.Views.OnMyWay.PaymentAmountMessage.Value, paymentInfo);

            DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
            {
                Title = FragmentWithContextProperty.Settings.Views.OnMyWay.PaymentAmountTitle.Value,
                Text = message,
                ActiveButton = new DialogHelper.DialogHelperButtonArgs { Text = FragmentWithContextProperty.Settings.Views.General.Buttons.OKButtonCaption.Value }
            },
            Context).Show();
        }
    }
}
