/*
 * Handles the set-a-new-password flow reached from an https change-password link, plus the
 * fragment that asks for a password reset email. The activity can be launched cold from the link,
 * so it first makes sure app settings are loaded, then either sends an authenticated customer to
 * the home screen or passes the link's last path segment to its embedded LoginNewPasswordFragment.
 * That fragment keeps the two password fields in a ChangePasswordModel, validates them, sends the
 * change request and raises NewPasswordSuccessful after the customer confirms the result dialog.
 * The activity answers that event, and its back button, by returning to LoginByEmailActivity.
 * LoginResetPasswordFragment sends a reminder request with the entered email, a local IP and a
 * reset URL built from settings, then raises ResetSuccessful.
 */
using Android.App;
using Android.Content;
using Android.Content.PM;
using Android.OS;
using Android.Views;
using Android.Widget;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Validation;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.UI.Password.Models;
using SPOT.Mobile.Client.Core.UI.Password.Validators;
using System;
using System.Linq;
using System.Threading.Tasks;

namespace SPOT.Mobile.Client.Android.UI.Login
{
  /// <summary>
  /// The intent filter lets the activity open from browsable https links whose path starts with the
  /// change-password prefix; AutoVerify asks Android to verify the app-link association for that
  /// host.
  /// </summary>
  [Activity(Label = "VELRENIA Change Password", WindowSoftInputMode = SoftInput.AdjustResize | SoftInput.StateUnchanged, ScreenOrientation = ScreenOrientation.Portrait)]
  [IntentFilter(new[] { Intent.ActionView }, AutoVerify = true, DataScheme = "https", DataHost = "app.example", DataPathPrefix = "/action/changepassword/", Categories = new[] { Intent.CategoryBrowsable, Intent.CategoryDefault })]
  public class LoginNewPasswordActivity : BaseAppCompatActivity
  {
     private CustomerService _service;

     protected override async void OnCreate(Bundle savedInstanceState)
    {
      // When Settings is null the app has not been initialised yet, typically on a cold start from
      // the link, so the saved state is dropped instead of being restored before settings exist.
      base.OnCreate(Settings == null ? null : savedInstanceState);

      if (Settings == null)
      {
        // Loads the app on demand; if loading fails there is nothing to show, so the activity
        // closes before touching Settings.
        if (!await AndroidApp.GetApp())
        {
          Finish();
          return;
        }
      }

      Title = Settings.Views.Signup.PasswordSetupTitle.Value;
      SetContentView(Resource.Layout.activity_login_new_password);
      SetActionBar();

      ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.rootview), Settings.Views.General.BackgroundImage);

      _service = VELRENIAApp.Services.Customer;
      // The fragment is declared in the layout, so it exists only after SetContentView; the
      // success handler is attached here and detached in Dispose.
      var newpassword = (LoginNewPasswordFragment)FragmentManager.FindFragmentById(Resource.Id.loginnewpasswordfrag);
      newpassword.NewPasswordSuccessful += NewPasswordFragmentOnNewPasswordSuccessful;

      await RequestWrapper.ExecuteRequest(this,
        async helper =>
        {
          // A customer who is already signed in skips the password change: locality settings are
          // awaited first, then home opens in a cleared task.
          if (await _service.IsAuthenticated())
          {
            var homeintent= typeof(Client.Android.UI.Home.HomeActivity);
            var intent = new Intent(this, homeintent);
            intent.SetFlags(ActivityFlags.ClearTask | ActivityFlags.NewTask);
            await Code.LocalitySettings.Init();
            StartActivity(intent);
          }
          else
          {
            var uri = Intent.Data;
            if (uri != null)
            {
              // The token is the final path segment of the link, so a path ending in
              // "/action/changepassword/X" yields "X"; a link without data leaves the fragment's
              // model untouched.
              var guid = uri.PathSegments.Last();

              newpassword.SetGuidAndEmail(guid);
            }
          }
        });
    }

    // Raised after the customer confirms the success dialog, sending them back to the email login
    // screen to sign in with the new password.
    private void NewPasswordFragmentOnNewPasswordSuccessful(object sender, EventArgs eventArgs)
    {
      GoBackToActivity(typeof(LoginByEmailActivity));
    }
    // Back goes to the same login screen as a successful change.
    protected override void BtnBackOnClick(object sender, EventArgs eventArgs)
    {
      base.BtnBackOnClick(sender, eventArgs);
      GoBackToActivity(typeof(LoginByEmailActivity));
    }
    // Looks the fragment up again to detach the handler added in OnCreate, so the fragment no
    // longer refers to this activity.
    protected override void Dispose(bool disposing)
    {
      var newpassword = (LoginNewPasswordFragment)FragmentManager.FindFragmentById(Resource.Id.loginnewpasswordfrag);
      newpassword.NewPasswordSuccessful -= NewPasswordFragmentOnNewPasswordSuccessful;
      base.Dispose(disposing);
    }
  }

  /// <summary>
  /// Password entry form whose state lives in the restorable Model; the Guid set by the hosting
  /// activity travels in the same model that is sent with the change request.
  /// </summary>
  public class LoginNewPasswordFragment : RestoreFragment<ChangePasswordModel>
  {
    #region UI Elements

    private Client.Android.UI.Widget.ViewBase.EditWithIcon _etPassword;
    private Client.Android.UI.Widget.ViewBase.EditWithIcon _etPasswordConfirm;
    private TextView _btnSend;

    #endregion
    private CustomerService _service;
    public override void OnCreate(Bundle savedInstanceState)
    {
      base.OnCreate(savedInstanceState);

      _service = VELRENIAApp.Services.Customer;
    }

    /// <summary>
    /// Creates the model when needed, because the activity may call this before any model exists;
    /// only the Guid is set here.
    /// </summary>
    public void SetGuidAndEmail(string guid)
    {
      if (this.Model == null)
      {
        this.Model = new ChangePasswordModel();
      }

      this.Model.Guid = guid;
    }

    /// <summary>
    /// Refills both fields from the model, and does nothing when there is no model to restore from.
    /// </summary>
    protected override void RestoreFromModel()
    {
      if (this.Model == null)
        return;

      _etPassword.Text = Model.Password;
      _etPasswordConfirm.Text = Model.ConfirmPassword;
    }

    #region Events

    public override global::Android.Views.View OnCreateView(global::Android.Views.LayoutInflater inflater, global::Android.Views.ViewGroup container, global::Android.OS.Bundle savedInstanceState)
    {
      var v = inflater.Inflate(Resource.Layout.fragment_login_new_password, container, false);

      ResourceHelpers.SetFrameworkImage(v.FindViewById<ImageView>(Resource.Id.compony_logo), Settings.Views.General.CompanyLogo);
      ResourceHelpers.SetFrameworkLabelAttributes(v.FindViewById<Client.Android.UI.Widget.ViewBase.TextViewBase>(Resource.Id.welcome_caption),
                                                  Settings.Views.Menu.MenuCaption,
                                                  Settings.Views.General.ViewTitleFontBold,
                                                  Settings.Views.General.PrimaryColor);

      ResourceHelpers.SetFrameworkLabelAttributes(v.FindViewById<Client.Android.UI.Widget.ViewBase.TextViewBase>(Resource.Id.lblprompt),
                                                  Settings.Views.Signup.PasswordSetupPrompt,
                                                  Settings.Views.General.ViewTitleFont,
                                                  Settings.Views.General.PrimaryColor);

      _etPassword = v.FindViewById<Client.Android.UI.Widget.ViewBase.EditWithIcon>(Resource.Id.et_password);
      _etPasswordConfirm = v.FindViewById<Client.Android.UI.Widget.ViewBase.EditWithIcon>(Resource.Id.et_confirm_password);
      _btnSend = v.FindViewById<TextView>(Resource.Id.btn_send);

      ResourceHelpers.SetFrameworkEditWithIconAttributes(_etPassword,
                                                         Settings.Views.General.InputFields.PasswordInputFieldIcon,
                                                         Settings.Views.Signup.PasswordSetupHint,
                                                         Settings.Views.General.InputFieldAppearance.InputFieldFont,
                                                         Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                                                         Settings.Views.General.InputFieldAppearance.TextColor);

      ResourceHelpers.SetFrameworkEditWithIconAttributes(_etPasswordConfirm,
                                                          Settings.Views.General.InputFields.PasswordInputFieldIcon,
                                                          Settings.Views.Signup.PasswordSetupConfirmHint,
                                                          Settings.Views.General.InputFieldAppearance.InputFieldFont,
                                                          Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                                                          Settings.Views.General.InputFieldAppearance.TextColor);

      ResourceHelpers.SetFrameworkButtonAttributes(_btnSend,
                                                   Settings.Views.General.Buttons.SubmitButtonCaption,
                                                   Settings.Views.General.ButtonAppearance.ButtonFontBold,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                                                   Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                                                   false);

      // Each tap runs the full validate-and-send sequence again.
      _btnSend.Click += async (sender, args) =>
                            {
                              await ChangePassword();
                            };

      return v;
    }

    /// <summary>
    /// Sends nothing when ValidateForm fails. Otherwise the request runs in a retriable wrapper
    /// that is handed this method itself, so any re-run starts again from validation with the
    /// current field text.
    /// </summary>
    private async Task ChangePassword()
    {
      if (ValidateForm())
      {
        await RequestWrapper.ExecuteRetriableRequest(Activity,
                                                     async helper =>
                                                             {
                                                               VELRENIAApp.EventLogger.NotifyEvent("login_event",
                                                                                              new Tuple<string, string>("value", "RESET_PASSWORD_ENTER"));

                                                               // Only a true result shows the confirmation dialog;
                                                               // a false result ends the request here with no
                                                               // message from this method.
                                                               if (await _service.ChangePasswordRequest(Model))
                                                               {
                                                                 DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                                                                 {
                                                                   Title = Settings.Views.Signup.PasswordSetupCompleteTitle.Value,
                                                                   Text = Settings.Views.Signup.PasswordSetupCompleteMessage.Value,
                                                                   ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value,
                                                                     (sender, dialog) =>
                                                                     {
                                                                       // The event is raised before the dialog is
                                                                       // dismissed, and the activity's handler navigates
                                                                       // away to the login screen.
                                                                       OnNewPasswordSuccessful();
                                                                       dialog.Dismiss();
                                                                     })
                                                                 },
                                                                   Context);
                                                               }
                                                             }, ChangePassword);
      }
    }

    /// <summary>
    /// Copies the field text into the model first, so the validator, the later change request and
    /// any state restore all see what the customer typed. All validator messages are joined by
    /// newlines into a single toast.
    /// </summary>
    private bool ValidateForm()
    {
      Model.Password = _etPassword.Text;
      Model.ConfirmPassword = _etPasswordConfirm.Text;

      var validator = new ChangePasswordModelValidator(); // check for errors
      var validationResults = validator.Validate(Settings, Model);

      if (validationResults.IsValid)
        return true;

      if (!validationResults.IsValid)
      {
        var messages = validationResults.Results.Select(r => r.ErrorMessage).ToList();

        var result = string.Join(System.Environment.NewLine, messages);

        Toast.MakeText(Activity, result, ToastLength.Long)
          .Show();
      }

      return validationResults.IsValid;
    }

    protected virtual void OnNewPasswordSuccessful()
    {
      NewPasswordSuccessful(this, EventArgs.Empty);
    }

    /// <summary>
    /// Starting with an empty handler means raising the event never fails for lack of subscribers.
    /// </summary>
    public event EventHandler NewPasswordSuccessful = (sender, args) => { };
    #endregion
  }

  /// <summary>
  /// Asks for an email address and requests a password reset for it; the hosting screen listens to
  /// ResetSuccessful to react after the customer closes the confirmation dialog.
  /// </summary>
  public class LoginResetPasswordFragment : FragmentWithContextProperty
  {
    private CustomerService _customerService;
    private Client.Android.UI.Widget.ViewBase.EditWithIcon _txtEmail;
    private TextView _btnSend;

    public override void OnCreate(Bundle savedInstanceState)
    {
      base.OnCreate(savedInstanceState);

      _customerService = VELRENIAApp.Services.Customer;
    }

    #region Events

    public override global::Android.Views.View OnCreateView(global::Android.Views.LayoutInflater inflater, global::Android.Views.ViewGroup container, global::Android.OS.Bundle savedInstanceState)
    {
      var v = inflater.Inflate(Resource.Layout.fragment_login_reset_password, container, false);

      ResourceHelpers.SetFrameworkImage(v.FindViewById<ImageView>(Resource.Id.compony_logo), Settings.Views.General.CompanyLogo);
      ResourceHelpers.SetFrameworkLabelAttributes(v.FindViewById<Client.Android.UI.Widget.ViewBase.TextViewBase>(Resource.Id.welcome_caption),
                                                  Settings.Views.Menu.MenuCaption,
                                                  Settings.Views.General.ViewTitleFontBold,
                                                  Settings.Views.General.PrimaryColor);
      ResourceHelpers.SetFrameworkLabelAttributes(v.FindViewById<Client.Android.UI.Widget.ViewBase.TextViewBase>(Resource.Id.reset_passwordcaption),
                                                  Settings.Views.Login.ResetPasswordCaption,
                                                  Settings.Views.General.ViewTitleFont,
                                                  Settings.Views.General.PrimaryColor);

      _txtEmail = v.FindViewById<Client.Android.UI.Widget.ViewBase.EditWithIcon>(Resource.Id.et_email);
      _btnSend = v.FindViewById<TextView>(Resource.Id.btn_send);

      ResourceHelpers.SetFrameworkEditWithIconAttributes(_txtEmail,
                                                         Settings.Views.General.InputFields.EmailInputFieldIcon,
                                                         Settings.Views.General.InputFields.EmailInputFieldHint,
                                                         Settings.Views.General.InputFieldAppearance.InputFieldFont,
                                                         Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                                                         Settings.Views.General.InputFieldAppearance.TextColor);

      ResourceHelpers.SetFrameworkButtonAttributes(_btnSend,
                                                   Settings.Views.Login.ResetPasswordButtonCaption,
                                                   Settings.Views.General.ButtonAppearance.ButtonFontBold,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                                                   Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                                                   Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                                                   false);

      _btnSend.Click += async (sender, args) =>
      {
        await PerformReset();
      };

      return v;
    }

    /// <summary>
    /// Needs OnCreateView to have run, since that is where _txtEmail is found; a null email clears
    /// the field.
    /// </summary>
    public void SetEmail(string email)
    {
      _txtEmail.Text = email ?? "";
    }

    /// <summary>
    /// Validates first; then, inside a retriable request that is handed this method, sends the
    /// email with the device IP and reset URL, logs the event and shows the confirmation dialog.
    /// </summary>
    private async Task PerformReset()
    {
      if (ValidateForm())
      {
        await RequestWrapper.ExecuteRetriableRequest(Activity,
                                                     async helper =>
                                                     {
                                                       PasswordReminderReturnObject resetPassword = await _customerService.RememberPasswordRequest(new RememberPasswordModel()
                                                       {
                                                         EmailAddress = _txtEmail.Text,
                                                         IPAddress = GetIP(),
                                                         ResetFinishURL = GetResetURL()
                                                       });

                                                       VELRENIAApp.EventLogger.NotifyEvent("login_event",
                                                                                      new Tuple<string, string>("value", "RESET_PASSWORD_REQUEST"));

                                                       // The message is formatted with the address returned
                                                       // by the service rather than with the text typed
                                                       // into the field.
                                                       var text = string.Format(Settings.Views.Login.ResetPasswordRequestSentMessage.Value,
                                                                                resetPassword.EmailAddress);

                                                       DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                                                       {
                                                         Title = Settings.Views.Login.ResetPasswordAlertHeader.Value,
                                                         Text = text,
                                                         ActiveButton = new DialogHelper.DialogHelperButtonArgs(null,
                                                              (o, dialog) =>
                                                                {
                                                                  // The dialog is dismissed before ResetSuccessful is
                                                                  // raised, so subscribers act after it has closed.
                                                                  dialog.Dismiss();
                                                                  ResetSuccessful(this, EventArgs.Empty);
                                                                })
                                                       },
                                                                               Activity);
                                                     }, PerformReset);
      }
    }

    /// <summary>
    /// Checks the raw field text without trimming, and the same untrimmed text is what PerformReset
    /// sends.
    /// </summary>
    private bool ValidateForm()
    {
      var isvalid = ValidateHelper.EmailAddress(_txtEmail.Text);

      if (!isvalid)
      {
        var message = Settings.Views.Login.EmailInvalidMessage.Value;
        Toast.MakeText(Activity, message, ToastLength.Long)
          .Show();
      }

      return isvalid;
    }



    /// <summary>
    /// Resolves the local host name and returns the first address found, or an empty string when
    /// none comes back. The lookup is synchronous and runs inside the request callback.
    /// </summary>
    private string GetIP()
    {
      System.Net.IPAddress[] addresses = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName());
      string ipaddress = string.Empty;

      if (addresses != null && addresses.Length > 0 && addresses[0] != null)
      {
        ipaddress = addresses[0].ToString();
      }

      return ipaddress;
    }

    /// <summary>
    /// Builds the reset URL from two templates: "{{CCTENANT}}" inside CCURL is replaced by the
    /// tenant, and the result replaces "{{CCURL}}" in the reset template. With template
    /// "{{CCURL}}/r", CCURL "t-{{CCTENANT}}" and tenant "a", the result is "t-a/r". An empty CCURL
    /// makes the placeholder vanish, and an empty reset template returns an empty string.
    /// </summary>
    private string GetResetURL()
    {
      if (!string.IsNullOrEmpty(Settings.System.CCResetPasswordURL.Value))
      {
        string cc_url_replace = Settings.System.CCURL.Value;

        if (!string.IsNullOrEmpty(cc_url_replace))
        {
          cc_url_replace = cc_url_replace.Replace("{{CCTENANT}}", Settings.System.CCTenant.Value);
        } else
        {
          cc_url_replace = string.Empty;
        }

        return Settings.System.CCResetPasswordURL.Value.Replace("{{CCURL}}", cc_url_replace);
      }
      return string.Empty;
    }

    /// <summary>
    /// Initialised with an empty handler, so the dialog callback can raise it even when nothing has
    /// subscribed.
    /// </summary>
    public event EventHandler ResetSuccessful = (sender, args) => { };

    #endregion
  }
}
