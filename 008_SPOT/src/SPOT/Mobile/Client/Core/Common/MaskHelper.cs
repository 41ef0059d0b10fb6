/*
 * Fits typed input into masks where '#' is a digit slot and '?' a letter slot; other characters
 * are copied literally, and "*" leaves input unchanged. Public helpers strip the input to digits,
 * or to letters and digits, and then call ApplyMask. The array overloads choose one mask first:
 * PhoneNumber takes the fewest fitting slots via GetPreferredMasks, and PostalCode takes the
 * longest formatted result via ResolveMask.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;

namespace SPOT.Mobile.Client.Core.Common
{
	public static class MaskHelper
	{

		/// <summary>
		/// Each input character may only fill the earliest unfilled placeholder; a character of the
		/// wrong kind is skipped rather than placed in a later slot. position marks the end of the
		/// last filled slot, and the mask is cut there, dropping unfilled slots and trailing
		/// literals. Example: "555" with "(###) ###-####" fills three slots and gives "(555", while
		/// "5551234567" gives "(555) 123-4567".
		/// </summary>
		private static string ApplyMask(string input, string mask)
		{
			if (String.IsNullOrEmpty(input))
			{
				return input;
			}

			if (String.IsNullOrEmpty(mask))
			{
				return input;
			}

			if (IsDoNothingMask(mask))
			{
				return input;
			}

			int position = 0;
			char[] formattedChars = mask.ToCharArray();
			foreach (char c in input)
			{
				int digitPlaceholder = Array.IndexOf(formattedChars, '#');
				int alphaPlaceholder = Array.IndexOf(formattedChars, '?');

				// When both kinds of slot remain, only the one further left stays eligible for
				// this character.
				if (digitPlaceholder != -1 && alphaPlaceholder != -1)
				{
					if (digitPlaceholder > alphaPlaceholder)
					{
						digitPlaceholder = -1;
					}
					else
					{
						alphaPlaceholder = -1;
					}
				}

				if (digitPlaceholder != -1 && Char.IsDigit(c))
				{
					formattedChars[digitPlaceholder] = c;
					position = digitPlaceholder + 1;
				}

				if (alphaPlaceholder != -1 && Char.IsLetter(c))
				{
					formattedChars[alphaPlaceholder] = c;
					position = alphaPlaceholder + 1;
				}
			}

			string formatted = new String(formattedChars);
			if (position < formatted.Length)
			{
				formatted = formatted.Substring(0, position);
			}
			return formatted;
		}

		public static string ResolveMask(string input, string[] masks)
		{
			Regex onlyAlphaNumeric = new Regex("[^a-zA-Z0-9]");
			string onlyChars = onlyAlphaNumeric.Replace((input ?? String.Empty), String.Empty);

			Regex maskCleaner = new Regex(@"[^\\*\\#\\?]");
			if (masks == null)
			{
				masks = new string[0];
			}
			// Maps each mask to its formatted result, and a repeated mask keeps a single entry.
			// The mask whose result is longest is returned, and no masks gives null.
			Dictionary<string, string> modified = new Dictionary<string, string>();
			foreach (string mask in masks)
			{
				string normalized = maskCleaner.Replace((mask ?? String.Empty), String.Empty);
				string result = ApplyMask(onlyChars, mask);
				modified[mask] = result;

			}
			// find the best match
			return modified.OrderByDescending((kv) => kv.Value?.Length ?? 0).Select((kv) => kv.Key).ToArray().FirstOrDefault();


		}

		public static bool IsNumericMask(string mask)
		{
			return MaskHelper.IsAllNumericMasks(new string[] { mask });
		}

		/// <summary>
		/// Characters other than '#', '?', '*' and backslash are removed, and every remaining one
		/// must be '#'. So "(###) ###" is numeric and "??#" is not. A mask of only literals, a null
		/// mask or an empty array counts as numeric.
		/// </summary>
		public static bool IsAllNumericMasks(this string[] masks)
		{
			Regex maskCleaner = new Regex(@"[^\\*\\#\\?]");
			masks = masks ?? new string[0];
			return masks.All((mask) => maskCleaner.Replace((mask ?? String.Empty), String.Empty).ToCharArray().All((c) => c.Equals('#')));
		}

		public static bool IsDoNothingMask(string mask)
		{
			return (mask == "*");
		}

		public static string[] GetPreferredMasks(string input, string[] masks)
		{
			Regex onlyAlphaNumeric = new Regex("[^a-zA-Z0-9]");
			var onlyChars = onlyAlphaNumeric.Replace((input ?? String.Empty), String.Empty);

			// order masks by length with the smallest possible mask is first
			var orderedMasks = (masks ?? new string[0]).OrderBy((m) => m.Count((c) => (c == '?' || c == '#'))).ThenBy((m) => m.Length).ToArray();

			// Masks are ordered by placeholder count, then total length, and only those with at
			// least as many slots as cleaned input characters are kept. Example: "12345-6789" has
			// nine characters, so "#####" is dropped and "#####-####" kept. When nothing fits, the
			// one mask with the most slots is returned, or an empty array.
			var preferredMasks = orderedMasks.Where((m) => m.Count((c) => (c == '?' || c == '#')) >= onlyChars.Length).ToArray();
			if (!preferredMasks.Any())
			{
				preferredMasks = (new string[] { orderedMasks.LastOrDefault() ?? String.Empty }).Where((m) => (!String.IsNullOrEmpty(m))).ToArray();
			}
			return preferredMasks;

		}

		public static string PhoneNumber(string input, string[] masks)
		{
			string preferredMask = GetPreferredMasks(input, masks).FirstOrDefault();
			return PhoneNumber(input, preferredMask);
		}

		public static string PhoneNumber(string input, string mask)
		{
			// A null mask counts as numeric, and ApplyMask then returns the bare digits. For masks
			// containing '?' the raw input is passed, because ApplyMask already skips characters
			// it cannot place.
			if (IsNumericMask(mask))
			{
				Regex onlyDigits = new Regex("[^0-9]");
				var onlyNumbers = onlyDigits.Replace((input ?? String.Empty), String.Empty);
				return ApplyMask(onlyNumbers, mask);
			}
			else
			{
				return ApplyMask(input, mask);
			}

		}

		public static string ExpireDate(string input, string mask)
		{
			Regex onlyDigits = new Regex("[^0-9]");
			var onlyNumbers = onlyDigits.Replace((input ?? String.Empty), String.Empty);
			// Example: "1 2 3 4" with "##/##" is reduced to "1234" and then formatted as "12/34".
			return ApplyMask(onlyNumbers, mask);
		}

		public static string CreditCard(string input, string mask)
		{
			Regex onlyDigits = new Regex("[^0-9]");
			var onlyNumbers = onlyDigits.Replace((input ?? String.Empty), String.Empty);
			return ApplyMask(onlyNumbers, mask);
		}

		public static string PostalCode(string input, string mask)
		{
			Regex onlyAlphaNumeric = new Regex("[^a-zA-Z0-9]");
			var onlyChars = onlyAlphaNumeric.Replace((input ?? String.Empty), String.Empty);
			return ApplyMask(onlyChars, mask);
		}

		public static string PostalCode(string input, string[] masks)
		{
			// Unlike the PhoneNumber array overload, this picks the mask whose applied result is
			// longest rather than the smallest fitting one.
			string preferredMask = ResolveMask(input, masks);
			return PostalCode(input, preferredMask);
		}
	}
}
