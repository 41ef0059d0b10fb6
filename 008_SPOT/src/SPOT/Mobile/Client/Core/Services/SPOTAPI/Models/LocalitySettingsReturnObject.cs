/*
 * Holds one locality's naming, language, date, time, currency and mask settings as plain
 * properties, with no logic.
 */
using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
	/// <summary>
	/// SPOT API locality settings return object
	/// </summary>
	public class LocalitySettingsReturnObject
	{
		public Guid LocalityID { get; set; }

		public string LocalityNameLong { get; set; }

		public string LocalityNameShort { get; set; }

		public string Language { get; set; }

		public string Level2Name { get; set; }

		public string LongDateFormat { get; set; }

		/// <summary>
		/// Starts as an empty list, so a new instance never begins with a null mask list;
		/// PostalCodeMask does the same.
		/// </summary>
		public List<string> PhoneMask { get; set; } = new List<string>();

		public string PostalCodeName { get; set; }

		public List<string> PostalCodeMask { get; set; } = new List<string>();

		public string ShortDateFormat { get; set; }

		public string TimeFormat { get; set; }

		public string WeekdayFormat { get; set; }

		public string CurrencyNameSingular { get; set; }

		public string CurrencyNamePlural { get; set; }

		public string CurrencySymbol { get; set; }

		/// <summary>
		/// The digit count is a string, not a number, so it must be parsed before use.
		/// </summary>
		public string DigitsAfterDecimal { get; set; }

		public string DigitGroupingSymbol { get; set; }

		public string CityLineSequence { get; set; }
	}
}
