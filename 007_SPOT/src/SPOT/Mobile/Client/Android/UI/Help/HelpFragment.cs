/*
 * Shows the help menu. Once the activity exists, it loads the store list, puts the customer's own
 * store first and drops stores excluded from lists. It then builds menu entries from settings,
 * each carrying its own click action, and one ItemClick handler forwards taps to the entry at the
 * tapped position. Store information, phone and email entries depend on the first store, and
 * feedback needs at least one store. The About entry is always added. Model holds the store array,
 * and RestoreFromModel rebuilds the adapter from it.
 */
using Android.App;
using Android.Content;
using Android.Net;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;

using Newtonsoft.Json;

using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.ContactUs;
using SPOT.Mobile.Client.Android.UI.Help.Model;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Menu;
using SPOT.Mobile.Client.Android.UI.Stores;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System;
using System.Linq;
using Uri = Android.Net.Uri;

namespace SPOT.Mobile.Client.Android.UI.Help
{
    public class HelpFragment : RestoreFragment<HelpModel>
    {
        private OrderService _orderService;
        /// <summary>
        /// Set in OnCreateView. The request callback and RestoreFromModel both use it, so the view
        /// must exist before they run.
        /// </summary>
        private ListView _helpList;

        private CustomerService _customerService;
        /// <summary>
        /// Filled when About is chosen, either from the locally held key or from a customer fetch,
        /// and then handed to the dialog.
        /// </summary>
        private string _customerKey;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // The services are taken here so they are ready before OnActivityCreated starts the
            // store request.
            _orderService = VELRENIAApp.Services.Order;
            _customerService = VELRENIAApp.Services.Customer;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.FragmentHelp, container, false);
            view.FindViewById<ImageView>(Resource.Id.companyLogo).SetFrameworkImage(Settings.Views.General.CompanyLogo);
            view.FindViewById<TextView>(Resource.Id.menuTitle).SetFrameworkLabelAttributes(Settings.Views.Menu.MenuCaption, Settings.Views.General.ViewTitleFontBold, Settings.Views.General.PrimaryColor);
            _helpList = view.FindViewById<ListView>(Resource.Id.helpList);
            return view;
        }

        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);
            // Each activity creation starts from a fresh model, so Stores stays null until the
            // callback fills it.
            Model = new HelpModel();
            await RequestWrapper.ExecuteRequest(this.Activity, async helper =>
            {
                try
                {
                    Guid customerStoreId = _customerService.GetCustomerStoreID();
                    await _orderService.GetStores(stores =>
                    {
                        // Returns early when IsNotReadyWork is true, leaving the model and the
                        // list untouched.
                        if (IsNotReadyWork)
                            return;

                        // The first pass sizes the array. count includes the customer's store plus
                        // every non-excluded store, and index becomes 1 when the customer's store
                        // is present, so the others start after slot 0. For example, stores A
                        // (excluded), B (customer's), C and D give index 1 and count 3.
                        int index = 0;
                        int count = 0;
                        foreach (var store in stores)
                        {

                            if (store.StoreID == customerStoreId)
                            {
                                index++;
                                count++;
                            }
                            else if (!store.WebExcludeFromLists)
                            {
                                count++;
                            }
                        }

                        // With no kept stores, Stores stays null. In the second pass the
                        // customer's store goes to slot 0 even if it is excluded, and the others
                        // fill from index in list order, so the example becomes [B, C, D]. Without
                        // the customer's store, index is 0 and the others start at slot 0.
                        if (count > 0)
                        {
                            Model.Stores = new GetStoreListReturnObjectItem[count];
                            foreach (var store in stores)
                            {
                                if (store.StoreID == customerStoreId)
                                {
                                    Model.Stores[0] = store;
                                }
                                else if (!store.WebExcludeFromLists)
                                {
                                    Model.Stores[index++] = store;
                                }
                            }
                        }
                        // Runs even when no store was kept, so entries that need no store data
                        // still appear.
                        RestoreFromModel();
                    });
                }
                catch (SPOTAPILoginException e)
                {
                    // A login failure logs the user out. The click handler below is still attached
                    // afterwards.
                    LogoutHandler.PerformLogout(Activity, e);
                }

                // Registered once the store request has finished. It runs the OnSelected action of
                // the adapter entry at the tapped position, if that entry has one.
                _helpList.ItemClick += (sender, args) =>
                {
                    if (_helpList.Adapter is MenuArrayAdapter adapter)
                    {
                        adapter[args.Position].OnSelected?.Invoke(sender, args);
                    }
                };
            });
        }

        protected override void RestoreFromModel()
        {
            if (IsNotReadyWork)
                return;
            // A new adapter is built on every call, so the list reflects the current settings and
            // Model.Stores.
            var adapter = new MenuArrayAdapter(this.Context, this.GetMenuItems());
            _helpList.Adapter = adapter;
        }

        private JavaList<MenuItem> GetMenuItems()
        {
            var items = new JavaList<MenuItem>();

            if (Settings.Views.Help.StoreInformationEnable.Value)
            {
                // As filled above, Stores is either null or non-empty. If the array, the address
                // or a field is null, ?. turns it into an empty-string check or a zero coordinate,
                // which skips the entry. The entry appears when street, city and zip are all
                // present, or when both latitude and longitude are nonzero.
                if (!(string.IsNullOrEmpty(this.Model.Stores?[0].MapAddress?.Address1) ||
                    string.IsNullOrEmpty(this.Model.Stores?[0].MapAddress?.City) ||
                    string.IsNullOrEmpty(this.Model.Stores?[0].MapAddress?.Zip)) ||
                    (
                        (this.Model.Stores?[0].MapAddress?.GeoLatitude ?? 0) != 0 &&
                        (this.Model.Stores?[0].MapAddress?.GeoLongitude ?? 0) != 0
                     )
                )
                {
                    items.Add(new MenuItem()
                    {
                        Icon = Settings.Views.Help.StoreInformationIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()),
                        Text = Settings.Views.Help.StoreInformationCaption.Value,
                        OnSelected = (sender, args) =>
                        {
                            var intent = new Intent(this.Context, typeof(StoresActivity));
                            // The whole store array goes to StoresActivity as JSON under the
                            // "stores" extra.
                            intent.PutExtra("stores", JsonConvert.SerializeObject(this.Model.Stores));
                            StartActivity(intent);
                        }
                    });
                }
            }

            if (Settings.Views.Help.StorePhoneEnable.Value)
            {
                if (!string.IsNullOrEmpty(this.Model.Stores?[0].PhysicalAddress?.Phone))
                {
                    // Collects the non-empty phone masks from locality settings. A null Items list
                    // yields an empty array.
                    string[] masks = Settings.System.Locality.PhoneMasks.Items?.
                        Where(i => !string.IsNullOrEmpty(i.Mask.Value)).
                        Select(i => i.Mask.Value).ToArray() ?? new string[0];

                    // The masked number is used only as the label. Dialing below uses the raw
                    // stored phone.
                    String phone = MaskHelper.PhoneNumber(this.Model.Stores[0].PhysicalAddress?.Phone, masks);
                    items.Add(new MenuItem()
                    {
                        Icon = Settings.Views.Menu.OnMyWayIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()),
                        Text = phone,
                        OnSelected = (sender, args) =>
                        {
                            VELRENIAApp.EventLogger.NotifyEvent("help_event", new Tuple<string, string>("value", "CALL_HELP"));
                            Uri number = Uri.Parse("tel:" + this.Model.Stores[0].PhysicalAddress.Phone);
                            // ActionDial opens the dialer with the number filled in. It does not
                            // place the call.
                            Intent intent = new Intent(Intent.ActionDial, number);
                            StartActivity(intent);
                        }
                    });
                }
            }

            if (Settings.Views.Help.StoreEmailEnable.Value)
            {
                if (!string.IsNullOrEmpty(this.Model.Stores?[0].ContactEmailAddress))
                {
                    items.Add(new MenuItem()
                    {
                        Icon = Settings.Views.Help.StoreEmailIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()),
                        Text = this.Model.Stores[0].ContactEmailAddress,
                        OnSelected = (sender, args) =>
                        {
                            VELRENIAApp.EventLogger.NotifyEvent("help_event", new Tuple<string, string>("value", "EMAIL_HELP"));
                            // Sends to the store's address with a fixed subject. The
                            // message/rfc822 type asks for apps that handle email messages.
                            Intent intent = new Intent(Intent.ActionSend);
                            intent.PutExtra(Intent.ExtraEmail, new string[] { this.Model.Stores[0].ContactEmailAddress });
                            intent.PutExtra(Intent.ExtraSubject, "Mobile App Question");
                            intent.SetType("message/rfc822");
                            StartActivity(intent);
                        }
                    });
                }
            }

            // The FAQ and website entries each need their enable flag and a non-empty URL. They
            // don't depend on store data.
            if (Settings.Views.Help.FAQsEnable.Value &&
                !string.IsNullOrEmpty(Settings.Views.Help.FAQsURL.Value))
            {
                items.Add(new MenuItem()
                {
                    Icon = Settings.Views.Menu.HelpIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()),
                    Text = Settings.Views.Help.FAQsCaption.Value,
                    OnSelected = (sender, args) =>
                    {
                        VELRENIAApp.EventLogger.NotifyEvent("help_event", new Tuple<string, string>("value", "FAQ"));
                        Uri uri = Uri.Parse(Settings.Views.Help.FAQsURL.Value);
                        Intent intent = new Intent(Intent.ActionView, uri);
                        StartActivity(intent);
                    }
                });
            }

            if (Settings.Views.Help.WebsiteEnable.Value &&
                !string.IsNullOrEmpty(Settings.Views.Help.WebsiteURL.Value))
            {
                items.Add(new MenuItem()
                {
                    Icon = Settings.Views.Help.WebsiteIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()),
                    Text = Settings.Views.Help.WebsiteCaption.Value,
                    OnSelected = (sender, args) =>
                    {
                        VELRENIAApp.EventLogger.NotifyEvent("help_event", new Tuple<string, string>("value", "WEBSITE"));
                        Uri uri = Uri.Parse(Settings.Views.Help.WebsiteURL.Value);
                        Intent intent = new Intent(Intent.ActionView, uri);
                        StartActivity(intent);
                    }
                });
            }

            // Feedback requires at least one store, because the array is passed to
            // ContactUsActivity as JSON.
            if (Settings.Views.Help.FeedbackEnable.Value &&
                this.Model.Stores != null && this.Model.Stores.Any())
            {
                items.Add(new MenuItem()
                {
                    Icon = Settings.Views.Help.FeedbackIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()),
                    Text = Settings.Views.Help.FeedbackCaption.Value,
                    OnSelected = (sender, args) =>
                    {
                        var intent = new Intent(this.Context, typeof(ContactUsActivity));
                        intent.PutExtra("stores", JsonConvert.SerializeObject(this.Model.Stores));
                        StartActivity(intent);
                    }
                });
            }

            // About is added on every call, always as the last entry.
            items.Add(new MenuItem()
            {
                Icon = Settings.Views.Menu.MyOrdersIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()),
                Text = Settings.Views.Help.AboutCaption.Value,
                OnSelected = async (sender, args) =>
                {
                    VELRENIAApp.EventLogger.NotifyEvent("help_event", new Tuple<string, string>("value", "ABOUT"));
                    // Uses the locally held lexical key when there is one. Otherwise it fetches
                    // the customer and takes CustomerKey from the response.
                    _customerKey = _customerService.GetCustomerLexicalKey();
                    if (string.IsNullOrEmpty(_customerKey))
                    {
                        await RequestWrapper.ExecuteRequest(this.Activity, async helper =>
                        {
                            await _customerService.GetCustomer(customer =>
                            {
                                _customerKey = customer.CustomerKey;
                                // The fetch callback shows the dialog through RunOnUiThread, so
                                // the fragment transaction runs on the UI thread.
                                this.Activity.RunOnUiThread(() =>
                                {
                                    ShowAbout();
                                });
                            });
                        });
                    }
                    else
                    {
                        ShowAbout();
                    }
                }
            });

            return items;
        }

        private void ShowAbout()
        {
            // The dialog captures the current _customerKey at creation. The "aboutTag" tag
            // identifies it in FragmentManager.
            HelpAboutDialogFragment helpAboutDialogFragment = HelpAboutDialogFragment.NewInstance(_customerKey);
            helpAboutDialogFragment.SetTargetFragment(this, 0);
            helpAboutDialogFragment.Show(FragmentManager, "aboutTag");
        }
    }
}
