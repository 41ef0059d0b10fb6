/*
 * Holds one address autocomplete entry, which is either a full AddressModel or a raw prediction,
 * and gives the text to display for it.
 */
using System;
using AutoMapper;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Core.UI.Address.Models
{
    public class AddressAutocomplete
    {
        public string Name { set; get; }

        public string Type { set; get; }

        public AddressModel Address { get; set; }

        public AutocompletePrediction Autocomplete { get; set; }

        /// <summary>
        /// A full address wins over the prediction; with neither set this returns null rather than
        /// an empty string.
        /// </summary>
        public override string ToString()
        {
            if (this.Address != null)
            {
                return this.Address.ToString();
            }

            return this.Autocomplete?.Text;
        }
    }
}
