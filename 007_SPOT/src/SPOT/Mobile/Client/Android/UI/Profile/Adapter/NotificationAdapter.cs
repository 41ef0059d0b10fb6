/*
 * Displays a mixed list of notification group headers and individual notification switches,
 * picking the row layout by the runtime type of each item. Group items get a title and description
 * that collapse when they have no text. Notification items show either a toggle switch or, in
 * ReadOnly mode, a text caption for the current state. When a switch is toggled, the adapter
 * writes the new state back into the item and reports group name, method name and new state
 * through OnClick. ReadOnly and DisabledAll are read on every GetView call, so changing them takes
 * effect only on rows built afterwards.
 */
using Android.Content;
using Android.Graphics;
using Android.Runtime;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Widget;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using System;
using System.Collections.Generic;
using SPOT.Mobile.Client.Android.UI.Profile.Model;

namespace SPOT.Mobile.Client.Android.UI.Profile.Adapter
{
    /// <summary>
    /// Items are held as object so headers and notifications can share one list; their order in
    /// that list is the order they are displayed.
    /// </summary>
    public class NotificationAdapter : ArrayAdapter<object>
    {
        private static SPOT.Mobile.Client.AppFramework.AppSettings Settings => AndroidApp.Settings;
        /// <summary>
        /// When true, notification rows show only a state caption; no switch is visible and no
        /// handlers are attached.
        /// </summary>
        public bool ReadOnly { get; set; }

        /// <summary>
        /// When true, every switch is drawn unchecked whatever the item's Value; the item's stored
        /// Value is left unchanged.
        /// </summary>
        public bool DisabledAll { get; set; }

        /// <summary>
        /// Receives group name, method name and new checked state; it is invoked unguarded, so it
        /// must be set before any row is toggled in editable mode.
        /// </summary>
        public Action<string, string, bool> OnClick;

        public NotificationAdapter(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public NotificationAdapter(Context context, List<object> notificationGroups) : base(context, 0, notificationGroups)
        {
        }

        /// <summary>
        /// The id is just the position, so it does not follow an item that moves within the list.
        /// </summary>
        public override long GetItemId(int position)
        {
            return position;
        }

        /// <summary>
        /// Each call inflates a fresh row instead of reusing convertView, so the handlers attached
        /// below belong to this row only; an item of any other type returns convertView exactly as
        /// it was passed in.
        /// </summary>
        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            var item = GetItem(position);
            // Exact type comparison, so a subclass of either model matches neither branch.
            if (item.GetType() == typeof(ProfileNotificationGroupModel))
            {
                var model = (ProfileNotificationGroupModel)item;
                convertView = LayoutInflater.From(Context).Inflate(Resource.Layout.li_Profile_NotificationsGroup, parent, false);
                TextView tv = convertView.FindViewById<TextView>(Resource.Id.tvTitle);
                TextView tvDesc = convertView.FindViewById<TextView>(Resource.Id.tvDescription);
                tv.SetFrameworkLabelAttributes(model.Title, Settings.Views.General.LabelAppearance.LabelFontSemibold, Settings.Views.General.PrimaryColor);
                tvDesc.SetFrameworkLabelAttributes(model.Description, Settings.Views.General.LabelAppearance.LabelFontLight, Settings.Views.General.LabelAppearance.TextColor);
                // The title and description rows collapse when NullIfEmpty reports no text, so a
                // group with only a title takes no room for its description.
                tv.Visibility = model.Title.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
                tvDesc.Visibility = model.Description.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;
            }
            else if (item.GetType() == typeof(ProfileNotificationModel))
            {
                var notification = (ProfileNotificationModel) item;
                convertView = LayoutInflater.From(Context).Inflate(Resource.Layout.li_Profile_NotificationsItem, parent, false);
                TextView tv = convertView.FindViewById<TextView>(Resource.Id.tvTitle);
                var checkBox = convertView.FindViewById<SwitchCompat>(Resource.Id.switchItem);
                TextView readOnlyItem = convertView.FindViewById<TextView>(Resource.Id.tvDescription);
                TextView tvMethodTitle = convertView.FindViewById<TextView>(Resource.Id.tv_ssi_caption);
                // The read-only caption follows notification.Value alone; DisabledAll does not
                // change it.
                var stateCaption = notification.Value ? Settings.Views.General.StateList.StateOnCaption : Settings.Views.General.StateList.StateOffCaption;

                convertView.SetBackgroundColor(Color.White);
                // Drawable alpha runs from 0 to 255, so 25 leaves the white background at about
                // 10% opacity.
                convertView.Background.SetAlpha(25);

                checkBox.SetFrameworkLabelAttributes(string.Empty, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
                checkBox.SetFrameworkSelectedColor(Settings.Views.General.ButtonAppearance.CautionButtonBackgroundGradientColor1);
                readOnlyItem.SetFrameworkLabelAttributes(stateCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.PrimaryColor);
                
                tvMethodTitle.SetFrameworkLabelAttributes(notification.Title, Settings.Views.General.LabelAppearance.LabelFontSemibold, Settings.Views.General.PrimaryColor);
                tv.SetFrameworkLabelAttributes(notification.MethodDisplayName, Settings.Views.General.LabelAppearance.LabelFontSemibold, Settings.Views.General.LabelAppearance.TextColor);
                tvMethodTitle.Visibility = notification.Title.NullIfEmpty() == null ? ViewStates.Gone : ViewStates.Visible;

                tvMethodTitle.Text = notification.Title;
                tv.Text = notification.MethodDisplayName;

                // The switch and the read-only caption share one spot: exactly one of them is
                // visible.
                checkBox.Visibility = ReadOnly ? ViewStates.Gone : ViewStates.Visible;
                readOnlyItem.Visibility = ReadOnly ? ViewStates.Visible : ViewStates.Gone;

                if (!ReadOnly)
                {
                    // Tapping anywhere on the row flips the switch, which then raises
                    // CheckedChange below just as a direct tap would.
                    convertView.Click += (sender, args) =>
                    {
                        checkBox.Checked = !checkBox.Checked;
                    };

                    // The initial state is set before the CheckedChange handler is attached, so
                    // filling in the row does not write back to the item or call OnClick.
                    checkBox.Checked = !DisabledAll && notification.Value;
                    checkBox.CheckedChange += (sender, args) =>
                    {
                        // Storing the state in the item means a later rebuild of this row shows
                        // the user's choice; for example, turning a switch on sets Value to true,
                        // then calls OnClick(GroupName, MethodName, true).
                        notification.Value = args.IsChecked;
                        OnClick(notification.GroupName, notification.MethodName, args.IsChecked);
                    };
                }
            }

            return convertView;
        }
    }
}
