using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// SPOT API GetStatesList object
	/// </summary>
	public class GetStatesListReturnObject : List<GetStatesListItemReturnObject>, ISPOTAPIReturnObject
	{
	}

	/// <summary>
	/// Item in SPOT API GetStatesList return object
	/// </summary>
	public class GetStatesListItemReturnObject
	{
		/// <summary>
		/// SPOT API GetStateList property
		/// </summary>
		public Guid NodeID { get; set; }

		/// <summary>
		/// Short name
		/// </summary>
		public string Key { get; set; }

		/// <summary>
		/// Long name
		/// </summary>
		public string Name { get; set; }
	}
}
