/*
 * Builds the main menu screen: a list of feature entries chosen by settings, plus background
 * checks that raise dialogs about orders ready for delivery, unpaid locker orders and expiring
 * cards. When the activity is created, the fragment may check that the customer has an email, then
 * load ready orders to decide how the On My Way entry behaves. It also routes a launch action
 * carried in the activity's intent to another screen. On resume it reloads the customer when none
 * is held or the profile was flagged as changed; otherwise it repeats the checks at most once per
 * ten minutes. The cached customer and the last check time are carried across recreation only
 * through RestoreData and SaveData, which this class does not call itself.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.Content;
using Android.Graphics;
using Android.OS;
using Android.Runtime;
using Android.Util;
using Android.Views;
using Android.Widget;
using AutoMapper;
using HockeyApp.Android;
using Newtonsoft.Json;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.UI.CreditCard;
using SPOT.Mobile.Client.Android.UI.FreeCleaning;
using SPOT.Mobile.Client.Android.UI.GiftCards;
using SPOT.Mobile.Client.Android.UI.Pricing;
using SPOT.Mobile.Client.Android.UI.Profile;
using SPOT.Mobile.Client.Android.UI.Route;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Coupon;
using SPOT.Mobile.Client.Android.UI.Help;
using SPOT.Mobile.Client.Android.UI.Kiosk;
using SPOT.Mobile.Client.Android.UI.LockerDrop;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Android.UI.Orders;
using ProfileModel = SPOT.Mobile.Client.Core.UI.Profile.Models.ProfileModel;
using SPOT.Mobile.Client.Android.Services;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder;
using SPOT.Mobile.Client.Android.UI.OnMyWay;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using Color = Android.Graphics.Color;

namespace SPOT.Mobile.Client.Android.UI.Menu
{
    /// <summary>
    /// The lifecycle callbacks and the callbacks of service requests share state through the fields
    /// below. Several request callbacks run after an await, so some of them check Activity or
    /// Context for null before touching the UI.
    /// </summary>
    public class MenuFragment : FragmentWithContextProperty
    {
        /// <summary>
        /// Bundle key under which SaveData stores the last check time, as the long from
        /// DateTime.ToBinary.
        /// </summary>
        private const string LastCheckTimeArg = "LastCheckTimeArg";
        /// <summary>
        /// Bundle key under which SaveData stores the cached customer as JSON text.
        /// </summary>
        private const string LastCustomerArg = "LastCustomerArg";
        /// <summary>
        /// Assigned in OnCreate. Every later callback that loads or pays goes through these two
        /// services, so OnCreate must run first.
        /// </summary>
        private CustomerService _customerService;
        private OrderService _orderService;
        private ListView _lvMenu;
        /// <summary>
        /// Stays null unless OnMyWayEnabled is set when the menu is built; LoadOnMyWayData returns
        /// early while it is null.
        /// </summary>
        private MenuItem _onMyWayItem;
        private MenuArrayAdapter menuAdapter;
        /// <summary>
        /// Distinct store node IDs of the invoices in the last ready-orders summary. It is null
        /// when the summary or its invoice list was missing.
        /// </summary>
        private Guid[] _storeIds;
        /// <summary>
        /// Time of the last completed round of checks. OnResume compares it with the clock to space
        /// the checks ten minutes apart.
        /// </summary>
        private DateTime _lastCheckTime;
        /// <summary>
        /// Customer from the last profile load or restore. It is null until then, and the pickup
        /// and locker menu handlers dereference it.
        /// </summary>
        private GetCustomerReturnObject _customer;

        /// <summary>
        /// Reset at the start of each profile load, and set once that load starts its checks or a
        /// card dialog is shown, so the checks in LoadProfile run at most once per load.
        /// </summary>
        private bool HaveExpirationCardAlertShowed;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            // Services are taken from the app's service container once and kept for the fragment's
            // lifetime.
            _customerService = VELRENIAApp.Services.Customer;
            _orderService = VELRENIAApp.Services.Order;
        }

        /// <summary>
        /// A null bundle or missing keys leave no time and no customer: the time becomes one minute
        /// past DateTime.MinValue, far enough in the past that OnResume's ten-minute test passes.
        /// </summary>
        public void RestoreData(Bundle savedInstanceState)
        {
            var lct = savedInstanceState?.GetLong(LastCheckTimeArg, -1L) ?? -1L;
            var customer = savedInstanceState?.GetString(LastCustomerArg, string.Empty) ?? string.Empty;

            // Only a positive stored value is decoded with FromBinary. Anything else, including
            // the -1 default, is treated as no previous check.
            _lastCheckTime = lct > 0 ? DateTime.FromBinary(lct) : DateTime.MinValue.AddMinutes(1);
            // A null customer is saved as the JSON text null, which deserializes back to null, so
            // the absent state round-trips.
            _customer = string.IsNullOrEmpty(customer) ? null : JsonConvert.DeserializeObject<GetCustomerReturnObject>(customer);
        }

        public void SaveData(Bundle outState)
        {
            // outState is used without a null check, so callers must pass a real bundle.
            outState.PutLong(LastCheckTimeArg, _lastCheckTime.ToBinary());
            outState.PutString(LastCustomerArg, JsonConvert.SerializeObject(_customer));
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.fragment_menu, container, false);

            // The list view is kept in a field so OnViewCreated can attach the adapter and
            // LoadOnMyWayData can refresh it later.
            _lvMenu = view.FindViewById<ListView>(Resource.Id.lvMenu);
            view.FindViewById<ImageView>(Resource.Id.ivLogo).SetFrameworkImage(Settings.Views.General.CompanyLogo);
            view.FindViewById<TextView>(Resource.Id.tvWelcome).SetFrameworkLabelAttributes(Settings.Views.Menu.MenuCaption, Settings.Views.Menu.MenuCaptionFont, Settings.Views.Menu.MenuCaptionColor);
            return view;
        }

        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);

            // Building the items can block: IsLockerEnabled waits on a settings request when the
            // locker entry is enabled.
            var menuItems = GetMenuItems();
            menuAdapter = new MenuArrayAdapter(Activity, menuItems);

            _lvMenu.Adapter = menuAdapter;

            // The item is looked up by position at click time, so replacing an item's OnSelected
            // later (as LoadOnMyWayData does) changes what the click does. An item with no handler
            // is ignored.
            _lvMenu.ItemClick += (sender, args) => menuAdapter[args.Position].OnSelected?.Invoke(sender, args);
        }

        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);
            // The email check and the first ready-orders load run here only when On My Way is
            // enabled. Otherwise the first checks happen through OnResume and LoadProfile.
            if (Settings.Views.Menu.OnMyWayEnabled.Value)
            {
                await RequestWrapper.ExecuteRequest(Activity,
                    async (helper) =>
                    {
                        // When login without email is not allowed, a profile with an empty email
                        // sends the user to the email entry screen.
                        if (!Settings.Views.Login.AllowLoginWithoutEmail.Value)
                        {
                            await _customerService.GetProfile((profile, preferenses) =>
                            {
                                // A profile saved since the menu read it (an email just entered) is not judged by the cached copy.
                                if (string.IsNullOrEmpty(profile.EmailAddress) && !SharedHelper.IsCustomerProfileWasChanged(Activity))
                                {
                                    // Opens the email entry screen with the loaded profile, then
                                    // finishes the activity that hosts the menu, so the menu
                                    // cannot be returned to with Back.
                                    LoginEnterEmailActivity.Open(Activity, profile);
                                    Activity.Finish();
                                }
                            }, CachePolicy.Parallel);
                        }

                        // Order matters: CheckReadyOrders fills _storeIds, which LoadOnMyWayData
                        // reads. The helper is passed on so its progress holder is hidden after
                        // the menu refresh.
                        await CheckReadyOrders();
                        LoadOnMyWayData(helper);
                    });


            }

            // After the await the fragment may have been detached, leaving no activity to read the
            // intent from or start screens with.
            if (Activity == null)
            {
                return;
            }

            Intent intent = null;
            // Picks a follow-up screen from the launching intent's action. For example,
            // "PickupAction" opens the route screen with HidePickupSection set, and
            // "DeliveryAction" opens the same screen without that extra.
            switch (Activity.Intent.Action)
            {
                case "PickupAction":
                    intent = new Intent(Activity, typeof(RoutePickupActivity));
                    intent.PutExtra("HidePickupSection", true);
                    break;
                case "DeliveryAction":
                    intent = new Intent(Activity, typeof(RoutePickupActivity));
                    break;
                case "LockerDropOffAction":
                    intent = new Intent(Activity, typeof(LockerIdActivity));
                    // ClearTop brings an existing instance of the target activity to the front and
                    // drops the activities above it, instead of stacking a second copy.
                    intent.AddFlags(ActivityFlags.ClearTop);
                    break;
                case "OnMyWayAction":
                    intent = new Intent(Activity, typeof(OnMyWayActivity));
                    intent.AddFlags(ActivityFlags.ClearTop);
                    break;
                default:
                    // With no known action, the fragment asks whether a delivery can be scheduled,
                    // with ReturnOrders false, and only an explicit true result shows the prompt.
                    // A null result shows nothing.
                    await VELRENIAApp.Services.Order.CheckScheduleDelivery(new CheckScheduleDeliveryParams {ReturnOrders = false}, result =>
                    {
                        if (result?.CanScheduleDelivery == true)
                        {
                            DialogHelper.CreateDialog(
                                    new DialogHelper.DialogHelperArgument
                                    {
                                        Title = "Orders ready",
                                        Text =
                                            "There are already some orders to be delivered, wotuld you like to schedule delivery now?",
                                        ActiveButton =
                                            new DialogHelper.DialogHelperButtonArgs()
                                            {
                                                Text = Settings.Views.General.Buttons.YesButtonCaption.Value,
                                                OnClick = (s, e) =>
                                                {
                                                    // The tap comes after the dialog is shown, so this
                                                    // handler starts the route screen itself. The shared
                                                    // intent check below has already run with intent
                                                    // still null by then.
                                                    intent =
                                                    new Intent(Activity, typeof(RoutePickupActivity));
                                                    intent.PutExtra("HidePickupSection", true);

                                                    Activity.StartActivity(intent);
                                                }
                                            },
                                        NegativeButton =
                                            new DialogHelper.DialogHelperButtonArgs
                                            {
                                                Text = Settings.Views.General.Buttons.NoButtonCaption.Value
                                            }
                                    }, Context)
                                .Show();
                        }
                    });

                    break;
            }

            // The default branch leaves intent null, so only the named actions start a screen
            // here.
            if (intent != null)
            {
                StartActivity(intent);
            }
        }

        public override async void OnResume()
        {
            base.OnResume();

            // A missing customer or a profile flagged as changed forces a full reload. LoadProfile
            // then runs the order and card checks itself and stamps the time.
            if (_customer == null || SharedHelper.IsCustomerProfileWasChanged(Activity))
            {
                await LoadProfile();
            }
            // one check in 10 min to reduce requests for notifications
            else if (_lastCheckTime.AddMinutes(10) < DateTime.Now) 
            {
                // Ready orders are loaded before LoadOnMyWayData, which reads _storeIds. It gets a
                // null helper because no progress holder belongs to this path.
                await CheckReadyOrders();
                await CheckCreditCards();
                LoadOnMyWayData(null);
                // Stamped after the checks finish, so the next round is due ten minutes after this
                // point.
                _lastCheckTime = DateTime.Now;
            }
        }

        public override void OnDestroy()
        {
            base.OnDestroy();
            // Unregisters the HockeyApp UpdateManager when the fragment is destroyed.
            UpdateManager.Unregister();
        }

        private async Task LoadProfile()
        {
            // The flag is cleared here and again inside the request body, so each load starts with
            // the checks allowed.
            HaveExpirationCardAlertShowed = false;
            await RequestWrapper.ExecuteRequest(Activity,
                async (helper) =>
                {
                    HaveExpirationCardAlertShowed = false;
                    // CachePolicy.IfFail is passed to the call. The customer is stored before the
                    // Context check, so the cached copy updates even if the fragment has been
                    // detached.
                    await _customerService.GetCustomer(async customer =>
                    {
                        _customer = customer;

                        if (Context == null)
                        {
                            return;
                        }
                        // Clears the changed flag so the next OnResume does not reload again for
                        // the same change.
                        SharedHelper.IsCustomerProfileWasChanged(Context, false);
                        // Guards the ready-order and card checks so they run once per load if this
                        // callback runs again within that load.
                        if (!HaveExpirationCardAlertShowed)
                        {
                            HaveExpirationCardAlertShowed = true;
                            await CheckReadyOrders();
                            await CheckCreditCards();
                        }

                        // LoadProfile does not call LoadOnMyWayData, so the On My Way entry
                        // updates only through OnActivityCreated or the timed branch of OnResume.
                        _lastCheckTime = DateTime.Now;
                    }, CachePolicy.IfFail);
                });
        }

        private async Task CheckReadyOrders()
        {
            await RequestWrapper.ExecuteRequest(Activity,
                async (helper) => { await _orderService.GetReadyOrdersSummary(readyOrders =>
                {
                    // Deduplicates store IDs. For example, invoices with node IDs A, B, A give {
                    // A, B }. A null summary or invoice list sets _storeIds to null, which hides
                    // the On My Way entry.
                    _storeIds = readyOrders?.Invoices?.Invoices?.Select(i => i.SPAccountNodeID).GroupBy(i => i)
                        .Select(g => g.Key).ToArray();
                    // Called even with a null summary; CheckUnpaidOrders returns early in that
                    // case.
                    CheckUnpaidOrders(readyOrders);
                }, CachePolicy.Parallel); });
        }

        private void CheckUnpaidOrders(GetReadyOrdersSummaryResponse readyOrders)
        {
            if (readyOrders == null)
            {
                return;
            }

            // Keeps locker orders whose PIN type is "R" and whose invoice balance is above zero.
            // For example, balances 0 and 12.50 keep only the second. Lockers and Orders are used
            // without null checks.
            var unpaidLockerOrders = readyOrders.Lockers.Orders
                .Where(o => o.CustomerLockerPINType == "R" && o.InvoiceBalance > 0M).ToArray();
            if (unpaidLockerOrders.Any())
            {
                DialogHelper.CreateDialog(
                        new DialogHelper.DialogHelperArgument
                        {
                            Title = Settings.Views.LockerDropOff.UnpaidOrdersReadyTitle.Value,
                            Text = Settings.Views.LockerDropOff.UnpaidOrdersReadyMessage.Value,
                            ActiveButton =
                                new DialogHelper.DialogHelperButtonArgs
                                {
                                    Text = Settings.Views.LockerDropOff.PayNowButtonCaption.Value,
                                    OnClick = (s, a) =>
                                    {
                                        a.Dismiss();
                                        // Pays exactly the orders captured when the dialog was
                                        // built, not a fresh list.
                                        PayLockerOrders(unpaidLockerOrders);
                                    }
                                },
                            NegativeButton =
                                new DialogHelper.DialogHelperButtonArgs
                                {
                                    Text = Settings.Views.General.Buttons.CloseButtonCaption.Value,
                                    OnClick = (s, a) =>
                                    {
                                        a.Dismiss();
                                    }
                                }
                        }, Context)
                    .Show();
            }
        }

        private async Task<GetCreditCardSettingsReturnObject> GetCreditCardSettings()
        {
            // The callback writes into this local. If it never runs or gets a null response, the
            // method returns null.
            GetCreditCardSettingsReturnObject creditCardSettings = null;
            await
            RequestWrapper.ExecuteRequest(Activity, async (helper) =>
            {
                await VELRENIAApp.Services.Customer.GetCreditCardSettings(
                   response =>
                   {
                       creditCardSettings = response;
                   },
                   CachePolicy.Network);
            });

            return creditCardSettings;
        }

        /// <summary>
        /// Pays all given locker orders in one request and shows a success dialog when the payment
        /// call completes.
        /// </summary>
        private void PayLockerOrders(LockerOrder[] lockerOrders)
        {
            var payCustomerOrdersArgs = new PayCustomerOrdersParams
            {
                 OrderIDList = string.Join(",", lockerOrders.Select(o => o.InvoiceID)),
                 Amount = lockerOrders.Sum(o => o.InvoiceBalance),
                 Context = "Delivery",
                 Origin = "M"
            };

            PayCustomerOrders(payCustomerOrdersArgs,
                customerPaymentDataList =>
                {
                    DialogHelper.CreateDialog(
                            new DialogHelper.DialogHelperArgument
                            {
                                Title = Settings.Views.LockerDropOff.PaymentSuccessfulTitle.Value,
                                Text = Settings.Views.LockerDropOff.PaymentSuccessfulMessage.Value,
                                ActiveButton =
                                    new DialogHelper.DialogHelperButtonArgs
                                    {
                                        Text = Settings.Views.LockerDropOff.ViewOrdersButtonCaption.Value,
                                        OnClick = (s, a) =>
                                        {
                                            a.Dismiss();
                                            var intent = new Intent(Activity, typeof(OrderActivity));
                                            // The orders screen opens filtered to ready orders
                                            // only, the same filter the On My Way entry uses for
                                            // several stores.
                                            OrderActivity.SetShowOnlyReadyOrderToIntent(intent);
                                            StartActivity(intent);
                                        }
                                    },
                                NegativeButton =
                                    new DialogHelper.DialogHelperButtonArgs
                                    {
                                        Text = Settings.Views.General.Buttons.CloseButtonCaption.Value,
                                        OnClick = (s, a) =>
                                        {
                                            a.Dismiss();
                                        }
                                    }
                            }, Context)
                        .Show();
                });
        }

        /// <summary>
        /// async void, so callers cannot await or catch from it. completionHandler receives the
        /// service's payment data list when the call returns.
        /// </summary>
        private async void PayCustomerOrders(PayCustomerOrdersParams payCustomerOrdersArgs, Action<List<CustomerPaymentData>> completionHandler)
        {
            await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
            {
                await VELRENIAApp.Services.Customer.PayCustomerOrders(payCustomerOrdersArgs,
                    response =>
                    {
                        completionHandler?.Invoke(response);
                    });
            });

        }

        private void UpdateCreditCards()
        {
            var intent = new Intent(Context, typeof(CreditCardActivity));
            // The card screen is told to save cards and to process its data independently. It is
            // started for a result with request code 0.
            CreditCardActivity.SetWithSavingToIntent(intent);
            CreditCardActivity.SetProcessDataIndependentlyToIntent(intent);
            StartActivityForResult(intent, 0);
        }
        
        private async Task CheckCreditCards()
        {
            // Without a loaded customer there is no card to judge, so no dialog appears.
            if (_customer == null)
            {
                return;
            }

            var creditCardSettings = await GetCreditCardSettings();

            // Picks the card marked primary, otherwise the one with the lowest CardOrdinal. For
            // example, non-primary cards with ordinals 2 and 1 give ordinal 1. With no cards,
            // nothing is shown. CreditCards is assumed non-null.
            var creditCardProfile = _customer.CreditCards.FirstOrDefault(c => c.SetPrimary) ??
                                    _customer.CreditCards.OrderBy(c => c.CardOrdinal).FirstOrDefault();
            var creditCard = creditCardProfile;
            if (creditCard != null)
            {
                // AutoMapper maps the card to CreditCardModel, which supplies the token flag and
                // the expiry tests.
                var cardInfo = Mapper.Map<CreditCardModel>(creditCard);
                // Non-token cards are always checked. Token cards are checked only when the
                // settings explicitly set NotifyTokenExpiration true, so missing settings skip
                // them.
                if (!cardInfo.CardIsToken || creditCardSettings?.NotifyTokenExpiration == true)
                {
                    if (cardInfo.IsExpired() || cardInfo.IsAboutToExpire())
                    {
                        // Marks the alert as shown for this load, which also keeps LoadProfile
                        // from starting its checks again within that load.
                        HaveExpirationCardAlertShowed = true;

                        DialogHelper.CreateDialog(
                                new DialogHelper.DialogHelperArgument
                                {
                                    Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                                    Text = Settings.Views.Menu.CCOFExpiredWarning,
                                    ActiveButton =
                                        new DialogHelper.DialogHelperButtonArgs
                                        {
                                            Text = Settings.Views.Profile.AddOrUpdateCreditCardButtonCaption.Value,
                                            OnClick = (s, a) =>
                                            {
                                                a.Dismiss();
                                                UpdateCreditCards();
                                            }
                                        },
                                    NegativeButton =
                                        new DialogHelper.DialogHelperButtonArgs
                                        {
                                            Text = Settings.Views.General.Buttons.CloseButtonCaption.Value,
                                            OnClick = (s, a) =>
                                            {
                                                a.Dismiss();
                                            }
                                        }
                                }, Context)
                            .Show();
                    }
                }
            }
        }

        private bool IsLockerEnabled()
        {
            // Blocks the calling thread on .Result until the settings request finishes. Missing
            // settings fall back to a fresh signup settings object.
            var settings = GetCustomerConnectSettings().Result?.Signup ?? new GetSettingsReturnObject_SignupSetting();

            // An empty value or "1" enables lockers; any other value, such as "0", disables the
            // locker entry.
            return string.IsNullOrEmpty(settings.AllowLockerDelivery) || settings.AllowLockerDelivery == "1";
        }

        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
        {
            GetSettingsReturnObject_CustomerConnectSettings settings = null;

            await
                RequestWrapper.ExecuteRequest(Activity, async (helper) =>
                {
                    // CachePolicy.MemCache is passed. The callback keeps only the
                    // CustomerConnectSettings part of the response, or null if the response is
                    // null.
                    await VELRENIAApp.Services.Customer.GetSettings(
                        response =>
                        {
                            settings = response?.CustomerConnectSettings;
                        },
                        CachePolicy.MemCache);
                }
                );

            return settings;
        }

        private void LoadOnMyWayData(ProgressHolderHelper progressHolderHelper)
        {
            if (_onMyWayItem == null)
            {
                return;
            }

            // Shown only when at least one store has ready orders. With none, the entry is hidden
            // but keeps whatever handler it had.
            _onMyWayItem.Visible = _storeIds != null && _storeIds.Any();
            // One store opens On My Way for that store's ID. Two or more open the orders screen
            // filtered to ready orders, leaving the choice to the user.
            if (_storeIds?.Length == 1)
            {
                _onMyWayItem.OnSelected = (sender, args) =>
                {
                    var intent = new Intent(Activity, typeof(OnMyWayActivity));

                    OnMyWayActivity.SetStoreIdToIntent(intent, _storeIds[0].ToString());
                    StartActivity(intent);
                };
            }
            else if (_storeIds?.Length > 1)
            {
                _onMyWayItem.OnSelected = (sender, args) =>
                {
                    var intent = new Intent(Activity, typeof(OrderActivity));

                    OrderActivity.SetShowOnlyReadyOrderToIntent(intent);
                    StartActivity(intent);
                };
            }

            // The progress holder is hidden and the adapter notified, so the new visibility and
            // handler appear in the list.
            progressHolderHelper?.HideProgressBarHolder();
            (_lvMenu.Adapter as MenuArrayAdapter)?.NotifyDataSetChanged();
        }

        /// <summary>
        /// Builds the entries in a fixed order: Profile first, then each entry its setting enables,
        /// then Help and Log Out, which always appear. Every icon is tinted with MenuItemIconColor.
        /// </summary>
        private JavaList<MenuItem> GetMenuItems()
        {
            var menuItems = new JavaList<MenuItem>
            {
                new MenuItem
                {
                    Icon = Settings.Views.Menu.ProfileIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.ProfileCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(ProfileActivity))); }
                }
            };

            // On My Way
            if (Settings.Views.Menu.OnMyWayEnabled.Value)
            {
                // Kept in a field and created hidden. Its default handler opens On My Way without
                // a store ID until LoadOnMyWayData replaces it.
                _onMyWayItem = new MenuItem
                {
                    Visible = false,
                    Icon = Settings.Views.Menu.OnMyWayIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.OnMyWayCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(OnMyWayActivity))); }
                };

                menuItems.Add(_onMyWayItem);
            }

            // Route Request
            if (Settings.Views.Menu.PickupRequestEnabled.Value)
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.PickupRequestIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.PickupRequestCaption.Value,
                    OnSelected = (sender, args) =>
                    {
                        // Uses the delivery address, falling back to the primary address when the
                        // delivery address's string form is empty. This needs _customer loaded
                        // before the tap.
                        object deliveryAddress = string.IsNullOrEmpty(_customer.DeliveryAddress?.ToString())
                            ? (object)_customer.PrimaryAddress
                            : _customer.DeliveryAddress;
                        if (string.IsNullOrEmpty(deliveryAddress?.ToString()))
                        {
                            DialogHelper.CreateDialog(
                                    new DialogHelper.DialogHelperArgument
                                    {
                                        Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                                        Text = Settings.Views.Menu.PickupRequestWarningForNoDeliveryAddress.Value,
                                        ActiveButton =
                                            new DialogHelper.DialogHelperButtonArgs
                                            {
                                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value
                                            }
                                    }, Context)
                                .Show();

                            return;
                        }

                        // Disabled cards do not count. A customer who is not IsAR needs at least
                        // one enabled card; for example, two disabled cards and IsAR false show
                        // the warning.
                        var cardTokens = _customer.CreditCards.Where(c => !c.CardDisabled).ToArray();
                        if (!_customer.IsAR && !cardTokens.Any())
                        {
                            DialogHelper.CreateDialog(
                                    new DialogHelper.DialogHelperArgument
                                    {
                                        Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                                        Text = Settings.Views.Menu.PickupRequestWarningForNoCCOFOrAr.Value,
                                        ActiveButton =
                                            new DialogHelper.DialogHelperButtonArgs
                                            {
                                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value
                                            }
                                    }, Context)
                                .Show();
                            return;
                        }

                        StartActivity(new Intent(Activity, typeof(RoutePickupActivity)));
                    }
                });
            }

            // Locker Drop off
            if (Settings.Views.Menu.LockerDropOffEnabled.Value && IsLockerEnabled())
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.LockerDropOffIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.LockerDropOffCaption.Value,
                    OnSelected = (sender, args) =>
                    {
                        // Same rule as the pickup entry: an enabled card or IsAR lets the user
                        // continue; otherwise a warning is shown.
                        var cardTokens = _customer.CreditCards.Where(c => !c.CardDisabled).ToArray();
                        if (cardTokens.Any() || _customer.IsAR)
                        {
                            StartActivity(new Intent(Activity, typeof(LockerOrderActivity)));
                        }
                        else
                        {
                            DialogHelper.CreateDialog(
                                    new DialogHelper.DialogHelperArgument
                                    {
                                        Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                                        Text = Settings.Views.Menu.LockerDropOffWarningForNoCCOFOrAr.Value,
                                        ActiveButton =
                                            new DialogHelper.DialogHelperButtonArgs
                                            {
                                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value
                                            }
                                    }, Context)
                                .Show();
                        }
                    }
                });
            }

            // My Orders
            if (Settings.Views.Menu.MyOrdersEnabled.Value)
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.MyOrdersIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.MyOrdersCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(OrderActivity))); }
                });
            }

            // Coupons
            if (Settings.Views.Menu.CouponsEnabled.Value)
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.CouponsIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.CouponsCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(CouponActivity))); }
                });
            }

            // Kiosk
            if (Settings.Views.Menu.KioskEnabled.Value)
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.KioskIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.KioskCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(KioskActivity))); }
                });
            }

            // GiftCards
            if (Settings.Views.Menu.GiftCardsEnabled.Value)
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.GiftCardsIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.GiftCardsCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(GiftCardsActivity))); }
                });
            }

            // FreeCleaning (Refer A Friend)
            if (Settings.Views.Menu.ReferAFriendEnabled.Value)
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.ReferAFriendIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.ReferAFriendCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(FreeCleaningActivity))); }
                });
            }

            // Pricing
            if (Settings.Views.Menu.PricingEnabled.Value)
            {
                menuItems.Add(new MenuItem
                {
                    Icon = Settings.Views.Menu.PricingIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.PricingCaption.Value,
                    OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(PricingActivity))); }
                });
            }

            // Help
            menuItems.Add(new MenuItem
            {
                Icon = Settings.Views.Menu.HelpIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.HelpCaption.Value,
                OnSelected = (sender, args) => { StartActivity(new Intent(Activity, typeof(HelpActivity))); }
            });

            // Log Out
            menuItems.Add(new MenuItem
            {
                Icon = Settings.Views.Menu.LogOutIcon.BitmapWithTint(Settings.Views.Menu.MenuItemIconColor.Color()), Text = Settings.Views.Menu.LogOutCaption.Value,
                OnSelected = async (sender, args) =>
                {
                    // Logs out, stops the notification service and deletes its channel. Any
                    // exception in these steps is only logged, so navigation to login still
                    // happens.
                    await RequestWrapper.ExecuteRequest(Activity,
                        async (helper) =>
                        {
                            try
                            {
                                VELRENIAApp.EventLogger.NotifyLogout();
                                await _customerService.Logout(AndroidApp.VELRENIAApp.Context.AppInstance.AppID);
                                Activity.StopService(new Intent(Activity, typeof(FcmNotificationService)));
                                ((global::Android.App.NotificationManager) Activity.GetSystemService(Context.NotificationService))
                                    .DeleteNotificationChannel(FcmNotificationService.CHANNEL_ID);
                            }
                            catch (Exception e)
                            {
                                VELRENIAApp.Logger.Error("Preference Manager ERROR: " + e.Message);
                            }
                            var intent = new Intent(Activity, typeof(LoginActivity));
                            // NewTask together with ClearTask empties the task's back stack, so
                            // Back cannot return to the menu after logout.
                            intent.SetFlags(ActivityFlags.NewTask | ActivityFlags.ClearTask);

                            // Starting the login screen is posted to the UI thread, since this
                            // runs after awaited calls.
                            Activity.RunOnUiThread(() =>
                            {
                                StartActivity(intent);
                            });

                        });
                }
            });

            return menuItems;
        }
    }
}
