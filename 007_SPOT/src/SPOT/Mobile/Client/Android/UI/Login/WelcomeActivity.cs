/*
 * Shows the welcome screen, with its views styled from AndroidApp settings and buttons for
 * existing customers, new customers and, in container apps, changing the home store. OnCreate
 * styles and wires the buttons, then calls InitPager. InitPager builds the slide list once through
 * GetSliderPageModels and feeds it to two pagers: a foreground pager that a ten-second timer
 * advances in a loop, and a background pager kept in step with it. The timer is created in
 * InitPager and stopped and disposed in OnDestroy. The new-customer path fetches customer connect
 * settings before choosing between sign-up and a message dialog, and Facebook activity results go
 * through a callback manager created in OnCreate.
 */
using Android.App;
using Android.Content;
using Android.OS;
using System;
using System.Threading.Tasks;
using System.Timers;
using Android.Support.V4.View;
using Android.Widget;
using Android.Runtime;
using Android.Graphics;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using ElapsedEventArgs = System.Timers.ElapsedEventArgs;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Widget.ViewPagerIndicator;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Data.Entities;
using Object = Java.Lang.Object;
using ImageProperty = SPOT.AppFramework.ImageProperty;
using SPOT.Mobile.Client.Android.UI.Franchise;
using Xamarin.Facebook;
using Xamarin.Facebook.Login;
using SPOT.Mobile.Client.Android.UI.SignUp;
using Org.Json;
using Xamarin.Facebook.AppLinks;
using SPOT.Mobile.Client.Android.UI.Login.Model;
using SPOT.Mobile.Client.Android.UI.Login.Adapter;
using SPOT.Mobile.Client.Core.UI.SignUp.Models;

namespace SPOT.Mobile.Client.Android.UI.Login
{
    /// <summary>
    /// Registered as an Android activity locked to landscape orientation with a no-title theme.
    /// </summary>
    [Activity(Label = "LoginActivity", ScreenOrientation = global::Android.Content.PM.ScreenOrientation.Landscape, Theme = "@style/MyThemeNoTitle")]
    public class WelcomeActivity : BaseAppCompatActivity
    {
        /// <summary>
        /// Created in OnCreate and handed every activity result in OnActivityResult, so the
        /// Facebook SDK can complete its flows.
        /// </summary>
        private ICallbackManager _fbCallbackManager;
        /// <summary>
        /// Drives the automatic slide changes; it is set in InitPager and torn down in OnDestroy.
        /// </summary>
        private Timer _pageNavigatorTimer;

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            _fbCallbackManager = CallbackManagerFactory.Create();

            SetContentView(Resource.Layout.activity_welcome);
            var rootLayout = FindViewById<RelativeLayout>(Resource.Id.welcome_rootLayout);
            // The ?. lets the code carry on if the layout has no welcome root RelativeLayout.
            rootLayout?.SetFrameworkImage(Settings.Views.General.BackgroundImage);

            FindViewById<TextViewBase>(Resource.Id.activityWelcomeExistingCustomer).SetFrameworkLabelAttributes(Settings.Views.Welcome.CurrentCustomerTitle.ValueWithResolvedTokens(),
                Settings.Views.General.LabelAppearance.LinkTitleFont,
                Settings.Views.General.LabelAppearance.TextColor);
            FindViewById<TextViewBase>(Resource.Id.activityWelcomeCreateAccount).SetFrameworkLabelAttributes(Settings.Views.Welcome.NewCustomerTitle.ValueWithResolvedTokens(),
                Settings.Views.General.LabelAppearance.LinkTitleFont,
                Settings.Views.General.LabelAppearance.TextColor);

            TextViewBase btnCurrentCustomer = FindViewById<TextViewBase>(Resource.Id.activityWelcomeBtnLogin);
            btnCurrentCustomer.SetFrameworkButtonAttributes(Settings.Views.Welcome.CurrentCustomerButtonCaption,
                Settings.Views.Welcome.CurrentCustomerButtonCaptionBold,
                Settings.Views.General.ButtonAppearance.ButtonFont,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            // Sets SkipWelcome in local storage and saves it, then opens login. Finish removes
            // this screen, so Back does not return to it.
            btnCurrentCustomer.Click += (sender, args) =>
            {
                var service = VELRENIAApp.Services.Storage;
                var storage = service.GetLocalStorage();
                storage.SkipWelcome = true;
                service.SaveLocalStorage(storage);

                StartActivity(new Intent(this, typeof(LoginActivity)));
                Finish();
            };

            TextViewBase btnNewCustomer = FindViewById<TextViewBase>(Resource.Id.activityWelcomeBtnCreateAccount);
            btnNewCustomer.SetFrameworkButtonAttributes(Settings.Views.Welcome.NewCustomerButtonCaption,
                Settings.Views.Welcome.NewCustomerButtonCaptionBold,
                Settings.Views.General.ButtonAppearance.ButtonFont,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            btnNewCustomer.Click += (sender, args) =>
            {
                BtnNewCustomer();
            };
            var btnChangeHomeStore = FindViewById<TextViewBase>(Resource.Id.activityWelcomeBtnChangeHomeStore);
            
            // The home-store link is styled and clickable only for container apps; otherwise it is
            // set to Gone, so it takes no layout space.
            if (Settings.System.Franchise.FranchiseIsContainerApp.Value)
            {
                btnChangeHomeStore.SetFrameworkButtonAttributes(Settings.Views.Welcome.HomeStoreChangeLinkText,
                    Settings.Views.Welcome.HomeStoreChangeLinkTextBold,
                    Settings.Views.General.LabelAppearance.LinkTitleFont,
                    true,
                    Settings.Views.General.LabelAppearance.TextColor);
                btnChangeHomeStore.Click += (sender, arg) =>
                {
                    FranchiseActivity.Open(this);
                };
            }
            else
            {
                btnChangeHomeStore.Visibility = global::Android.Views.ViewStates.Gone;
            }

            InitPager();
        }


        /// <summary>
        /// Awaits the settings request and takes its signup section; when that yields nothing, ?.
        /// and ?? fall back to a fresh GetSettingsReturnObject_SignupSetting. Only the exact string
        /// "1" in BypassWebRequests saves SkipWelcome and opens sign-up; any other value shows a
        /// dialog whose button only closes it.
        /// </summary>
        private async void BtnNewCustomer()
        {
            var settings = (await GetCustomerConnectSettings())?.Signup ?? new GetSettingsReturnObject_SignupSetting();
            if (settings.BypassWebRequests == "1")
            {
                var storage = VELRENIAApp.Services.Storage;
                var local = storage.GetLocalStorage();
                local.SkipWelcome = true;
                storage.SaveLocalStorage(local);

                // Unlike the existing-customer path, this does not call Finish, so Back returns to
                // the welcome screen.
                StartActivity(typeof(SignUpActivity));
            }
            else
            {
                var dialog = new AlertDialog.Builder(this);
                dialog.SetTitle(Settings.Views.Welcome.EmailSignupPopupTitle.Value);
                dialog.SetMessage(Settings.Views.Welcome.EmailSignupMessage.Value);
                dialog.SetPositiveButton(Settings.Views.General.Buttons.RetryButtonCaption.Value,
                    new EventHandler<DialogClickEventArgs>((o, eventArgs) =>
                    {
                    }));
                dialog.Show();
            }
        }

        /// <summary>
        /// Runs the request through RequestWrapper and captures the result from the response
        /// callback into a local variable. If the callback left it null, the wrapped block swaps in
        /// an empty settings object, so once that block has run the caller gets a non-null value.
        /// </summary>
        private async Task<GetSettingsReturnObject_CustomerConnectSettings> GetCustomerConnectSettings()
        {
            GetSettingsReturnObject_CustomerConnectSettings settings = null;
            await RequestWrapper.ExecuteRequest(this, async helper =>
            {
                await VELRENIAApp.Services.Customer.GetSettings(
                        response => { settings = response?.CustomerConnectSettings; });

                if (settings == null)
                {
                    settings = new GetSettingsReturnObject_CustomerConnectSettings();
                }
            });

            return settings;
        }


        private void InitPager()
        {
            // Both pagers get the same items list, so page index i means the same slide in each.
            ViewPager pager = (ViewPager) FindViewById(Resource.Id.welcomePager);
            JavaList<SliderPageModel> items = GetSliderPageModels();
            SlideAdapter v = new SlideAdapter(this, items);
            pager.Adapter = v;

            CirclePageIndicatorExtra indicator = FindViewById<CirclePageIndicatorExtra>(Resource.Id.welcomeIndicator);
            indicator.SetViewPager(pager);
            // Indicator sizes are given in dp and scaled to pixels; at density 3.0 the radius is
            // 21 px, the extra spacing 12 px and the stroke 3 px.
            float density = Resources.DisplayMetrics.Density;
            indicator.SetRadius(7 * density);
            indicator.SetExtraSpacing(4 * density);
            indicator.SetFillColor(Settings.Views.General.PrimaryColor.Color());
            indicator.SetStrokeColor(global::Android.Graphics.Color.Transparent);
            indicator.SetStrokeWidth(density);
            indicator.SetPageColor(Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor.Color());

            // System.Timers.Timer fires on a pool thread, so the page change is posted to the UI
            // thread, where the ViewPager must be touched.
            _pageNavigatorTimer = new Timer {Interval = TimeSpan.FromSeconds(10).TotalMilliseconds};
            _pageNavigatorTimer.Elapsed += (s, e) =>
            {
                this.RunOnUiThread(() =>
                {
                    // Wraps around: with 6 pages, index 5 goes to 0 and any other index i goes to
                    // i + 1, animated.
                    pager.SetCurrentItem(pager.CurrentItem == pager.Adapter.Count - 1 ? 0 : pager.CurrentItem + 1, true);
                });
            };
            _pageNavigatorTimer.Start();


            ViewPager backgroundPager = (ViewPager)FindViewById(Resource.Id.background_rotation_pager);
            var adapter = new BackgroundSlideAdapter(this, items);
            backgroundPager.Adapter = adapter;

            // While the foreground pager scrolls, its scroll offset is copied to the background
            // pager so both move together.
            pager.PageScrolled += (s, a) =>
            {
                backgroundPager.ScrollTo(pager.ScrollX, pager.ScrollY);
            };
            // Once scrolling settles, the background pager jumps to the foreground page without
            // animation, so both end on the same page index.
            pager.PageScrollStateChanged += (s, a) =>
            {
                if (a.State == ViewPager.ScrollStateIdle)
                {
                    backgroundPager.SetCurrentItem(pager.CurrentItem, false);
                }
            };
        }

        /// <summary>
        /// Builds between one and six slides in order. RotationImageCount is used only when it lies
        /// in 1..6; otherwise six pages are built. For example, a value of 0 or 9 gives 6 slides,
        /// while 3 gives slides 1 to 3.
        /// </summary>
        private JavaList<SliderPageModel> GetSliderPageModels()
        {
            JavaList<SliderPageModel> items = new JavaList<SliderPageModel>();
            int pageCountToDisplay = 6;

            if (Settings.Views.Welcome.RotationImageCount.Value >= 1 &&
                Settings.Views.Welcome.RotationImageCount.Value <= 6)
            {
                pageCountToDisplay = Settings.Views.Welcome.RotationImageCount.Value;
            }

            for (int i = 1; i <= pageCountToDisplay; i++)
            {
                // Slide 1 is the only one set to the Main type and has no Description, so it keeps
                // the empty default; slides 2 to 6 leave Type at its default and carry subtext.
                switch (i)
                {
                    case 1:
                        items.Add(new SliderPageModel
                        {
                            Image = RotationImage(1, Settings.Views.Welcome.Rotation1Image),
                            BackgroundImage = RotationImage(1, Settings.Views.Welcome.Rotation1BackgroundImage),
                            Type = SliderPageModelType.Main,
                            Title = Settings.Views.Welcome.Rotation1Caption.Value,
                            TitleBoldPart = Settings.Views.Welcome.Rotation1CaptionBold.Value
                        });
                        break;
                    case 2:
                        // Every slide's background goes through RotationImage with number 1, so
                        // backgrounds come back untinted; only foreground images can be tinted.
                        items.Add(new SliderPageModel
                        {
                            Image = RotationImage(2, Settings.Views.Welcome.Rotation2Image),
                            BackgroundImage = RotationImage(1, Settings.Views.Welcome.Rotation2BackgroundImage),
                            Title = Settings.Views.Welcome.Rotation2Caption.Value,
                            TitleBoldPart = Settings.Views.Welcome.Rotation2CaptionBold.Value,
                            Description = Settings.Views.Welcome.Rotation2Subtext.Value
                        });
                        break;
                    case 3:
                        items.Add(new SliderPageModel
                        {
                            Image = RotationImage(3, Settings.Views.Welcome.Rotation3Image),
                            BackgroundImage = RotationImage(1, Settings.Views.Welcome.Rotation3BackgroundImage),
                            Title = Settings.Views.Welcome.Rotation3Caption.Value,
                            TitleBoldPart = Settings.Views.Welcome.Rotation3CaptionBold.Value,
                            Description = Settings.Views.Welcome.Rotation3Subtext.Value
                        });
                        break;
                    case 4:
                        items.Add(new SliderPageModel
                        {
                            Image = RotationImage(4, Settings.Views.Welcome.Rotation4Image),
                            BackgroundImage = RotationImage(1, Settings.Views.Welcome.Rotation4BackgroundImage),
                            Title = Settings.Views.Welcome.Rotation4Caption.Value,
                            TitleBoldPart = Settings.Views.Welcome.Rotation4CaptionBold.Value,
                            Description = Settings.Views.Welcome.Rotation4Subtext.Value
                        });
                        break;
                    case 5:
                        items.Add(new SliderPageModel
                        {
                            Image = RotationImage(5, Settings.Views.Welcome.Rotation5Image),
                            BackgroundImage = RotationImage(1, Settings.Views.Welcome.Rotation5BackgroundImage),
                            Title = Settings.Views.Welcome.Rotation5Caption.Value,
                            TitleBoldPart = Settings.Views.Welcome.Rotation5CaptionBold.Value,
                            Description = Settings.Views.Welcome.Rotation5Subtext.Value
                        });
                        break;
                    case 6:
                        items.Add(new SliderPageModel
                        {
                            Image = RotationImage(6, Settings.Views.Welcome.Rotation6Image),
                            BackgroundImage = RotationImage(1, Settings.Views.Welcome.Rotation6BackgroundImage),
                            Title = Settings.Views.Welcome.Rotation6Caption.Value,
                            TitleBoldPart = Settings.Views.Welcome.Rotation6CaptionBold.Value,
                            Description = Settings.Views.Welcome.Rotation6Subtext.Value
                        });
                        break;
                }
            }

            return items;
        }
        
        #region Override

        /// <summary>
        /// Base runs first, then the result is passed to the Facebook callback manager with the
        /// result code cast to its integer value.
        /// </summary>
        protected override void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
            _fbCallbackManager.OnActivityResult(requestCode, (int) resultCode, data);
        }

        /// <summary>
        /// Stops and disposes the timer so no more slide changes are posted to this finished
        /// activity. Setting it to null makes a second pass skip the block.
        /// </summary>
        protected override void OnDestroy()
        {
            base.OnDestroy();
            if (_pageNavigatorTimer != null)
            {
                _pageNavigatorTimer.Stop();
                _pageNavigatorTimer.Dispose();
                _pageNavigatorTimer = null;
            }
        }

        #endregion

        #region Classes

        /// <summary>
        /// Handles a Facebook Graph response for a user whose access token is already held. It
        /// first tries to log in to the customer service with that token; on success a dialog leads
        /// to the home screen. If the service throws SPOTAPIException, the Graph profile fields and
        /// token details are copied into Model and saved to SignUpSharedPreference, and a dialog
        /// leads to sign-up instead.
        /// </summary>
        private class FacebookRequestCallback : Object, GraphRequest.IGraphJSONObjectCallback
        {
            private AppSettings Settings => AndroidApp.Settings;

            public Activity SourceActivity;
            public SPOT.Mobile.Client.Core.UI.SignUp.Models.SignUpModel Model;
            public AccessToken FacebookToken;

            public FacebookRequestCallback(Activity source, SPOT.Mobile.Client.Core.UI.SignUp.Models.SignUpModel model, AccessToken facebookToken)
            {
                SourceActivity = source;
                Model = model;
                FacebookToken = facebookToken;
            }

            public async void OnCompleted(JSONObject p0, GraphResponse p1)
            {
                try
                {
                    // The progress holder covers the login call and is disposed when the using
                    // block ends, after the dialog has been shown.
                    using (new ProgressHolderHelper(SourceActivity))
                    {
                        await VELRENIAApp.Services.Customer.LoginViaExternalAuth("facebook", FacebookToken.Token);
                        DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = Settings.Views.Welcome.FacebookWeFoundYouPopupTitle.Value,
                            Text = Settings.Views.Welcome.FacebookWeFoundYouMessage.Value,
                            ActiveButton =
                                new DialogHelper.DialogHelperButtonArgs(null,
                                    (o, dialog) => {
                                        Intent i = new Intent(SourceActivity, typeof(UI.Home.HomeActivity));
                                        // NewTask together with ClearTask clears the existing
                                        // task, so home becomes its only activity and Back cannot
                                        // return to earlier screens.
                                        i.SetFlags(ActivityFlags.NewTask | ActivityFlags.ClearTask);
                                        SourceActivity.StartActivity(i);
                                    })
                        }, SourceActivity);
                    }
                }
                catch (Core.Services.SPOTAPI.SPOTAPIException)
                {
                    // OptString returns an empty string for a missing key; if p0 itself is null,
                    // these fields become null.
                    Model.UserInfo.LastName = p0?.OptString("last_name");
                    Model.UserInfo.FirstName = p0?.OptString("first_name");
                    Model.UserInfo.Email = p0?.OptString("email");

                    Model.AuthProviderName = "facebook";
                    Model.AuthToken = FacebookToken.Token;
                    Model.AuthUserId = FacebookToken.UserId;

                    // The filled model is saved to shared preferences before sign-up is opened.
                    SignUpSharedPreference preference = new SignUpSharedPreference(SourceActivity);
                    preference.SetModel(Model);

                    DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                    {
                        Title = Settings.Views.Welcome.FacebookLoginSuccessfulPopupTitle.Value,
                        Text = Settings.Views.Welcome.FacebookLoginSuccessfulMessage.Value,
                        ActiveButton =
                            new DialogHelper.DialogHelperButtonArgs(null,
                                (o, dialog) =>
                                {
                                    // This branch dismisses the dialog itself before opening
                                    // sign-up; the home-screen branch does not.
                                    dialog.Dismiss();
                                    SourceActivity.StartActivity(typeof(SignUpActivity));
                                })
                    }, SourceActivity);
                }
            }
        }
        #endregion


        /// <summary>
        /// Returns the plain bitmap for rotation 1 or when ApplyTintToRotationImages is off, and
        /// otherwise tints it with the primary color. For example, rotation 3 with tinting on is
        /// tinted, while rotation 1 is not.
        /// </summary>
        private Bitmap RotationImage(int rotationNumber, ImageProperty image)
        {
            if (rotationNumber == 1 || !Settings.Views.Welcome.ApplyTintToRotationImages.Value)
            {
                
                return image.Bitmap();
            }
            return image.BitmapWithTint(Settings.Views.General.PrimaryColor.Color());
        }

    }
    }
