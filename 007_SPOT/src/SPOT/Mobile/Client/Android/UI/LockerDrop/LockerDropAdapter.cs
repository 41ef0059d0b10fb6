using System;
using System.Collections.Generic;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    public class LockerDropAdapter : BaseAdapter<LockerDropItem>
    {
        private static AppSettings Settings => AndroidApp.Settings;

        private List<LockerDropItem> _items = new List<LockerDropItem>();

        public event Action<LockerDropItem> ItemClick;
        public event Action<LockerDropItem> SelectAction;
        public event Action<LockerDropItem> RouteAction;
        public event Action<LockerDropItem> InfoAction;

        public void Update(List<LockerDropItem> items)
        {
            _items = items;
            NotifyDataSetChanged();
        }

        public override LockerDropItem this[int position] => _items[position];

        public override int Count => _items.Count;

        public override long GetItemId(int position)
        {
            return position;
        }

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            var item = _items[position];
            item.Even = position % 2 == 0;
            var view = LayoutInflater.From(parent.Context).Inflate(Resource.Layout.lockerdrop_select_item, parent, false);
            view.Background = ResourceHelpers.GetTableEntryBackground(item.Even,
                Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1,
                Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2,
                Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1,
                Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);
            view.Click += (s, a) => ItemClick?.Invoke(item);

            view.FindViewById<ImageView>(Resource.Id.ivImageChecked).SetImageBitmap(item.Selected
                ? Settings.Views.LockerDropOff.LockerBankCheckedIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor1.Color())
                : Settings.Views.LockerDropOff.LockerBankUncheckedIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor2.Color()));
            view.FindViewById<TextView>(Resource.Id.tvName).SetFrameworkLabelAttributes(item.Name ?? string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor1);
            view.FindViewById<TextView>(Resource.Id.tvAddress).SetFrameworkLabelAttributes(
                item.Address?.ToString() ?? Settings.Views.General.AlertsErrors.AddressUndefinedError.Value,
                Settings.Views.General.TableAppearance.TableEntryTextFontLight, Settings.Views.General.TableAppearance.TableEntryTextColor1);
            view.FindViewById<TextView>(Resource.Id.tv_distance).SetFrameworkLabelAttributes(
                item.Distance > 0 ? string.Format("{0:0.0} Miles", FormatHelper.MetersToMiles(item.Distance.Value)) : string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTextFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);

            var route = view.FindViewById<ImageView>(Resource.Id.ivDirection);
            route.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankRouteIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor1.Color()));
            route.Visibility = item.Address == null && item.Location == null ? ViewStates.Gone : ViewStates.Visible;
            route.Click += (s, a) => RouteAction?.Invoke(item);

            var info = view.FindViewById<ImageView>(Resource.Id.ivInfo);
            info.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankInfoIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor1.Color()));
            info.Visibility = string.IsNullOrWhiteSpace(item.InteriorDirections) && string.IsNullOrWhiteSpace(item.DropOffInstructions)
                && string.IsNullOrWhiteSpace(item.PickupInstructions) ? ViewStates.Gone : ViewStates.Visible;
            info.Click += (s, a) => InfoAction?.Invoke(item);

            var select = view.FindViewById<TextView>(Resource.Id.btnSelect);
            select.SetFrameworkButtonAttributes(Settings.Views.LockerDropOff.SelectButtonCaption,
                Settings.Views.General.ButtonAppearance.ButtonFont,
                Settings.Views.LockerDropOff.SelectButtonForeColor,
                Settings.Views.LockerDropOff.SelectButtonBackgroundGradientColor1,
                Settings.Views.LockerDropOff.SelectButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            select.Click += (s, a) => SelectAction?.Invoke(item);

            return view;
        }
    }
}
