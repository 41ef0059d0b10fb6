/*
 * Models for the stores list screen. IListRowItem is the shared base for list rows:
 * ListRowContainer is a group header that carries its own ListRowItem children, and ListRowItem is
 * a store row with display extras such as a title color, a pin bitmap and a callback. StoreEntry
 * is a plain store record. It is filled either field by field or from a store-list API item, and
 * it can later be given a distance from the user's position through SetMile.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.Graphics;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.UI.Stores.Helpers;

namespace SPOT.Mobile.Client.Android.UI.Stores.Model
{
	public class ListHeader
	{
		public string GroupName { get; set; }
	}

	/// <summary>
	/// Derives from Java.Lang.Object so instances can be passed into Java-side Android APIs;
	/// isHeader lets a consumer tell group rows from store rows without a type check.
	/// </summary>
	public abstract class IListRowItem : Java.Lang.Object
	{
		public abstract bool isHeader { get; }
	}

	public class ListRowContainer : IListRowItem
	{
		public override bool isHeader { get { return true; } }
		public int StoreGroupId { get; set; }
		public string StoreGroupName { get; set; }
        /// <summary>
        /// Starts as an empty list so a new group can be filled with Add without a null check.
        /// </summary>
        public List<ListRowItem> StoreEntries { get; set; } = new List<ListRowItem>();
    }

	public class ListRowItem : IListRowItem
	{
		public override bool isHeader { get { return false; } }
		public string CustomerStoreId { get; set; }
		public string Name { get; set; }
		public string Contact { get; set; }
		public string Address { get; set; }
		public string City { get; set; }
		public string State { get; set; }
		public string Zip { get; set; }
		public string Phone { get; set; }
		public string HoursAll { get; set; }
		public string HoursToday { get; set; }
		// Nearby attrs
		public double GeoLatitude { get; set; }
		public double GeoLongitude { get; set; }
		public double Mile { get; set; }
		public Color TitleColor { get; set; }
		public Bitmap MapPinImage { get; set; }
		/// <summary>
		/// Callback that takes the row and an int; the meaning of the int is decided by whoever
		/// invokes it.
		/// </summary>
		public Action<ListRowItem, int> Action { get; set; }
	}

    public class StoreEntry
    {
        public bool Primary { get; set; }
        public string CustomerStoreId { get; set; } = string.Empty;
        public string Name { get; set; } = string.Empty;
        public string Contact { get; set; } = string.Empty;
        public string Address { get; set; } = string.Empty;
        public string City { get; set; } = string.Empty;
        public string State { get; set; } = string.Empty;
        public string Zip { get; set; } = string.Empty;
        public string Phone { get; set; } = string.Empty;
        public string HoursAll { get; set; } = string.Empty;
        public string HoursToday { get; set; } = string.Empty;
        public double GeoLatitude { get; set; }
        public double GeoLongitude { get; set; }
        public double Mile { get; set; }
        public int Ordinal { get; set; }

        public StoreEntry()
        {
        }

        /// <summary>
        /// Copies each argument straight into its property; Mile is not a parameter and stays 0
        /// until SetMile sets it.
        /// </summary>
        public StoreEntry(
            bool primary, 
            string storeId, 
            string name, 
            string contact, 
            string address,
            string city,
            string state, 
            string zip,
            string phone,
            string hoursAll,
            string hoursToday,
            double latitude, 
            double longitude,
            int ordinal)
        {
            Primary = primary;
            CustomerStoreId = storeId;
            Name = name;
            Contact = contact;
            Address = address;
            City = city;
            State = state;
            Zip = zip;
            Phone = phone;
            HoursAll = hoursAll;
            HoursToday = hoursToday;
            GeoLatitude = latitude;
            GeoLongitude = longitude;
            Ordinal = ordinal;
        }

        /// <summary>
        /// Maps an API store item. Address fields and coordinates come from MapAddress and the
        /// phone from PhysicalAddress; when either object is missing, the fields become empty
        /// strings or 0 coordinates. Primary is not set here and stays false.
        /// </summary>
        public StoreEntry(Core.Services.SPOTAPI.Models.GetStoreListReturnObjectItem store, Core.UI.Stores.Helpers.StoresHelper storesHelper, string[] phoneMasks)
        {

            CustomerStoreId = store.StoreID.ToString();
            Name = store.StoreName;
            Contact = store.ContactName;
            Address = store.MapAddress?.Address1 ?? string.Empty;
            City = store.MapAddress?.City ?? string.Empty;
            State = store.MapAddress?.State ?? string.Empty;
            Zip = store.MapAddress?.Zip ?? string.Empty;
            // An absent phone becomes an empty string before MaskHelper formats it with the
            // supplied masks.
            Phone = MaskHelper.PhoneNumber(store.PhysicalAddress?.Phone ?? string.Empty, phoneMasks);
            HoursAll = store.HoursOfOperation;
            HoursToday = storesHelper.FormatTodaysHoursOfOperation(store.HoursOfOperation);
            GeoLatitude = (double)(store.MapAddress?.GeoLatitude ?? 0M);
            GeoLongitude = (double)(store.MapAddress?.GeoLongitude ?? 0M);
            Mile = 0;
            Ordinal = store.Ordinal;

            // A non-empty per-day hours list takes precedence: HoursToday was first built from the
            // HoursOfOperation text and is replaced here by the text formatted from the list.
            if (store.HoursOfOperationList != null && store.HoursOfOperationList.Any())
            {
                HoursToday = storesHelper.FormatHoursOfOperation(store.HoursOfOperationList);
            }
        }

        /// <summary>
        /// A latitude or longitude of exactly 0 counts as no location, so Mile keeps its previous
        /// value (0 for a new entry) and no distance is computed.
        /// </summary>
        public void SetMile(double userLat, double userLon)
        {
            // Compute distance if possible
            if (GeoLatitude != 0 && GeoLongitude != 0)
            {
                Mile = GeoLocationUtil.DistanceMilesHaversine(userLat, userLon, GeoLatitude, GeoLongitude);
            }
        }

        /// <summary>
        /// Builds a placeholder row with only a name and "-" for today's hours; while its
        /// coordinates stay 0, SetMile leaves Mile at 0.
        /// </summary>
        public static StoreEntry CreateEmptyStore(string name)
        {
            return new StoreEntry()
            {
                Name = name,
                HoursToday = "-",
                GeoLatitude = 0,
                GeoLongitude = 0,
            };
        }
    }
}
