/*
 * Carries the outcome of an address lookup, holding either the found addresses, an exception, or
 * both, as given by the caller.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SPOT.Mobile.Client.Core.UI.Address.Models;

namespace SPOT.Mobile.Client.Core.Services
{
    public class AddressResult
    {
        #region Public Constructors

        public AddressResult(IList<AddressModel> addresses, Exception exception)
        {
            // The incoming list is copied into a new array, so later changes to the caller's list
            // don't show here; a null list stays null.
            this.Addresses = addresses != null ? addresses.ToArray() : null;
            this.Exception = exception;
        }

        #endregion

        #region Public Properties

        public AddressModel[] Addresses { get; }

        public Exception Exception { get; }

        #endregion
    }
}
