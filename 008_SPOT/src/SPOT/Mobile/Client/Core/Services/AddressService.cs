using System;
using System.Linq;
using System.Threading.Tasks;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Address.Models;

namespace SPOT.Mobile.Client.Core.Services
{
    /// <summary>
    /// Address lookup over the SPOT API. The settings' address lookup method chooses
    /// Google's autocomplete ("G") or the API's own partial address lookup (any other value).
    /// </summary>
    public class AddressService
    {
        private const string GoogleLookupMethod = "G";
        private const int MaximumResponses = 10;

        private readonly SPOTAPIClient _client;
        private readonly VELRENIAApp _app;
        private readonly ILog _log;

        public AddressService(SPOTAPIClient client, VELRENIAApp app, ILog log)
        {
            _client = client;
            _app = app;
            _log = log;
        }

        private bool UseGoogleLookup
        {
            get
            {
                var method = ((AppSettings)_app.Settings).Views.Profile.AddressLookupMethod.Value;
                return string.Equals(method, GoogleLookupMethod, StringComparison.OrdinalIgnoreCase);
            }
        }

        public async Task<AddressModel[]> GetAddress(string input)
        {
            var results = await _client.PartialAddressLookup(new PartialAddressLookupParams
            {
                Input = input,
                Country = _app.CountryCode,
                MaximumResponses = MaximumResponses
            });

            return (results ?? new System.Collections.Generic.List<AddressAndLocation>())
                .Where(r => r?.Address != null)
                .Select(r => AddressModel.FromAddress(r.Address, r.Location))
                .ToArray();
        }

        public async Task<AddressModel> GetAddress(AutocompletePrediction prediction)
        {
            var result = await _client.GoogleAddressLookupPlaceDetails(new GoogleAddressLookupPlaceDetailsParams
            {
                PlaceID = prediction.PlaceID,
                Country = _app.CountryCode
            });

            return result?.Address != null ? AddressModel.FromAddress(result.Address, result.Location) : null;
        }

        public async Task<AddressAutocomplete[]> GetAutocomplete(string input)
        {
            if (UseGoogleLookup)
            {
                var predictions = await _client.GoogleAddressLookupAutocomplete(new GoogleAddressLookupAutocompleteParams
                {
                    Input = input,
                    Country = _app.CountryCode
                });

                return (predictions ?? new System.Collections.Generic.List<AutocompletePrediction>())
                    .Select(p => new AddressAutocomplete { Name = p.Text, Type = GoogleLookupMethod, Autocomplete = p })
                    .ToArray();
            }

            var addresses = await GetAddress(input);
            return addresses.Select(a => new AddressAutocomplete { Name = a.ToString(), Address = a }).ToArray();
        }

        public async Task<AddressModel> CheckAddress(AddressModel address, bool disableRouteCheck)
        {
            var result = await _client.CheckAddress(new CheckAddressArgs
            {
                Address1 = address.Address1,
                Address2 = address.Address2,
                City = address.City,
                State = address.State,
                Zip = address.Zip,
                DisableRouteCheck = disableRouteCheck
            });

            if (result?.Address == null)
            {
                _log?.Info("CheckAddress returned no address");
                return address;
            }

            var checkedAddress = AddressModel.FromAddress(result.Address, result.Location);
            checkedAddress.Addressee = string.IsNullOrEmpty(checkedAddress.Addressee) ? address.Addressee : checkedAddress.Addressee;
            return checkedAddress;
        }
    }
}
