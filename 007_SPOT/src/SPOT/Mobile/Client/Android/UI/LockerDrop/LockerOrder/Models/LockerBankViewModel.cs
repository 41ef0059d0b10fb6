/*
 * Prepares locker bank data for display. LockerBankAnotation holds the id, title and coordinate
 * used for a map marker. LockerBankViewModel derives the count of available lockers and the flags
 * that hide the route and info controls. It also holds the Selected and Expanded state that the
 * adapter reads and toggles. Two static helpers build the interior, drop-off and pickup
 * instructions: one as plain trimmed text, the other as styled text with bold section titles.
 */
using System;
using System.Linq;
using System.Text;
using Android.Content.Res;
using Android.Text;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder.Models
{
    public class LockerBankAnotation
    {
        public Guid Id { get; set; }
        public string Title { get; set; }

        public global::Android.Gms.Maps.Model.LatLng Coordinate { get; set; }

        public static LockerBankAnotation Create(LockerBankEntry lockerBank)
        {
            // Throws on null, so the view model constructor needs a non-null entry.
            if (lockerBank == null) throw new ArgumentNullException(nameof(lockerBank));

            return new LockerBankAnotation()
            {
                Id = lockerBank.ID,
                Title = lockerBank.LocalNodeKey,
                Coordinate = lockerBank.Location == null ? null : new global::Android.Gms.Maps.Model.LatLng(lockerBank.Location.Latitude, lockerBank.Location.Longitude)
            };
        }
    }

    public class LockerBankViewModel
    {
        public LockerBankEntry Entry { get; set; }

        public LockerBankAnotation Anotation { get; set; }

        public int LockersCount { get; set; }

        public bool RouteHidden { get; set; }

        public bool InfoHidden { get; set; }

        public bool Selected { get; set; } = false;

        public bool CanExpanded { get; set; }

        public bool Expanded { get; set; } = false;

        public LockerBankViewModel(LockerBankEntry lockerBank, bool canExpand = true)
        {
            Entry = lockerBank;
            // A null lockerBank makes Create throw here, before the null-tolerant lines below run.
            Anotation = LockerBankAnotation.Create(lockerBank);

            // Counts only lockers that IsLockerAvailable accepts. For example, 5 lockers with 2
            // free give 2; a missing list gives 0.
            LockersCount = lockerBank?.Lockers?.Count(u => LockerDropOffModel.IsLockerAvailable(u)) ?? 0;

            // The route is hidden only when the address and the location are both missing.
            RouteHidden = lockerBank?.Address == null && lockerBank?.Location == null;

            // The info is hidden only when all three instruction texts are null or whitespace.
            InfoHidden = string.IsNullOrWhiteSpace(lockerBank?.InteriorDirections) &&
                    string.IsNullOrWhiteSpace(lockerBank?.PickupInstructions) &&
                    string.IsNullOrWhiteSpace(lockerBank?.DropoffInstructions);

            CanExpanded = canExpand;
        }

        /// <summary>
        /// Sections come in a fixed order: interior, drop-off, pickup. Blank sections are skipped.
        /// Each title and body gets an extra "\n" on top of AppendLine's own newline, which leaves
        /// a blank line between them. Trim removes the trailing newlines, and a null bank gives an
        /// empty string.
        /// </summary>
        public static string GetFormattedInstructions(LockerBankEntry lockerBank)
        {
            var settings = AndroidApp.Settings;

            var stringBuilder = new StringBuilder();

            if (!string.IsNullOrWhiteSpace(lockerBank?.InteriorDirections))
            {
                stringBuilder.AppendLine(settings.Views.LockerDropOff.LockerInteriorDirectionTitle.Value + "\n");
                stringBuilder.AppendLine(lockerBank.InteriorDirections + "\n");
            }

            if (!string.IsNullOrWhiteSpace(lockerBank?.DropoffInstructions))
            {
                stringBuilder.AppendLine(settings.Views.LockerDropOff.LockerDropoffInstructionsTitle.Value + "\n");
                stringBuilder.AppendLine(lockerBank.DropoffInstructions + "\n");
            }

            if (!string.IsNullOrWhiteSpace(lockerBank?.PickupInstructions))
            {
                stringBuilder.AppendLine(settings.Views.LockerDropOff.LockerPickupInstructionsTitle.Value + "\n");
                stringBuilder.AppendLine(lockerBank.PickupInstructions + "\n");
            }

            return stringBuilder.ToString().Trim();
        }

        /// <summary>
        /// Builds the same text as GetFormattedInstructions but does not trim it, and it reads
        /// lockerBank directly, so the bank must not be null.
        /// </summary>
        public static ISpanned GetInstructions(LockerBankEntry lockerBank, AssetManager asset)
        {
            StringBuilder stringBuilder = new StringBuilder();
            var boldMarkers = new System.Collections.Generic.List<string>();
            var settings = AndroidApp.Settings;
            if (!string.IsNullOrWhiteSpace(lockerBank.InteriorDirections))
            {
                var string1 = settings.Views.LockerDropOff.LockerInteriorDirectionTitle.Value;
                stringBuilder.AppendLine(string1 + "\n");
                stringBuilder.AppendLine(lockerBank.InteriorDirections + "\n");

                // Each title included in the text is recorded so it can be passed to
                // SetStringWithBoldPart, together with the asset manager, after the text is built.
                boldMarkers.Add(string1);
            }
            if (!string.IsNullOrWhiteSpace(lockerBank.DropoffInstructions))
            {
                var string2 = settings.Views.LockerDropOff.LockerDropoffInstructionsTitle.Value;
                stringBuilder.AppendLine(string2 + "\n");
                stringBuilder.AppendLine(lockerBank.DropoffInstructions + "\n");

                boldMarkers.Add(string2);
            }
            if (!string.IsNullOrWhiteSpace(lockerBank.PickupInstructions))
            {
                var string3 = settings.Views.LockerDropOff.LockerPickupInstructionsTitle.Value;
                stringBuilder.AppendLine(string3 + "\n");
                stringBuilder.AppendLine(lockerBank.PickupInstructions + "\n");

                boldMarkers.Add(string3);
            }

            var sb = new TextFormatBuilder(stringBuilder.ToString());
            if (boldMarkers.Any())
            {
                foreach (var marker in boldMarkers)
                {
                    sb.SetStringWithBoldPart(marker, asset);
                }
            }

            return sb.Build();
        }
    }
}
