/*
 * Shows a title-less dialog listing recent locker banks, each as its LocalNodeKey above its
 * address, followed by one extra row labelled with FindLockerLocationViewTitle. Tapping a bank row
 * passes that bank's ID to the callback, while tapping the extra row on a first selection passes
 * Guid.Empty; either way the dialog then dismisses itself. The adapter's Count is one more than
 * the array length, and both the click handler and GetView treat the last position as the extra
 * row.
 */
using System;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    public class LockerSelectBankDialog : Dialog
    {
        private LockerBankEntry[] _lockerBanks;
        Guid lockerBankId;
        Action<Guid> callback;
        private static AppFramework.AppSettings Settings => AndroidApp.Settings;
        private LockerBankEntry _selectedBank;

        public LockerSelectBankDialog(Context context, LockerBankEntry[] recentLockerBanks, Guid lockerBankId, Action<Guid> action) : base(context, global::Android.Resource.Style.ThemeDialog)
        {
            _lockerBanks = recentLockerBanks;
            this.lockerBankId = lockerBankId;
            callback = action;

            RequestWindowFeature((int)WindowFeatures.NoTitle);
            SetContentView(Resource.Layout.dialog_selectlockerbank);

            ResourceHelpers.SetFrameworkLabelAttributes(
                (TextView)FindViewById(Resource.Id.dialogSelectLockerBank_title),
                Settings.Views.LockerDropOff.SelectLockerLocationViewTitle,
                Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);

            var lv = (ListView)FindViewById(Resource.Id.dialogSelectLockerBank_list);

            // The adapter and the click handler share the same array, so list positions map
            // directly to array indexes for every row except the last.
            var adapter = new LockerAdapter(recentLockerBanks);
            lv.Adapter = adapter;

            lv.ItemClick += (sender, args) =>
            {
                // Only positions below Count - 1 are banks. The trailing row leaves _selectedBank
                // as it was, so with no earlier selection the callback gets Guid.Empty. For
                // example, with 3 banks Count is 4: positions 0 to 2 pick a bank, and position 3
                // is the extra row.
                if (args.Position < adapter.Count - 1)
                    _selectedBank = recentLockerBanks[args.Position];

                if (_selectedBank != null)
                    callback?.Invoke(_selectedBank.ID);
                else
                    callback?.Invoke(Guid.Empty);

                // Dismisses after every tap, whichever row was chosen.
                Dismiss();
            };
        }

        private class LockerAdapter : BaseAdapter<LockerBankEntry>
        {
            private static AppFramework.AppSettings Settings => AndroidApp.Settings;
            private LockerBankEntry[] items;

            public LockerAdapter(LockerBankEntry[] items)
            {
                this.items = items;
            }

            public override long GetItemId(int position)
            {
                return 0;
            }

            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                // Inflates a new row on each call and ignores any recycled convertView, so every
                // row starts from the layout's default visibility.
                convertView = LayoutInflater.From(parent.Context).Inflate(Resource.Layout.listitem_text, parent, false);

                var tvTitle = convertView.FindViewById<TextView>(Resource.Id.listItemText_title);
                var tvText = convertView.FindViewById<TextView>(Resource.Id.listItemText_text);

                // The trailing row shows only the title label, with no address line.
                if (position == Count - 1)
                {
                    tvText.Visibility = ViewStates.Gone;
                    ResourceHelpers.SetFrameworkLabelAttributes(tvTitle, Settings.Views.LockerDropOff.FindLockerLocationViewTitle.Value,
                        Settings.Views.General.DropDownListAppearance.ListItemTitleFont, Settings.Views.General.DropDownListAppearance.ListItemTitleColor);
                }
                else
                {
                    var lockerBank = items[position];

                    tvTitle.Visibility = ViewStates.Visible;
                    tvText.Visibility = ViewStates.Visible;
                    ResourceHelpers.SetFrameworkLabelAttributes(tvTitle, lockerBank.LocalNodeKey,
                        Settings.Views.General.DropDownListAppearance.ListItemTitleFont, Settings.Views.General.DropDownListAppearance.ListItemTitleColor);
                    ResourceHelpers.SetFrameworkLabelAttributes(tvText, lockerBank.Address.ToString(),
                        Settings.Views.General.DropDownListAppearance.ListItemTextFont, Settings.Views.General.DropDownListAppearance.ListItemTextColor);
                }

                return convertView;
            }

            /// <summary>
            /// One more than the array length, for the trailing row, which has no entry in items.
            /// </summary>
            public override int Count => items.Length + 1;
            public override LockerBankEntry this[int position] => items[position];
        }
    }
}
