/*
 * Builds, but does not show, a full-screen translucent dialog that lists strings for the user to
 * pick from. CreateDialog fills the dialog's layout and hides the message area. When no title is
 * given, it also hides the title and its divider. The strings are bound through AddressAdapter.
 * Tapping a row passes its position to the caller's callback and then dismisses the dialog, and
 * the caller must show the returned dialog.
 */
using System;
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Views;
using Android.Widget;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.AppFramework;


namespace SPOT.Mobile.Client.Android.UI.Stores
{
    class ProfileAddressDialog
    {
        private static AppSettings Settings
        {
            get { return AndroidApp.Settings; }
        }

        public static Dialog CreateDialog(
            List<string> items,
            Context context, 
            string title,
            Action<int> action)
        {
            var dlg = new Dialog(context, global::Android.Resource.Style.ThemeTranslucentNoTitleBar);
            dlg.RequestWindowFeature((int) WindowFeatures.NoTitle);
            dlg.SetContentView(Resource.Layout.addressPickerDialog);
            var titleView = (TextView)dlg.FindViewById(Resource.Id.alertTitle);
            var container = dlg.FindViewById(Resource.Id.titleDivider);
            // A null or empty title hides both the title and its divider, so the list starts at
            // the top of the dialog.
            if (string.IsNullOrEmpty(title))
            {
                titleView.Visibility = ViewStates.Gone;
                container.Visibility = ViewStates.Gone;
            }
            else
            {
                titleView.Visibility = ViewStates.Visible;
                container.Visibility = ViewStates.Visible;
                ResourceHelpers.SetFrameworkLabelAttributes(titleView, title,
                    Settings.Views.General.LabelAppearance.LabelFontBold,
                    Settings.Views.General.PrimaryColor);
            }

            var message = (TextView)dlg.FindViewById(Resource.Id.message);
            message.Visibility = ViewStates.Gone;

            var list = (ListView)dlg.FindViewById(Resource.Id.select_dialog_listview);
            var adapter = new AddressAdapter(context, items);
            list.Adapter = adapter;
            // The callback runs before Dismiss and receives the row's index in the items list, so
            // the caller maps it back to its own data.
            list.ItemClick += (sender, args) =>
            {
                action(args.Position);
                dlg.Dismiss();
            };

            return dlg;
        }

        private class AddressAdapter : ArrayAdapter<string>
        {
            private static AppSettings Settings
            {
                get { return AndroidApp.Settings; }
            }

            /// <summary>
            /// A row's ID is its position, so the position and id in ItemClick agree.
            /// </summary>
            public override long GetItemId(int position)
            {
                return position;
            }

            /// <summary>
            /// The resource and text field IDs are passed as 0 because GetView inflates and fills
            /// its own layout instead of leaving that to the base class.
            /// </summary>
            public AddressAdapter(
                Context context,
                IList<string> items)
                : base(context, 0, 0, items)
            {
            }

            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                // A recycled view is kept, and because its text and style are set again below, no
                // text from its old row remains.
                if (convertView == null)
                {
                    convertView = LayoutInflater.From(Context).Inflate(Resource.Layout.addressPickerList, parent, false);
                }

                var textView = convertView.FindViewById<TextView>(Resource.Id.textField);
                ResourceHelpers.SetFrameworkLabelAttributes(textView, GetItem(position),
                    Settings.Views.General.LabelAppearance.LabelFont,
                    Settings.Views.General.LabelAppearance.TextColor);

                return convertView;
            }
        }
    }
}
