/*
 * Shows a personalised greeting and asks the signed-in customer for an email address, then saves
 * it into the customer profile that was handed over when the screen was opened. Open serialises
 * that profile into the launching intent, and OnCreate reads it back, styles the views from app
 * settings and wires two buttons. Login runs local format checks, then a retriable request that
 * calls CheckEmail and, only if that returns without throwing, PerformSubmit. PerformSubmit saves
 * the profile, logs the event and moves to the main page. Logout signs the customer out and
 * restarts the task at the login screen.
 */
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.UI.Password.Models;
using SPOT.Mobile.Client.Core.UI.Profile.Models;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.UI.Login
{
  [Activity(Label = "LoginEnterEmailActivity", Theme = "@style/MyThemeNoTitle", ScreenOrientation = ScreenOrientation.Portrait)]
  public class LoginEnterEmailActivity : BaseAppCompatActivity
  {
  #region Member Variables

    /// <summary>
    /// Intent extra key shared by Open, which writes the JSON profile, and OnCreate, which reads
    /// it, so both sides must use this same constant.
    /// </summary>
    private const string ProfileExt = "ProfileExt";
    private EditWithIcon _etEmail;
    protected CustomerService _customerService;
    /// <summary>
    /// Deserialised copy of the profile from the launching intent; PerformSubmit writes the entered
    /// email into it and saves it, so the screen depends on being started with that extra.
    /// </summary>
    private ProfileModel _profile;
  #endregion

    #region Public Methods
    /// <summary>
    /// Entry point for this screen: the profile travels as a JSON string in the intent, so OnCreate
    /// gets a fresh deserialised object rather than the caller's instance.
    /// </summary>
    public static void Open(Context context, ProfileModel profile)
    {
      var intent = new Intent(context, typeof(LoginEnterEmailActivity));
      intent.PutExtra(ProfileExt, JsonConvert.SerializeObject(profile));
      context.StartActivity(intent);
    }
  #endregion

    #region Events

    protected override void OnCreate(Bundle savedInstanceState)
    {
      base.OnCreate(savedInstanceState);

      // Must run before any handler can reach PerformSubmit, which dereferences _profile when
      // saving.
      _profile = JsonConvert.DeserializeObject<ProfileModel>(Intent.GetStringExtra(ProfileExt));

      SetContentView(Resource.Layout.activity_login_email_enter);
      _customerService = VELRENIAApp.Services.Customer;

      ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.rootView),
                                        Settings.Views.General.BackgroundImage);
      ResourceHelpers.SetFrameworkImage(FindViewById<ImageView>(Resource.Id.logo_img),
                                        Settings.Views.General.CompanyLogo);
      ResourceHelpers.SetFrameworkLabelAttributes(FindViewById<TextView>(Resource.Id.logo_caption),
                                                  Settings.Views.Menu.MenuCaption,
                                                  Settings.Views.Menu.MenuCaptionFont,
                                                  Settings.Views.Menu.MenuCaptionColor);

      var service = VELRENIAApp.Services.Customer;
      var title = FindViewById<TextView>(Resource.Id.title_txt);
      // Picks the greeting from the local clock hour: 0–11 gives morning, 12–17 afternoon and
      // 18–23 evening, so at 17:59 the hour is 17 and the afternoon caption is used. Each caption
      // is a format string whose {0} receives the customer's first name, and Trim drops the
      // leftover space when that name is empty.
      var hora = DateTime.Now.Hour;
      if (hora >= 0 && hora < 12)
      {
        var caption = string.Format(Settings.Views.Menu.GoodMorningCaption.Value,
                                    service.GetCustomerFirstName()).Trim();
        ResourceHelpers.SetFrameworkLabelAttributes(title, caption, Settings.Views.Menu.GoodMorningCaptionFont, Settings.Views.Menu.GoodMorningCaptionColor);
      }
      else if (hora >= 12 && hora < 18)
      {
        var caption = string.Format(Settings.Views.Menu.GoodAfternoonCaption.Value,
                                    service.GetCustomerFirstName()).Trim();
        ResourceHelpers.SetFrameworkLabelAttributes(title, caption, Settings.Views.Menu.GoodAfternoonCaptionFont, Settings.Views.Menu.GoodAfternoonCaptionColor);
      }
      else
      {
        var caption = string.Format(Settings.Views.Menu.GoodEveningCaption.Value,
                                    service.GetCustomerFirstName()).Trim();
        ResourceHelpers.SetFrameworkLabelAttributes(title, caption, Settings.Views.Menu.GoodEveningCaptionFont, Settings.Views.Menu.GoodEveningCaptionColor);
      }

      ResourceHelpers.SetFrameworkLabelAttributes(FindViewById<TextView>(Resource.Id.enter_email_address),
                                                  Settings.Views.Login.EnterEmailAddressTitle,
                                                  Settings.Views.Menu.GoodAfternoonCaptionFont,
                                                  Settings.Views.Menu.GoodAfternoonCaptionColor);

      _etEmail = FindViewById<EditWithIcon>(Resource.Id.et_email);
      ResourceHelpers.SetFrameworkEditWithIconAttributes(_etEmail,
                                                         Settings.Views.General.InputFields.EmailInputFieldIcon,
                                                         Settings.Views.General.InputFields.EmailInputFieldHint,
                                                         Settings.Views.General.InputFieldAppearance.InputFieldFont,
                                                         Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                                                         Settings.Views.General.InputFieldAppearance.TextColor);

      var btnLogin = FindViewById<TextView>(Resource.Id.btn_login);
      ResourceHelpers.SetFrameworkButtonAttributes(btnLogin,
                                                   Settings.Views.Login.LoginButtonCaption,
                                                   Settings.Views.General.ButtonAppearance.ButtonFontBold,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                                                   Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                                                   false);

      var btn_logout = FindViewById<TextView>(Resource.Id.btn_logout);
      ResourceHelpers.SetFrameworkButtonAttributes(btn_logout,
                                                   Settings.Views.Login.LogoutButtonCaption,
                                                   Settings.Views.General.ButtonAppearance.ButtonFontBold,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                                   Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1,
                                                   Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2,
                                                   Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                                                   false);

      // Local checks run first, so empty or malformed input only shows a toast and never starts a
      // network request.
      btnLogin.Click += async (sender, arg) =>
                           {
                             if (!ValidateFields())
                               return;

                             await Validate();
                           };
      // Logout needs no input and skips validation.
      btn_logout.Click += (sender, arg) =>
                          {

                            PerformLogout();
                          };

    }
    #endregion

    #region Private Methods

    /// <summary>
    /// The work runs inside the request wrapper, and Validate passes itself as the wrapper's third
    /// argument, so anything the wrapper does with it re-runs the whole check-and-submit sequence
    /// and re-reads the field. PerformSubmit is awaited after CheckEmail, so an exception from
    /// CheckEmail skips the save.
    /// </summary>
    private async Task Validate()
    {
      await RequestWrapper.ExecuteRetriableRequest(this,
                                                   async helper =>
                                                          {
                                                            // Trimmed in the same way as ValidateFields and
                                                            // PerformSubmit, so all three steps see the same
                                                            // address.
                                                            var email = (_etEmail.Text ?? string.Empty).Trim();
                                                            await _customerService.CheckEmail(email);
                                                            await PerformSubmit();
                                                          },
                                                   Validate);
    }

    /// <summary>
    /// Returns true when the trimmed email passes; otherwise shows every collected message in one
    /// long toast and returns false.
    /// </summary>
    private bool ValidateFields()
    {
      var errorMessages = new List<string>();

      var email = (_etEmail.Text ?? string.Empty).Trim();
      // The else-if means at most one message is added: a blank field gives the required message,
      // and only a non-blank field is format-checked, so "  " reports required, not invalid.
      if (string.IsNullOrWhiteSpace(email))
        errorMessages.Add(Settings.Views.Login.EmailRequiredMessage.Value);
      else if (!ValidateHelper.EmailAddress(email))
        errorMessages.Add(Settings.Views.Login.EmailInvalidMessage.Value);

      if (errorMessages.Count > 0)
      {
        var messages = string.Join(System.Environment.NewLine, errorMessages);

        Toast.MakeText(this, messages, ToastLength.Long)
          .Show();

        return false;
      }

      return true;
    }


    /// <summary>
    /// Order matters here: the profile is saved before navigation, and Finish runs last, so the
    /// main page opens while this screen is removed from the back stack.
    /// </summary>
    private async Task PerformSubmit()
    {
      var email = (_etEmail.Text ?? string.Empty).Trim();
      // The field is read again rather than passed in, so a retry through Validate picks up
      // whatever the field holds at that moment.
      _profile.EmailAddress = email;
      await VELRENIAApp.Services.Customer.SaveProfile(_profile);
      // Records through SharedHelper that the customer profile changed, right after the save
      // succeeds.
      SharedHelper.IsCustomerProfileWasChanged(this, true);

      VELRENIAApp.EventLogger.NotifyEvent("login_event", new Tuple<string, string>("value", "LOGIN_EMAIL_ENTER"));

      ShowMainPage();
      Finish();
    }


    /// <summary>
    /// Declared async void because it is called directly from the click handler, so its work is not
    /// awaited by the caller.
    /// </summary>
    private async void PerformLogout()
    {
      await RequestWrapper.ExecuteRequest(this,
                                          async helper =>
          {
            // Logout failures are caught and only logged, so the jump to the login screen below
            // still happens when the service call throws.
            try
            {
              
              await _customerService.Logout(AndroidApp.VELRENIAApp.Context.AppInstance.AppID);
            }
            catch (Exception ex)
            {
              VELRENIAApp.Logger.Error("Preference Manager ERROR: " + ex.Message);
            }

            var intent = new Intent(this, typeof(LoginActivity));
            // ClearTask with NewTask starts LoginActivity in a fresh task with every earlier
            // activity removed, so Back cannot return to the signed-in screens.
            intent.SetFlags(ActivityFlags.ClearTask | ActivityFlags.NewTask);
            StartActivity(intent);
            Finish();
          });
    }
  #endregion

  }

}
