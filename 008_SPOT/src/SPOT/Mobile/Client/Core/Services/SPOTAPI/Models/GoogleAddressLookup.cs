namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// Arguments to the GoogleAddressLookupAutocomplete SPOT API command
	/// </summary>
	public class GoogleAddressLookupAutocompleteParams
	{
		/// <summary>
		/// The SPOT API GoogleAddressLookupAutocomplete service params Input property
		/// </summary>
		public string Input { get; set; }

		/// <summary>
		/// The SPOT API GoogleAddressLookupAutocomplete service params Country property
		/// </summary>
		public string Country { get; set; }
	}

	/// <summary>
	/// Arguments to the GoogleAddressLookupPlaceDetails SPOT API command
	/// </summary>
	public class GoogleAddressLookupPlaceDetailsParams
	{
		/// <summary>
		/// The SPOT API GoogleAddressLookupPlaceDetails service params PlaceID property
		/// </summary>
		public string PlaceID { get; set; }

		/// <summary>
		/// The SPOT API GoogleAddressLookupPlaceDetails service params Country property
		/// </summary>
		public string Country { get; set; }
	}
}
