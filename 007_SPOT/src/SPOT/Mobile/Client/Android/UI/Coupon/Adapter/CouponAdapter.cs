using System;
using System.Collections.Generic;
using Android.Content;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Coupon.Model;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.UI.Coupon.Adapter
{
    public class CouponAdapter : BaseAdapter<ListRowItem>
    {
        private static AppSettings Settings => AndroidApp.Settings;

        private readonly Context _context;
        private readonly int _resource;
        private readonly List<ListRowItem> _items;

        public event Action<Guid> ItemClickHandler;

        /// <param name="resource">The coupon row layout; 0 for the available coupons' row with its redeem button.</param>
        public CouponAdapter(Context context, int resource, List<ListRowItem> items)
        {
            _context = context;
            _resource = resource != 0 ? resource : Resource.Layout.couponItem;
            _items = items;
        }

        public override ListRowItem this[int position] => _items[position];

        public override int Count => _items.Count;

        public override long GetItemId(int position)
        {
            return position;
        }

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            ListRowItem item = _items[position];
            return item.CouponField ? GetCouponFieldView(item, parent) : GetCouponView(item, parent);
        }

        private View GetCouponView(ListRowItem item, ViewGroup parent)
        {
            View view = LayoutInflater.From(_context).Inflate(_resource, parent, false);

            view.FindViewById<TextView>(Resource.Id.couponName).SetFrameworkLabelAttributes(item.Name,
                Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor1);

            ImageView image = view.FindViewById<ImageView>(Resource.Id.couponImage);
            if (item.Image != null)
            {
                image.SetImageBitmap(item.Image);
            }
            else
            {
                image.SetFrameworkImage(Settings.Views.Coupons.CouponPlaceholderImage);
            }
            image.Click += (sender, args) => ItemClickHandler?.Invoke(item.Id);
            view.FindViewById<ProgressBar>(Resource.Id.couponProgress).Visibility = item.IsLoading ? ViewStates.Visible : ViewStates.Gone;

            TextView date = view.FindViewById<TextView>(Resource.Id.couponDate);
            date?.SetFrameworkLabelAttributes(item.Date?.ToString(Settings.System.Locality.DateFormat.Value) ?? string.Empty,
                Settings.Views.General.TableAppearance.TableSubTextFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);

            TextView redeem = view.FindViewById<TextView>(Resource.Id.couponRedeem);
            if (redeem != null)
            {
                SetButtonAttributes(redeem, Settings.Views.Coupons.RedeemCouponButtonCaption);
                redeem.Click += async (sender, args) => await item.OnClick(item);
            }

            return view;
        }

        private View GetCouponFieldView(ListRowItem item, ViewGroup parent)
        {
            View view = LayoutInflater.From(_context).Inflate(Resource.Layout.couponItemCode, parent, false);

            EditText code = view.FindViewById<EditText>(Resource.Id.couponCode);
            code.SetFrameworkEditWithIconAttributes(Settings.Views.Coupons.PromoCodePromptMessage, Settings.Views.General.InputFieldAppearance.InputFieldFont,
                Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
            code.Text = item.CouponCode;
            code.TextChanged += (sender, args) => item.CouponCode = code.Text;

            TextView redeem = view.FindViewById<TextView>(Resource.Id.couponCodeRedeem);
            SetButtonAttributes(redeem, Settings.Views.Coupons.RedeemPromoCodeButtonCaption);
            redeem.Click += async (sender, args) => await item.OnClick(item);

            return view;
        }

        private static void SetButtonAttributes(TextView button, SPOT.AppFramework.StringProperty caption)
        {
            button.SetFrameworkButtonAttributes(caption, Settings.Views.General.ButtonAppearance.ButtonFont,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
        }
    }
}
