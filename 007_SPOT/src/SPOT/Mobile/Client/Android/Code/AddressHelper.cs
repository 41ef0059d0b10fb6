/*
 * Resolves a single AddressModel from either a free-text query or an AddressAutocomplete, using
 * the address service of the shared VELRENIAApp instance.
 */
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using System;
using System.Linq;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.Code
{
    public class AddressHelper
    {
        private static VELRENIAApp VELRENIAApp
        {
            get { return AndroidApp.VELRENIAApp; }
        }

        private static AppFramework.AppSettings Settings
        {
            get { return AndroidApp.Settings; }
        }

        /// <summary>
        /// Returns null for a null or empty query, or when the service yields null or no results. A
        /// single result is returned as is. With several results, only one whose ToString equals
        /// the query ignoring case is returned. For example, the query "1 main st" against "1 Main
        /// St" and "1 Main St W" picks the first, and no exact match yields null.
        /// </summary>
        public static async Task<AddressModel> ResolveAddress(string searchQuery)
        {
            if (!string.IsNullOrEmpty(searchQuery))
            {
                AddressModel[] matchingAddresses = await VELRENIAApp.Services.Address.GetAddress(searchQuery);

                if (matchingAddresses != null && matchingAddresses.Any())
                {
                    AddressModel address = null;

                    if (matchingAddresses.Length > 1)
                    {
                        address = matchingAddresses.FirstOrDefault(a => searchQuery.Equals(a.ToString(), StringComparison.OrdinalIgnoreCase));
                    }
                    else
                    {
                        address = matchingAddresses.First();
                    }

                    return address;
                }
            }

            return null;
        }

        /// <summary>
        /// An already resolved Address is returned first. Otherwise the Autocomplete entry is sent
        /// to the service, and null comes back when both are null.
        /// </summary>
        public static async Task<AddressModel> ResolveAddress(AddressAutocomplete addressAutocomplete)
        {
            if (addressAutocomplete.Address != null)
            {
                return addressAutocomplete.Address;
            }
            else if (addressAutocomplete.Autocomplete != null)
            {
                AddressModel addressModel = await VELRENIAApp.Services.Address.GetAddress(addressAutocomplete.Autocomplete);
                return addressModel;
            }

            return null;
        }
    }
}
