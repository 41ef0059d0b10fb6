using System;
using System.Collections.Generic;
using System.Linq;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// SPOT API GetStoreList return object
	/// </summary>
	public class GetStoreListReturnObject : List<GetStoreListReturnObjectItem>, ISPOTAPIReturnObject
	{
	}

	/// <summary>
	/// Item in SPOT API GetStoreList returned list
	/// </summary>
	public class GetStoreListReturnObjectItem
	{
		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public int Ordinal { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string Mnemonic { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public Guid StoreID { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string StoreName { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string ContactEmailAddress { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string ContactName { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string HoursOfOperation { get; set; }

		/// <summary>
		/// Store Hours in a more detailed format after our modifications.
		/// </summary>
		public List<StoreHours> HoursOfOperationList { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string Website { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public GetStoreListReturnObjectItemAddress PhysicalAddress { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public GetStoreListReturnObjectItemAddress MapAddress { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public bool HasRoutes { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public bool HasCustomerRoutes { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public bool HasBusinessRoutes { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public bool WebExcludeFromLists { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public object CustomFields { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string AppIdentity { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public HolidaySchedule HolidaySchedule { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string DistanceFromOrigin { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string FranchiseStoreListInfo{ get; set; }
	}

	/// <summary>
	/// Address model for returned store list
	/// </summary>
	public class GetStoreListReturnObjectItemAddress
	{
		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string Address1 { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string Address2 { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string City { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string Fax { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public decimal GeoLatitude { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public decimal GeoLongitude { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string Phone { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string State { get; set; }

		/// <summary>
		/// SPOT API GetStoreList property
		/// </summary>
		public string Zip { get; set; }
	}

	/// <summary>
	/// Days in the store we'll be open
	/// </summary>
	public class StoreHours
	{
		/// <summary>
		/// The day
		/// </summary>
		public string Day { get; set; }

		/// <summary>
		/// If we'll be open
		/// </summary>
		public bool IsOpen { get; set; }

		/// <summary>
		/// At what time the store will be opened
		/// </summary>
		public string OpeningTime { get; set; }

		/// <summary>
		/// At what time the store will be closed
		/// </summary>
		public string ClosingTime { get; set; }
	}

	/// <summary>
	/// Days in the year so the store is closed.
	/// </summary>
	public class HolidaySchedule
	{
		public List<HolidayScheduleEntry> Entries { get; set; }

		public bool IsHoliday(DateTime evalDate)
		{
			return Entries?.Any(e => e.IsHoliday(evalDate)) ?? false;
		}

		public HolidayScheduleEntry GetHoliday(DateTime evalDate)
		{
			return Entries?.FirstOrDefault(e => e.IsHoliday(evalDate));
		}
	}

	/// <summary>
	/// Entry for a holiday in the year
	/// </summary>
	public class HolidayScheduleEntry
	{
		/// <summary>
		/// Holiday name
		/// </summary>
		public string Name { get; set; }

		/// <summary>
		/// Holiday start date
		/// </summary>
		public DateTime StartDate { get; set; }

		/// <summary>
		/// Holiday end date
		/// </summary>
		public DateTime EndDate { get; set; }

		/// <summary>
		/// Disable production during holiday
		/// </summary>
		public bool DisableProduction { get; set; }

		/// <summary>
		/// Check if the day is a holiday
		/// </summary>
		/// <param name="evalDate"></param>
		/// <returns></returns>
		public bool IsHoliday(DateTime evalDate)
		{
			return evalDate.Date >= this.StartDate.Date && evalDate.Date <= this.EndDate.Date;
		}
	}
}
