/*
 * Base activity for app screens that provides a shared custom toolbar, a login flow and navigation
 * helpers. OnCreate enables system bar drawing before base setup and keeps the screen in portrait
 * unless it is large. Subclasses call SetActionBar after setting their layout, and the toolbar's
 * left and right buttons then raise the virtual click handlers. Login runs LoginHandler inside
 * RequestWrapper, which saves the stored flags, refreshes settings and opens either the home
 * screen or a password-reset prompt. ShowLoginPage reads the same stored flag to choose the login
 * or welcome screen.
 */
using System;
using System.Threading.Tasks;
using Android;
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.Content.Res;
using Android.Graphics;
using Android.OS;
using Android.Runtime;
using Android.Support.V7.App;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Views.InputMethods;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Android.UI.AppWidget.Pickup;
using SPOT.Mobile.Client.Android.UI.Home;
using SPOT.Mobile.Client.Android.UI.Login;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.UI.Address.Validators;
using ActionBar = Android.Support.V7.App.ActionBar;
using Color = Android.Graphics.Color;
using Toolbar = Android.Support.V7.Widget.Toolbar;

namespace SPOT.Mobile.Client.Android.UI
{
    [Activity(WindowSoftInputMode = SoftInput.AdjustResize)]
    public class BaseAppCompatActivity : AppCompatActivity
    {
        #region Fields

        /// <summary>
        /// SetActionBar reads this to choose the left toolbar button's image, so a subclass must
        /// change it before that call. It defaults to the back arrow.
        /// </summary>
        protected LeftIconType LeftIcon = LeftIconType.Back;

        /// <summary>
        /// SetActionBar fills these toolbar views. They stay null until it runs, so the
        /// right-button methods need it called first.
        /// </summary>
        private TextView _tvTitle;
        private ImageButton _btnBack;
        private ImageButton _btnRightImage;
        private Button _btnRight;

        #endregion

        #region Methods

        protected static VELRENIAApp VELRENIAApp => AndroidApp.VELRENIAApp;

        protected static AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Returns the three-letter ISO country of the current activity's locale. With no current
        /// activity or an empty code it returns the literal "XXX".
        /// </summary>
        public static string GetCountryCode()
        {
            if (VelreniaApplication.CurrentActivity != null)
            {
                var code = VelreniaApplication.CurrentActivity?.Resources?.Configuration?.Locale?.ISO3Country;
                if (!string.IsNullOrEmpty(code)) return code;
            }

            return "XXX";
        }

        public static string GetLanguageCode()
        {
            if (VelreniaApplication.CurrentActivity != null)
            {
                var code = VelreniaApplication.CurrentActivity.Resources?.Configuration?.Locale?.Language;
                if (!string.IsNullOrEmpty(code)) return code;
            }

            return "en";
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            // On Lollipop and later the window needs this flag before the status bar color set in
            // SetActionBar will show.
            if (Build.VERSION.SdkInt >= BuildVersionCodes.Lollipop)
            {
                Window.AddFlags(WindowManagerFlags.DrawsSystemBarBackgrounds);
            }

            base.OnCreate(savedInstanceState);
            // Large and extra-large screens follow the sensor and can rotate, while every other
            // size is held in portrait.
            RequestedOrientation = IsLargeDevice(BaseContext) ? ScreenOrientation.Sensor : ScreenOrientation.Portrait;
        }

        private bool IsLargeDevice(Context context)
        {
            // ScreenLayout packs several values into one int, and masking with SizeMask keeps only
            // the size bits. A large screen with other layout flags set therefore still matches
            // SizeLarge, and an undefined size falls through to false.
            var size = context.Resources.Configuration.ScreenLayout;
            size &= ScreenLayout.SizeMask;
            switch (size)
            {
                case ScreenLayout.SizeLarge:
                case ScreenLayout.SizeXlarge:
                    return true;
                case ScreenLayout.SizeNormal:
                case ScreenLayout.SizeSmall:
                    return false;
            }
            return false;
        }

        /// <summary>
        /// The content view must already hold a Toolbar with id header_app and its title, back and
        /// right child views. Otherwise FindViewById returns null and the setup below throws.
        /// </summary>
        protected void SetActionBar()
        {
            if (Build.VERSION.SdkInt >= BuildVersionCodes.Lollipop)
            {
                var color = Settings.Views.General.NavigationBarBackgroundGradientColor1.Color();
                Window.SetStatusBarColor(color);
            }



            var toolbar = FindViewById<Toolbar>(Resource.Id.header_app);
            _tvTitle = toolbar.FindViewById<TextView>(Resource.Id.header_app_title);
            _btnBack = toolbar.FindViewById<ImageButton>(Resource.Id.header_app_back);
            _btnRight = toolbar.FindViewById<Button>(Resource.Id.header_app_right);
            _btnRightImage = toolbar.FindViewById<ImageButton>(Resource.Id.header_app_right_image);

            var navigationTextColor = Settings.Views.General.NavigationBarForeColor.Color();

            _tvTitle.SetTextColor(navigationTextColor);
            // SrcIn tints the back icon's opaque pixels with the foreground color and leaves its
            // transparent pixels clear.
            _btnBack.SetColorFilter(navigationTextColor, PorterDuff.Mode.SrcIn);
            _btnRight.SetTextColor(navigationTextColor);

            // A non-blank activity Title goes into the custom title view, because the built-in
            // title is turned off below.
            if (!string.IsNullOrWhiteSpace(Title))
                _tvTitle.Text = Title;

            _btnBack.Visibility = ViewStates.Visible;
            switch (LeftIcon)
            {
                case LeftIconType.Back:
                    _btnBack.SetImageBitmap(Settings.Views.General.BackButtonIcon.Bitmap());
                    break;
                case LeftIconType.Menu:
                    _btnBack.SetImageBitmap(Settings.Views.General.MenuIcon.Bitmap());
                    break;
                case LeftIconType.None:
                    // Invisible, unlike Gone, keeps the button's space, so the title does not
                    // shift left.
                    _btnBack.Visibility = ViewStates.Invisible;
                    break;
            }


            // Each call attaches the click handlers again, so this setup is run once per activity.
            _btnBack.Click += BtnBackOnClick;
            _btnRight.Click += BtnRightOnClick;
            _btnRightImage.Click += BtnRightOnClick;
            _btnRight.Visibility = ViewStates.Invisible;
            _btnRightImage.Visibility = ViewStates.Invisible;
            SetSupportActionBar(toolbar);
            
            ActionBar actionBar = SupportActionBar;
            
            actionBar.SetHomeButtonEnabled(true);
            // The toolbar's own back button and title view replace the up arrow and the built-in
            // title.
            actionBar.SetDisplayHomeAsUpEnabled(false);
            actionBar.SetDisplayShowTitleEnabled(false);
            actionBar.SetDisplayShowCustomEnabled(true);
            
            
        }

        protected virtual void BtnBackOnClick(object sender, EventArgs eventArgs)
        {
        }

        protected virtual void BtnRightOnClick(object sender, EventArgs eventArgs)
        {
        }

        /// <summary>
        /// Shows the text button and takes the image button out of the layout. The Bitmap overload
        /// does the reverse, so only one right button is visible at a time.
        /// </summary>
        public void SetRightButtonBackground(string text)
        {
            _btnRight.Text = text;
            _btnRight.Visibility = ViewStates.Visible;
            _btnRightImage.Visibility = ViewStates.Gone;
        }

        public void SetRightButtonBackground(Bitmap bitmap)
        {
            _btnRightImage.SetImageBitmap(bitmap);
            _btnRightImage.Visibility = ViewStates.Visible;
            _btnRight.Visibility = ViewStates.Gone;
        }

        /// <summary>
        /// Only the image button is hidden, so a text button shown by the string overload stays
        /// visible.
        /// </summary>
        public void HideRightButton()
        {
            _btnRightImage.Visibility = ViewStates.Gone;
        }

        #endregion
        /// <summary>
        /// ClearTop reuses an existing instance of the target activity in the back stack and drops
        /// the activities above it. This activity is then finished as well.
        /// </summary>
        protected void GoBackToActivity(Type activity)
        {
            Intent intent = new Intent(this, activity);
            intent.AddFlags(ActivityFlags.ClearTop);
            StartActivity(intent);
            Finish();
        }
        
        /// <summary>
        /// The first callback logs in through LoginHandler, and the second runs Login again with
        /// the same arguments. The third turns a failure into an alert.
        /// </summary>
        protected async Task Login(string login, string password, bool saveMe = false)
        {
            await RequestWrapper.ExecuteRetriableRequest(this, async helper =>
                {
                    await LoginHandler(login, password, saveMe, helper);
                },
                async () =>
                {
                    await Login(login, password, saveMe);
                },
                exception =>
                {
                    // A server error that carries HTML text is shown as it is. Any other failure
                    // shows the configured generic login error.
                    if (exception is SPOTAPIException apiException && !string.IsNullOrEmpty(apiException.MessageHtml))
                    {
                        DialogHelper.ShowAlertHtmlDialog(apiException.MessageHtml, this);
                    }
                    else
                    {
                        DialogHelper.ShowAlertDialog(Settings.Views.General.AlertsErrors.LoginError.Value, this);
                    }
                });

        }

        /// <summary>
        /// The steps run in order: create the session, save the stored flags, refresh the pickup
        /// widget, then load locality and customer settings. Only after all of that does any screen
        /// open.
        /// </summary>
        private async Task LoginHandler(string login, string password, bool saveMe, UI.Helper.ProgressHolderHelper helper)
        {
            var session = await VELRENIAApp.Services.Customer.Login(login, password);
            StorageService storage = VELRENIAApp.Services.Storage;
            var localStorage = storage.GetLocalStorage();
            // Once this flag is saved, ShowLoginPage opens the login screen instead of the welcome
            // screen.
            localStorage.SkipWelcome = true;
            localStorage.RememberMe = saveMe;
            storage.SaveLocalStorage(localStorage);
            PickupWidget.Update(this);

            await LocalitySettings.Init(CachePolicy.RemoteFirst);
            await VELRENIAApp.Services.Customer.GetSettings(null, CachePolicy.CacheFirst);

            // When the session asks for a password change, Yes opens the reset screen for this
            // login and No goes straight to the home screen.
            if (session.ChangePassword)
            {
                DialogHelper.CreateDialog(
                        new DialogHelper.DialogHelperArgument()
                        {
                            Title = Settings.Views.Login.ViewTitle.Value,
                            Text = Settings.Views.Login.ResetUnsecurePasswordMessage.Value,
                            ActiveButton = new DialogHelper.DialogHelperButtonArgs()
                            {
                                Text = Settings.Views.General.Buttons.YesButtonCaption.Value,
                                OnClick = (sender, args) =>
                                            {
                                                LoginResetPasswordActivity.Open(this, login);
                                            }
                            },
                            NegativeButton = new DialogHelper.DialogHelperButtonArgs()
                            {
                                Text = Settings.Views.General.Buttons.NoButtonCaption.Value,
                                OnClick = (sender, args) =>
                                            {
                                                ShowMainPage();
                                            }
                            }
                        },
                        this)
                    .Show();
            }
            else
            {
                ShowMainPage();
            }
        }

        /// <summary>
        /// ClearTask together with NewTask starts HomeActivity as the root of a fresh task, which
        /// removes every earlier activity from the back stack.
        /// </summary>
        public void ShowMainPage()
        {
            var intent = new Intent(this, typeof(HomeActivity));
            intent.SetFlags(ActivityFlags.ClearTask | ActivityFlags.NewTask);
            StartActivity(intent);
        }

        /// <summary>
        /// This is async void, so callers cannot await it. Settings are loaded cache-first before
        /// the chosen screen starts and this activity finishes.
        /// </summary>
        public async void ShowLoginPage()
        {
            var localStorage = VELRENIAApp.Services.Storage.GetLocalStorage();
            var intent = new Intent(this, localStorage.SkipWelcome ? typeof(LoginActivity) : typeof(WelcomeActivity));
            await LoadSettings(CachePolicy.CacheFirst);
            StartActivity(intent);
            Finish();
        }

        /// <summary>
        /// The method returns only after the completion source is set, by the GetSettings callback,
        /// the retry branch or the catch below. TrySetResult ignores repeated calls, so a second
        /// completion does nothing.
        /// </summary>
        private async Task LoadSettings(CachePolicy cachePolicy = CachePolicy.RemoteFirst, bool showError = true)
        {
            var task = new TaskCompletionSource<bool>();

            async Task innerLoader()
            {
                await VELRENIAApp.Services.Customer.GetStates(states =>
                {
                    StateNameValidator.AllowedStates = states.ToArray();
                }, cachePolicy);
                await LocalitySettings.Init(cachePolicy);
                await VELRENIAApp.Services.Customer.GetSettings(_settings => { task.TrySetResult(true); }, cachePolicy);
            }

            if (showError)
            {
                await RequestWrapper.ExecuteRetriableRequest(this, async helper =>
                    {
                        await innerLoader();
                    },
                    async () =>
                    {
                        await LoadSettings(cachePolicy, showError);
                        task.TrySetResult(true);
                    });
            }
            else
            {
                try
                {
                    innerLoader().RunSynchronously();
                }
                catch (Exception)
                {
                    // A failed silent load still completes the task, so the final await returns.
                    task.TrySetResult(true);
                }
            }

            await task.Task;
        }

        /// <summary>
        /// Hiding the keyboard needs the focused view's window token, so the method returns when
        /// nothing has focus.
        /// </summary>
        protected void HideSoftKeyboard()
        {
            if (CurrentFocus == null)
                return;

            InputMethodManager inputMethodManager = (InputMethodManager)GetSystemService(InputMethodService);
            inputMethodManager.HideSoftInputFromWindow(CurrentFocus.WindowToken, HideSoftInputFlags.None);
        }

        /// <summary>
        /// Selects the left toolbar button: None hides it but keeps its space, while Back and Menu
        /// load their icons from settings.
        /// </summary>
        protected enum LeftIconType
        {
            None,
            Back,
            Menu
        }
    }
}
