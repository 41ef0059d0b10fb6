/*
 * Holds an editable postal address and converts it to and from the API Address type. It also
 * formats the address as a single display string. The static CityLineSequence sets, for every
 * instance at once, the order in which city, state and zip follow the street lines. ToString and
 * FullAddress both build on FormattedAddress and differ only in the delimiter and in whether the
 * second line is shown.
 */
using System;
using System.Linq;
using System.Text;
using AutoMapper;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.UI.Address.Models
{
    public class AddressModel
    {
        // C = city, S = state, P = zip
        public static string CityLineSequence { get; set; }

        public string Address1 { set; get; } = string.Empty;

        public string Address2 { set; get; } = string.Empty;

        public string Addressee { set; get; } = string.Empty;

        public string City { set; get; } = string.Empty;

        public string State { set; get; } = string.Empty;

        public string Zip { set; get; } = string.Empty;

        public double Latitude { get; set; }

        public double Longitude { get; set; }

        public string PostalCodeMask { get; set; }

        /// <summary>
        /// Uses AutoMapper, so the Mapper configuration must already hold a mapping from
        /// SaveCustomerArgs_Address before this is called.
        /// </summary>
        public static AddressModel Map(SaveCustomerArgs_Address address)
        {
            if (address != null)
            {
                return Mapper.Map<AddressModel>(address);
            }

            // A null source gives null, not an empty model.
            return default(AddressModel);
        }

        /// <summary>
        /// Returns a new instance on every read, so changing the result never affects later reads.
        /// </summary>
        public static AddressModel Empty
        {
            get
            {
                return new AddressModel();
            }
        }

        /// <summary>
        /// Latitude and Longitude are not carried over, because the API Address is given no
        /// coordinates here.
        /// </summary>
        public Services.SPOTAPI.Models.Address ToAddress()
        {
            return new Services.SPOTAPI.Models.Address
            {
                Address1 = this.Address1,
                Address2 = this.Address2,
                Addressee = this.Addressee,
                City = this.City,
                State = this.State,
                Zip = this.Zip,
                PostalCodeMask = this.PostalCodeMask
            };
        }

        /// <summary>
        /// Coordinates stay 0 when no location is passed, which is also their value in a new model.
        /// </summary>
        public static AddressModel FromAddress(Services.SPOTAPI.Models.Address address, GeoLocation location = null)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            var addressModel = new AddressModel
            {
                Addressee = address.Addressee,
                Address1 = address.Address1,
                Address2 = address.Address2,
                City = address.City,
                State = address.State,
                Zip = address.Zip,
                PostalCodeMask = address.PostalCodeMask
            };

            if (location != null)
            {
                addressModel.Latitude = location.Latitude;
                addressModel.Longitude = location.Longitude;
            }

            return addressModel;
        }

        #region Public Methods

        /// <summary>
        /// Gives the single-line form without Address2; use ToString(true) to include it.
        /// </summary>
        public override string ToString()
        {
            return this.ToString(false);
        }

        public string ToString(bool withLine2)
        {
            var delimiter = " ";
                        
            return this.FormattedAddress(delimiter, withLine2);
        }


        /// <summary>
        /// Puts each part on its own line and always includes Address2 when it isn't blank.
        /// </summary>
        public string FullAddress()
        {
            var delimiter = System.Environment.NewLine;
            return this.FormattedAddress(delimiter);
        }

        /// <summary>
        /// Copies the fields in place so existing references to this instance see the new values;
        /// PostalCodeMask is not copied and keeps its current value.
        /// </summary>
        public void LoadAddress(AddressModel address)
        {
            if (address == null)
            {
                throw new ArgumentNullException(nameof(address));
            }

            this.Address1 = address.Address1;
            this.Address2 = address.Address2;
            this.Addressee = address.Addressee;
            this.City = address.City;
            this.State = address.State;
            this.Zip = address.Zip;
            this.Latitude = address.Latitude;
            this.Longitude = address.Longitude;
        }

        /// <summary>
        /// Clears every copied field to an empty string and the coordinates to 0 by loading a fresh
        /// empty model.
        /// </summary>
        public void ResetAddress()
        {
            this.LoadAddress(Empty);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Example: with CityLineSequence "CSP", Address1 "10 High St", City "Springfield", State
        /// "IL" and Zip "62701", a space delimiter gives "10 High St Springfield IL 62701".
        /// </summary>
        private string FormattedAddress(string delimiter, bool withLine2 = true)
        {
            var stringBuilder = new StringBuilder();

            stringBuilder.Append(this.Address1);

            if (withLine2 && !string.IsNullOrWhiteSpace(this.Address2))
            {
                stringBuilder.Append(delimiter);
                stringBuilder.Append(this.Address2);
            }

            // A null sequence leaves only the street lines in the output.
            var sequence = CityLineSequence?.ToCharArray() ?? new char[] { };
            
            // Letters other than C, S and P are ignored, and a repeated letter appends its part
            // again.
            foreach (var c in sequence)
            {
                switch (c)
                {
                    case 'C':
                        if (string.IsNullOrWhiteSpace(this.City))
                        {
                            // Inside the switch, continue moves the foreach to the next letter, so
                            // a blank part adds neither a delimiter nor text.
                            continue;
                        }

                        stringBuilder.Append(delimiter);
                        stringBuilder.Append(this.City);
                        break;
                    case 'S':
                        if (string.IsNullOrWhiteSpace(this.State))
                        {
                            continue;
                        }

                        stringBuilder.Append(delimiter);
                        stringBuilder.Append(this.State);
                        break;
                    case 'P':
                        if (string.IsNullOrWhiteSpace(this.Zip))
                        {
                            continue;
                        }

                        stringBuilder.Append(delimiter);
                        stringBuilder.Append(this.Zip);
                        break;
                }
            }

            // Trim removes the leading delimiter left when Address1 is empty; this works for
            // spaces and new lines alike.
            return stringBuilder.ToString().Trim();
        }
        #endregion
    }
}
