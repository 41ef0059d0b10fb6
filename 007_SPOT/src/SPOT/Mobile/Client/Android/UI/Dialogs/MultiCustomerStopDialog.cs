using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.Dialogs
{
    /// <summary>
    /// The stops sharing the customer's route address (e.g. the units of a building): the customer picks one.
    /// </summary>
    public class MultiCustomerStopDialog : Dialog
    {
        private static AppSettings Settings => AndroidApp.Settings;

        private readonly MultiCustomerStop[] _items;
        private int _selected;

        public class MultiAdressStopArgs
        {
            public string Title { get; set; }
            public string Message { get; set; }
            public MultiCustomerStop[] Items { get; set; }
            public DialogHelper.DialogHelperButtonArgs ActiveButton { get; set; }
            public DialogHelper.DialogHelperButtonArgs NegativeButton { get; set; }
        }

        private MultiCustomerStopDialog(Context context, MultiAdressStopArgs args)
            : base(context, global::Android.Resource.Style.ThemeTranslucentNoTitleBar)
        {
            _items = args.Items;
            RequestWindowFeature((int)WindowFeatures.NoTitle);
            SetContentView(Resource.Layout.MultiCustomerStopDialog);

            ResourceHelpers.SetFrameworkLabelAttributes((TextView)FindViewById(Resource.Id.alertTitle), args.Title,
                Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);
            ResourceHelpers.SetFrameworkLabelAttributes((TextView)FindViewById(Resource.Id.message), args.Message,
                Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);

            var adapter = new StopAdapter(this);
            var list = (ListView)FindViewById(Resource.Id.select_dialog_listview);
            list.Adapter = adapter;
            list.ItemClick += (sender, e) =>
            {
                _selected = e.Position;
                adapter.NotifyDataSetChanged();
            };

            SetButton(Resource.Id.btnOk, args.ActiveButton, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2);
            SetButton(Resource.Id.btnCancel, args.NegativeButton, Settings.Views.General.ButtonAppearance.SecondaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2);
        }

        public static MultiCustomerStopDialog CreateDialog(Context context, MultiAdressStopArgs args)
        {
            return new MultiCustomerStopDialog(context, args);
        }

        public MultiCustomerStop GetSelectedItem()
        {
            return _items[_selected];
        }

        private void SetButton(int id, DialogHelper.DialogHelperButtonArgs button, SPOT.AppFramework.ColorProperty foreColor,
            SPOT.AppFramework.ColorProperty backColor1, SPOT.AppFramework.ColorProperty backColor2)
        {
            var view = (TextView)FindViewById(id);
            if (button == null)
            {
                view.Visibility = ViewStates.Gone;
                return;
            }
            ResourceHelpers.SetFrameworkButtonAttributes(view, Settings.Views.General.ButtonAppearance.ButtonFontBold,
                foreColor, backColor1, backColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            view.Text = button.Text;
            view.Click += (sender, e) => button.OnClick?.Invoke(sender, this);
        }

        private class StopAdapter : BaseAdapter<MultiCustomerStop>
        {
            private readonly MultiCustomerStopDialog _dialog;

            public StopAdapter(MultiCustomerStopDialog dialog)
            {
                _dialog = dialog;
            }

            public override MultiCustomerStop this[int position] => _dialog._items[position];

            public override int Count => _dialog._items.Length;

            public override long GetItemId(int position)
            {
                return position;
            }

            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                var view = convertView ?? LayoutInflater.From(_dialog.Context).Inflate(Resource.Layout.addressPickerList, parent, false);
                ResourceHelpers.SetFrameworkLabelAttributes(view.FindViewById<TextView>(Resource.Id.textField), this[position].ToString(),
                    position == _dialog._selected ? Settings.Views.General.LabelAppearance.LabelFontBold : Settings.Views.General.LabelAppearance.LabelFont,
                    position == _dialog._selected ? Settings.Views.General.PrimaryColor : Settings.Views.General.LabelAppearance.TextColor);
                return view;
            }
        }
    }
}
