/*
 * Shows the store list beside a map and lets the user pick a store, reporting it through
 * selectStoreCallback when that is set and otherwise as the hosting activity's result. OnCreate
 * checks and requests location permission, and OnCreateView wires the list and, on the first
 * layout pass, sizes the map container and adds the map fragment. OnViewCreated posts LoadStores,
 * which fetches the stores, builds the rows with InitializeAdapter and calls MapStores. OnMapReady
 * also calls MapStores, which places markers once the map, the rows and the sizing are all ready,
 * so whichever of the two finishes last draws the pins. Location updates rebuild the rows with
 * fresh distances, and the row buttons are dispatched by ButtonClicked.
 */
using System;
using Android.App;
using Android.Locations;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;
using Android.Runtime;
using Android.Gms.Maps;
using Android.Gms.Maps.Model;
using Android.Graphics;
using Android.Content.PM;
using Android.Support.V4.Content;
using Android.Support.V4.App;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System.Collections.Generic;
using System.Linq;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Stores.Adapter;
using SPOT.Mobile.Client.Android.UI.Stores.Model;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

using SPOT.Mobile.Client.Core.UI.MapView;
using SPOT.Mobile.Client.Core.UI.Stores.Helpers;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.UI.Stores
{
	using Android = global::Android;

	public class SelectStoresFragment : FragmentWithContextProperty, IOnMapReadyCallback, GoogleMap.IOnMyLocationChangeListener
	{
		/// <summary>
		/// -1 means no selection yet, which lets InitializeAdapter take the initial pick from the
		/// intent's "StoreIdExt".
		/// </summary>
		int selectedItemPosition = -1;
		private OrderService _orderService;
		private List<ListRowItem> _stores = null;
		public GetStoreListReturnObject StoreList = null;
		private View _v;
		private View mapContainer;
		private GoogleMap _googleMap = null;
		/// <summary>
		/// Set once markers are placed; it stops MapStores from running again and gates the camera
		/// jump on item click.
		/// </summary>
		private bool _mapStores = false;
		/// <summary>
		/// Set on the first global layout so the sizing and fragment setup run only once.
		/// </summary>
		private bool _mapSized = false;
		/// <summary>
		/// Kept so MapStores can fit the camera around every placed pin.
		/// </summary>
		private List<MarkerOptions> _markers = new List<MarkerOptions>();

		/// <summary>
		/// When set, a selection is passed here as the store id instead of being returned as the
		/// activity result.
		/// </summary>
		public Action<string> selectStoreCallback { get; set; }

		/// <summary>
		/// True sorts rows by distance (Mile); false sorts them by the store's Ordinal.
		/// </summary>
		public bool SortStores { get; set; }

		private StoresHelper _storesHelper;
		private global::Android.Locations.Location currentLocation;
		private SelectStoresAdapter storesAdapter;
		private bool IsAccessMyLocation;
		private CustomerService _customerService;

		public override void OnCreate(Bundle savedInstanceState)
		{
			base.OnCreate(savedInstanceState);
			_storesHelper = new StoresHelper();
			_orderService = VELRENIAApp.Services.Order;
			_customerService = VELRENIAApp.Services.Customer;
			// Location counts as available only when both fine and coarse permission are already
			// granted.
			IsAccessMyLocation = (int)ContextCompat.CheckSelfPermission(Activity, Android.Manifest.Permission.AccessFineLocation) == (int)Permission.Granted &&
					  ContextCompat.CheckSelfPermission(Activity, Android.Manifest.Permission.AccessCoarseLocation) == Permission.Granted;
			// Request code 1 is the one matched in OnRequestPermissionsResult. The request is made
			// even when both permissions are already held.
			ActivityCompat.RequestPermissions(Activity, new string[] {
				Android.Manifest.Permission.AccessFineLocation,
				Android.Manifest.Permission.AccessCoarseLocation
		}, 1);
		}

		public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
		{
			base.OnCreateView(inflater, container, savedInstanceState);

			_v = inflater.Inflate(Resource.Layout.select_store, container, false);
			ListView listView = _v.FindViewById<ListView>(Resource.Id.ListView);
			listView.AddFooterView(new View(Context));
			storesAdapter = new SelectStoresAdapter(Context, new List<ListRowItem>());
			// The fragment and the adapter each keep the selected index, so both are updated
			// before the row is redrawn.
			storesAdapter.SelectAction += new Action<int>((postion) => {
				selectedItemPosition = postion;
				storesAdapter.selectedItemPosition = postion;
				storesAdapter.NotifyDataSetChanged();
				var store = GetSelectedStore();
				if (selectStoreCallback != null)
				{
					selectStoreCallback(store.CustomerStoreId);
				}
				else
				{
					Intent resultIntent = new Intent();
					var storeModel = new SelectStoresActivity.SelectedStoreModel
					{
						StoreId = Guid.Parse(store.CustomerStoreId),
						StoreName = store.Name
					};
					// The selection is returned as JSON under the "StoreExt" extra.
					resultIntent.PutExtra("StoreExt", Newtonsoft.Json.JsonConvert.SerializeObject(storeModel));
					Activity.SetResult(Result.Ok, resultIntent);
				}
			});
			listView.SetAdapter(storesAdapter);

			listView.ItemClick += (object sender, AdapterView.ItemClickEventArgs args) =>
			{
				var store = _stores[args.Position];
				// Only Jump to the map if we are showing the stores (and therefore loaded the map)
				if (_mapStores)
				{
					// A 0,0 coordinate pair is treated as "no location", so those rows do not move
					// the camera.
					if (store.GeoLatitude != 0 || store.GeoLongitude != 0)
					{
						var location = new LatLng(store.GeoLatitude, store.GeoLongitude);
						// Zoom 13 matches the zoom MapStores uses when only one pin exists.
						_googleMap.AnimateCamera(CameraUpdateFactory.NewLatLngZoom(location, Convert.ToSingle(13)));
					}
				}
			};

			mapContainer = _v.FindViewById(Resource.Id.mapContainer);
			// Determining the size of the mapContainer is tricky since it's very dependent on the other objects in the view.  So, 
			// we wait for layout to pass and then we determine its size based upon its width.  Then, since the ListView and Map fill the rest of the
			// of the parent container we don't need to do anything look the size of those items.  
			if (mapContainer.ViewTreeObserver.IsAlive)
			{
				mapContainer.ViewTreeObserver.GlobalLayout += (object sender, EventArgs args) =>
				{
					// GlobalLayout fires on every layout pass, so this flag limits the work to the
					// first one.
					if (!_mapSized)
					{
						// The height is computed from the fragment's view width. A non-positive
						// result leaves the layout's own height in place.
						int mapSize = (int)MapViewAssist.GetMapHeightAsAFunctionOfWidth(View.Width);
						if (mapSize > 0)
						{
							mapContainer.LayoutParameters.Height = mapSize;
						}
						_mapSized = true;
						// Looking the fragment up by its "map" tag reuses one that already exists
						// instead of adding a second.
						MapFragment mapFrag = FragmentManager.FindFragmentByTag("map") as MapFragment;
						if (mapFrag == null)
						{
							GoogleMapOptions mapOptions = new GoogleMapOptions()
								.InvokeMapType((int)GoogleMap.MapTypeTerrain)
								.InvokeZoomControlsEnabled(false)
								.InvokeCompassEnabled(true);

							Android.App.FragmentTransaction fragTx = FragmentManager.BeginTransaction();
							mapFrag = MapFragment.NewInstance(mapOptions);
							fragTx.Add(Resource.Id.map, mapFrag, "map");
							fragTx.Commit();
						}
						// Without permission the map is not requested here;
						// OnRequestPermissionsResult requests it after a grant.
						if (IsAccessMyLocation)
						{
							mapFrag.GetMapAsync(this);
						}
					}
				};
			}

			return _v;
		}

		public override void OnRequestPermissionsResult(int requestCode, string[] permissions, [GeneratedEnum] Permission[] grantResults)
		{
			if (requestCode == 1)
			{
				// Only the first result is checked, which is fine location because it was
				// requested first.
				if (grantResults.Length > 0 && grantResults[0] == Permission.Granted)
				{
					IsAccessMyLocation = true;
					// If the map is already ready, the my-location layer can be switched on
					// directly.
					if (_googleMap != null)
					{
						_googleMap.MyLocationEnabled = true;
					}
					MapFragment mapFrag = FragmentManager.FindFragmentByTag("map") as MapFragment;
					if (mapFrag != null)
					{
						// A repeat OnMapReady does not duplicate pins because MapStores returns
						// early once _mapStores is set.
						mapFrag.GetMapAsync(this);
					}
				}
				else
				{
					IsAccessMyLocation = false;
					Toast.MakeText(this.Activity, "Permission denied", ToastLength.Short).Show();
				}
				return;
			}
		}

		public void SetSelectedStore(string storeId)
		{
			if (_stores == null)
			{
				return;
			}
			// This is a linear scan, so with duplicate ids the last match wins. An unknown id
			// leaves the current selection untouched.
			int count = 0;
			_stores.ForEach((ListRowItem s) => 
			{
				if (s.CustomerStoreId == storeId)
				{
					selectedItemPosition = count;
					storesAdapter.selectedItemPosition = selectedItemPosition;
					storesAdapter.NotifyDataSetChanged();
				}
				count++;
			});
		}

		public override void OnViewCreated(View view, Bundle savedInstanceState)
		{
			base.OnViewCreated(view, savedInstanceState);
			// Post defers loading to the view's message queue, so it runs after the current UI
			// work finishes.
			view.Post(() =>
			{
				LoadStores();
			});
		}

		public void OnMapReady(GoogleMap googleMap)
		{
			_googleMap = googleMap;
			// Enabling the my-location layer needs permission, and OnMapReady is only requested
			// once permission is held.
			_googleMap.MyLocationEnabled = true;
			_googleMap.SetOnMyLocationChangeListener(this);
			MapStores();
		}

		/// <summary>
		/// Each location fix rebuilds every row, so distances and the distance sort stay current.
		/// </summary>
		public void OnMyLocationChange(Location location)
		{
			currentLocation = location;
			InitializeAdapter();
		}

		public ListRowItem GetSelectedStore()
		{
			return storesAdapter?.getSelectedStore();
		}

		private async void LoadStores()
		{
			// Get Stores here
			await RequestWrapper.ExecuteRequest(Activity, async (helper) =>
			{
				try
				{
					await _orderService.GetStores(stores =>
					{
						StoreList = stores;
						helper.HideProgressBarHolder();
						// When the fragment is not visible, rows and pins are not built here. A
						// later location change or OnMapReady can still build them.
						if (IsVisible)
						{
							InitializeAdapter();
							MapStores();
						}
						storesAdapter.selectedItemPosition = selectedItemPosition;
					});
				}
				catch (SPOTAPILoginException ex)
				{
					LogoutHandler.PerformLogout(Activity, ex);
				}
			});
		}

		private void InitializeAdapter()
		{
			// Collects the non-empty phone mask values from settings, or an empty array when there
			// are none.
			var masks = AndroidApp.Settings.System.Locality.PhoneMasks.Items?.Where(i => !string.IsNullOrEmpty(i.Mask.Value))?.Select(i => i.Mask.Value)?.ToArray() ?? new string[] { };
			var customerStoreId = VELRENIAApp.Services.Customer.GetCustomerStoreID();

			List<StoreEntry> stores = new List<StoreEntry>();
			if (StoreList != null && StoreList.Count > 0)
			{
				foreach (var s in StoreList)
				{
					// Stores flagged to be excluded from lists are still shown if the store is the
					// customer's own.
					if (s.StoreID == customerStoreId || !s.WebExcludeFromLists)
					{
						StoreEntry entry = new StoreEntry(s, _storesHelper, masks);
						if (currentLocation != null)
						{
							// Distance is set only after a location fix arrives; until then Mile
							// keeps its default.
							entry.SetMile(currentLocation.Latitude, currentLocation.Longitude);
						}
						stores.Add(entry);
					}
				}
			}
			else
			{
				// With no stores, a single placeholder row carries the "no stores" caption.
				stores.Add(StoreEntry.CreateEmptyStore(Settings.Views.Stores.NoStoresCaption.Value));
			}

			// SortStores is read on every comparison, so each rebuild uses the current sort mode.
			stores.Sort((entry, storeEntry) =>
			{
				if (SortStores)
				{
					return entry.Mile.CompareTo(storeEntry.Mile);
				}
				return entry.Ordinal.CompareTo(storeEntry.Ordinal);
			});
			_stores = stores.Select(s => MapToListRowItem(s)).ToList();

			// The intent's store id is used only while nothing is selected; if several rows match,
			// the last one is chosen.
			if (selectedItemPosition == -1)
			{
				var position = 0;
				_stores.ForEach((s) => {
					if (s.CustomerStoreId == Activity.Intent.GetStringExtra("StoreIdExt"))
					{
						selectedItemPosition = position;
					}
					position++;
				});
			}
			storesAdapter.Update(_stores != null ? _stores : new List<ListRowItem>());
		}

		private void ShowDirections(ListRowItem store)
		{
			String uri;
			// An address-based route needs address, city and zip. Otherwise the destination is the
			// raw coordinates, e.g. daddr=40.5,-73.2.
			if (!string.IsNullOrEmpty(store.Address) && !string.IsNullOrEmpty(store.City) && !string.IsNullOrEmpty(store.Zip))
			{
				uri = "http://maps.google.com/?daddr=" + store.Address + "+" + store.City + "+" + store.Zip + "&saddr=Current%20Location";
			}
			else
			{
				uri = string.Format("http://maps.google.com/?daddr={0},{1}&saddr=Current%20Location", store.GeoLatitude, store.GeoLongitude);
			}
			Android.Net.Uri geoLocation = Android.Net.Uri.Parse(uri);
			Intent mapIntent = new Intent(Intent.ActionView, geoLocation);
			StartActivity(mapIntent);
		}

		/// <summary>
		/// Virtual so a subclass can change how a store becomes a row. Every row gets the same
		/// button handler from ButtonClicked.
		/// </summary>
		protected virtual ListRowItem MapToListRowItem(StoreEntry store)
		{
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
				Mile = store.Mile,
				TitleColor = Settings.Views.General.TableAppearance.TableEntryTextColor1.Color(),
				MapPinImage = Settings.Views.General.DoneIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor1.Color()),
				Action = ButtonClicked()
			};
		}

		/// <summary>
		/// Returns true when the store has usable coordinates. When both latitude and longitude are
		/// 0, it geocodes address plus zip and writes the result back into the row. It returns
		/// false for the "No Stores" row, a missing address or zip, no match, or an error.
		/// </summary>
		private async Task<Boolean> GeocodeStore(ListRowItem store)
		{
			if (store.Name != "No Stores")
			{
				if (store.GeoLatitude == 0 && store.GeoLongitude == 0)
				{
					if (!string.IsNullOrEmpty(store.Address) && !string.IsNullOrEmpty(store.Zip))
					{
						try
						{
							Geocoder geoCoder = new Geocoder(Context, Context.Resources.Configuration.Locale);
							// Only the best single match is requested.
							IList<Android.Locations.Address> results = await geoCoder.GetFromLocationNameAsync(store.Address + "," + store.Zip, 1);
							if (results.Count > 0)
							{
								store.GeoLatitude = results[0].Latitude;
								store.GeoLongitude = results[0].Longitude;
								return true;
							}
						}
						catch (System.Exception error)
						{
							string text = error.Message;
						}
					}
				}
				else
				{
					return true;
				}

			}
			return false;
		}

		private async void MapStores()
		{
			// Runs only when the map, the rows and the sizing are all in place and no pins have
			// been drawn yet.
			if (_googleMap != null && _stores != null && _mapSized && !_mapStores)
			{
				// The flag is set before the first await, so a second call arriving during
				// geocoding returns early.
				_mapStores = true;

				foreach (var store in _stores)
				{
					// Stores are geocoded one at a time, and each pin is added as soon as its
					// coordinates are known.
					if (await GeocodeStore(store))
					{
						LatLng location = new LatLng(store.GeoLatitude, store.GeoLongitude);

						var markerPin = new MarkerOptions();
						markerPin.SetTitle(store.Name);
						markerPin.SetPosition(location);
						markerPin.SetIcon(BitmapDescriptorFactory.FromBitmap(store.MapPinImage));
						_googleMap.AddMarker(markerPin);

						_markers.Add(markerPin);
					}
				}

				if (_markers.Count > 0)
				{
					// Several pins are fitted inside bounds with 50 px padding; a single pin is
					// centred at zoom 13.
					if (_markers.Count > 1)
					{
						var builder = new LatLngBounds.Builder();
						foreach (MarkerOptions m in _markers)
						{
							builder.Include(m.Position);
						}
						LatLngBounds bounds = builder.Build();
						
						_googleMap.MoveCamera(
							CameraUpdateFactory.NewLatLngBounds(bounds, 50));
					}
					else
					{
						_googleMap.MoveCamera(
							CameraUpdateFactory.NewLatLngZoom(_markers[0].Position, Convert.ToSingle(13)));
					}
				}
			}
		}


		private void MakeThePhoneCall(string phoneNumber)
		{
			Android.Net.Uri number = Android.Net.Uri.Parse("tel:" + phoneNumber);
			// ActionDial opens the dialer with the number filled in; the user still has to start
			// the call.
			Intent callIntent = new Intent(Intent.ActionDial, number);
			StartActivity(callIntent);
		}

		/// <summary>
		/// The button id selects the action: 0 does nothing, 1 shows hours, 2 offers a call and 3
		/// offers directions.
		/// </summary>
		private Action<ListRowItem, int> ButtonClicked()
		{
			return (item, id) =>
			{
				switch (id)
				{
					case 0:
						break;
					case 1:

						List<StoreHours> hoursOfOperationList = null;
						List<HolidayScheduleEntry> holidayScheduleEntries = null;

						if (StoreList != null && StoreList.Count > 0)
						{
							foreach (var s in StoreList)
							{
								// The first store whose id matches the row supplies the hours and
								// holiday entries.
								if (s.StoreID.Equals(item.CustomerStoreId))
								{
									hoursOfOperationList = s.HoursOfOperationList;
									holidayScheduleEntries = s.HolidaySchedule.Entries;
									break;
								}
							}
						}

						// The structured hours dialog is used when hour entries exist; otherwise
						// the row's HoursAll text is shown.
						if (hoursOfOperationList != null && hoursOfOperationList.Count != 0)
						{
							var dialog = StoresHoursDialog.CreateDialog(hoursOfOperationList, holidayScheduleEntries, Context, Settings.Views.Stores.TableEntryHoursButtonCaption.Value, positivebuttonArgs: new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, new EventHandler<Dialog>((o, shownDialog) => shownDialog.Dismiss())));
							dialog.Show();
						}
						else
						{
							var hours = item.HoursAll.Trim();
							DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
							{
								Title = Settings.Views.Stores.TableEntryHoursButtonCaption.Value,
								Text = hours,
								TextGravity = GravityFlags.Left,
								ActiveButton = new DialogHelper.DialogHelperButtonArgs(null, new EventHandler<Dialog>((o, dialog) => dialog.Dismiss()))
							}, this.Activity);
						}
						break;
					case 2:
						// If nothing is left after NumericOnly, no call dialog appears.
						var formattedNumber = item.Phone.NumericOnly();
						if (!string.IsNullOrEmpty(formattedNumber))
						{
							DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
							{
								Title = Settings.Views.Stores.CallStorePopupTitle.Value,
								Text = string.Format(Settings.Views.Stores.CallStorePopupCaption.Value, item.Name),
								ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, new EventHandler<Dialog>((btnOk, dialog) =>
								{
									MakeThePhoneCall(formattedNumber);
									dialog.Dismiss();
								})),
								NegativeButton = DialogHelper.DialogHelperButtonArgs.CreateCancelButton()
							}, Context);
						}
						break;
					case 3:
						// Directions open only after the user confirms in this dialog.
						DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
						{
							Title = Settings.Views.Stores.DirectionsPopupTitle.Value,
							Text = string.Format(Settings.Views.Stores.DirectionsPopupCaption.Value, item.Name),
							ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, new EventHandler<Dialog>((btnOk, dialog) =>
							{
								ShowDirections(item);
								dialog.Dismiss();
							})),
							NegativeButton = DialogHelper.DialogHelperButtonArgs.CreateCancelButton()
						}, Context);

						break;
				}
			};
		}
	}
}
