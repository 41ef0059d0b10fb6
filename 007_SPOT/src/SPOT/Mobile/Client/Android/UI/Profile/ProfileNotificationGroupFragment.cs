/*
 * Shows a customer's notification preferences as a list of notification types, each followed by
 * one switchable row per delivery method, with a header switch that turns every type off at once.
 * When the activity is created, the fragment either loads the type list and the profile from the
 * customer service or rebuilds the list from a model it already holds. RestoreFromModel then
 * builds the adapter rows and wires row clicks to Model.SelectedNotifications. GetModel gives the
 * current choice, and its JSON snapshot in ModelJson is what IsDataChanged, ConfirmExit and Save
 * compare against. Save sends only the types whose entries differ from the stored profile, then
 * takes a new snapshot.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Android.App;
using Android.OS;
using Android.Runtime;
using Android.Support.V7.App;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Profile.Adapter;
using SPOT.Mobile.Client.Android.UI.Profile.Model;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.UI.Profile.Models;

namespace SPOT.Mobile.Client.Android.UI.Profile
{
    public class ProfileNotificationGroupFragment : RestoreFragment<ProfileNotificationGroupListModel>
    {
        /// <summary>
        /// Method name used as a marker: an entry with this method means its type has every method
        /// turned off, and a row carrying it is never shown as checked.
        /// </summary>
        public const string Disabled = "Disabled";
        private ListView listView;
        private CustomerService _customerService;
        private View footer;
        private View header;
        private SwitchCompat checkBox;
        private NotificationAdapter adapter;
        /// <summary>
        /// Tracks whether header is attached to listView, so edit mode changes add or remove it at
        /// most once.
        /// </summary>
        private bool headerAdded;

        /// <summary>
        /// Stays true until GetNotificationGroups finds a selected method that is not the marker.
        /// The header switch's handler also writes it, and GetModel reads it to decide what is
        /// saved.
        /// </summary>
        private bool disableAll = true;
        private ProfileModel ProfileModel;
        /// <summary>
        /// JSON of GetModel, taken after the list is built and after each successful save. It is
        /// empty until then, which ConfirmExit treats as nothing to confirm.
        /// </summary>
        private string ModelJson = string.Empty;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            _customerService = FragmentWithContextProperty.VELRENIAApp.Services.Customer;

            // Reset for each new instance, so RestoreFromModel adds the padding footer to the list
            // once.
            footer = null;

            // A Model that is already set is kept as is; only a missing one is created, taking its
            // edit mode from the activity's intent.
            if (Model == null)
            {
                Model = new ProfileNotificationGroupListModel
                {
                    Notifications = new List<NotificationModel>(),
                    SelectedNotifications = new List<NotificationModel>(),
                    MethodTitle = new Dictionary<string, string>(),
                    EditMode = ProfileNotificationGroupActivity.GetEditModeFromIntent(Activity.Intent)
                };
            }
        }

        /// <summary>
        /// Switches between read-only and editable rows, and shows the disable-all header only
        /// while editing. Before RestoreFromModel has created the adapter, only Model records the
        /// mode and no view changes.
        /// </summary>
        public void SetEditMode(bool isEditMode)
        {
            if (IsNotReadyWork) return;

            if (Model != null)
                Model.EditMode = isEditMode;

            if (adapter != null)
            {
                adapter.ReadOnly = !isEditMode;
                adapter.NotifyDataSetChanged();

                if (Model.EditMode)
                {
                    if (!headerAdded)
                    {
                        listView.AddHeaderView(header);
                        headerAdded = true;
                    }
                }
                else
                {
                    if (headerAdded)
                    {
                        listView.RemoveHeaderView(header);
                        headerAdded = false;
                    }
                }
            }
        }

        /// <summary>
        /// Runs only once notifications have been loaded. It rebuilds the adapter rows from Model,
        /// resets the header switch to match, attaches the adapter and records the snapshot that
        /// later change checks compare against.
        /// </summary>
        protected override void RestoreFromModel()
        {
            if (Model == null || !Model.IsLoadedNotifications) return;

            // GetNotificationGroups clears this as soon as it finds a selected non-marker method,
            // so the value after the adapter is built tells whether everything is off.
            disableAll = true;

            adapter = new NotificationAdapter(Activity, GetNotificationGroups());
            // The adapter must exist before this line, because setting Checked can raise
            // CheckedChange, whose handler writes to adapter.
            if (checkBox != null)
                checkBox.Checked = disableAll;

            // Called before the adapter is attached, so in edit mode the header is added to
            // listView ahead of its adapter.
            SetEditMode(Model.EditMode);

            listView.Adapter = adapter;
            // Taken after disableAll has been recomputed, so the snapshot matches what the rows
            // now show.
            ModelJson = JsonConvert.SerializeObject(GetModel());
            // Any row toggle cancels disable-all. Turning the header switch off raises its handler
            // when it was on, which clears disableAll so that GetModel returns
            // SelectedNotifications again.
            adapter.OnClick += (groupName, methodName, isChecked) =>
            {
                adapter.DisabledAll = false;
                checkBox.Checked = false;
                adapter.NotifyDataSetChanged();

                // Checking a method removes the type's marker entries and appends the type and
                // method pair without looking for an equal one.
                if (isChecked) //add checked item
                {
                    for (int i = 0; i < Model.SelectedNotifications.Count; i++)
                    {
                        var notificationModel = Model.SelectedNotifications[i];
                        if (groupName == notificationModel.TypeName && notificationModel.MethodName.Equals(Disabled))
                        {
                            Model.SelectedNotifications.RemoveAt(i);
                            i--;
                        }
                    }
                    Model.SelectedNotifications.Add(new NotificationModel { TypeName = groupName, MethodName = methodName });
                    return;
                }

                //remove unchecked item
                bool needAddDisabled = true;
                // Unchecking removes every entry of that type and method, and adds a marker entry
                // if no other method of the type remains. Example: with Orders/Email1 and
                // Orders/PhoneSMS selected, unchecking Email1 leaves PhoneSMS and adds nothing.
                // Unchecking PhoneSMS next leaves no method, so Orders/Disabled is added.
                for (int i = 0; i < Model.SelectedNotifications.Count; i++)
                {
                    var selectedNotification = Model.SelectedNotifications[i];
                    if (selectedNotification.TypeName == groupName)
                    {
                        if (selectedNotification.MethodName == methodName)
                        {
                            Model.SelectedNotifications.RemoveAt(i);
                            i--;
                        }
                        else
                        {
                            needAddDisabled = false;
                        }
                    }
                }

                if (needAddDisabled)
                {
                    Model.SelectedNotifications.Add(new NotificationModel
                    {
                        TypeName = groupName,
                        MethodName = Disabled
                    });
                }
            };

            //solution for hide last item without scrollbar
            if(footer == null)
            {
                // A blank footer view as tall as listview_last_item_padding lets the last row
                // scroll clear of the list's bottom edge.
                footer = new View(Activity);
                footer.LayoutParameters = new AbsListView.LayoutParams(0, Resources.GetDimensionPixelSize(Resource.Dimension.listview_last_item_padding));
                listView.AddFooterView(footer);
            }
        }

        /// <summary>
        /// Resolves to 0 when there is nothing to confirm (not editing, no snapshot yet, or no
        /// change) or when the user answers No. It resolves to 1 when the user answers Yes and Save
        /// succeeds, and to -1 when Save reports failure. The dialog is posted to the fragment's
        /// view so it is shown from the UI thread, and the returned task stays pending until a
        /// button is pressed.
        /// </summary>
        public async Task<int> ConfirmExit()
        {
            if (!Model.EditMode || string.IsNullOrEmpty(this.ModelJson) || !IsDataChanged())
                return await Task.FromResult(0).ConfigureAwait(false);
            TaskCompletionSource<int> tks = new TaskCompletionSource<int>();
            View.Post(() =>
            {
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = FragmentWithContextProperty.Settings.Views.Profile.NotificationsModifiedTitle.Value,
                    Text = FragmentWithContextProperty.Settings.Views.Profile.NotificationsModifiedMessage.Value,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs
                    {
                        Text = FragmentWithContextProperty.Settings.Views.General.Buttons.YesButtonCaption.Value,
                        OnClick = async (sender, dialog) =>
                        {
                            dialog.Dismiss();

                            var result = false;
                            // Save returns true without a request if nothing changed since the
                            // check above.
                            result = await Save();

                            tks.SetResult(result ? 1 : -1);
                        }
                    },
                    NegativeButton = new DialogHelper.DialogHelperButtonArgs(FragmentWithContextProperty.Settings.Views.General.Buttons.NoButtonCaption.Value, (sender, dialog) =>
                    {
                        dialog.Dismiss();
                        tks.SetResult(0);
                    }
                    )
                }, Activity);
            });

            return await tks.Task;
        }
        /// <summary>
        /// A model that already holds loaded notifications is shown without new requests; otherwise
        /// both requests run and the list is built when they finish.
        /// </summary>
        public override void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);

            if (Model == null || !Model.IsLoadedNotifications)
            {
                LoadNotifications();
            }
            else
            {
                RestoreFromModel();
            }
        }

        /// <summary>
        /// The header is inflated here but attached only by SetEditMode while editing. Its name and
        /// description texts are hidden, leaving the title and the switch.
        /// </summary>
        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var result = inflater.Inflate(Resource.Layout.profile_notification_group_fragment, container, false);
            listView = result.FindViewById<ListView>(Resource.Id.notificationGroupsListView);
            header = inflater.Inflate(Resource.Layout.pference_list_cell, listView, false);
            var headerTextView = header.FindViewById<TextView>(Resource.Id.name);
            checkBox = header.FindViewById<SwitchCompat>(Resource.Id.notificationCnceled);

            var headerText = header.FindViewById<TextView>(Resource.Id.description);
            header.FindViewById<TextView>(Resource.Id.title).Text = FragmentWithContextProperty.Settings.Views.Profile.DisableAllNotificationsTitle.Value;
            checkBox.Visibility = ViewStates.Visible;
            headerText.Visibility = ViewStates.Gone;
            headerTextView.Visibility = ViewStates.Gone;

            // Flipping the header switch changes only the disable-all state and how the adapter
            // draws rows. Model.SelectedNotifications is left untouched, so switching it back off
            // makes GetModel return the earlier selection again.
            this.checkBox.CheckedChange += (sender, args) =>
            {
                disableAll = args.IsChecked;
                adapter.DisabledAll = args.IsChecked;
                adapter.NotifyDataSetChanged();
            };

            return result;
        }

        /// <summary>
        /// Returns the selection that would be saved. With disableAll set, it builds one marker
        /// entry per distinct type in Model.Notifications, in order of first appearance: A/Email1,
        /// A/PhoneSMS, B/Email1 give A/Disabled, B/Disabled. Otherwise it returns
        /// Model.SelectedNotifications itself, not a copy.
        /// </summary>
        public List<NotificationModel> GetModel()
        {
            List<NotificationModel> model = new List<NotificationModel>();
            if (disableAll == true)
            {
                List<string> types = new List<string>();
                Model.Notifications.ForEach(item =>
                {
                    if (types.Where(i => i == item.TypeName).FirstOrDefault() == null)
                    {
                        types.Add(item.TypeName);
                        model.Add(new NotificationModel
                        {
                            TypeName = item.TypeName,
                            MethodName = Disabled
                        });
                    }
                });

                return model;
            }

            return Model.SelectedNotifications;
        }

        /// <summary>
        /// Drops every character that is not an ASCII digit before the mask is applied, so "+1
        /// (555) 123" becomes "1555123"; null input is treated as empty.
        /// </summary>
        public static string PhoneNumber(string input, string mask)
        {
            var digits = new Regex("[^0-9]").Replace(input ?? string.Empty, string.Empty);
            return ApplyMask(digits, mask);
        }

        /// <summary>
        /// Each input character fills the leftmost '#' still left in the mask, and the result is
        /// cut just after the last filled slot, which drops trailing literals. Example: digits
        /// "55512" with mask "(###) ###-####" fill slots 1, 2, 3, 6 and 7, giving "(555) 12".
        /// Characters beyond the number of '#' are ignored, and a mask without '#' yields an empty
        /// string.
        /// </summary>
        private static string ApplyMask(string input, string mask)
        {
            if (string.IsNullOrEmpty(input))
                return input;

            if (string.IsNullOrEmpty(mask))
                return input;

            var index = 0;
            var maskChars = mask.ToCharArray();

            foreach (var message in input)
            {
                var i = Array.IndexOf(maskChars, '#');
                if (i != -1)
                {
                    maskChars[i] = message;
                    index = i + 1;
                }
            }

            string result = new string(maskChars);
            if (index < result.Length)
            {
                result = result.Substring(0, index);
            }

            return result;
        }

        /// <summary>
        /// Requests the notification types from the server and the profile through the cache, fills
        /// Model from both, then builds the list. As an async void method, its caller does not wait
        /// for it.
        /// </summary>
        private async void LoadNotifications()
        {
            await RequestWrapper.ExecuteRequest(Activity,
                async (helper) =>
                {
                    // Each returned item becomes one method row under its type, with the item's
                    // Name and Description used as the type's name and description.
                    await _customerService.GetNotifications((notifications) =>
                    {
                        var list = new List<NotificationModel>();

                        foreach (var item in notifications)
                        {
                            var customModel = new NotificationModel
                            {
                                MethodName = item.MethodName,
                                MethodDescription = item.MethodDescription,
                                TypeName = item.Name,
                                TypeDescription = item.Description
                            };
                            list.Add(customModel);
                        }

                        Model.Notifications = list;
                        Model.IsLoadedNotifications = true;
                    }, CachePolicy.Server);

                    // The profile's stored notifications seed the selection, and MethodTitle maps
                    // each method name to the contact value shown on its row.
                    // GetNotificationGroups later leaves out any method whose value is empty or
                    // that has no entry here.
                    await _customerService.GetProfile((model, preferences) =>
                    {
                        ProfileModel = model;

                        Model.SelectedNotifications.AddRange(model.Notifications);

                        var dict = new Dictionary<string, string>
                        {
                            { "Email1", !string.IsNullOrEmpty(ProfileModel.EmailAddress)? ProfileModel.EmailAddress : String.Empty},
                            { "Email2", !string.IsNullOrEmpty(ProfileModel.EmailAddress2)? ProfileModel.EmailAddress2 : String.Empty},
                            { "Email3", !string.IsNullOrEmpty(ProfileModel.EmailAddress3)? ProfileModel.EmailAddress3 : String.Empty},
                            { "Email4", !string.IsNullOrEmpty(ProfileModel.EmailAddress4)? ProfileModel.EmailAddress4 : String.Empty}
                        };

                        // For each phone type, only the first phone of that type is used. Its own
                        // mask wins; otherwise the first mask MaskHelper prefers among the
                        // locality masks is used. A missing phone gives an empty value.
                        var masks = FragmentWithContextProperty.Settings.System.Locality.PhoneMasks.Items.Select(m => m.Mask.Value).ToArray();
                        var phoneCell = ProfileModel.Phones.FirstOrDefault(p => string.Equals(p.PhoneType, PhoneType.Cell.ToString()));
                        dict["PhoneCell"] = PhoneNumber(phoneCell?.Number ?? string.Empty, !string.IsNullOrEmpty(phoneCell?.PhoneMask) ? phoneCell?.PhoneMask :
                            MaskHelper.GetPreferredMasks(phoneCell?.Number ?? string.Empty, masks).FirstOrDefault());
                        var phoneHome = ProfileModel.Phones.FirstOrDefault(p => string.Equals(p.PhoneType, PhoneType.Home.ToString()));
                        dict["PhoneHome"] = PhoneNumber(phoneHome?.Number ?? string.Empty, !string.IsNullOrEmpty(phoneHome?.PhoneMask) ? phoneHome?.PhoneMask :
                            MaskHelper.GetPreferredMasks(phoneHome?.Number ?? string.Empty, masks).FirstOrDefault());
                        var phoneWork = ProfileModel.Phones.FirstOrDefault(p => string.Equals(p.PhoneType, PhoneType.Work.ToString()));
                        dict["PhoneWork"] = PhoneNumber(phoneWork?.Number ?? string.Empty, !string.IsNullOrEmpty(phoneWork?.PhoneMask) ? phoneWork?.PhoneMask :
                            MaskHelper.GetPreferredMasks(phoneWork?.Number ?? string.Empty, masks).FirstOrDefault());
                        var phoneOther = ProfileModel.Phones.FirstOrDefault(p => string.Equals(p.PhoneType, PhoneType.Other.ToString()));
                        dict["PhoneOther"] = PhoneNumber(phoneOther?.Number ?? string.Empty, !string.IsNullOrEmpty(phoneOther?.PhoneMask) ? phoneOther?.PhoneMask :
                            MaskHelper.GetPreferredMasks(phoneOther?.Number ?? string.Empty, masks).FirstOrDefault());
                        var phonePrimary = ProfileModel.Phones.FirstOrDefault(p => string.Equals(p.PhoneType, PhoneType.Primary.ToString()));
                        dict["PhonePrimary"] = PhoneNumber(phonePrimary?.Number ?? string.Empty, !string.IsNullOrEmpty(phonePrimary?.PhoneMask) ? phonePrimary?.PhoneMask :
                            MaskHelper.GetPreferredMasks(phonePrimary?.Number ?? string.Empty, masks).FirstOrDefault());

                        // The SMS row lists the raw, unmasked numbers of the cell, home, work,
                        // other and primary phones in that order, one per line, skipping empty
                        // ones. Example: cell "5551234" and work "5559876" give those two numbers
                        // separated by a newline.
                        var smsPhones = "";
                        Action<string> addSMSPhone = s =>
                        {
                            smsPhones += ((s.NullIfEmpty()) != null) ? ((smsPhones.Length > 0) ? "\n" : "") + s : "";
                        };


                        if (phoneCell?.Number.NullIfEmpty() != null) addSMSPhone(phoneCell.Number.ToString());
                        if (phoneHome?.Number.NullIfEmpty() != null) addSMSPhone(phoneHome.Number.ToString());
                        if (phoneWork?.Number.NullIfEmpty() != null) addSMSPhone(phoneWork.Number.ToString());
                        if (phoneOther?.Number.NullIfEmpty() != null) addSMSPhone(phoneOther.Number.ToString());
                        if (phonePrimary?.Number.NullIfEmpty() != null) addSMSPhone(phonePrimary.Number.ToString());

                        dict["PhoneSMS"] = smsPhones;

                        Model.MethodTitle = dict;
                    }, CachePolicy.Cache);

                    // Runs after both requests have been awaited, so rows are built from the
                    // loaded types, selection and titles together.
                    RestoreFromModel();
                });
        }

        /// <summary>
        /// Produces the adapter rows: a group header whenever an item's type differs from the
        /// previous header's title, then one row per method. Items of one type must therefore be
        /// adjacent in Model.Notifications, or the type gets more than one header.
        /// </summary>
        private List<object> GetNotificationGroups()
        {
            var result = new List<object>();
            var group = new ProfileNotificationGroupModel();

            foreach (var item in Model.Notifications)
            {
                if (item.TypeName != group.Title) //add group header
                {
                    group = new ProfileNotificationGroupModel
                    {
                        Title = item.TypeName,
                        Description = item.TypeDescription
                    };
                    result.Add(group);
                }

                var value = false;

                // A row is checked when the selection holds its type and method and the method is
                // not the marker. The first such match also clears disableAll, even for a row the
                // filter below removes.
                foreach (var selNotif in Model.SelectedNotifications)
                {
                    if (item.TypeName == selNotif.TypeName && item.MethodName == selNotif.MethodName && item.MethodName != Disabled)
                    {
                        value = true;
                        disableAll = false;
                        break;
                    }
                }

                result.Add(new ProfileNotificationModel
                {
                    Name = item.MethodDescription,
                    MethodName = item.MethodName,
                    MethodDisplayName = Model.MethodTitle.ContainsKey(item.MethodName) ? Model.MethodTitle[item.MethodName] : null,
                    MethodDescription = item.MethodDescription,
                    GroupName = group.Title,
                    Value = value,
                    Title = MethodType(item.MethodName),
                });
            }

            // Headers are always kept, so a type whose methods all lack a display value still
            // shows as an empty group.
            return result.Where(m => m is ProfileNotificationGroupModel || !string.IsNullOrEmpty(((ProfileNotificationModel)m).MethodDisplayName)).ToList();

        }

        /// <summary>
        /// Gives the same result as Save: true when nothing changed or the profile was saved.
        /// </summary>
        public async Task<bool> OnSaveClick()
        {
            return await Save();
        }

        /// <summary>
        /// Compares JSON text, so order counts. With A/Email1 and A/PhoneSMS selected, unchecking
        /// and then rechecking Email1 leaves A/PhoneSMS, A/Email1, which is reported as a change.
        /// </summary>
        public bool IsDataChanged()
        {
            var modelJson = JsonConvert.SerializeObject(GetModel());
            if (modelJson != ModelJson)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Returns false without Model, and true without a request when nothing changed. Otherwise
        /// result is set only after SaveProfile returns, so it stays false when the request body
        /// stops before that point.
        /// </summary>
        public async Task<bool> Save()
        {
            bool result = false;

            if (Model == null)
            {
                return result;
            }

            if (!IsDataChanged())
            {
                result = true;
                return result;
            }

            await RequestWrapper.ExecuteRequest(Activity,
            async (helper) =>
            {
                // ProfileModel is assigned only in the profile callback of LoadNotifications. The
                // request carries just the changed types; afterwards a copy of the full current
                // list is stored back, so later edits to the selection do not alter it.
                var prevNotifications = ProfileModel.Notifications;
                var curnotifications = GetModel();

                ProfileModel.Notifications = GetNotificationDiff(prevNotifications, curnotifications);
                await _customerService.SaveProfile(ProfileModel);

                ProfileModel.Notifications = new List<NotificationModel>(curnotifications);
                SharedHelper.IsCustomerProfileWasChanged(this.Activity, true);

                result = true;

                // New snapshot, so IsDataChanged and ConfirmExit now compare against what was just
                // saved.
                ModelJson = JsonConvert.SerializeObject(GetModel());
                FragmentWithContextProperty.VELRENIAApp.EventLogger.NotifyEvent("profile_event",
                    new Tuple<string, string>("method", "EDIT"),
                    new Tuple<string, string>("value", "NOTIFICATIONS")
                );


            });

            return result;
        }

        /// <summary>
        /// Collects each type that has an entry in one list with no matching type and method in the
        /// other, then returns the current entries of those types in current order. Example:
        /// previous A/Email1, B/PhoneSMS and current A/Email1, B/Disabled give B/Disabled. A type
        /// found only in the previous list adds nothing, since it has no current entries.
        /// </summary>
        private List<NotificationModel> GetNotificationDiff(List<NotificationModel> prevNotifications, List<NotificationModel> curnotifications)
        {
            var notifications = new List<NotificationModel>();
            // A type whose methods changed goes whole, so that a method turned off is left out of it.
            Func<NotificationModel, List<NotificationModel>, bool> isNew = (notification, others) => !others.Any(n => n.MethodName == notification.MethodName && n.TypeName == notification.TypeName);
            var changedTypes = curnotifications.Where(n => isNew(n, prevNotifications)).Concat(prevNotifications.Where(n => isNew(n, curnotifications))).Select(n => n.TypeName).ToList();
            for (int i = 0; i < curnotifications.Count; i++)
            {
                NotificationModel notification = curnotifications[i];
                if (changedTypes.Contains(notification.TypeName))
                {
                    notifications.Add(notification);
                }
            }

            return notifications;
        }

        /// <summary>
        /// Maps a method name to the settings hint text used as its row title; any other name gives
        /// null.
        /// </summary>
        private string MethodType(string type)
        {

            switch (type)
            {
                case "PhoneSMS":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodPhoneSMSHint.Value;
                case "PhoneWork":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodPhoneWorkHint.Value;
                case "PhoneOther":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodPhoneOtherHint.Value;
                case "PhoneHome":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodPhoneHomeHint.Value;
                case "PhonePrimary":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodPhonePrimaryHint.Value;
                case "Email1":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodEmail1Hint.Value;
                case "Email2":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodEmail2Hint.Value;
                case "Email3":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodEmail3Hint.Value;
                case "Email4":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodEmail4Hint.Value;
                case "PhoneCell":
                    return FragmentWithContextProperty.Settings.Views.Profile.NotificationMethodPhoneCellHint.Value;
                default:
                    break;
            }

            return null;
        }
    }
}
