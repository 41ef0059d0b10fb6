/*
 * Runs the locker drop-off ordering screen, which offers three ways to pick a locker: scan a
 * locker barcode with the ZXing camera scanner, search for a bank through the bank-selection
 * activity, or choose a bank from the list of recent banks. Every path writes into the one shared
 * `_lockerDropOff` model, which holds the chosen bank ID, its locker units, the chosen unit and
 * the request type. Later screens (unit selection, instructions) receive that model. `ReloadData`
 * creates the model on first load from an Owners bank request and rebuilds `_lockerBanks`, the
 * view models the recent-banks adapter shows. Scans are checked first against the currently loaded
 * units and then against the server, and the result is reported back to the scanner overlay
 * through a completion callback.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Util;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerInstruction;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder.Adapter;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder.Models;
using SPOT.Mobile.Client.Android.UI.LockerDrop.SelectBank;
using SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Android.Support.V7.Widget;
using AppSecurities = Android.Content.PM.Permission;
using Android.Support.V4.Content;
using Android.Support.V4.App;
using Android.Graphics;
using ZXing.Mobile;
using ZXing;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder
{
    public class LockerOrderFragment : FragmentWithContextProperty
    {
        /// <summary>
        /// Request code for the instruction screen.
        /// </summary>
        private const int LockerInstructionRequestCode = 1;
        /// <summary>
        /// Passed to `RequestPermissions` when camera access has to be asked for before scanning.
        /// </summary>
        private const int PermissionRequestCode = 2;

        private ImageView idImageView;
        private TextView barcodeHint;
        private TextView barcodeLabel;
        private RelativeLayout barcodeLayout;
        private RecyclerView recentStoresList;
        /// <summary>
        /// Created once in `OnCreate`. It is reused for every scan session, and each session
        /// replaces its custom overlay.
        /// </summary>
        private MobileBarcodeScanner _barcodeScanner;
        private UI.Widget.ViewBase.Button btnSearchLocker;
        private UI.Widget.ViewBase.Button btnSelectLocker;

        /// <summary>
        /// Null until the first `ReloadData` request returns. Handlers such as
        /// `OnSelectLockerClick` and the scan callbacks read it without a null check, so they rely
        /// on that load having finished.
        /// </summary>
        private LockerDropOffModel _lockerDropOff;
        /// <summary>
        /// Parallel to `_lockerDropOff.RecentLockerBanks`. It is rebuilt by `ReloadData` and
        /// carries the per-row `Selected` flag.
        /// </summary>
        private LockerBankViewModel[] _lockerBanks;
        private LockerBankAdapter<LockerBankViewModel> _recentLockerBankAdapter;

        /// <summary>
        /// Per-instance flag, so the instructions dialog opens automatically at most once, even if
        /// the view is created again.
        /// </summary>
        private bool ShowedCommonInstructions = false;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            // The scanner library is initialised with the application before the scanner instance
            // is built.
            MobileBarcodeScanner.Initialize(Activity.Application);
            _barcodeScanner = new MobileBarcodeScanner();
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            base.OnCreateView(inflater, container, savedInstanceState);

            var view = inflater.Inflate(Resource.Layout.locker_order_fragment, container, false);

            var titleTitle = view.FindViewById<TextView>(Resource.Id.FragmentTitle);
            titleTitle.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.PlaceLockerOrderTitle, Settings.Views.General.ViewTitleFontBold, Settings.Views.General.PrimaryColor);

            var useBarcodeTitle = view.FindViewById<TextView>(Resource.Id.SectionHeaderView);
            useBarcodeTitle.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.Option1UseScanerTitle, Settings.Views.General.ViewSubtitleFont, Settings.Views.General.PrimaryColor);

            barcodeHint = view.FindViewById<TextView>(Resource.Id.barcodeHintTextView);
            barcodeHint.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.ScanBarcodeHintMessage, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.PrimaryColor);

            barcodeLabel = view.FindViewById<TextView>(Resource.Id.barcodeLabelTextView);
            // Starts with empty text.
            barcodeLabel.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.PrimaryColor);

            var useAddressTitle = view.FindViewById<TextViewBase>(Resource.Id.addressTitleView);
            useAddressTitle.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.Option2NeedNewLockerTitle, Settings.Views.General.ViewSubtitleFont, Settings.Views.General.PrimaryColor);

            idImageView = view.FindViewById<ImageView>(Resource.Id.idImageView);
            idImageView.SetBackgroundColor(Color.White);

            var recentTitle = view.FindViewById<TextView>(Resource.Id.recentSectionHeaderView);
            recentTitle.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.Option3UseResentLockerTitle, Settings.Views.General.ViewSubtitleFont, Settings.Views.General.PrimaryColor);

            recentStoresList = view.FindViewById<RecyclerView>(Resource.Id.recentStoresList);
            recentStoresList.HasFixedSize = true;

            var layoutManager = new LinearLayoutManager(Context);
            recentStoresList.SetLayoutManager(layoutManager);

            // Row taps select a bank (`OnLockerBankClick`). Direction taps open navigation
            // (`OnDirectionClick`).
            _recentLockerBankAdapter = new LockerBankAdapter<LockerBankViewModel>(
                OnLockerBankClick,
                OnDirectionClick);

            recentStoresList.SetAdapter(_recentLockerBankAdapter);

            barcodeLayout = view.FindViewById<RelativeLayout>(Resource.Id.barcodeLayout);

            var metrics = new DisplayMetrics();
            // Real metrics give the full physical display size, including system bars.
            Activity.WindowManager.DefaultDisplay.GetRealMetrics(metrics);

            // The scan box is 75% of the screen width, and its height is 75% of that width. For
            // example, 1080 px gives a width of 810 and a height of Round(607.5) = 608.
            barcodeLayout.LayoutParameters.Width = (int)System.Math.Round(metrics.WidthPixels * 0.75);
            barcodeLayout.LayoutParameters.Height = (int)System.Math.Round(barcodeLayout.LayoutParameters.Width * 0.75);

            barcodeLayout.Click += (s, a) =>
            {
                OnScanButtonClick();
            };

            var topLeftView = view.FindViewById<View>(Resource.Id.topLeftView);
            var topRightView = view.FindViewById<View>(Resource.Id.topRightView);
            var bottomLeftView = view.FindViewById<View>(Resource.Id.bottomLeftView);
            var bottomRightView = view.FindViewById<View>(Resource.Id.bottomRightView);

            topLeftView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            topRightView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            bottomLeftView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            bottomRightView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));

            // Each corner marker is a quarter of the box width, using integer division. For
            // example, 810 / 4 = 202 px square.
            topLeftView.LayoutParameters.Width = topLeftView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;
            topRightView.LayoutParameters.Width = topRightView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;
            bottomLeftView.LayoutParameters.Width = bottomLeftView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;
            bottomRightView.LayoutParameters.Width = bottomRightView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;

            btnSearchLocker = view.FindViewById<UI.Widget.ViewBase.Button>(Resource.Id.btnSearchLocker);
            btnSearchLocker.SetFrameworkButtonAttributes(Settings.Views.LockerDropOff.SelectLockerLocationButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);
            btnSearchLocker.Click += delegate
            {
                OnSearchLockerBankClick();
            };

            btnSelectLocker = view.FindViewById<UI.Widget.ViewBase.Button>(Resource.Id.btnSelectLocker);

            // On first creation the model is still null, so the button starts disabled. If the
            // view is rebuilt after a bank was chosen, it starts enabled.
            SetSelectLockerButtonEnabled(_lockerDropOff == null ? false : _lockerDropOff.LockerBankId != Guid.Empty);
            btnSelectLocker.Click += delegate
            {
                OnSelectLockerClick();
            };

            return view;
        }

        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);

            // The help link is preferred, and the body text is the fallback. The same choice is
            // repeated in `ShowInstructions`.
            var locationDirections = Settings.Views.LockerDropOff.HelpContentLink.Value;
            if (string.IsNullOrEmpty(locationDirections))
            {
                locationDirections = Settings.Views.LockerDropOff.HelpContentBody.Value;
            }

            // Three conditions must all hold: there is help content, the stored preference allows
            // showing it, and this instance has not shown it yet.
            if (!string.IsNullOrEmpty(locationDirections) && SharedHelper.IsShowLockerInstructions(Context) && !ShowedCommonInstructions)
            {
                ShowedCommonInstructions = true;

                ShowInstructions();
            }

            // Posting defers the data load until the view has been laid out and attached.
            view.Post(() => ReloadData());
        }

        public void ShowInstructions()
        {
            var locationDirections = Settings.Views.LockerDropOff.HelpContentLink.Value;
            if (string.IsNullOrEmpty(locationDirections))
            {
                locationDirections = Settings.Views.LockerDropOff.HelpContentBody.Value;
            }

            // The checkbox starts ticked when the stored preference already says "don't show". On
            // close, the host activity must be a `LockerOrderActivity`, because the completion
            // handler casts to it.
            LockerInstructionDialog.CreateDialog(Context, new LockerInstructionDialog.InstructionPageItem
            {
                Title = Settings.Views.LockerDropOff.InteriorDirectionTitle.Value,
                Value = locationDirections,
                ShowCheckBog = true,
                SelectedCheckBox = !SharedHelper.IsShowLockerInstructions(Context),
                CompletionHandler = () => {
                    ((LockerOrderActivity)Activity).SetupToolbarRightButtom();
                }
            }, (value) => {
                // A ticked box (`value` true) stores "don't show", so the preference is saved as
                // the inverse.
                SharedHelper.SetShowLockerInstructions(Context, !value);
            }).Show();
        }

        /// <summary>
        /// Both branches set the same caption. Enabled uses the primary gradient colours. Disabled
        /// uses the shorter overload with the secondary background colour.
        /// </summary>
        void SetSelectLockerButtonEnabled(bool enabled)
        {
            btnSelectLocker.Enabled = enabled;

            if (enabled)
            {
                btnSelectLocker.SetFrameworkButtonAttributes(Settings.Views.LockerDropOff.SelectLockerButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);
            }
            else
            {
                btnSelectLocker.SetFrameworkButtonAttributes(Settings.Views.LockerDropOff.SelectLockerButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            }
        }

        private void OnSearchLockerBankClick() 
        {
            LockerSelectBankActivity.Open(Activity, _lockerDropOff);
        }

        private void OnSelectLockerClick()
        {
            // Marks the request as Owners before the unit-selection screen receives the model.
            _lockerDropOff.LockerBanksType = LockerBanksRequestType.Owners;
            Activity.StartActivity(LockerSelectUnitActivity.CreateIntent(Activity, _lockerDropOff));
        }

        // A bank picked on the map (LockerSelectBankActivity) is fetched with its lockers and selected among the recent ones.
        public override void OnActivityResult(int requestCode, global::Android.App.Result resultCode, Intent data)
        {
            // Only an OK result with data is parsed. In every other case `picked` is null, both
            // sequences fall back to empty arrays, and the `FirstOrDefault` predicate never runs.
            var picked = resultCode == global::Android.App.Result.Ok && data != null ? LockerDropOffModel.FromJson(data.GetStringExtra("LockerDropOffModel")) : null;
            var bank = (picked?.NearbyLockerBanks ?? new LockerBankEntry[0]).Concat(picked?.RecentLockerBanks ?? new LockerBankEntry[0]).FirstOrDefault(b => b.ID == picked.LockerBankId);
            if (bank == null)
            {
                return;
            }
            // The bank is fetched again by its `GlobalNodeKey`, so its lockers come with it. Only
            // a returned entry with the same ID is used.
            FindLockerBanks(bank.GlobalNodeKey, lockerBanks =>
            {
                if (!(lockerBanks?.FirstOrDefault(b => b.ID == bank.ID) is LockerBankEntry found))
                {
                    return;
                }
                // Any older copy with the same ID is removed and the fresh one is appended, so the
                // list never holds duplicates. For example, recent [A, B] plus a fresh B gives [A,
                // B'].
                _lockerDropOff.RecentLockerBanks = _lockerDropOff.RecentLockerBanks.Where(b => b.ID != found.ID).Append(found).ToArray();
                // The model already exists here, so `ReloadData` rebuilds `_lockerBanks`
                // synchronously, and the `First` lookup on the next line finds the appended bank.
                ReloadData();
                OnLockerBankClick(_lockerBanks.First(b => b.Entry.ID == found.ID));
            });
        }

        /// <summary>
        /// Keeps exactly one row selected. The tapped row is set first, then every other selected
        /// row is cleared.
        /// </summary>
        private void OnLockerBankClick(LockerBankViewModel item) 
        {
            item.Selected = true;
            foreach (var i in _lockerBanks.Where(i => i.Selected && i != item).ToArray())
            {
                i.Selected = false;
            }

            _lockerDropOff.LockerBankId = item.Entry.ID;
            // `ResetLocker` runs whenever the bank changes, before the new bank's lockers replace
            // `LockerUnits`.
            _lockerDropOff.ResetLocker();
            _lockerDropOff.LockerUnits = item.Entry.Lockers.ToArray();

            // The adapter gets the whole list again so the old row's highlight is redrawn too.
            _recentLockerBankAdapter.Update(_lockerBanks.ToJavaList());

            SetSelectLockerButtonEnabled(true);
        }

        private void OnDirectionClick(LockerBankViewModel item) 
        {
            // A bank with neither an address nor coordinates has no destination, so nothing
            // happens.
            if (item.Entry.Address == null && item.Entry.Location == null)
            {
                return;
            }

            // The address text is preferred. Coordinates are the fallback, formatted "lat,lon";
            // for example, 52.1 and 4.3 give q=52.1,4.3&mode=d.
            string address = item.Entry.Address?.ToString() ?? $"{item.Entry.Location.Latitude},{item.Entry.Location.Longitude}";
            if (string.IsNullOrWhiteSpace(address))
            {
                return;
            }

            var gmmIntentUri = global::Android.Net.Uri.Parse($"google.navigation:q={address}&mode=d");

            // If no installed app can handle the navigation URI, the store page for the maps
            // package is opened instead. The intent is disposed after it is started.
            using (var mapIntent = new Intent(Intent.ActionView, gmmIntentUri))
            {
                var activity = mapIntent.ResolveActivity(Activity.PackageManager);
                if (activity != null)
                {
                    StartActivity(mapIntent);
                }
                else
                {
                    var intent = new Intent(Intent.ActionView, global::Android.Net.Uri.Parse("market://details?id=com.google.android.apps.maps"));

                    StartActivity(intent);
                }
            }
        }

        private void OnScanButtonClick() 
        {
            // Without camera permission, only the request is made. The scanner opens only from the
            // else branch.
            if (ContextCompat.CheckSelfPermission(Activity, global::Android.Manifest.Permission.Camera) != AppSecurities.Granted)
            {
                ActivityCompat.RequestPermissions(Activity, new string[] { global::Android.Manifest.Permission.Camera }, PermissionRequestCode);
            }
            else
            {
                OpenBarcodeScaner();
            }
        }

        void OpenBarcodeScaner()
        {
            // The handler receives the raw barcode text and a `completion` callback. Every path
            // must call `completion`, because that call releases the overlay's one-scan-at-a-time
            // gate.
            ScanBarcode((barcode, format, completion) => 
            {
                // One analytics event is logged for each barcode that is handled, whatever the
                // outcome.
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("locker_drop_event", new Tuple<string, string>("value", "SCAN_BARCODE"));

                // First looks among the units of the currently loaded bank. The server is asked
                // only when no unit matches.
                var lockerUnit = _lockerDropOff.GetLockerUnitWithBarcode(barcode);
                if (lockerUnit == null)
                {
                    // The server lookup uses the trimmed barcode. The later local lookups still
                    // pass the raw text.
                    FindLockerBanks(
                        BarcodeHelper.Trim(barcode), 
                        (List<LockerBankEntry> lockerBanks) =>
                        {
                            if (lockerBanks != null && lockerBanks.Any())
                            {
                                var newLockerBanks = new List<LockerBankEntry>();
                                newLockerBanks.AddRange(_lockerDropOff.RecentLockerBanks ?? new LockerBankEntry[0]);
                                newLockerBanks.AddRange(lockerBanks);

                                _lockerDropOff.LockerBanksType = LockerBanksRequestType.Owners;
                                // Recents come before the server results, so after grouping by ID
                                // an existing recent entry wins over the fresh one. The merged
                                // list is ordered by `LocalNodeKey`.
                                _lockerDropOff.RecentLockerBanks = newLockerBanks.GroupBy(b => b.ID).Select(i => i.FirstOrDefault()).OrderBy(b => b.LocalNodeKey).ToArray();

                                // The first returned bank is chosen, and its lockers (or an empty
                                // array) become the current units.
                                var selected = lockerBanks.First();

                                _lockerDropOff.LockerBankId = selected.ID;
                                _lockerDropOff.LockerUnits = selected.Lockers?.ToArray() ?? new LockerUnit[0];

                                var locker = _lockerDropOff.GetLockerUnitWithBarcode(barcode);
                                // If the barcode matches no unit, or the unit is not available,
                                // the scan fails with the bank-not-found message.
                                if (!LockerDropOffModel.IsLockerAvailable(locker))
                                {
                                    completion(false, Settings.Views.LockerDropOff.LockerBankNotFoundMessage.Value);
                                    return;
                                }

                                _lockerDropOff.LockerBankId = selected.ID;
                                _lockerDropOff.LockerUnitId = locker.ID;

                                // Completion is reported before the instruction screen starts, so
                                // the overlay shows success and pauses analysis first.
                                completion(true, string.Empty);

                                var intent = LockerInstruction.LockerInstructionActivity.CreateIntent(Context, _lockerDropOff);
                                StartActivity(intent);
                            }
                            else if (_lockerDropOff.LockerBankId == Guid.Empty)
                            {
                                completion(false, Settings.Views.LockerDropOff.LockerBankNotFoundMessage.Value);
                            }
                            else
                            {
                                completion(false, Settings.Views.LockerDropOff.LockerNotFoundMessage.Value);
                            }
                        });
                }
                else
                {
                    if (!LockerDropOffModel.IsLockerAvailable(lockerUnit))
                    {
                        // A unit that matched locally but is not available fails with the occupied
                        // message.
                        completion(false, Settings.Views.LockerDropOff.LockerOccupiedMessage.Value);
                        return;
                    }
                    
                    // The bank ID is taken from the model's `GetLockerBank`, and the scanned
                    // unit's ID is then stored with it.
                    var lockerBank = _lockerDropOff.GetLockerBank();
                    _lockerDropOff.LockerBankId = lockerBank.ID;
                    _lockerDropOff.LockerUnitId = lockerUnit.ID;

                    completion(true, string.Empty);

                    var intent = LockerInstruction.LockerInstructionActivity.CreateIntent(Context, _lockerDropOff);
                    StartActivity(intent);
                }
            });
        }

        /// <summary>
        /// Builds a custom overlay, then scans continuously. At most one barcode is in flight at a
        /// time: `handledBarcode` holds it until the handler calls back with (success, details).
        /// The overlay then shows a green or red banner for one second before analysis resumes.
        /// </summary>
        void ScanBarcode(Action<string, BarcodeFormat, Action<bool, string>> barcodeHandler)
        {
            MobileBarcodeScanningOptions scanningOptions = MobileBarcodeScanningOptions.Default;
            // A scan-to-scan delay of 2000 ms.
            scanningOptions.DelayBetweenContinuousScans = 2000;

            _barcodeScanner.UseCustomOverlay = true;

            var view = LayoutInflater.Inflate(Resource.Layout.locker_order_barcode_scanner_layout, null);
            var messageView = view.FindViewById(Resource.Id.messageView);

            var barcodeViewview = view.FindViewById(Resource.Id.barcodeLayout);

            var topLeftVerticalView = view.FindViewById<View>(Resource.Id.topLeftVerticalView);
            var topLeftHorizontalView = view.FindViewById<View>(Resource.Id.topLeftHorizontalView);
            var topRightVerticalView = view.FindViewById<View>(Resource.Id.topRightVerticalView);
            var topRightHorizontalView = view.FindViewById<View>(Resource.Id.topRightHorizontalView);

            var bottomLeftVerticalView = view.FindViewById<View>(Resource.Id.bottomLeftVerticalView);
            var bottomLeftHorizontalView = view.FindViewById<View>(Resource.Id.bottomLeftHorizontalView);
            var bottomRightVerticalView = view.FindViewById<View>(Resource.Id.bottomRightVerticalView);
            var bottomRightHorizontalView = view.FindViewById<View>(Resource.Id.bottomRightHorizontalView);

            topLeftVerticalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            topLeftHorizontalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            topRightVerticalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            topRightHorizontalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));

            bottomLeftVerticalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            bottomLeftHorizontalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            bottomRightVerticalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));
            bottomRightHorizontalView.SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.PrimaryColor.Value));

            // The overlay's corner strokes are sized from the fragment's `barcodeLayout` width, so
            // `OnCreateView` must have run first. One side of each corner is a horizontal view and
            // the other a vertical view.
            topLeftHorizontalView.LayoutParameters.Width = topLeftVerticalView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;
            topRightHorizontalView.LayoutParameters.Width = topRightVerticalView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;
            bottomLeftHorizontalView.LayoutParameters.Width = bottomLeftVerticalView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;
            bottomRightHorizontalView.LayoutParameters.Width = bottomRightVerticalView.LayoutParameters.Height = barcodeLayout.LayoutParameters.Width / 4;

            var cancelButton = view.FindViewById<TextView>(Resource.Id.fragmentHeaderView);
            cancelButton.SetFrameworkButtonAttributes(Settings.Views.General.Buttons.CloseButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);

            var manualEntryButton = view.FindViewById<UI.Widget.ViewBase.Button>(Resource.Id.manualEntryButtonView);
            manualEntryButton.SetFrameworkButtonAttributes(Settings.Views.LockerDropOff.ManualEntryButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);

            var messageTitle = view.FindViewById<TextView>(Resource.Id.messageTitleView);
            messageTitle.SetFrameworkLabelAttributes("", Settings.Views.General.ViewTitleFontBold, Settings.Views.LockerDropOff.ScanSuccessfulForegroundColor);

            var message = view.FindViewById<TextView>(Resource.Id.messageTextView);
            message.SetFrameworkLabelAttributes("", Settings.Views.General.ViewSubtitleFont, Settings.Views.LockerDropOff.ScanSuccessfulForegroundColor);


            _barcodeScanner.CustomOverlay = view;

            cancelButton.Click += (sender, e) => 
            {
                _barcodeScanner.Cancel();
            };

            messageView.Visibility = ViewStates.Gone;
            barcodeViewview.Visibility = ViewStates.Visible;
            manualEntryButton.Click += (sender, e) =>
            {
                // Manual entry drops any chosen locker, closes the scanner and opens the
                // instruction screen with the `DestinationForScanned` request type.
                _lockerDropOff.ResetLocker();

                _barcodeScanner.Cancel();
                _lockerDropOff.LockerBanksType = LockerBanksRequestType.DestinationForScanned;

                var intent = LockerInstruction.LockerInstructionActivity.CreateIntent(Context, _lockerDropOff);
                StartActivity(intent);
            };


            // Captured by the scan callback. Non-null means a barcode is being handled, and later
            // results are ignored until completion resets it.
            string handledBarcode = null;
            _barcodeScanner.ScanContinuously(
                scanningOptions,
                (result) => 
                {
                    // Empty or null results are skipped, so they never take the gate.
                    if (string.IsNullOrEmpty(result?.Text))
                    {
                        return;
                    }

                    if (string.IsNullOrEmpty(handledBarcode))
                    {
                        handledBarcode = result.Text;

                        Action<bool, string> completionHandler = (bool success, string details) => 
                        {
                            // The gate opens as soon as a result is reported, but analysis stays
                            // paused until the one-second delayed reset below.
                            handledBarcode = null;

                            messageView.Visibility = ViewStates.Visible;
                            barcodeViewview.Visibility = ViewStates.Gone;

                            message.Visibility = string.IsNullOrEmpty(details) ? ViewStates.Gone : ViewStates.Visible;

                            _barcodeScanner.PauseAnalysis();

                            if (success)
                            {
                                // Colours are (red, green, blue, alpha). The whole overlay gets a
                                // faint tint at alpha 50 of 255, and the banner a stronger one at
                                // 204.
                                view.SetBackgroundColor(new Color(0, 255, 0, 50));
                                messageView.SetBackgroundColor(new Color(0, 183, 12, 204));

                                messageTitle.Text = Settings.Views.LockerDropOff.ScanSuccessfulMessage.Value;
                                message.Text = details;
                            }
                            else
                            {
                                view.SetBackgroundColor(new Color(255, 0, 0, 50));
                                messageView.SetBackgroundColor(new Color(189, 74, 74, 204));

                                messageTitle.Text = Settings.Views.LockerDropOff.ScanFailedMessage.Value;
                                message.Text = details;
                            }

                            // After 1000 ms the banner is hidden, the scan box is shown again, the
                            // tint is cleared and analysis resumes.
                            view.PostDelayed(() => 
                            {
                                messageView.Visibility = ViewStates.Gone;
                                barcodeViewview.Visibility = ViewStates.Visible;

                                view.SetBackgroundColor(Color.Transparent);
                                _barcodeScanner.ResumeAnalysis();
                            }, 1000);
                        };

                        // The handler and the completion it triggers run on the UI thread, because
                        // both touch views. With no handler, the scan simply counts as a success.
                        Activity.RunOnUiThread(() =>
                        {
                            if (barcodeHandler != null)
                            {
                                barcodeHandler(result.Text, result.BarcodeFormat, completionHandler);
                            }
                            else
                            {
                                completionHandler(true, string.Empty);
                            }
                        });
                        
                    }
                });
        }

        /// <summary>
        /// Rebuilds the view models from `RecentLockerBanks`. If the model does not exist yet, it
        /// is first created from an Owners bank request, and a null result becomes an empty list.
        /// </summary>
        private void ReloadData()
        {
            Action completionHandler = () =>
            {
                _lockerBanks = _lockerDropOff.RecentLockerBanks.Select(e => new LockerBankViewModel(e, true)).ToArray();
                _recentLockerBankAdapter.Update(_lockerBanks.ToJavaList());
            };

            if (_lockerDropOff == null)
            {
                ReloadLockerBank((List<LockerBankEntry> result) =>
                {
                    _lockerDropOff = new LockerDropOffModel();
                    _lockerDropOff.RecentLockerBanks = (result ?? new List<LockerBankEntry>()).ToArray();

                    completionHandler();
                });
            }
            else
            {
                completionHandler();
            }
        }

        /// <summary>
        /// Fire-and-forget lookup of banks, including lockers, for a barcode. It uses the Locker
        /// request type and bypasses the cache. The result, which can be null, arrives only through
        /// `handler`, because an async void method cannot be awaited.
        /// </summary>
        private async void FindLockerBanks(string lockerBarcode, Action<List<LockerBankEntry>> handler)
        {
            await RequestWrapper.ExecuteRequest(Activity, async helper =>
            {
                await FragmentWithContextProperty.VELRENIAApp.Services.Locker.GetLockerBanks(new GetLockerBanksParams
                {
                    BarcodeData = lockerBarcode,
                    RequestType = LockerBanksRequestType.Locker.ToString(),
                    IncludeLockers = true
                },
                (List<LockerBankEntry> result) =>
                {
                    handler?.Invoke(result);

                }, CachePolicy.NoCache);
            });
        }

        /// <summary>
        /// Same request pattern without barcode data. It uses the Owners request type and feeds the
        /// initial recent-banks list built by `ReloadData`.
        /// </summary>
        private async void ReloadLockerBank(Action<List<LockerBankEntry>> completionHandler)
        {
            await RequestWrapper.ExecuteRequest(Activity, async helper => {
                await FragmentWithContextProperty.VELRENIAApp.Services.Locker.GetLockerBanks(
                    new GetLockerBanksParams
                    {
                        RequestType = LockerBanksRequestType.Owners.ToString(),
                        IncludeLockers = true
                    },
                    (List<LockerBankEntry> result) => {
                        completionHandler?.Invoke(result);
                    }, CachePolicy.NoCache);
            });
        }
    }
}
