/*
 * Shows one page of a coupon pager: either the available coupons, with an optional promo-code
 * entry row at the top, or a history list that merges awarded-but-unredeemed coupons with redeemed
 * ones. Create stores the page type in Arguments, and Reload reads it to pick LoadCoupons or
 * LoadHistory. Those call async fetchers that return results through handlers on the UI thread;
 * the handlers build a CouponAdapter and then request each row's image one by one, updating rows
 * as images arrive. NeedLoad is shared by OnCreateView, SetMenuVisibility and the loaders so that
 * a page loads once it is both visible and built. Tapping a row redeems it through the customer
 * service and raises CouponEvent.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.Content;
using Android.Graphics;
using Android.OS;
using Android.Runtime;
using Android.Support.V13.App;
using Android.Support.V4.App;
using Android.Util;
using Android.Views;
using Android.Widget;
using ImageViews.Photo;
using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Coupon.Adapter;
using SPOT.Mobile.Client.Android.UI.Coupon.Model;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.Coupon
{
    /// <summary>
    /// Build it through Create: Reload reads the page type from Arguments, so an instance made
    /// without them cannot load.
    /// </summary>
    public class CouponPageFragment : global::Android.Support.V4.App.Fragment
    {
        /// <summary>
        /// Bundle key under which Create stores the page type.
        /// </summary>
        private const string TypeArg = "TypeArg";

        /// <summary>
        /// Reload treats any value other than CouponPageType as the history page.
        /// </summary>
        public const int CouponPageType = 0;
        public const int HistoryPageType = 1;

        protected static VELRENIAApp VELRENIAApp => AndroidApp.VELRENIAApp;
        protected static AppSettings Settings => AndroidApp.Settings;

        private CustomerService _customerService;
        private ListView _couponList;
        private View _progress;

        /// <summary>
        /// Shorter screen side minus 24 scaled pixels of padding on each side, set in OnCreateView.
        /// Example: 1080x1920 at ScaledDensity 3 gives 1080 - 72*2 = 936.
        /// </summary>
        private int _scaleImageTo;
        /// <summary>
        /// Kept across view recreation so OnCreateView can reattach the built list without loading
        /// again.
        /// </summary>
        private CouponAdapter adapter;
        /// <summary>
        /// Spinner state remembered while no view exists, so a newly inflated view shows the right
        /// state; starts true because the first load is pending.
        /// </summary>
        private bool progress = true;
        /// <summary>
        /// True until a loader finishes building a list; an empty history leaves it true so the
        /// page loads again when shown.
        /// </summary>
        public bool NeedLoad { get; set; } = true;
        

        /// <summary>
        /// Raised after a successful redemption, with the fragment as both sender and argument.
        /// </summary>
        public event EventHandler<CouponPageFragment> CouponEvent;
        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // Kept for RedeemCoupon, which issues the award through it.
            _customerService = VELRENIAApp.Services.Customer;
        }

        public static CouponPageFragment Create(int type)
        {
            Bundle args = new Bundle();
            args.PutInt(TypeArg, type);

            return new CouponPageFragment
            {
                Arguments = args
            };
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View root = inflater.Inflate(Resource.Layout.CouponDetailsFragment, container, false);
            _couponList = (ListView)root.FindViewById(Resource.Id.CouponList);
            _progress = root.FindViewById(Resource.Id.Progress);
            // _progress was null before this view existed, so the remembered state is applied now.
            SetProgress(progress);
            var displayMetrics = new DisplayMetrics();

            var display = Context.GetSystemService(global::Android.Content.Context.WindowService).JavaCast<IWindowManager>().DefaultDisplay;
            display.GetMetrics(displayMetrics);

            // Padding is in scaled pixels; the int cast happens before doubling, so 24 * 2.625 =
            // 63 becomes 126, not 126.0 rounded.
            var paddingSize = 24.0 * displayMetrics.ScaledDensity;
            // Uses the shorter side so the size fits in both portrait and landscape.
            if (displayMetrics.WidthPixels < displayMetrics.HeightPixels)
            {
                _scaleImageTo = displayMetrics.WidthPixels;
            }
            else
            {
                _scaleImageTo = displayMetrics.HeightPixels;
            }

            _scaleImageTo -= (int)paddingSize * 2;

            // On view recreation the old adapter already holds rows and images, so no request is
            // made here.
            if (adapter != null)
            {
                _couponList.Adapter = adapter;
            }

            // Only the page the user sees loads here; other pages wait for SetMenuVisibility.
            if (UserVisibleHint && NeedLoad)
            {
                Reload();
            }

            return root;
        }

        public override void SetMenuVisibility(bool menuVisible)
        {
            base.SetMenuVisibility(menuVisible);
            // The pager shows a page before it attaches it: a page not attached yet loads when its view is made.
            if (menuVisible && NeedLoad && Activity != null)
            {
                // Runs each time the page is shown while NeedLoad is still true.
                Reload();
            }
        }

        public void Reload()
        {
            if (Arguments.GetInt(TypeArg) == CouponPageType)
            {
                LoadCoupons();
            }
            else
            {
                LoadHistory();
            }
        }

        private void LoadCoupons()
        {
            GetCoupons(couponsList =>
            {
                // A null result counts as an empty list; rows are sorted by name.
                CustomerCoupon[] orderedCouponsList = (couponsList ?? new List<CustomerCoupon>()).OrderBy(item => item.Name).ToArray();
                // Each row redeems its coupon by barcode when clicked.
                List<ListRowItem> couponList = orderedCouponsList.Select(coupon =>
                    ListRowItem.Create(coupon, async item => { await RedeemCoupon(coupon.Barcode); })).ToList();

                // With no coupons and no promo field there is nothing to show: the optional popup
                // appears only when both title and message are non-empty, and its OK button
                // finishes the host activity.
                if (!Settings.Views.Coupons.PromoCodeEnabled.Value && !couponList.Any())
                {
                    if (Settings.Views.Coupons.ShowNoCouponsAvailablePopup.Value)
                    {
                        string title = Settings.Views.Coupons.NoCouponsAvailablePopupTitle.Value;
                        string message = Settings.Views.Coupons.NoCouponsAvailablePopupMessage.Value;
                        if (!string.IsNullOrEmpty(title) && !string.IsNullOrEmpty(message))
                        {
                            DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                            {
                                Title = title,
                                Text = message,
                                ActiveButton = new DialogHelper.DialogHelperButtonArgs
                                {
                                    Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                    OnClick = (v, a) =>
                                    {
                                        Activity.Finish();
                                    }
                                }
                            }, Context).Show();
                        }
                    }
                    // Cleared even when nothing is shown, so the empty result is not fetched again
                    // each time the page appears.
                    NeedLoad = false;
                    return;
                }

                // A copy, so inserting the promo row does not shift couponList, which the image
                // loop below indexes.
                var localCouponList = couponList.ToList();
                if (Settings.Views.Coupons.PromoCodeEnabled.Value)
                {
                    // The promo-code row always sits at index 0 and has no image request of its
                    // own.
                    localCouponList.Insert(0, new ListRowItem()
                    {
                        CouponField = true,
                        OnClick = async item =>
                        {
                            // A code made only of spaces counts as missing.
                            if (string.IsNullOrEmpty(item.CouponCode?.Trim()))
                            {
                                DialogHelper.ShowAlertDialog(Settings.Views.General.ValidationErrors.PromoCodeRequiredError.Value, Context).Show();
                            }
                            else
                            {
                                VELRENIAApp.EventLogger.NotifyEvent("coupon_event", new Tuple<string, string>("value", "REEDEM_CODE"));
                                // isCode true makes RedeemCoupon use the promo-code popup texts.
                                await RedeemCoupon(item.CouponCode, true);
                            }
                        }
                    });
                }

                adapter = new CouponAdapter(Context, 0, localCouponList);
                // Tapping a coupon image opens the full-screen view for that coupon instance.
                adapter.ItemClickHandler += (Guid guid) =>
                {
                    FullScreenImageActivity.Open(Context, guid);
                };
                _couponList.Adapter = adapter;

                // Images load one request per row and may arrive in any order; each callback finds
                // its row by the captured id.
                for (int i = 0; i < couponList.Count; i++)
                {
                    ListRowItem cp = couponList[i];
                    GetCouponImageArgs args = new GetCouponImageArgs()
                    {
                        CouponInstanceID = cp.Id
                    };
                    GetCouponImage(args, returnObject =>
                    {
                        List<ListRowItem> couponRow = couponList.Where(item => item.Id == args.CouponInstanceID)
                            .ToList();
                        couponRow.ForEach(item =>
                        {
                            item.IsLoading = false;
                            // A failed or undecodable image leaves Image null, so the row stops
                            // loading with no picture.
                            cp.Image = returnObject != null ? GetImageFromBase64(returnObject.ImageBase64) : null;
                        });
                        if (couponRow.Any())
                        {
                            // Refreshes whichever adapter the field holds when the image arrives.
                            adapter?.NotifyDataSetChanged();
                        }
                    });
                }
                // Set as soon as the image requests start, not when they finish.
                NeedLoad = false;
            });
        }

        private void LoadHistory()
        {
            GetHistory(reedemedCoupons =>
            {
                // Newest first: a redeemed coupon sorts by its redemption time, an unredeemed one
                // by its award time.
                var coupons = reedemedCoupons
                    .OrderByDescending(item => item.RedemptionDateTime ?? item.AwardedDateTime).ToList();
                var couponList = coupons.Select(coupon =>
                    ListRowItem.Create(coupon, async item => { await RedeemCoupon(coupon.Barcode); })).ToList();

                // An empty history returns before any adapter is set and keeps NeedLoad true.
                if (couponList == null || !couponList.Any()) return;

                // History rows use their own item layout.
                adapter = new CouponAdapter(Context, Resource.Layout.couponItemHistory, couponList.ToList());
                adapter.ItemClickHandler += (Guid guid) =>
                {
                    FullScreenImageActivity.Open(Context, guid);
                };
                _couponList.Adapter = adapter;

                for (int i = 0; i < couponList.Count; i++)
                {
                    ListRowItem cp = couponList[i];
                    GetCouponImageArgs args = new GetCouponImageArgs() { CouponInstanceID = cp.Id };
                    GetCouponImage(args, returnObject =>
                    {
                        List<ListRowItem> couponRow = couponList.Where(item => item.Id == args.CouponInstanceID).ToList();
                        couponRow.ForEach(item =>
                        {
                            item.IsLoading = false;
                            cp.Image = returnObject != null ? GetImageFromBase64(returnObject.ImageBase64) : null;
                        });
                        if (couponRow.Any())
                        {
                            adapter?.NotifyDataSetChanged();
                        }
                    });
                }
                NeedLoad = false;
            });
        }

        /// <summary>
        /// Stores the value even without a view, so OnCreateView can apply it later.
        /// </summary>
        private void SetProgress(bool value)
        {
            progress = value;
            if (_progress != null)
            {
                _progress.Visibility = progress ? ViewStates.Visible : ViewStates.Gone;
            }
        }

        /// <summary>
        /// async void: the caller gets results only through handler, and every failure is handled
        /// inside. The service callback is moved to the UI thread because the handler changes
        /// views.
        /// </summary>
        private async void GetCoupons(Action<List<CustomerCoupon>> handler)
        {
            try
            {
                CouponService couponService = VELRENIAApp.Services.Coupon;

                SetProgress(true);
                GetCouponsArgs argsAvailableCoupons = new GetCouponsArgs { IncludeHistory = false };
                await couponService
                    .GetCoupons(argsAvailableCoupons, couponsList =>
                    {
                        Activity.RunOnUiThread(() =>
                        {
                            SetProgress(false);
                            handler(couponsList);
                        });
                    }, CachePolicy.UseCacheIfAvailable);
            }
            catch (SPOTAPILoginException loginException)
            {
                // On a login failure the user is logged out and the spinner is left as it is.
                LogoutHandler.PerformLogout(Activity, loginException);
            }
            catch (Exception ex)
            {
                // Any other error hides the spinner and shows the message instead of calling the
                // handler.
                Activity?.RunOnUiThread(() =>
                {
                    SetProgress(false);
                    DialogHelper.ShowAlertDialog(ex.Message, Context).Show();
                });
            }
        }

        private async void GetHistory(Action<List<CustomerCoupon>> handler)
        {
            try
            {
                // Filled by two service callbacks in turn; both calls are awaited, so the handler
                // sees the full merge.
                List<CustomerCoupon> couponsList = new List<CustomerCoupon>();
                SetProgress(true);
                CouponService couponService = VELRENIAApp.Services.Coupon;
                GetCouponsArgs argsReemedCoupons = new GetCouponsArgs { IncludeHistory = true };
                await couponService.GetCoupons(argsReemedCoupons, (coupons) =>
                {
                    // From the general list only coupons that are awarded but not yet redeemed are
                    // kept; the redeemed ones come from the second call.
                    IEnumerable<CustomerCoupon> selectedCoupons =
                        (coupons ?? new GetCouponsListReturnObject())
                        .Where(c => c.AwardedDateTime.HasValue && !c.RedemptionDateTime.HasValue);
                    couponsList.AddRange(selectedCoupons);
                }, CachePolicy.UseCacheIfAvailable);
                await couponService.GetRedeemedCoupons((coupons) =>
                {
                    GetRedeemedCouponsListReturnObject result =
                        coupons ?? new GetRedeemedCouponsListReturnObject();

                    couponsList.AddRange(result);
                }, CachePolicy.UseCacheIfAvailable);

                // The handler is called once, with both sets combined.
                Activity.RunOnUiThread(() =>
                {
                    SetProgress(false);
                    handler(couponsList);
                });

            }
            catch (SPOTAPILoginException loginException)
            {
                LogoutHandler.PerformLogout(Activity, loginException);
            }
            catch (Exception ex)
            {
                Activity?.RunOnUiThread(() =>
                {
                    SetProgress(false);
                    DialogHelper.ShowAlertDialog(ex.Message, Context).Show();
                });
            }
        }


        /// <summary>
        /// Tries the cache alone first and asks again with UseCacheIfAvailable only when no image
        /// data came back. Any other failure is swallowed and the handler is not called, so that
        /// row stays loading.
        /// </summary>
        private async void GetCouponImage(GetCouponImageArgs args, Action<GetCouponImageReturnObject> handler)
        {
            try
            {
                GetCouponImageReturnObject couponImage = null;
                CouponService couponService = VELRENIAApp.Services.Coupon;
                try
                {
                    await couponService.GetCouponImage(args, result => couponImage = result, CachePolicy.UseCacheOnly);
                }
                catch (Core.Services.SPOTAPI.SPOTAPINetworkConnectException)
                {
                    // Nothing cached yet: the next step asks the server.
                }
                if (string.IsNullOrEmpty(couponImage?.ImageBase64))
                {
                    await couponService.GetCouponImage(args, result => couponImage = result, CachePolicy.UseCacheIfAvailable);
                }

                // The handler may get null when neither request produced a result.
                Activity.RunOnUiThread(() =>
                {
                    handler(couponImage);
                });
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Returns null for null or invalid base64 data; BitmapFactory also returns null for bytes
        /// it cannot decode.
        /// </summary>
        private Bitmap GetImageFromBase64(string data)
        {
            try
            {
                var imageBytes = Convert.FromBase64String(data);
                Bitmap bitmap = BitmapFactory.DecodeByteArray(imageBytes, 0, imageBytes.Length);

                return bitmap;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// id is a coupon barcode or a typed promo code. The retry action calls this method again
        /// with the same arguments when the wrapper repeats the request.
        /// </summary>
        private async Task RedeemCoupon(string id, bool isCode = false)
        {
            await RequestWrapper.ExecuteRetriableRequest(Activity,
                async (helper) =>
                {
                    await _customerService.IssueAward(id);
                    DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument()
                    {
                        Title = isCode ? Settings.Views.Coupons.RedeemPromoCodePopupTitle.Value : Settings.Views.Coupons.RedeemCouponPopupTitle.Value,
                        Text = isCode ? Settings.Views.Coupons.RedeemPromoCodePopupMessage.Value : Settings.Views.Coupons.RedeemCouponPopupMessage.Value,
                        ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(
                            Settings.Views.General.Buttons.OKButtonCaption.Value),
                    }, Activity);
                    // Raised only after IssueAward has completed and the dialog is shown.
                    CouponEvent?.Invoke(this, this);
                    helper.HideProgressBarHolder();
                }, () => RedeemCoupon(id, isCode));
        }
    }
}
