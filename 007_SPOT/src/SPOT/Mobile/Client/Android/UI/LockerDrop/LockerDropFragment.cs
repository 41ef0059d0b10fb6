/*
 * Lets the user pick a locker bank from two tabs, nearby banks and recent ones. The chosen bank
 * goes back to the calling activity as a serialized model. OnCreate builds the adapters and wires
 * their events. OnCreateView inflates the layout and adds a map fragment on the first layout pass.
 * InitFirstMapCameraPosition then looks up the customer's store and asks for the map, which
 * arrives in OnMapReady. OnActivityCreated checks location permission, loads recent banks and, if
 * allowed, nearby ones. The bank lists, pageType, _lockerDropOff and _googleMap are shared by
 * every handler; the map-drawing methods do nothing until _googleMap is set.
 */
using Android;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Gms.Maps;
using Android.Gms.Maps.Model;
using Android.Graphics;
using Android.OS;
using Android.Runtime;
using Android.Support.V4.App;
using Android.Support.V4.Content;
using Android.Util;
using Android.Views;
using Android.Views.InputMethods;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Address.Adapter;
using SPOT.Mobile.Client.Android.UI.Widget.ListMap;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    /// <summary>
    /// OnMapReady is reached through GetMapAsync(this) once the map fragment has a map.
    /// </summary>
    public class LockerDropFragment : FragmentWithContextProperty, IOnMapReadyCallback, GoogleMap.IOnMyLocationChangeListener
    {
        /// <summary>
        /// Accumulates what is returned to the caller: the chosen bank id and the recent and nearby
        /// entry arrays, serialized as a whole in BtnSubmitClick.
        /// </summary>
        private LockerDropOffModel _lockerDropOff = new LockerDropOffModel();
        private View mapContainer;
        private DelayAutoCompleteTextView _address;
        private ProgressBar _addressLoading;
        private GoogleMap _googleMap;
        private TextView tvTab1;
        private TextView tvTab2;
        private ListView listView;
        private RelativeLayout rlAddress;
        private ScrollView scrollView;
        /// <summary>
        /// Wraps the map so its touch events can stop the list from taking over gestures that start
        /// on the map.
        /// </summary>
        private TouchableWrapper mapFrame;
        /// <summary>
        /// Bundle key and values written by the two factories; the same two values serve as tab
        /// indices for SelectTab and pageType.
        /// </summary>
        private const string PageType = "PageType";
        private const int NearbyPage = 0;
        private const int FavoritePage = 1;

        /// <summary>
        /// The GlobalLayout handler fires on every layout pass, so this flag makes the map setup in
        /// it run only once per created view.
        /// </summary>
        private bool _mapSized;

        /// <summary>
        /// Location used for the nearby search: the device position from ReloadData or a typed
        /// address from FindNearbyLockers; null until either has run.
        /// </summary>
        private GeoLocation _userLocation;
        private Marker userMarker;
        private AddressAutoCompleteAdapter _addressAutoCompleteAdapter;

        /// <summary>
        /// Each item carries its own map marker. Loads and reorders replace these lists with new
        /// instances, so read the fields again rather than keeping an older reference.
        /// </summary>
        private List<LockerDropItem> _nearBanks;
        private List<LockerDropItem> _favoriteBanks;

        private LockerDropAdapter nearbyAdapter;
        private LockerDropAdapter favoriteAdapter;

        /// <summary>
        /// Active tab, set only by SelectTab; most handlers use it to choose between the nearby and
        /// recent lists and adapters.
        /// </summary>
        private int pageType;
        /// <summary>
        /// Stays null unless the customer's store is found, in which case OnMapReady starts the
        /// camera there.
        /// </summary>
        private LatLng DefaultStoreLocation;
        private bool IsAccessMyLocation;

        public static LockerDropFragment CreateNearby()
        {
            var ft = new LockerDropFragment();
            var args = new Bundle();
            args.PutInt(PageType, NearbyPage);
            ft.Arguments = args;

            return ft;
        }

        public static LockerDropFragment CreateFavorite()
        {
            var ft = new LockerDropFragment();
            var args = new Bundle();
            args.PutInt(PageType, FavoritePage);
            ft.Arguments = args;

            return ft;
        }

        /// <summary>
        /// Adapters and lists are created here, before any view exists, because OnCreateView ends
        /// with SelectTab, which reads both. Both adapters route the same four actions to the same
        /// handlers, so those handlers use pageType to find the list they act on.
        /// </summary>
        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            nearbyAdapter = new LockerDropAdapter();
            favoriteAdapter = new LockerDropAdapter();

            nearbyAdapter.SelectAction += item => BtnSubmitClick(item);
            favoriteAdapter.SelectAction += item => BtnSubmitClick(item);

            nearbyAdapter.RouteAction += item => OnRouteClick(item);
            favoriteAdapter.RouteAction += item => OnRouteClick(item);

            nearbyAdapter.InfoAction += item => OnInfoClick(item);
            favoriteAdapter.InfoAction += item => OnInfoClick(item);

            nearbyAdapter.ItemClick += item => OnItemClick(item);
            favoriteAdapter.ItemClick += item => OnItemClick(item);

            _nearBanks = new List<LockerDropItem>();
            _favoriteBanks = new List<LockerDropItem>();

            // Built once so the same suggestion source feeds the address field and
            // FindAndSetAddress, which reads the picked suggestion back by position.
            _addressAutoCompleteAdapter = new AddressAutoCompleteAdapter(Activity);
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            base.OnCreateView(inflater, container, savedInstanceState);
            var view = inflater.Inflate(Resource.Layout.LockerDrop, container, false);

            listView = view.FindViewById<ListView>(Resource.Id.ListViewLockerDropFilterItems);
            tvTab1 = view.FindViewById<TextView>(Resource.Id.tvLockerDropTab1);
            tvTab2 = view.FindViewById<TextView>(Resource.Id.tvLockerDropTab2);

            tvTab1.Click += delegate (object sender, EventArgs args) { SelectTab(NearbyPage); };
            tvTab2.Click += delegate (object sender, EventArgs args) { SelectTab(FavoritePage); };


            // The strip under the tabs always takes the selected-tab background colour.
            view.FindViewById<View>(Resource.Id.ViewTab).SetBackgroundColor(new global::Android.Graphics.Color(Settings.Views.General.TabAppearance.TabEntrySelectedBackgroundColor.Value));

            var hvAddress = view.FindViewById<ListView>(Resource.Id.LockerDropHeaderView);

            mapContainer = view.FindViewById<View>(Resource.Id.MapContainer);
            // Posting defers UpdateMapHeight until after layout, when scrollView.Height has a
            // measured value rather than zero.
            mapContainer.Post(() => UpdateMapHeight());

            scrollView = view.FindViewById<ScrollView>(Resource.Id.ContentScrollView);

            mapFrame = view.FindViewById<TouchableWrapper>(Resource.Id.mainmap);
            // While a finger is on the map the list is asked not to intercept touches, so panning
            // the map does not scroll the list; lifting the finger releases it.
            mapFrame.TouchUp += () => { listView.RequestDisallowInterceptTouchEvent(false); };
            mapFrame.TouchDown += () => { listView.RequestDisallowInterceptTouchEvent(true); };
            // Kept invisible until the store lookup in InitFirstMapCameraPosition finishes, so the
            // map appears already positioned.
            mapFrame.Visibility = ViewStates.Invisible;

            rlAddress = view.FindViewById<RelativeLayout>(Resource.Id.FirstScreenHeaderAddress);
            _addressLoading = view.FindViewById<ProgressBar>(Resource.Id.FirstScreenHeaderAddress_progress);

            view.FindViewById<ImageView>(Resource.Id.FirstScreenHeaderAddressImage).SetFrameworkImage(Settings.Views.General.InputFields.SearchIcon);
            _address = view.FindViewById<DelayAutoCompleteTextView>(Resource.Id.FirstScreenHeaderAddressText);
            _address.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.SearchHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
            _address.Adapter = _addressAutoCompleteAdapter;
            _address.SetLoadingIndicator(_addressLoading);
            // Suggestions are requested only once two or more characters are typed.
            _address.Threshold = 2;
            _address.ItemClick += OnAddressOnItemClick;

            _mapSized = false;
            // The observer can be dead once replaced, and adding a listener to a dead observer
            // throws, hence the check.
            if (mapContainer.ViewTreeObserver.IsAlive)
            {
                mapContainer.ViewTreeObserver.GlobalLayout += (sender, args) =>
                {
                    if (!_mapSized)
                    {
                        // The map container first gets the fixed height from resources;
                        // UpdateMapHeight later resizes it to fit the scroll area.
                        mapContainer.LayoutParameters.Height = Resources.GetDimensionPixelSize(Resource.Dimension.lockerdrop_map_height);
                        
                        // Looking up the tagged fragment first keeps a second map from being added
                        // when the view is recreated while the fragment manager still holds the
                        // old one.
                        var mapFragment = FragmentManager.FindFragmentByTag("map") as MapFragment;
                        if (mapFragment == null)
                        {
                            var mapOptions = new GoogleMapOptions().InvokeMapType(GoogleMap.MapTypeTerrain)
                                .InvokeZoomControlsEnabled(false)
                                .InvokeCompassEnabled(true);

                            global::Android.App.FragmentTransaction fragTx = FragmentManager.BeginTransaction();
                            mapFragment = MapFragment.NewInstance(mapOptions);
                            fragTx.Add(Resource.Id.mainmap, mapFragment, "map");
                            fragTx.Commit();
                        }

                        _mapSized = true;
                        // Called only after the fragment is committed, since it later finds the
                        // map fragment by the same tag.
                        InitFirstMapCameraPosition();

                    }
                };
            }

            // Runs last because it needs the tab labels, listView and the adapters all in place.
            SelectTab(NearbyPage);

            return view;
        }

        /// <summary>
        /// Async void, so callers do not wait for it. Inside the stores callback,
        /// DefaultStoreLocation is set only when a store with the customer's id exists. The map is
        /// requested only after that, so OnMapReady already sees the location. FragmentManager may
        /// be null here if the fragment was detached before the callback ran.
        /// </summary>
        private async void InitFirstMapCameraPosition()
        {
            var customerService = VELRENIAApp.Services.Customer;
            var storeId = customerService.GetCustomerStoreID();
            await customerService.GetStores(stores =>
            {
                var store = stores.FirstOrDefault(s => s.StoreID == storeId);

                if (store != null)
                    DefaultStoreLocation = new LatLng((double)store.PhysicalAddress.GeoLatitude, (double)store.PhysicalAddress.GeoLongitude);

                mapFrame.Visibility = ViewStates.Visible;

                var mapFragment = FragmentManager?.FindFragmentByTag("map") as MapFragment;
                mapFragment?.GetMapAsync(this);
            });
        }

        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);

            // Location counts as available only when both fine and coarse permissions are already
            // granted.
            IsAccessMyLocation = ContextCompat.CheckSelfPermission(Activity, Manifest.Permission.AccessFineLocation) == Permission.Granted && ContextCompat.CheckSelfPermission(Activity, Manifest.Permission.AccessCoarseLocation) == Permission.Granted;
            if (!IsAccessMyLocation)
            {
                // Request code 1 is the value OnRequestPermissionsResult checks for.
                ActivityCompat.RequestPermissions(Activity, new[] { Manifest.Permission.AccessFineLocation, Manifest.Permission.AccessCoarseLocation }, 1);
            }            

            // Recent banks load whatever the permission state. Nearby banks load here only when
            // permission was already granted; otherwise ReloadData waits for the grant callback.
            await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
            {
                await LoadRecentLockers();
                if (IsAccessMyLocation)
                {
                    await ReloadData();
                }
            }, null);
        }

        /// <summary>
        /// Async void override: it runs ReloadData after a grant without the system waiting for it.
        /// </summary>
        public override async void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
        {
            if (requestCode == 1)
            {
                // Only the first result is checked, which belongs to fine location because of the
                // order the permissions were requested in.
                if (grantResults.Length > 0 && grantResults[0] == Permission.Granted)
                {
                    IsAccessMyLocation = true;
                    if (_googleMap != null)
                    {
                        // Covers the map becoming ready before permission was granted; OnMapReady
                        // handles the opposite order through IsAccessMyLocation.
                        _googleMap.MyLocationEnabled = true;
                    }
                    await ReloadData();
                }
                else
                {
                    ShowAlertPermissionDenied();
                    IsAccessMyLocation = false;
                    Toast.MakeText(Activity, "Permission denied", ToastLength.Short).Show();
                }                
            }
        }

        private void ShowAlertPermissionDenied()
        {
            DialogHelper.ShowAlertDialog(Settings.Views.General.AlertsErrors.LocationNotAvailableError.Value, Activity);
        }

        /// <summary>
        /// Besides sizing, this redraws markers, hiding the inactive tab's pins before showing the
        /// active tab's. The list is given one row height per item. The map takes the scroll area's
        /// height, minus one row height when the list has items. Example: scroll height 1000, row
        /// height 120 and three items give a list of 360 and a map of 880.
        /// </summary>
        private void UpdateMapHeight()
        {
            try
            {
                if (pageType == NearbyPage)
                {
                    MapLockerBanks(_favoriteBanks, false);
                    MapLockerBanks(_nearBanks, true);
                }
                else
                {
                    MapLockerBanks(_nearBanks, false);
                    MapLockerBanks(_favoriteBanks, true);
                }

                // This one dimension is used both as the per-item list row height and as the
                // amount taken off the map height.
                var topAddressHeight = Resources.GetDimensionPixelSize(Resource.Dimension.lockerdrop_select_item_height);

                var adapter = pageType == NearbyPage ? nearbyAdapter : favoriteAdapter;
                listView.LayoutParameters.Height = adapter.Count * topAddressHeight;
                var contentHeight = scrollView.Height;
                // When the list is empty the map takes the full scroll height.
                if (adapter.Count > 0)
                {
                    mapContainer.LayoutParameters.Height = contentHeight - topAddressHeight;
                }
                else
                {
                    mapContainer.LayoutParameters.Height = contentHeight;
                }
                mapContainer.RequestLayout();
            }
            catch (Exception e)
            {
                // Any failure is only written to the console and layout stays as it was.
                Console.WriteLine(e);
            }            
        }

        /// <summary>
        /// Old nearby pins and rows are cleared before the new address is resolved, so results from
        /// the previous location do not linger while the lookup runs.
        /// </summary>
        private void OnAddressOnItemClick(object sender, AdapterView.ItemClickEventArgs args)
        {
            _nearBanks.ForEach(i => i.Marker?.Remove());
            _nearBanks.Clear();
            nearbyAdapter.NotifyDataSetChanged();

            FindAndSetAddress(args);
        }

        /// <summary>
        /// Async void event follow-up. The picked suggestion is shown in the field, the keyboard is
        /// closed, and the suggestion is resolved to coordinates that drive a fresh nearby search.
        /// </summary>
        private async void FindAndSetAddress(AdapterView.ItemClickEventArgs args)
        {
            var address = _addressAutoCompleteAdapter[args.Position];
            _address.Text = address.ToString();
            HideSoftwareKeyboard();

            await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
            {
                var addressModel = await AddressHelper.ResolveAddress(address);
                await FindNearbyLockers(new GeoLocation { Latitude = addressModel.Latitude, Longitude = addressModel.Longitude });
            }, null);
        }

        /// <summary>
        /// Stores the address as the search origin first, so MapUserLocation and LoadNearbyLockers
        /// both use it. The user pin moves before the load, and the map is resized after it to
        /// match the new item count. The retry callback repeats the whole search with the same
        /// address.
        /// </summary>
        private async System.Threading.Tasks.Task FindNearbyLockers(GeoLocation address)
        {
            _userLocation = address;
            await RequestWrapper.ExecuteRetriableRequest(Activity, async (helper) =>
            {
                MapUserLocation();
                await LoadNearbyLockers();
                UpdateMapHeight();
            }, async () =>
            {
                await FindNearbyLockers(address);
            });
        }

        /// <summary>
        /// Moves the clicked item to the top and sorts the rest. OrderBy is stable, so the second
        /// sort orders by distance and keeps name order among ties; items with no distance go last.
        /// Example: clicking A among A(2.0), B(none), D(1.0), C(1.0) gives A, C, D, B.
        /// </summary>
        private void OnItemClick(LockerDropItem item)
        {
            var items = pageType == NearbyPage ? _nearBanks : _favoriteBanks;
            items.Remove(item);

            items = items.OrderBy(i => i.Name).OrderBy(i => i.Distance ?? double.MaxValue).ToList();
            items.Insert(0, item);

            // Selection is matched by Id, so the clicked entry is marked selected and all others
            // are cleared.
            items.ForEach(i => i.Selected = i.Id == item.Id);

            if (pageType == NearbyPage)
            {
                _nearBanks = items;
                nearbyAdapter.Update(items);
                // Redrawing recolours every pin to match the new selection.
                MapLockerBanks(_nearBanks, true);
            }
            else
            {
                _favoriteBanks = items;
                favoriteAdapter.Update(items);
                MapLockerBanks(_favoriteBanks, true);
            }

            // List changes above still apply when the map is not ready; only the pin focus below
            // needs it.
            if(_googleMap == null)
            {
                return;
            }

            var marker = item.Marker;
            if (marker == null) return;
            marker.ShowInfoWindow();
            // Zoom level 15, the same level used for the store and the user pin.
            _googleMap.AnimateCamera(CameraUpdateFactory.NewLatLngZoom(marker.Position, 15));
        }

        /// <summary>
        /// Starts turn-by-turn driving navigation to the bank.
        /// </summary>
        private void OnRouteClick(LockerDropItem item)
        {
            if (item.Entry.Address == null && item.Entry.Location == null) return;

            // The postal address is preferred; coordinates are used only when the address is null,
            // formatted as "lat,lng".
            var query =  item.Entry.Address?.ToString() ?? $"{item.Entry.Location.Latitude},{item.Entry.Location.Longitude}";

            if (string.IsNullOrWhiteSpace(query)) return;

            var gmmIntentUri = global::Android.Net.Uri.Parse("google.navigation:q=" + query + "&mode=d");
            using (var mapIntent = new Intent(Intent.ActionView, gmmIntentUri))
            {
                // When no installed app handles the navigation URI, the maps app's store listing
                // is opened instead.
                if (mapIntent.ResolveActivity(Activity.PackageManager) != null)
                {
                    StartActivity(mapIntent);
                }
                else
                {
                    var uri = global::Android.Net.Uri.Parse("market://details?id=" + "com.google.android.apps.maps");
                    var intent = new Intent(Intent.ActionView, uri);
                    StartActivity(intent);
                }
            }

        }

        /// <summary>
        /// Builds the instructions dialog from up to three optional sections, each a title and its
        /// text. The titles are collected so the dialog can render them bold. Each line ends with
        /// "\n" plus the newline from AppendLine, which leaves a blank line between parts.
        /// </summary>
        private void OnInfoClick(LockerDropItem item)
        {
            var builder = new StringBuilder();
            var bold = new List<string>();

            if (!string.IsNullOrWhiteSpace(item.InteriorDirections))
            {
                var title = Settings.Views.LockerDropOff.InteriorDirectionTitle.Value;
                builder.AppendLine(title + "\n");
                builder.AppendLine(item.InteriorDirections + "\n");
                bold.Add(title);
            }

            if (!string.IsNullOrWhiteSpace(item.DropOffInstructions))
            {
                var title = Settings.Views.LockerDropOff.LockerInstructionsTitle.Value;
                builder.AppendLine(title + "\n");
                builder.AppendLine(item.DropOffInstructions + "\n");
                bold.Add(title);                
            }

            if (!string.IsNullOrWhiteSpace(item.PickupInstructions))
            {
                var title = Settings.Views.LockerDropOff.LockerPickupInstructionsTitle.Value;
                builder.AppendLine(title + "\n");
                builder.AppendLine(item.PickupInstructions + "\n");
                bold.Add(title);
            }

            // Empty only when all three sections were blank; a fallback message is shown then.
            if (string.IsNullOrWhiteSpace(builder.ToString()))
            {
                builder.AppendLine(Settings.Views.Profile.SpecialInstructionsEmptyMessage.Value);
            }

            DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
            {
                Title = Settings.Views.Profile.SpecialInstructionsCaption.Value,
                Text = builder.ToString(),
                BoldTexts = bold,
                ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
            }, Activity);
        }

        /// <summary>
        /// Switching tabs restyles both labels and makes the first row of the target list the
        /// selection. The bank id in _lockerDropOff is replaced with that row's id, or an empty
        /// Guid when the list is empty. The adapter is then swapped and markers and sizes
        /// refreshed.
        /// </summary>
        private void SelectTab(int tab)
        {
            pageType = tab;

            tvTab1.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.TabNearbyLockersTitle, Settings.Views.Orders.TabEntryFont, 
                tab == NearbyPage ? Settings.Views.General.TabAppearance.TabEntrySelectedForegroundColor : Settings.Views.General.TabAppearance.TabEntryStandardForegroundColor, 
                tab == NearbyPage ? Settings.Views.General.TabAppearance.TabEntrySelectedBackgroundColor : Settings.Views.General.TabAppearance.TabEntryStandardBackgroundColor);
            tvTab2.SetFrameworkLabelAttributes(Settings.Views.LockerDropOff.TabFavoriteLockersTitle, Settings.Views.Orders.TabEntryFont,
                tab == FavoritePage ? Settings.Views.General.TabAppearance.TabEntrySelectedForegroundColor : Settings.Views.General.TabAppearance.TabEntryStandardForegroundColor,
                tab == FavoritePage ? Settings.Views.General.TabAppearance.TabEntrySelectedBackgroundColor : Settings.Views.General.TabAppearance.TabEntryStandardBackgroundColor);

            

            if (tab == NearbyPage)
            {
                var firstRow = true;
                // The flag is true only on the first call, so exactly the first row ends up
                // selected.
                _nearBanks.ForEach(n => { n.Selected = firstRow; firstRow = false; });
                _lockerDropOff.LockerBankId = (_nearBanks.FirstOrDefault())?.Entry.ID ?? Guid.Empty;
                // Runs after the bank id changes, since any locker picked earlier belonged to the
                // previous bank.
                _lockerDropOff.ResetLocker();
            }
            else
            {
                var firstRow = true;
                _favoriteBanks.ForEach(n => { n.Selected = firstRow; firstRow = false; });

                _lockerDropOff.LockerBankId = (_favoriteBanks.FirstOrDefault())?.Entry.ID ?? Guid.Empty;
                _lockerDropOff.ResetLocker();
            }

            listView.Adapter = (tab == NearbyPage) ? nearbyAdapter : favoriteAdapter;

            UpdateMapHeight();
        }

        /// <summary>
        /// A window token is needed to close the keyboard; the fragment's root view supplies one
        /// when nothing has focus.
        /// </summary>
        private void HideSoftwareKeyboard()
        {
            InputMethodManager inputMethodManager = (InputMethodManager)Activity.GetSystemService(Context.InputMethodService);
            View focusCurrent = Activity.CurrentFocus;
            if (focusCurrent == null) focusCurrent = View;
            inputMethodManager.HideSoftInputFromWindow(focusCurrent.WindowToken, 0);
        }

        /// <summary>
        /// Selecting a row finishes the picker. The bank id is set, the whole model is serialized
        /// with Newtonsoft under "LockerDropOffModel", and the activity finishes with Result.Ok.
        /// </summary>
        private void BtnSubmitClick(LockerDropItem item)
        {
            _lockerDropOff.LockerBankId = item.Entry.ID;

            var returnIntent = new Intent();
            returnIntent.PutExtra("LockerDropOffModel", Newtonsoft.Json.JsonConvert.SerializeObject(_lockerDropOff));
            Activity.SetResult(Result.Ok, returnIntent);
            Activity.Finish();
        }

        /// <summary>
        /// The bottom padding reserves the address bar's height plus a margin, so map controls and
        /// camera centring stay clear of it.
        /// </summary>
        public void OnMapReady(GoogleMap googleMap)
        {
            _googleMap = googleMap;

            //google map options
            var paddingBottom = rlAddress.Height + Resources.GetDimensionPixelSize(Resource.Dimension.lockerdrop_map_bottom);
            _googleMap.SetPadding(0, 0, 0, paddingBottom);

            if (IsAccessMyLocation)
            {
                _googleMap.MyLocationEnabled = true;
            }
            // The only listener wired to MyLocationChange, forwarding to OnMyLocationChange.
            _googleMap.MyLocationChange += (object sender, GoogleMap.MyLocationChangeEventArgs e) =>
            {
                OnMyLocationChange(e.Location);
            };
            // A pin tap looks up the bank in the active list by marker id; pins of the other tab
            // or the user pin find nothing and are ignored. The tapped bank is put first, the
            // camera zooms to it, OnItemClick applies selection and colours, and then the adapter
            // gets this handler's reordered list.
            _googleMap.MarkerClick += (s, a) =>
            {
                var banks = pageType == NearbyPage ? _nearBanks : _favoriteBanks;
                var marker = banks.Where(b => b.Marker?.Id == a.Marker.Id).FirstOrDefault();
                if (marker == null) return;

                banks.Remove(marker);

                banks = banks.OrderBy(i => i.Name).OrderBy(i => i.Distance ?? double.MaxValue).ToList();
                banks.Insert(0, marker);

                _googleMap.AnimateCamera(CameraUpdateFactory.NewLatLngZoom(marker.Marker.Position, 15));

                OnItemClick(marker);

                if (pageType == NearbyPage)
                {
                    nearbyAdapter.Update(banks);
                }
                else
                {
                    favoriteAdapter.Update(banks);
                }
            };

            // The camera starts at the store; MapUserLocation then animates to the user pin if a
            // location is already known.
            if (DefaultStoreLocation != null)
                _googleMap.MoveCamera(CameraUpdateFactory.NewLatLngZoom(DefaultStoreLocation, 15));
            MapUserLocation();
            UpdateMapHeight();
        }

        public void OnMyLocationChange(global::Android.Locations.Location location)
        {
        }

        /// <summary>
        /// The location callback writes into a local variable, read once UpdateUserLocation
        /// finishes. A missing or empty location shows the location-unavailable alert instead of a
        /// search.
        /// </summary>
        private async System.Threading.Tasks.Task ReloadData()
        {
            GeoLocation location = null;
            await UpdateUserLocation(current => location = current);

            _userLocation = location;

            if (GeoLocation.IsNullOrEmpty(location))
            {
                ShowAlertPermissionDenied();
            }
            else
            {
                await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
                {
                    MapUserLocation();
                    await LoadNearbyLockers();
                }, null);
            }
        }

        /// <summary>
        /// Fills the second tab from the "Recent" request, ordered by distance. The nearest entry
        /// becomes the default selection only if no bank has been chosen yet.
        /// </summary>
        private async System.Threading.Tasks.Task LoadRecentLockers()
        {
            var arguments = new GetLockerBanksParams
            {
                RequestType = LockerBanksRequestType.Recent.ToString()
            };

            await GetLockerBanks(arguments, entries =>
            {
                var result = entries ?? new List<LockerBankEntry>();
                _favoriteBanks = result.OrderBy(e => e.Distance).Select(e => LockerDropItem.Create(e)).ToList();
                _lockerDropOff.RecentLockerBanks = result.ToArray();
                if (_lockerDropOff.LockerBankId == Guid.Empty)
                {                    
                    var selected = _favoriteBanks.FirstOrDefault();  
                    if( selected != null)
                    {
                        selected.Selected = true;
                        _lockerDropOff.LockerBankId = selected.Entry.ID;
                    }
                }

                favoriteAdapter.Update(_favoriteBanks);
                if (pageType == FavoritePage)
                    UpdateMapHeight();
            });
        }

        /// <summary>
        /// Searches around _userLocation, using 0,0 when none is set. The radius setting is in
        /// miles and is converted to meters for the request.
        /// </summary>
        private async System.Threading.Tasks.Task LoadNearbyLockers()
        {
            var arguments = new GetLockerBanksParams
            {
                RequestType = LockerBanksRequestType.Nearby.ToString(),
                Latitude = _userLocation?.Latitude ?? 0,
                Longitude = _userLocation?.Longitude ?? 0,
                MaximumDistance = FormatHelper.MilesToMeters(Settings.Views.LockerDropOff.LockerBanksSelectionRadiusInMiles.Value)
            };

            await GetLockerBanks(arguments, entries =>
            {
                var result = entries ?? new List<LockerBankEntry>();
                // Replaces the list wholesale with items built from the new entries.
                _nearBanks = result.OrderBy(e => e.Distance).Select(e => LockerDropItem.Create(e)).ToList();
                _lockerDropOff.NearbyLockerBanks = result.ToArray();
                // As with recent banks, the first entry is picked only when nothing was chosen
                // before.
                if (_lockerDropOff.LockerBankId == Guid.Empty)
                {
                    var selected = _nearBanks.FirstOrDefault();
                    if (selected != null)
                    {
                        selected.Selected = true;
                        _lockerDropOff.LockerBankId = selected.Entry.ID;
                    }
                }

                nearbyAdapter.Update(_nearBanks);
                if (pageType == NearbyPage)
                    UpdateMapHeight();
                if (!result.Any())
                {
                    // The empty-result alert is skipped when the fragment is not visible.
                    if (!IsVisible) return;
                    DialogHelper.ShowAlertDialog(Settings.Views.LockerDropOff.LockersBanksNotFoundMessage.Value, Activity);
                }
            });
        }

        /// <summary>
        /// Each item gets one marker, created on first call and updated afterwards, with a pin
        /// colour that follows Selected. Items without a location are skipped and never get a
        /// marker, which is why callers check Marker for null. The tinted pin bitmaps are built on
        /// every call.
        /// </summary>
        private void MapLockerBanks(List<LockerDropItem> banks, bool showMarkers)
        {
            if (_googleMap == null) return;

            var _lockerPinSelectedImage = Settings.Views.LockerDropOff.LockerBankPinIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color());
            var _lockerPinUnselectedImage = Settings.Views.LockerDropOff.LockerBankPinIcon.BitmapWithTint(Settings.Views.General.SecondaryColor.Color());

            banks.ForEach(l =>
            {
                if (l.Location == null) return;

                if (l.Marker == null)
                {
                    l.Marker = _googleMap.AddMarker(new MarkerOptions().SetTitle(l.Name).SetPosition(new LatLng(l.Location.Latitude, l.Location.Longitude)).SetIcon(BitmapDescriptorFactory.FromBitmap(l.Selected ? _lockerPinSelectedImage : _lockerPinUnselectedImage)));
                }
                else
                {
                    l.Marker.Position = new LatLng(l.Location.Latitude, l.Location.Longitude);
                    l.Marker.SetIcon(BitmapDescriptorFactory.FromBitmap(l.Selected ? _lockerPinSelectedImage : _lockerPinUnselectedImage));
                }

                // Markers are never removed here; the inactive tab's pins are only hidden.
                l.Marker.Visible = showMarkers;
            });            
        }

        /// <summary>
        /// Failures from the location service are turned into a null location, which ReloadData
        /// reports as unavailable.
        /// </summary>
        private async System.Threading.Tasks.Task UpdateUserLocation(Action<GeoLocation> handler)
        {
            await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
            {
                try
                {
                    await VELRENIAApp.Services.Location.GetCurrentLocation(location => handler(location));
                }
                catch (Exception)
                {
                    handler(null);
                }
            }, null);
        }

        /// <summary>
        /// Creates the user pin once and then only moves it; the camera then zooms to it.
        /// </summary>
        private void MapUserLocation()
        {
            if (_googleMap == null || _userLocation == null) return;

            if(userMarker == null)
            {
                var _userPinImage = Settings.Views.General.MapPin.BitmapWithTint(Settings.Views.General.PrimaryColor.Color());
                userMarker = _googleMap.AddMarker(new MarkerOptions().SetPosition(new LatLng(_userLocation.Latitude, _userLocation.Longitude)).SetIcon(BitmapDescriptorFactory.FromBitmap(_userPinImage)));
            }
            else
            {
                userMarker.Position = new LatLng(_userLocation.Latitude, _userLocation.Longitude);
            }
            _googleMap.AnimateCamera(CameraUpdateFactory.NewLatLngZoom(userMarker.Position, 15));
        }

        /// <summary>
        /// Always bypasses the cache. A null service result is replaced with an empty list, so the
        /// handlers receive a list.
        /// </summary>
        private async System.Threading.Tasks.Task GetLockerBanks(GetLockerBanksParams args, Action<List<LockerBankEntry>> handler)
        {
            await VELRENIAApp.Services.Locker.GetLockerBanks(args, result =>
            {
                var entries = result ?? new List<LockerBankEntry>();
                handler(entries);
            }, CachePolicy.NoCache);
        }
    }
}
