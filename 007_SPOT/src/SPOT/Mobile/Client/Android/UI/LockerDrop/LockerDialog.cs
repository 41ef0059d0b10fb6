/*
 * Builds a list dialog from a list of strings. CreateDialog inflates the dialog layout, styles the
 * title from app settings, hides the loading label and binds the strings through the nested
 * adapter, which inflates and styles one row per string. Tapping a row passes that row's
 * zero-based position to the caller's callback and then dismisses the dialog, which is returned
 * without being shown.
 */
using System;
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    public class LockerDialog
    {
        private class LockerAdapter : ArrayAdapter<string>
        {
            private static AppSettings Settings => AndroidApp.Settings;

            /// <summary>
            /// Both resource ids are 0 because GetView inflates its own row layout.
            /// </summary>
            public LockerAdapter(Context context, IList<string> items) : base(context, 0, 0, items)
            {
            }

            /// <summary>
            /// The id is just the position, so ids stay valid only while the list is not changed.
            /// </summary>
            public override long GetItemId(int position)
            {
                return position;
            }

            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                // Recycled rows are reused and only restyled; inflating with attachToRoot false
                // takes layout params from the parent without adding the row to it.
                if (convertView == null)
                    convertView = LayoutInflater.From(Context).Inflate(Resource.Layout.LockerDropDialogItem, parent, false);

                convertView.FindViewById<TextView>(Resource.Id.name_textview)
                    .SetFrameworkLabelAttributes(GetItem(position),
                        Settings.Views.General.DropDownListAppearance.ListItemTitleFont,
                        Settings.Views.General.DropDownListAppearance.ListItemTextColor);

                return convertView;
            }
        }

        private static AppSettings Settings => AndroidApp.Settings;

        public static Dialog CreateDialog(List<string> items, Context context, string title, Action<int> action)
        {
            var dialog = new Dialog(context, 16973840);
            dialog.RequestWindowFeature(1);
            dialog.SetContentView(SYTANOR.Mobile.Client.Android.Resource.Layout.LockerDropDialog);

            dialog.FindViewById<TextView>(Resource.Id.lockerbank_dialog_textview).SetFrameworkLabelAttributes(title,
                Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);

            dialog.FindViewById<TextView>(Resource.Id.loading_dialog_textview).Visibility = ViewStates.Gone;

            var listview = dialog.FindViewById<ListView>(Resource.Id.lockerbank_dialog_listview);
            var adapter = new LockerAdapter(context, items);
            listview.Adapter = adapter;
            // The position indexes the items list passed in, and the callback runs before the
            // dialog closes.
            listview.ItemClick += (sender, args) =>
            {
                action(args.Position);
                dialog.Dismiss();
            };

            return dialog;
        }
    }
}
