/*
 * Shows one order's detail screen. It fetches invoice details for an order id, maps them into a
 * display model, and renders item rows, a price footer, payment entries and an optional locker
 * section. SetOrderId stores the id and runs Load, whose callback maps the response through
 * MapToOrderDetail, assigns Model and, when the fragment is ready, calls RestoreFromModel.
 * RestoreFromModel needs the views bound in OnCreateView, and it clears its containers before
 * rebuilding so it can run again. The order id goes into saved state and is read back in
 * OnViewCreated, and a static helper sizes a ListView to the summed height of its rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.Graphics;
using Android.OS;
using Android.Text;
using Android.Text.Style;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.OrderDetail.Adapter;
using SPOT.Mobile.Client.Android.UI.OrderDetail.Model;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail
{
	public class OrderDetailFragment : RestoreFragment<Model.OrderDetail>
	{
	    /// <summary>
	    /// Fetched in OnCreate and used by Load to request the invoice details for _orderId.
	    /// </summary>
	    private OrderService _orderService;

	    /// <summary>
	    /// Set by SetOrderId or restored in OnViewCreated; it stays Guid.Empty until one of them
	    /// runs.
	    /// </summary>
	    private Guid _orderId;
        private ViewGroup _llOrderDetail;

	    private ViewGroup _llOrderPaymentContainer;

	    private TextView _tvOrderDetailDelivery;
	    private LinearLayout _llOrderLockerContainer;
	    private TextView _tvOrderLockerTitle;
	    private TextView _tvOrderLockerName;
	    private TextView _tvOrderLockerNumber;
	    private TextView _tvOrderLockerPin;

	    /// <summary>
	    /// Bundle key under which OnSaveInstanceState writes the order id and OnViewCreated reads
	    /// it back.
	    /// </summary>
	    private string _orderIdArgs = "_orderIdArgs";

	    public OrderDetailFragment()
        {
            // Guarantees a bundle exists, so RestoreFromModel can read the piece count from
            // Arguments without a null check.
            if (Arguments == null)
            {
                Arguments = new Bundle();
            }   
        }

	    public override void OnCreate(Bundle savedInstanceState)
	    {
	        base.OnCreate(savedInstanceState);

	        _orderService = VELRENIAApp.Services.Order;
	    }

	    /// <summary>
	    /// Rebuilds every model-driven part of the screen: item rows and footer in _llOrderDetail,
	    /// payment blocks in _llOrderPaymentContainer, and the locker section. It needs the fields
	    /// bound in OnCreateView and a non-null Model.
	    /// </summary>
	    protected override void RestoreFromModel()
	    {
	        var itemAdapter = new OrderDetailAdapter(Context, Model);

            // The rows and footer are appended to this container, so clearing it first stops a
            // second restore from duplicating them.
            _llOrderDetail.RemoveAllViews();

            // The adapter writes its rows straight into the container, and the footer is added
            // after them so it sits below the last row.
            itemAdapter.ManualBuidExpendedViewByAdapter(_llOrderDetail);

	        // Inflated with attachToRoot false; the view is filled in first and then added at the
	        // end of the footer work.
	        var viewMain = LayoutInflater.From(Context).Inflate(Resource.Layout.OrderDetail_Footer, _llOrderDetail, false);

	        // Picks the counter label when the order has no route, meaning an empty RouteID or the
	        // all-zero GUID string, and the delivery label otherwise. A locker order overwrites
	        // this text further down.
	        _tvOrderDetailDelivery.Text = string.IsNullOrWhiteSpace(((Model.OrderDetail)Model).RouteID) || ((Model.OrderDetail) Model).RouteID == Guid.Empty.ToString() ? Settings.Views.Orders.OrderCounterLabel.Value : Settings.Views.Orders.OrderDeliveryLabel.Value;

	        // The count comes from the "PcsCountArg" argument. Bundle.GetInt yields 0 when that
	        // key was never put, so the label then reads "0" plus the pieces label.
	        viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_PCSCount).SetFrameworkLabelAttributes( 
                $"{Arguments.GetInt("PcsCountArg")} {Settings.Views.Orders.OrderDetailsPiecesLabel.Value}", 
                Settings.Views.General.LabelAppearance.LabelFont, 
                Settings.Views.General.LabelAppearance.TextColor);

            // With prices hidden, both the subtotal label and its amount are removed from layout
            // rather than left blank.
            if (Settings.Views.Orders.PriceHidden.Value)
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_SubTotalAmount).Visibility =  ViewStates.Gone;
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_SubTotal).Visibility = ViewStates.Gone;
            }
            else
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_SubTotal).SetFrameworkLabelAttributes(
                    Settings.Views.Orders.OrderDetailsSubtotalLabel,
                    Settings.Views.General.LabelAppearance.LabelFontLight,
                    Settings.Views.General.LabelAppearance.TextColor);

                // An exact "0.00" subtotal shows the "price TBD" label instead of a zero amount.
                // Other text, such as "0", is shown as given.
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_SubTotalAmount).SetFrameworkLabelAttributes(
                    Model.SubTotal.Equals("0.00") ? Settings.Views.Orders.OrderDetailsPriceTBDLabel.Value : Model.SubTotal, 
                    Settings.Views.General.LabelAppearance.LabelFont,  
                    Settings.Views.General.PrimaryColor);
            }

            // The enviro row is dropped when prices are hidden or the tax string is exactly "0" or
            // "0.00"; any other formatting of zero still shows the row.
            if (Settings.Views.Orders.PriceHidden.Value || Model.EnviroTax.Equals("0") || Model.EnviroTax.Equals("0.00"))
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_EnviroAmount).Visibility = ViewStates.Gone;
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_Enviro).Visibility = ViewStates.Gone;
            }
            else
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_Enviro).SetFrameworkLabelAttributes(
                    Settings.Views.Orders.OrderDetailsEnviroLabel, 
                    Settings.Views.General.LabelAppearance.LabelFontLight,
                    Settings.Views.General.LabelAppearance.TextColor);

                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_EnviroAmount).SetFrameworkLabelAttributes(
                    Model.EnviroTax, 
                    Settings.Views.General.LabelAppearance.LabelFont,  
                    Settings.Views.General.PrimaryColor);
            }

            // The tax row hides together with the separator view that belongs to it, so no stray
            // divider is left when tax is zero or prices are hidden.
            if (Settings.Views.Orders.PriceHidden.Value || Model.TaxTotal.Equals("0") || Model.TaxTotal.Equals("0.00"))
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_TaxAmount).Visibility = ViewStates.Gone;
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_Tax).Visibility = ViewStates.Gone;
                viewMain.FindViewById<View>(Resource.Id.V_onDrawer_listCategory_Footer_Title).Visibility = ViewStates.Gone;
            }
            else
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_Tax).SetFrameworkLabelAttributes(
                    Settings.Views.Orders.OrderDetailsTaxLabel, 
                    Settings.Views.General.LabelAppearance.LabelFont,
                    Settings.Views.General.LabelAppearance.TextColor);

                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_TaxAmount).SetFrameworkLabelAttributes(
                    Model.TaxTotal.Equals("0.00") ? Settings.Views.Orders.OrderDetailsPriceTBDLabel.Value : Model.TaxTotal, 
                    Settings.Views.General.LabelAppearance.LabelFont,  
                    Settings.Views.General.PrimaryColor);
            }

            // Hiding the total also hides its separator view, matching how the tax row is handled.
            if (Settings.Views.Orders.PriceHidden.Value)
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_Total).Visibility = ViewStates.Gone;
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_TotalAmount).Visibility = ViewStates.Gone;
                viewMain.FindViewById<View>(Resource.Id.V_onDrawer_listCategory_Footer_Title1).Visibility = ViewStates.Gone;
            }
            else
            {
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_Total).SetFrameworkLabelAttributes(
                    Settings.Views.Orders.OrderDetailsTotalLabel, 
                    Settings.Views.General.LabelAppearance.LabelFontBold,
                    Settings.Views.General.LabelAppearance.TextColor);

                // The total uses the bold font for both label and amount, and "0.00" becomes the
                // "price TBD" label, as with the subtotal.
                viewMain.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Footer_TotalAmount).SetFrameworkLabelAttributes(
                    Model.Total.Equals("0.00") ? Settings.Views.Orders.OrderDetailsPriceTBDLabel.Value : Model.Total, 
                    Settings.Views.General.LabelAppearance.LabelFontBold,  
                    Settings.Views.General.PrimaryColor);
            }

            _llOrderDetail.AddView(viewMain);

            // Old payment blocks are cleared here before each rebuild, even when the container is
            // about to be hidden.
            _llOrderPaymentContainer.RemoveAllViews();

            // Payment blocks appear only when prices are visible and the order has at least one
            // payment; otherwise the whole container is gone.
            if (!Settings.Views.Orders.PriceHidden.Value && Model.OrderPayments.Any())
            {
                _llOrderPaymentContainer.Visibility = ViewStates.Visible;

                foreach (var orderPayment in Model.OrderPayments)
                {
                    // A separate footer view is inflated for each payment, so two payments produce
                    // two stacked blocks, each with its own header.
                    var viewPayment = LayoutInflater.From(Context).Inflate(Resource.Layout.OrderPayment_Footer, _llOrderPaymentContainer, false);

                    ((TextView)viewPayment.FindViewById<TextViewBase>(Resource.Id.TV_OrderDetail_Payment_Header)).SetFrameworkLabelAttributes(
                        Settings.Views.Orders.OrderPaymentSectionHeader,
                        Settings.Views.General.LabelAppearance.LabelFontBold,
                        Settings.Views.General.LabelAppearance.TextColor);

                    viewPayment.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Payment_DateTime).SetFrameworkLabelAttributes(
                        orderPayment.StatusDateTime, 
                        Settings.Views.General.LabelAppearance.LabelFont, 
                        Settings.Views.General.PrimaryColor);

                    // The tender token is shown upper-cased, so "visa" would display as "VISA".
                    viewPayment.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Payment_Tender).SetFrameworkLabelAttributes(
                        orderPayment.TenderTypeToken.ToUpper(), 
                        Settings.Views.General.LabelAppearance.LabelFontSemibold,
                        Settings.Views.General.LabelAppearance.TextColor);

                    viewPayment.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Payment_CardNum).SetFrameworkLabelAttributes(
                        orderPayment.DetailField,
                        Settings.Views.General.LabelAppearance.LabelFont, 
                        Settings.Views.General.PrimaryColor);

                    viewPayment.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Payment_Total).SetFrameworkLabelAttributes(
                        Settings.Views.Orders.OrderTotalLabel, 
                        Settings.Views.General.LabelAppearance.LabelFontSemibold,
                        Settings.Views.General.LabelAppearance.TextColor);

                    viewPayment.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Payment_TotalAmount).SetFrameworkLabelAttributes(
                        orderPayment.AppliedAmount, 
                        Settings.Views.General.LabelAppearance.LabelFont,  
                        Settings.Views.General.PrimaryColor);

                    _llOrderPaymentContainer.AddView(viewPayment);
                }
            }
            else
            {
                _llOrderPaymentContainer.Visibility = ViewStates.Gone;
            }

            // Model.Locker is set by MapToOrderDetail only for locker service orders, so this
            // branch decides whether the locker section is visible at all.
            if (Model.Locker != null)
            {
                // Replaces the counter or delivery text chosen earlier, so locker orders always
                // show the locker label.
                _tvOrderDetailDelivery.Text = @Settings.Views.Orders.OrderLockerLabel.Value;
	            
                _llOrderLockerContainer.Show(true);
                
                _tvOrderLockerTitle.SetFrameworkLabelAttributes(Settings.Views.Orders.LockerSectionHeader.Value, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
                _tvOrderLockerName.SetFrameworkLabelAttributes(Model.Locker.LockerBank, Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

                // Stays empty when a locker value is missing; the else branches assign it and
                // clear text left from an earlier model.
                var text = string.Empty;

                if (!string.IsNullOrEmpty(Model.Locker.LockerNumber))
                {
                    // The header is the configured label plus ": ", and its length marks where the
                    // value starts within the combined text.
                    var header = $"{Settings.Views.Orders.LockerNumberLabel.Value}: ";

                    text = header + Model.Locker.LockerNumber;

                    var spannableValue = new SpannableStringBuilder(text);

                    // Colors only the value part. With a header of "No: " (4 chars) and number
                    // "17", text is "No: 17" and the span covers indices 4 to 6, leaving the
                    // header in the default color.
                    spannableValue.SetSpan(
                        new ForegroundColorSpan(Settings.Views.General.PrimaryColor.Color()),
                        header.Length, 
                        text.Length, 
                        SpanTypes.ExclusiveExclusive);

                    // Bolds the same value range as the color span; ExclusiveExclusive keeps text
                    // inserted at either edge outside the span.
                    spannableValue.SetSpan(
                        new StyleSpan(TypefaceStyle.Bold),
                        header.Length, 
                        text.Length, 
                        SpanTypes.ExclusiveExclusive);

                    // Font and color are applied first from the plain string; the spannable is
                    // assigned afterwards, so the colored bold value is what the view ends up
                    // showing.
                    _tvOrderLockerNumber.SetFrameworkLabelAttributes(spannableValue.ToString(), Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
                    _tvOrderLockerNumber.TextFormatted = spannableValue;
                }
                else
                {
                    _tvOrderLockerNumber.Text = text;
                }

                // Same header-plus-value styling as the locker number, applied to the PIN.
                if (!string.IsNullOrEmpty(Model.Locker.LockerPIN))
                {
                    var header = $"{Settings.Views.Orders.LockerPINLabel.Value}: ";

                    text = header + Model.Locker.LockerPIN;

                    var spannableValue = new SpannableStringBuilder(text);

                    spannableValue.SetSpan(
                        new ForegroundColorSpan(Settings.Views.General.PrimaryColor.Color()),
                        header.Length, 
                        text.Length, 
                        SpanTypes.ExclusiveExclusive);

                    spannableValue.SetSpan(
                        new StyleSpan(TypefaceStyle.Bold),
                        header.Length, 
                        text.Length, 
                        SpanTypes.ExclusiveExclusive);

                    _tvOrderLockerPin.SetFrameworkLabelAttributes(spannableValue.ToString(), Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
                    _tvOrderLockerPin.TextFormatted = spannableValue;
                }
                else
                {
                    _tvOrderLockerPin.Text = text;
                }
            }
            else
            {
                // Non-locker orders hide the whole locker block, so values left from an earlier
                // locker order are not shown.
                _llOrderLockerContainer.Show(false);
            }
        }

	    /// <summary>
	    /// Inflates the layout and binds the containers and text views that RestoreFromModel writes
	    /// to; rendering before this has run would find these fields null.
	    /// </summary>
	    public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
	    {
	        var view = inflater.Inflate(Resource.Layout.OrderDetail, container, false);

            _llOrderDetail = view.FindViewById<ViewGroup>(Resource.Id.LL_Order_Detail);
            _llOrderPaymentContainer = view.FindViewById<ViewGroup>(Resource.Id.LL_Order_Payment_Container);
            _llOrderLockerContainer = view.FindViewById<LinearLayout>(Resource.Id.LL_Locker);


            _tvOrderDetailDelivery = view.FindViewById<TextView>(Resource.Id.TV_OrderDetail_Delivery);

            // Starts the delivery label empty and only sets its font and color; RestoreFromModel
            // fills in the text.
            _tvOrderDetailDelivery.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.ButtonAppearance.SecondaryButtonForeColor);

            var sublayoutLabel = view.FindViewById<LinearLayout>(Resource.Id.LL_OrderDetail_Label_BG);
            // The label strip behind the delivery text gets a button-style background in the
            // primary color.
            sublayoutLabel.Background = ResourceHelpers.GetButtonBackground(Settings.Views.General.PrimaryColor);


            // The column headers use the label font, the button caption color and the primary
            // color.
            view.FindViewById<TextViewBase>(Resource.Id.TV_OrderDetail_Header_ProductDetails).SetFrameworkLabelAttributes(
                Settings.Views.Orders.ProductDetailsHeader,
                Settings.Views.General.LabelAppearance.LabelFont, 
                Settings.Views.General.ButtonAppearance.ButtonCaptionColor, 
                Settings.Views.General.PrimaryColor);
            view.FindViewById<TextViewBase>(Resource.Id.TV_OrderDetail_Header_Price).SetFrameworkLabelAttributes(
                Settings.Views.Orders.PriceHeader,
                Settings.Views.General.LabelAppearance.LabelFont,
                Settings.Views.General.ButtonAppearance.ButtonCaptionColor,
                Settings.Views.General.PrimaryColor);

            _tvOrderLockerTitle = view.FindViewById<TextView>(Resource.Id.TV_OrderDetail_LockerHeader);
            _tvOrderLockerName = view.FindViewById<TextView>(Resource.Id.TV_OrderDetail_LockerBank);
            _tvOrderLockerNumber = view.FindViewById<TextView>(Resource.Id.TV_OrderDetail_LockerNumber);
            _tvOrderLockerPin = view.FindViewById<TextView>(Resource.Id.TV_OrderDetail_LockerPIN);

	        return view;
	    }

	    /// <summary>
	    /// Restores only the order id from saved state; loading still goes through SetOrderId,
	    /// which is what calls Load.
	    /// </summary>
	    public override void OnViewCreated(View view, Bundle savedInstanceState)
	    {
	        base.OnViewCreated(view, savedInstanceState);

	        // savedInstanceState is null on a first creation, so the null-conditional leaves
	        // orderId null and _orderId unchanged.
	        var orderId = savedInstanceState?.GetString(_orderIdArgs);

	        if (!string.IsNullOrWhiteSpace(orderId))
	        {
	            _orderId = new Guid(orderId);
	        }
	    }

        /// <summary>
        /// Runs the order-details request through RequestWrapper, with OnOffline as the exception
        /// handler. The callback maps the response, stores it as Model, and renders it only when
        /// the fragment is ready.
        /// </summary>
        private async Task Load()
        {
            await RequestWrapper.ExecuteRequest(Activity, helper =>
            {
                try
                {
                    return _orderService.GetOrderDetails(_orderId, (model) =>
                    {
                        // Model is assigned before the readiness check, so the mapped data is kept
                        // even when rendering is skipped for now.
                        Model = MapToOrderDetail(model);

                        if (IsNotReadyWork)
                        {
                            return;
                        }

                        RestoreFromModel();
                        // The progress holder is hidden only after a render. When the fragment is
                        // not ready, the early return above leaves it untouched.
                        helper.HideProgressBarHolder();
                    });
                }
                catch (SPOTAPILoginException exception)
                {
                    // A login exception thrown while starting the request ends the session through
                    // LogoutHandler, and the lambda then returns null instead of a task.
                    LogoutHandler.PerformLogout(Activity, exception);
                }

                return null;
            }, new RequestWrapper.ExceptionHandler(OnOffline));
        }

	    public override void OnSaveInstanceState(Bundle outState)
	    {
	        base.OnSaveInstanceState(outState);

	        // Always writes the id, so an unset order saves as the all-zero GUID string, which
	        // OnViewCreated then parses back to Guid.Empty.
	        outState.PutString(_orderIdArgs, _orderId.ToString());
	    }

	    /// <summary>
	    /// Entry point for showing an order: stores the id first, because Load reads _orderId when
	    /// it builds the request.
	    /// </summary>
	    public async Task SetOrderId(Guid orderId)
	    {
	        _orderId = orderId;

	        await Load();
	    }

	    /// <summary>
	    /// Converts the invoice response into the display model. It covers totals, payments with
	    /// formatted dates, a locker block for locker orders, item groups by department, and extra
	    /// groups for coupons and a named discount, in that order.
	    /// </summary>
	    private Model.OrderDetail MapToOrderDetail(GetInvoiceDetailsReturnObject invoiceDetailsReturnObject)
	    {
	        Model.OrderDetail model = new Model.OrderDetail();

	        model.RouteID = invoiceDetailsReturnObject.RouteID?.ToString();
	        model.InvoiceKey = invoiceDetailsReturnObject.InvoiceKey;
	        model.SubTotal = invoiceDetailsReturnObject.SubTotal;
	        model.EnviroTax = invoiceDetailsReturnObject.EnviroTax;
	        model.TaxTotal = invoiceDetailsReturnObject.TaxTotal;
	        model.Total = invoiceDetailsReturnObject.Total;

	        // Quantity is the sum of every item's quantity across all departments.
	        model.Quantity = invoiceDetailsReturnObject.Items.Sum(r => r.Quantity);

	        model.OrderPayments = invoiceDetailsReturnObject
	            .Payments
	            .Select(payment => new OrderPayment
	            {
	                AppliedAmount = payment.AppliedAmount,
	                DetailField = payment.DetailField,
	                StatusDateTime = FormatDate(payment.StatusDateTime, Settings.System.Locality.DateFormat.Value),
	                TenderTypeToken = payment.TenderTypeToken
	            })
	            .ToList();

	        // Only service type "L" creates a locker entry; every other type leaves Locker null,
	        // which hides the locker section.
	        if (invoiceDetailsReturnObject.ServiceType == "L")
	        {
	            model.Locker = new OrderLocker()
	            {
	                LockerPINType = invoiceDetailsReturnObject.LockerPINType,
	                LockerPIN = invoiceDetailsReturnObject.LockerPIN,
	                LockerBank = invoiceDetailsReturnObject.LockerName,
	                LockerNumber = invoiceDetailsReturnObject.LockerNumber
	            };
	        }
	        if (invoiceDetailsReturnObject.Items.Any())
	        {
	            // One category group per distinct DepartmentName, in the order each department
	            // first appears among the items.
	            foreach (var grp in invoiceDetailsReturnObject.Items.GroupBy(r => r.DepartmentName))
	            {

	                OrderCategoryGroup category = new OrderCategoryGroup { GroupName = grp.Key };

	                foreach (var item in
	                    grp)
	                {
	                    double itemAmount;
	                    // A failed parse leaves itemAmount at 0, which makes percentage details
	                    // below come out as 0 and get an empty price.
	                    double.TryParse(item.Amount, out itemAmount);

	                    IList<OrderItemDetail> itemDetails = new List<OrderItemDetail>();

	                    foreach (var detail in item.Details)
	                    {
	                        var detailAmount = (double) 0;

	                        double price;

	                        // Each detail's amount starts at 0 and is only set when Price parses;
	                        // a detail with an unparsable price keeps its name and gets an empty
	                        // price.
	                        if (double.TryParse(detail.Price, out price))
	                        {
	                            switch (detail.AmountType)
	                            {
	                                // Type 2 treats the price as a percent of the item amount: for
	                                // an item amount of 20.00 and a price of 15, the detail is 20
	                                // × 15 / 100 = 3, displayed as "3.00".
	                                case 2:
	                                    detailAmount += itemAmount * (price / 100);
	                                    break;
	                                default:
	                                    // Any other type adds the price directly, so a price of
	                                    // 4.5 displays as "4.50".
	                                    detailAmount += price;
	                                    break;
	                            }
	                        }

	                        itemDetails.Add(new OrderItemDetail
	                        {
	                            Name = string.Join(", ", detail.Name),
	                            Price = detailAmount > 0 ? detailAmount.ToString("0.00") : string.Empty,
	                        });
	                    }

	                    // Adjustments, alterations and comments are appended after the details,
	                    // each becoming a row. Rows whose amount is zero, negative or unparsable
	                    // get an empty price instead of a number.
	                    if (item.Adjustments != null && item.Adjustments.Any())
	                    {
	                        foreach (var adjustment in item.Adjustments)
	                        {
	                            double amount;

	                            double.TryParse(adjustment.Amount, out amount);

	                            itemDetails.Add(new OrderItemDetail
	                            {
	                                Name = adjustment.Name,
	                                Price = amount > 0 ? amount.ToString("0.00") : string.Empty,
	                            });
	                        }
	                    }

	                    if (item.Alterations != null && item.Alterations.Any())
	                    {
	                        foreach (var alteration in item.Alterations)
	                        {
	                            double amount;

	                            double.TryParse(alteration.Amount, out amount);

	                            itemDetails.Add(new OrderItemDetail
	                            {
	                                Name = alteration.Name,
	                                Price = amount > 0 ? amount.ToString("0.00") : string.Empty,
	                            });
	                        }
	                    }

	                    if (item.Comments != null && item.Comments.Any())
	                    {
	                        foreach (var comment in item.Comments)
	                        {
	                            // Comments carry no amount, so their rows always have an empty
	                            // price.
	                            itemDetails.Add(new OrderItemDetail
	                            {
	                                Name = comment.Comment,
	                                Price = string.Empty,
	                            });
	                        }
	                    }

	                    // The entry name joins the category and item names with " - ".
	                    // ItemDetailsPrice is the parsed item amount in two-decimal form, so an
	                    // unparsable Amount shows "0.00" there while Amount keeps the raw string.
	                    var applyItem = new OrderItemEntry
	                    {
	                        PieceCount = item.PieceCount,
	                        Amount = item.Amount,
	                        ItemName = item.CategoryName + " - " + item.ItemName,
	                        Quantity = item.Quantity,
	                        ItemDetails = string.Join(",", item.Details.Select(r => r.Name)),
	                        ItemDetailsPrice = itemAmount.ToString("0.00"),
	                        DetailItems = itemDetails
	                    };

	                    category.Items.Add(applyItem);
	                }

	                model.CategoryGroups.Add(category);
	            }
	        }
	        else
	        {
	            // With no items at all, a single group named after DepartmentGroupName is added
	            // with no entries, so the detail list still has a heading.
	            OrderCategoryGroup category = new OrderCategoryGroup
	            {
	                GroupName = invoiceDetailsReturnObject.DepartmentGroupName,
	            };
	            model.CategoryGroups.Add(category);
	        }

	        // Coupons become one group flagged IsCoupon, with one entry per coupon holding its
	        // name and raw amount string.
	        if (invoiceDetailsReturnObject.Coupons.Any())
	        {
	            var couponCategory = new OrderCategoryGroup
	            {
	                GroupName = Settings.Views.Orders.CouponSectionHeader.Value,
                    IsCoupon = true,
	                Items = invoiceDetailsReturnObject.Coupons.Select(r => new OrderItemEntry
	                {
	                    ItemName = r.Name,
	                    Amount = r.Amount
	                }).ToList(),
	            };

	            model.CategoryGroups.Add(couponCategory);
	        }

	        // A non-empty discount name adds its own IsCoupon group after the coupons. Its total
	        // is parsed and reformatted, so an unparsable value shows as "0.00".
	        if (!string.IsNullOrEmpty(invoiceDetailsReturnObject.DiscountName))
	        {
	            double amount;

	            double.TryParse(invoiceDetailsReturnObject.DiscountTotal, out amount);

	            var couponCategory = new OrderCategoryGroup
	            {
	                GroupName = Settings.Views.Orders.DiscountSectionHeader.Value,
	                IsCoupon = true,
	            };

	            couponCategory.Items.Add(new OrderItemEntry
	            {
	                ItemName = invoiceDetailsReturnObject.DiscountName,
	                Amount = amount.ToString("0.00"),
	            });

	            model.CategoryGroups.Add(couponCategory);
	        }

	        return model;
	    }

        /// <summary>
        /// Sets a ListView's height to fit all its rows, by measuring each adapter view and summing
        /// the heights with padding and dividers. A list with no adapter is left unchanged.
        /// </summary>
        public static void SetViewHeight(ListView listView)
        {
            var mAdapter = listView.Adapter;

            if (mAdapter == null)
                return;

            // Starts from the vertical padding so the rows fit inside it.
            int totalHeight = listView.PaddingTop + listView.PaddingBottom;

            for (int i = 0; i < mAdapter.Count; i++)
            {
                // A null convertView makes the adapter create a fresh view for each position,
                // which is then measured on its own.
                var listItem = mAdapter.GetView(i, null, listView);

                if (listItem is ViewGroup)
                {
                    // Row groups get wrap-content LinearLayoutCompat layout params before
                    // measuring, so their measured height reflects their own content.
                    listItem.LayoutParameters = new global::Android.Support.V7.Widget.LinearLayoutCompat.LayoutParams(
                            new global::Android.Support.V7.Widget.LinearLayoutCompat.LayoutParams(
                                ViewGroup.LayoutParams.WrapContent, ViewGroup.LayoutParams.WrapContent));
                }
                // Measuring with 0 for both specs means unspecified, so each row reports its
                // natural height.
                listItem.Measure(0, 0);

                totalHeight += listItem.MeasuredHeight;
            }

            // Adds one divider between each pair of rows: 3 rows of 50 with padding 10 and 10 and
            // divider 2 give 20 + 150 + 2 × 2 = 174.
            totalHeight += listView.DividerHeight * (mAdapter.Count - 1);
            listView.LayoutParameters.Height = totalHeight;
            // Changing LayoutParameters.Height alone does not resize the view; RequestLayout makes
            // the new height take effect.
            listView.RequestLayout();
        }
    }
}
