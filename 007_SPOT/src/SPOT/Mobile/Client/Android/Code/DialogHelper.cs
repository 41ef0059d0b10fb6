using System;
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Text;
using Android.Views;
using Android.Widget;
using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// The app's alerts: a dialog (layout dialog_helper) with a title, a text and up to three buttons
    /// (negative, default, active) in the alert and button appearance of the settings.
    /// A button's OnClick runs when it is tapped, and the dialog closes.
    /// </summary>
    public static class DialogHelper
    {
        private static AppSettings Settings => AndroidApp.Settings;

        public class DialogHelperButtonArgs
        {
            public DialogHelperButtonArgs()
            {
            }

            public DialogHelperButtonArgs(string text, EventHandler<Dialog> onClick)
            {
                Text = text;
                OnClick = onClick;
            }

            public string Text { get; set; }

            // Sender: the button tapped.
            public EventHandler<Dialog> OnClick { get; set; }

            public static DialogHelperButtonArgs CreateActiveButton(string text)
            {
                return new DialogHelperButtonArgs(text, null);
            }

            public static DialogHelperButtonArgs CreateCancelButton()
            {
                return new DialogHelperButtonArgs(Settings.Views.General.Buttons.CancelButtonCaption.Value, null);
            }
        }

        public class DialogHelperArgument
        {
            public string Title { get; set; }
            public string Text { get; set; }
            public List<string> BoldTexts { get; set; }
            public GravityFlags TextGravity { get; set; } = GravityFlags.Center;
            public DialogHelperButtonArgs ActiveButton { get; set; }
            public DialogHelperButtonArgs DefaultButton { get; set; }
            public DialogHelperButtonArgs NegativeButton { get; set; }

            public Dialog CreateDialog(Context context)
            {
                return DialogHelper.CreateDialog(this, context);
            }
        }

        // customView: shown under the text.
        public static Dialog CreateDialog(DialogHelperArgument argument, Context context, View customView = null)
        {
            var alert = Settings.Views.General.AlertAppearance;
            var dialog = new Dialog(context, global::Android.Resource.Style.ThemeTranslucentNoTitleBar);
            dialog.RequestWindowFeature((int)WindowFeatures.NoTitle);
            dialog.SetContentView(Resource.Layout.dialog_helper);

            var title = dialog.FindViewById<TextView>(Resource.Id.dialog_title);
            title.SetFrameworkLabelAttributes(argument.Title ?? string.Empty, alert.AlertTitleFont, alert.AlertTitleColor);
            title.Visibility = string.IsNullOrEmpty(argument.Title) ? ViewStates.Gone : ViewStates.Visible;

            var text = dialog.FindViewById<TextView>(Resource.Id.dialog_text);
            text.SetFrameworkLabelAttributes(argument.Text ?? string.Empty, alert.AlertMessageFont, alert.AlertMessageColor);
            text.Gravity = argument.TextGravity;
            if (argument.BoldTexts != null && !string.IsNullOrEmpty(argument.Text))
            {
                var builder = new TextFormatBuilder(argument.Text);
                foreach (var boldText in argument.BoldTexts)
                {
                    builder.SetStringWithBoldPart(boldText, context.Assets);
                }
                text.SetText(builder.Build(), TextView.BufferType.Spannable);
            }

            if (customView != null)
            {
                dialog.FindViewById<FrameLayout>(Resource.Id.dialog_content).AddView(customView);
            }

            var buttons = Settings.Views.General.Buttons;
            var appearance = Settings.Views.General.ButtonAppearance;
            SetButton(dialog, Resource.Id.dialog_negative_button, argument.NegativeButton, buttons.CancelButtonCaption.Value,
                appearance.SecondaryButtonForeColor, appearance.SecondaryButtonBackgroundGradientColor1, appearance.SecondaryButtonBackgroundGradientColor2);
            SetButton(dialog, Resource.Id.dialog_default_button, argument.DefaultButton, buttons.OKButtonCaption.Value,
                appearance.PrimaryButtonForeColor, appearance.PrimaryButtonBackgroundGradientColor1, appearance.PrimaryButtonBackgroundGradientColor2);
            SetButton(dialog, Resource.Id.dialog_active_button, argument.ActiveButton, buttons.OKButtonCaption.Value,
                appearance.PrimaryButtonForeColor, appearance.PrimaryButtonBackgroundGradientColor1, appearance.PrimaryButtonBackgroundGradientColor2);

            return dialog;
        }

        private static void SetButton(Dialog dialog, int id, DialogHelperButtonArgs args, string defaultText,
            ColorProperty foreColor, ColorProperty backColor1, ColorProperty backColor2)
        {
            if (args == null)
            {
                return;
            }

            var button = dialog.FindViewById<TextView>(id);
            button.SetFrameworkButtonAttributes(Settings.Views.General.ButtonAppearance.ButtonFontBold, foreColor, backColor1, backColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            button.Text = args.Text ?? defaultText;
            button.Visibility = ViewStates.Visible;
            button.Click += (sender, e) =>
            {
                args.OnClick?.Invoke(sender, dialog);
                dialog.Dismiss();
            };
        }

        public static void ShowDialog(DialogHelperArgument argument, Context context)
        {
            CreateDialog(argument, context).Show();
        }

        public static Dialog ShowAlertDialog(string message, Context context)
        {
            var dialog = CreateDialog(new DialogHelperArgument
            {
                Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                Text = message,
                ActiveButton = DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
            }, context);
            dialog.Show();
            return dialog;
        }

        public static void ShowAlertHtmlDialog(string html, Context context)
        {
            var dialog = CreateDialog(new DialogHelperArgument
            {
                Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                ActiveButton = DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
            }, context);
            dialog.FindViewById<TextView>(Resource.Id.dialog_text).SetText(Html.FromHtml(html), TextView.BufferType.Spannable);
            dialog.Show();
        }

        // onClose: run when the alert closes.
        public static void ShowAlertOfflineDialog(Activity activity, Action onClose = null)
        {
            var dialog = CreateDialog(new DialogHelperArgument
            {
                Title = Settings.Views.General.AlertsErrors.OfflineAlertTitle.Value,
                Text = Settings.Views.General.AlertsErrors.OfflineAlertMessage.Value,
                ActiveButton = DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
            }, activity);
            if (onClose != null)
            {
                dialog.DismissEvent += (sender, e) => onClose();
            }
            dialog.Show();
        }
    }
}
