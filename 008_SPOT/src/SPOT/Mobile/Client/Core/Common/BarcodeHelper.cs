/*
 * Compares and cleans barcode text. Compare trims both inputs, Normalize drops hyphens and spaces
 * and lowercases, and an ordinal comparison decides. IsEqual is Compare returning 0, so null, ""
 * and "- -" are all equal.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Text.RegularExpressions;

namespace SPOT.Mobile.Client.Core.Common
{
    public static class BarcodeHelper
    {

        public static bool IsEqual(String barcode1, String barcode2)
        {
            return (BarcodeHelper.Compare(barcode1, barcode2) == 0);
        }

        public static Int32 Compare(String barcode1, String barcode2)
        {
            String b1 = BarcodeHelper.Normalize(barcode1?.Trim());
            String b2 = BarcodeHelper.Normalize(barcode2?.Trim());
            return String.CompareOrdinal(b1, b2);
        }

        public static String Normalize(String barcode)
        {
            StringBuilder barcodeBuilder = new StringBuilder(barcode ?? String.Empty);
            barcodeBuilder.Replace("-", String.Empty);
            barcodeBuilder.Replace(" ", String.Empty);
            return barcodeBuilder.ToString().ToLower();
        }

        public static String Trim(String barcode)
        {
            String newBarcode = barcode?.Trim() ?? String.Empty;
            // A leading ".." is dropped first, then a leading '.' removes five characters, so
            // "...abcdef" becomes ".abcdef" and then "ef". The length guards leave short strings
            // such as ".." untouched.
            if (newBarcode.IndexOf("..") == 0 && newBarcode.Length > 2) { newBarcode = newBarcode.Remove(0, 2); }
            if (newBarcode.IndexOf('.') == 0 && newBarcode.Length > 5) { newBarcode = newBarcode.Remove(0, 5); }
            return newBarcode;
        }

		public static bool IsLexicalKey(string barcode)
		{
			// Anchored only at the start, so "AB12xyz" matches and "A12" does not.
			return Regex.IsMatch(barcode, @"^[A-Za-z]{2}[0-9]+");
		}
	}
}
