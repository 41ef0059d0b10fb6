/*
 * Decides whether the device already has a usable license and, if not, lists license options for
 * the user to pick from. When the page is built without arguments, its Title is empty, so
 * OnAppearing hides the content and runs TryRecoverLicense. If a license is found it opens the
 * main page; otherwise LoadOptions fetches the choices and ShowOptions renders them. When the page
 * is built with a list, the options are shown at once and the startup check is skipped. Both
 * retrieval methods clear the login PIN around the server call and store the text elements and
 * features in SPOTApp, which ShowOptions later reads.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SPOT.App.ViewModels;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using static SPOT.App.Core.APITChannel;
using SPOT.App.Core;
using SPOT.App.Views.LoginPage;

namespace SPOT.App.Views.Licensing
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class LicensePage : ContentPage
    {
        /// <summary>
        /// Binding context for the page: Message is the header text, LogoutCommand returns to the
        /// login page, and Items holds one row per license type.
        /// </summary>
        public class LicensePageModel : BaseViewModel
        {
            string message;
            public string Message
            {
                get { return message; }
                set
                {
                    SetProperty(ref message, value);
                }
            }

            Command logout;
            public Command LogoutCommand
            {
                get { return logout; }
                set
                {
                    SetProperty(ref logout, value);
                }
            }

            /// <summary>
            /// ShowOptions creates this collection and also sets it as ListViewMenu.ItemsSource, so
            /// rows added afterwards appear in the list.
            /// </summary>
            public System.Collections.ObjectModel.ObservableCollection<LicenseRowInfoModel> Items { get; set; }
        }

        public partial class LicenseRowInfoModel : BaseViewModel
        {
            string licenseTitle;
            public string LicenseTitle
            {
                get { return licenseTitle; }
                set
                {
                    SetProperty(ref licenseTitle, value);
                }
            }

            /// <summary>
            /// Ended-trial rows get grey title, text and arrow colours, while rows the user can act
            /// on get an amber title and darker text.
            /// </summary>
            public Color LicenseTitleColor
            {
                get => licenseTitleColor;
                set => SetProperty(ref licenseTitleColor, value);
            }

            string licenseText;
            public string LicenseText
            {
                get { return licenseText; }
                set
                {
                    SetProperty(ref licenseText, value);
                }
            }

            public Color LicenseTextColor
            {
                get => licenseTextColor;
                set
                {
                    SetProperty(ref licenseTextColor, value);
                }
            }

            public Color ArrowColor
            {
                get => arrowColor;
                set
                {
                    SetProperty(ref arrowColor, value);
                }
            }

            /// <summary>
            /// Run when the row is tapped; ended-trial rows get a command that does nothing.
            /// </summary>
            Command touchCommand;
            public Command TouchCommand
            {
                get { return touchCommand; }
                set
                {
                    SetProperty(ref touchCommand, value);
                }
            }
        }

        /// <summary>
        /// The empty Title is what tells OnAppearing to run the startup license check.
        /// </summary>
        public LicensePage()
        {
            InitializeComponent();

            Xamarin.Forms.NavigationPage.SetHasNavigationBar(this, false);

            Title = "";
        }

        /// <summary>
        /// Setting Title here makes OnAppearing skip retrieval. The BackCommand in ShowOptions uses
        /// this constructor to rebuild the page from the same list without asking the server again.
        /// </summary>
        public LicensePage(List<LicenseInfo> licenseInfoList)
        {
            InitializeComponent();

            Xamarin.Forms.NavigationPage.SetHasNavigationBar(this, false);

            Title = "Licensing";

            ShowOptions(licenseInfoList);
        }

        protected async override void OnAppearing()
        {
            base.OnAppearing();

            // Title doubles as a run-once flag: it is set before the awaits, so later appearances
            // of this page instance skip the check.
            if (string.IsNullOrEmpty(Title))
            {
                // The content stays hidden until a decision is made; LoadOptions shows it again
                // only when there is a non-empty list to choose from.
                Content.IsVisible = false;
                Title = "Licensing"; // only need to retrieve license attempt on startup

                // LoadOptions may itself open the main page, returning an empty list, or return
                // null after a failure, in which case ShowOptions draws nothing.
                if (!await TryRecoverLicense())
                {
                    ShowOptions(await LoadOptions());
                }
                else
                {
                    InvokeMainPage();
                }
            }
        }

        async Task<bool> TryRecoverLicense()
        {
            // The PIN is blanked only while RetrieveLicenseInfoAll runs and is restored right
            // after, whatever the result.
            string tempPin = SPOTApp.APIT.CurrentLoginInfo.LoginPin;
            SPOTApp.APIT.CurrentLoginInfo.LoginPin = string.Empty;
            var retrieveInfo = await SPOTApp.APIT.RetrieveLicenseInfoAll();
            SPOTApp.APIT.CurrentLoginInfo.LoginPin = tempPin;

            // If the server call fails, a locally backed-up license is still accepted, so the app
            // can start while the server cannot be reached.
            if (retrieveInfo.Failed)
            {
                var backupLicense = SPOTApp.LicenseBackupHandler?.RetrieveLicense();
                
                if (backupLicense != null)
                {
                    SPOTApp.AppLicense = backupLicense;
                    return true;
                }

                // With no backup, the message's Close action replaces the main page with
                // LoginPage(false), and the method returns false. OnAppearing then calls
                // LoadOptions, which queries the server again.
                await SPOTApp.DisplayMessageAsync("License Check", retrieveInfo.Message ?? string.Empty, new[] { new PopupAction("Close", () => Application.Current.MainPage = new LoginPage.LoginPage(false)) });

            }
            else
            {
                SPOTApp.LicensingTextElements = LicensingTextElements.ConvertFromList(retrieveInfo.ResultObject.LicenseText);
                SPOTApp.LicensedFeatures = LicensedFeatures.ConvertFromList(retrieveInfo.ResultObject.LicenseFeatures);

                // The first license with status "A" wins. It is saved as the backup so that a
                // later failed check can fall back to it.
                if (retrieveInfo.ResultObject.LicenseInfo.FirstOrDefault(l => l.LicenseStatus == "A") is LicenseInfo info)
                {
                    SPOTApp.AppLicense = info;
                    SPOTApp.LicenseBackupHandler?.SaveLicense(info);
                    return true;
                }

                // The server answered but has no "A" license for this device; the saved backup is
                // still accepted.
                var backupLicense = SPOTApp.LicenseBackupHandler?.RetrieveLicense();

                if (backupLicense != null)
                {
                    SPOTApp.AppLicense = backupLicense;
                    return true;
                }
                // With neither source available, the app license is cleared and the backup is
                // overwritten with null, so the next failed check finds no backup.
                SPOTApp.AppLicense = null;
                SPOTApp.LicenseBackupHandler?.SaveLicense(null);
            }

            return false;
        }

        /// <summary>
        /// Returns null when the server call fails, an empty list when it has already navigated to
        /// the main page, or the server's list when the user must choose.
        /// </summary>
        async Task<List<LicenseInfo>> LoadOptions()
        {
            string tempPin = SPOTApp.APIT.CurrentLoginInfo.LoginPin;
            SPOTApp.APIT.CurrentLoginInfo.LoginPin = string.Empty;
            var retrieveInfo = await SPOTApp.APIT.RetrieveLicenseInfoAll();
            SPOTApp.APIT.CurrentLoginInfo.LoginPin = tempPin;

            if (retrieveInfo.Failed)
            {
                await SPOTApp.DisplayMessageAsync("License Check", retrieveInfo.Message ?? string.Empty, new[] { new PopupAction("Close", () => Application.Current.MainPage = new LoginPage.LoginPage(false)) });
                return null;
            }
            else
            {
                SPOTApp.LicensingTextElements = LicensingTextElements.ConvertFromList(retrieveInfo.ResultObject.LicenseText);
                SPOTApp.LicensedFeatures = LicensedFeatures.ConvertFromList(retrieveInfo.ResultObject.LicenseFeatures);
            }

            var licenseInfoList = retrieveInfo.ResultObject.LicenseInfo;

            // A non-empty list with no active entry is returned for display; this is the only path
            // that shows the hidden content again.
            if (licenseInfoList.Count > 0)
            {
                if (licenseInfoList.FirstOrDefault(l => l.LicenseStatus == "A") is LicenseInfo info)
                {
                    SPOTApp.AppLicense = info;
                    SPOTApp.LicenseBackupHandler?.SaveLicense(SPOTApp.AppLicense);
                    InvokeMainPage();
                    return new List<LicenseInfo>();
                }

                Content.IsVisible = true;
                return licenseInfoList;
            }

            // An empty list from the server is treated as licensed. A placeholder license of type
            // "-" with status "A" and a MaximumQuantity of 0 is stored, saved and used to open the
            // main page.
            SPOTApp.AppLicense = new LicenseInfo
            {
                LicenseType = "-",
                MaximumQuantity = 0,
                MaximumDurationDays = 0,
                LicenseQuantity = 1,
                AssignedQuantity = 1,
                TotalClients = 1,
                LicenseStatus = "A"
            };
            SPOTApp.LicenseBackupHandler?.SaveLicense(SPOTApp.AppLicense);
            InvokeMainPage();
            return new List<LicenseInfo>();
        }

        /// <summary>
        /// Creates MainPage when the app has none yet; otherwise asks the existing MainPage to
        /// route itself from the current state.
        /// </summary>
        void InvokeMainPage()
        {
            if (Application.Current.MainPage == null)
            {
                Application.Current.MainPage = new MainPage();
            }
            else
            {
                (Application.Current.MainPage as MainPage).NavigateBasedOnCurrentState();
            }
        }

        /// <summary>
        /// Builds a fresh page model on each call; a null list (a failed load) leaves the page
        /// untouched.
        /// </summary>
        void ShowOptions(List<LicenseInfo> licenseInfoList)
        {
            if (licenseInfoList == null)
            {
                return;
            }
            // Logout replaces the whole main page with LoginPage(false) rather than pushing it on
            // a navigation stack.
            var licensePageModel = new LicensePageModel { Title = "", Items = new System.Collections.ObjectModel.ObservableCollection<LicenseRowInfoModel>(), LogoutCommand = new Command(() => Application.Current.MainPage = new LoginPage.LoginPage(false)) };
            BindingContext = licensePageModel;
            ListViewMenu.ItemsSource = licensePageModel.Items;

            // Groups the licenses by LicenseType, and the loop below adds exactly one row for each
            // type.
            var license = LicenseCollectionByType.ConvertFromList(licenseInfoList);
            // The empty type argument selects the generic body text; the third argument is the
            // fallback string.
            licensePageModel.Message = SPOTApp.LicensingTextElements.ElementValue(string.Empty, "MAIN.BODY", "This device is currently unlicensed. Please select one of the below options");

            foreach (var type in license.LicenseTypes)
            {
                // Only the first license of the type whose status is neither "S" nor "D" decides
                // that type's row.
                var license1 = license[type].FirstOrDefault(l => l.LicenseStatus != "S" && l.LicenseStatus != "D");
                
                // A capped license is ended once clients reach the cap. For example,
                // MaximumQuantity 5 with TotalClients 5 gives an ended-trial row, while a
                // MaximumQuantity of 0 turns this check off.
                if (license1.MaximumQuantity > 0 && license1.TotalClients >= license1.MaximumQuantity)
                {
                    licensePageModel.Items.Add(new LicenseRowInfoModel
                    {
                        LicenseTitle = SPOTApp.LicensingTextElements.ElementValue("T", "TRIAL.END.TITLE", "Your trial has ended"),
                        LicenseTitleColor = Color.FromHex("#adadad"),
                        LicenseText = SPOTApp.LicensingTextElements.ElementValue("T", "TRIAL.END.BODY", "Your free 14-day trial has ended. Thank you."),
                        LicenseTextColor = Color.FromHex("#bababa"),
                        ArrowColor = Color.FromHex("#cccccc"),
                        TouchCommand = new Command(() => { }),
                    });
                }
                else if (license1.AssignedQuantity < license1.LicenseQuantity)
                {
                    // Free seats remain (for example 3 assigned of 5), so the row offers to use
                    // the existing license. Its text is looked up under this license's type.
                    licensePageModel.Items.Add(new LicenseRowInfoModel
                    {
                        LicenseTitle = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "MAIN.EXISTING", "Use an existing license"),
                        LicenseTitleColor = Color.FromHex("#C78500"),
                        LicenseText = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "MAIN.BODY", "Enjoy all of the benefits of unlimited access"),
                        LicenseTextColor = Color.FromHex("#333333"),
                        ArrowColor = Color.FromHex("#999999"),
                        TouchCommand = new Command(() => 
                        {
                            // Tapping replaces the main page with a details page. Back rebuilds
                            // LicensePage from the same list without another server call, and Next
                            // moves to EnterPhoneNamePage with the chosen license.
                            Application.Current.MainPage = new LicenseInfoPage(new LicenseInfoPageModel
                            {
                                Title = "Use Existing License",
                                SubTitle = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "EXISTING.TITLE", "Use an existing license"),
                                Message = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "EXISTING.BODY", "Enjoy all of the benefits of unlimited access"),
                                NextButtonString = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "EXISTING.SELECT", "Confirm"),
                                Information = SPOTApp.LicensingTextElements.ElementPoints(license1.LicenseType, "EXISTING.POINTS", "All features are unlocked"),
                                BackCommand = new Command(() => Application.Current.MainPage = new LicensePage(licenseInfoList)),
                                NextCommand = new Command(() => Application.Current.MainPage = new EnterPhoneNamePage(license1))
                            });                            
                        }),
                    });
                }
                else
                {
                    // Every seat is assigned (for example 5 of 5), so the row offers a purchase
                    // instead. It opens the same details flow using the PURCHASE text keys.
                    licensePageModel.Items.Add(new LicenseRowInfoModel
                    {
                        LicenseTitle = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "MAIN.PURCHASE", "Purchase a license"),
                        LicenseTitleColor = Color.FromHex("#C78500"),
                        LicenseText = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "MAIN.BODY", "Enjoy all of the benefits of unlimited access"),
                        LicenseTextColor = Color.FromHex("#333333"),
                        ArrowColor = Color.FromHex("#999999"),
                        TouchCommand = new Command(() =>
                        {
                            Application.Current.MainPage = new LicenseInfoPage(new LicenseInfoPageModel
                            {
                                Title = "New License",
                                SubTitle = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "PURCHASE.TITLE", "Purchase a license"),
                                Message = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "PURCHASE.BODY", "Enjoy all of the benefits of unlimited access"),
                                NextButtonString = SPOTApp.LicensingTextElements.ElementValue(license1.LicenseType, "PURCHASE.SELECT", "Purchase"),
                                Information = SPOTApp.LicensingTextElements.ElementPoints(license1.LicenseType, "PURCHASE.POINTS", "All features are unlocked"),
                                BackCommand = new Command(() => Application.Current.MainPage = new LicensePage(licenseInfoList)),
                                NextCommand = new Command(() => Application.Current.MainPage = new EnterPhoneNamePage(license1))
                            });
                        }),
                    });
                }
            }
        }
    }
}
