/*
 * Shows the signed-in customer's barcode and a summary of the orders ready for pickup at the
 * kiosk. The labels are styled in OnCreateView. OnStart fetches data only when no Model was
 * restored: first the customer with barcode, which sets Model and draws it, then the
 * kiosk-available orders, which are totalled into the labels. The code checks IsNotReadyWork after
 * each await and in each callback, and stops before touching views when it is set. A login
 * exception during the requests logs the user out.
 */
using System;

using Android.Graphics;
using Android.OS;
using Android.Util;
using Android.Views;
using Android.Widget;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Order;
using System.Collections.Generic;
using SPOT.Mobile.Client.Core.Data.Entities;
using System.Globalization;
using System.Threading;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Kiosk
{
    public class KioskFragment : RestoreFragment<GetCustomerReturnObject>
    {
        private CustomerService _customerService;

        private ImageView _barcode;
        private TextView _sKioskAvailable;
        private TextView _sAvailableCounts;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            _customerService = VELRENIAApp.Services.Customer;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View view = inflater.Inflate(2131427443, container, false);

            Code.ResourceHelpers.SetFrameworkLabelAttributes(
                view.FindViewById<TextView>(2131230729), Settings.Views.Kiosk.BarcodeCaption,
                Settings.Views.General.LabelAppearance.LabelFont,
                Settings.Views.General.LabelAppearance.TextColor);

            _barcode = view.FindViewById<ImageView>(2131231068);
            _sKioskAvailable = view.FindViewById<TextView>(2131231118);
            // Both summary labels start with the EmptyString setting and are filled once the order
            // data arrives.
            Code.ResourceHelpers.SetFrameworkLabelAttributes(_sKioskAvailable, Settings.Views.General.EmptyString,
                Settings.Views.General.LabelAppearance.LabelFont,
                Settings.Views.General.LabelAppearance.TextColor);

            _sAvailableCounts = view.FindViewById<TextView>(2131231116);
            Code.ResourceHelpers.SetFrameworkLabelAttributes(_sAvailableCounts, Settings.Views.General.EmptyString,
                Settings.Views.General.ViewSubtitleFont,
                Settings.Views.General.PrimaryColor);

            return view;
        }

        public async override void OnStart()
        {
            base.OnStart();

            // A restored Model skips the whole request, so the order summary is loaded only when
            // Model is null.
            if (Model == null)
            {
                await RequestWrapper.ExecuteRequest(Activity, async (ProgressHolderHelper helper) =>
                {
                    try
                    {
                        await _customerService.GetCustomerWithBarcode((GetCustomerReturnObject info) =>
                        {
                            // Model is stored before the readiness check, so the fetched customer
                            // is kept for a later restore even when the view can't be drawn now.
                            Model = info;

                            if (IsNotReadyWork)
                            {
                                return;
                            }

                            RestoreFromModel();
                        }, CachePolicy.IfNotPresentNeedRefresh
                            );

                        if (IsNotReadyWork)
                        {
                            return;
                        }

                        await VELRENIAApp.Services.Order.GetOrderByStoresAsync(InvoiceFilterType.KioskAvailable, (List<OrderByStore> orderByStores) =>
                        {
                            if (IsNotReadyWork)
                            {
                                return;
                            }

                            // Only orders with OnStorageConveyor set are counted. E.g. two such
                            // orders with 3 and 1 pieces and balances 10.50 and 4 give 2 orders, 4
                            // pieces and 14.50 due.
                            int ordersAvailable   = 0;
                            int pieceCount        = 0;
                            decimal totalBalance  = 0.0M;
                            string firstStoreName = "";

                            foreach (OrderByStore orderByStore in orderByStores)
                            {
                                foreach (OrderItem order in orderByStore.OrderItems)
                                {
                                    if (order.OnStorageConveyor) // kiosk Available
                                    {
                                        ordersAvailable  += 1;
                                        pieceCount       += order.PieceCount;
                                        totalBalance     += Convert.ToDecimal(order.Balance);

                                        if (firstStoreName == "")
                                        {
                                            // The store name comes from the first counted order
                                            // only; later orders from other stores don't change
                                            // it.
                                            firstStoreName = order.SPAccountNodeName;
                                        }
                                    }
                                }
                            }

                            if (ordersAvailable > 0)
                            {
                                // The caption's {0} placeholder receives the first store name.
                                _sKioskAvailable.Text = string.Format(Settings.Views.Kiosk.OrdersAvailableCaption.Value, firstStoreName);
                                _sKioskAvailable.Visibility = ViewStates.Visible;
                                string availableData = "";
                                // Plural "s" is added unless the count is exactly 1, so 1 piece
                                // gives "1 Piece" and 3 give "3 Pieces"; e.g. "2 Orders, 4
                                // Pieces".
                                availableData        = ordersAvailable.ToString() + " Order" + (ordersAvailable != 1 ? "s" : "") +
                                                       ", " + pieceCount.ToString() + " Piece" +  (pieceCount != 1 ? "s" : "");

                                // A copy of the current thread culture's number format is used for
                                // the "C" currency text, e.g. "$14.50" under en-US.
                                NumberFormatInfo numberFormat = (NumberFormatInfo)Thread.CurrentThread.CurrentCulture.NumberFormat.Clone();

                                availableData              += ", " + totalBalance.ToString("C", numberFormat) + " Due";
                                _sAvailableCounts.Text      = availableData;
                                _sAvailableCounts.Visibility = ViewStates.Visible;
                            }
                            else
                            {
                                _sKioskAvailable.Text = Settings.Views.Kiosk.NoOrdersAvailableCaption.Value;
                            }

                            // The progress overlay is hidden only after the order callback has
                            // filled the labels.
                            helper.HideProgressBarHolder();
                        });
                    }
                    catch (SPOTAPILoginException e)
                    {
                        // A login exception from either request ends the session through
                        // LogoutHandler.
                        LogoutHandler.PerformLogout(Activity, e);
                    }
                });
            }
        }

        protected override void RestoreFromModel()
        {
            if (IsNotReadyWork || Model == null)
            {
                return;
            }

            if (!string.IsNullOrEmpty(Model.CustomerKeyBarcode) && _barcode != null)
            {
                // The "data:image/png;base64," prefix is stripped before Base64 decoding, so both
                // a data URI and bare Base64 decode to the same PNG bytes.
                byte[] decodedString = global::Android.Util.Base64.Decode(Model.CustomerKeyBarcode.Replace("data:image/png;base64,", ""), Base64Flags.Default);
                Bitmap bitmap        = BitmapFactory.DecodeByteArray(decodedString, 0, decodedString.Length);
                // The barcode is scaled to 800×800 with filtering off (false), which keeps the bar
                // edges sharp.
                _barcode.SetImageBitmap(Bitmap.CreateScaledBitmap(bitmap, 800, 800, false));
            }
        }
    }
}
