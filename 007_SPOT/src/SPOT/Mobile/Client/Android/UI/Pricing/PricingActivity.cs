using System;
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Pricing.Models;
using Uri = Android.Net.Uri;

namespace SPOT.Mobile.Client.Android.UI.Pricing
{
    /// <summary>
    /// The price list: the customer's price table by department, each item at the customer's price level.
    /// </summary>
    [Activity(Label = "PricingActivity")]
    public class PricingActivity : AuthorizeActivity
    {
        private List<PricingDepartmentModel> _departments = new List<PricingDepartmentModel>();
        private string _priceLevel;
        private LinearLayout _llDepartments;
        private ListView _lvPricing;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.Pricing.ViewTitle.Value;
            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.PricingActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            var pricing = Settings.Views.Pricing;
            FindViewById(Resource.Id.llPricingHeader).SetBackgroundColor(pricing.TableHeaderBackgroundColor.Color());
            FindViewById<TextView>(Resource.Id.tvPricingItemHeader).SetFrameworkLabelAttributes(pricing.ItemHeader, pricing.TableHeaderFont, pricing.TableHeaderForegroundColor);
            var priceHeader = FindViewById<TextView>(Resource.Id.tvPricingPriceHeader);
            priceHeader.SetFrameworkLabelAttributes(pricing.PriceHeader, pricing.TableHeaderFont, pricing.TableHeaderForegroundColor);
            priceHeader.Show(!pricing.HideItemPrices.Value);

            var disclaimer = FindViewById<TextView>(Resource.Id.tvPricingDisclaimer);
            disclaimer.Show(pricing.PricingDisclaimerEnabled.Value);
            disclaimer.SetFrameworkLabelAttributes(pricing.PricingDisclaimerLinkText, pricing.PricingDisclaimerLinkFont, pricing.PricingDisclaimerLinkColor);
            disclaimer.Click += (sender, args) =>
            {
                if (!string.IsNullOrEmpty(pricing.PricingDisclaimerContentLink.Value))
                {
                    StartActivity(new Intent(Intent.ActionView, Uri.Parse(pricing.PricingDisclaimerContentLink.Value)));
                }
                else
                {
                    DialogHelper.ShowAlertHtmlDialog(pricing.PricingDisclaimerContentBody.Value, this);
                }
            };

            _llDepartments = FindViewById<LinearLayout>(Resource.Id.llPricingDepartments);
            _lvPricing = FindViewById<ListView>(Resource.Id.lvPricing);

            LoadPrices();
        }

        private async void LoadPrices()
        {
            var customerService = VELRENIAApp.Services.Customer;
            _priceLevel = customerService.GetCustomerPriceLevel();
            var args = new GetPriceTableArgs(customerService.GetCustomerPriceTable().NullIfEmpty());

            await RequestWrapper.ExecuteRequest(this, async helper =>
            {
                try
                {
                    await customerService.GetPriceTable(args, departments => RunOnUiThread(() =>
                    {
                        _departments = departments ?? new List<PricingDepartmentModel>();
                        ShowDepartments();
                        helper.HideProgressBarHolder();
                    }));
                }
                catch (SPOTAPILoginException e)
                {
                    LogoutHandler.PerformLogout(this, e);
                }
            });
        }

        private void ShowDepartments()
        {
            _llDepartments.RemoveAllViews();
            for (var i = 0; i < _departments.Count; i++)
            {
                var position = i;
                var tab = (TextView)LayoutInflater.Inflate(Resource.Layout.pricing_department_tab, _llDepartments, false);
                tab.Text = _departments[i].Department;
                tab.Click += (sender, args) => SelectDepartment(position);
                _llDepartments.AddView(tab);
            }

            SelectDepartment(0);
        }

        private void SelectDepartment(int position)
        {
            var pricing = Settings.Views.Pricing;
            for (var i = 0; i < _llDepartments.ChildCount; i++)
            {
                var tab = (TextView)_llDepartments.GetChildAt(i);
                var selected = i == position;
                tab.SetFrameworkLabelAttributes(tab.Text, pricing.TabEntryFont, selected ? pricing.TabEntrySelectedForegroundColor : pricing.TabEntryStandardForegroundColor);
                tab.SetBackgroundColor((selected ? pricing.TabEntrySelectedBackgroundColor : pricing.TabEntryStandardBackgroundColor).Color());
            }

            var items = position < _departments.Count ? _departments[position].Items ?? new List<PricingItemModel>() : new List<PricingItemModel>();
            _lvPricing.Adapter = new PricingAdapter(this, items, _priceLevel);
        }

        private class PricingAdapter : BaseAdapter
        {
            private readonly Context _context;
            private readonly List<PricingItemModel> _items;
            private readonly string _priceLevel;

            public PricingAdapter(Context context, List<PricingItemModel> items, string priceLevel)
            {
                _context = context;
                _items = items;
                _priceLevel = priceLevel;
            }

            public PricingAdapter(IntPtr javaReference, JniHandleOwnership transfer) : base(javaReference, transfer)
            {
            }

            public override int Count => _items.Count;

            public override Java.Lang.Object GetItem(int position) => null;

            public override long GetItemId(int position) => position;

            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                var pricing = Settings.Views.Pricing;
                var item = _items[position];
                var view = convertView ?? LayoutInflater.From(_context).Inflate(Resource.Layout.pricing_item_row, parent, false);

                view.FindViewById<TextView>(Resource.Id.tvPricingItem).SetFrameworkLabelAttributes(item.Item, pricing.TableEntryStandardFont, pricing.TableEntryStandardColor);
                var price = view.FindViewById<TextView>(Resource.Id.tvPricingPrice);
                price.SetFrameworkLabelAttributes(
                    string.Format(pricing.PriceTokenizedString.Value, Settings.System.Locality.CurrencySymbol.Value + PriceAtLevel(item).ToString("0.00")),
                    pricing.TableEntryStandardFont, pricing.TableEntryStandardColor);
                price.Show(!pricing.HideItemPrices.Value);
                view.FindViewById(Resource.Id.divider).SetBackgroundColor((position % 2 == 0 ? pricing.TableEntrySeparatorColor1 : pricing.TableEntrySeparatorColor2).Color());

                return view;
            }

            // The customer's price level (A to E) picks its price; no level, the base price.
            private decimal PriceAtLevel(PricingItemModel item)
            {
                switch (_priceLevel?.Trim().ToUpperInvariant())
                {
                    case "A": return item.PriceA;
                    case "B": return item.PriceB;
                    case "C": return item.PriceC;
                    case "D": return item.PriceD;
                    case "E": return item.PriceE;
                    default: return item.Price;
                }
            }
        }
    }
}
