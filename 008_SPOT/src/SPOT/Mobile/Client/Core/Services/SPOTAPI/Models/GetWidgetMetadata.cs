using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// Args to GetWidgetMetadata
	/// </summary>
	public class GetWidgetMetadataArgs 
	{
		public LoginArgs Login { get; set; }

		public GetInvoiceListArgs Params { get; set; }
	}

	/// <summary>
	/// SPOT API GetWidgetMetadata return object
	/// </summary>
	public class GetWidgetMetadataReturnObject
	{
		public string Message { get; set; }

		public List<Guid> StoreIDs { get; set; }

		public LoginReturnObject LoginResult { get; set; }
	}
}
