/*
 * The Android side of IUIAlertWindow. Context arrives as an object, and each method does nothing
 * unless it is an Activity. The static Now helpers create a fresh instance for each call.
 * ShowMessage also needs parent to be a DialogHelperArgument; it overwrites that argument's Text
 * and Title before building the dialog, so the caller's object is changed.
 */
using Android.App;
using Android.Runtime;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.AppFramework;
using Toast = Android.Widget.Toast;
using ToastLength = Android.Widget.ToastLength;

namespace SPOT.Mobile.Client.Android.Code
{
    [Preserve(AllMembers = true)]
    public class UIAlertWindow : IUIAlertWindow
    {
        public static void ShowToastNow(string message, object context = null)
        {
            new UIAlertWindow().ShowToast(message, context);
        }
        public static void ShowMessageNow(string title, string message, object context = null, object parent = null)
        {
            new UIAlertWindow().ShowMessage(title, message, context, parent);
        }

        public static void ShowErrorMessageNow(string message, object context = null)
        {
            new UIAlertWindow().ShowErrorMessage(message, context);
        }
        public void ShowToast(string message, object context = null)
        {
            if (context is Activity activity)
                Toast.MakeText(activity, message, ToastLength.Long).Show();
        }
        public void ShowMessage(string title, string message, object context = null, object parent = null)
        {
            if (context is Activity activity && parent is DialogHelper.DialogHelperArgument dialogHelperArgument)
            {
                dialogHelperArgument.Text = message;
                dialogHelperArgument.Title = title;
                DialogHelper.CreateDialog(dialogHelperArgument, activity).Show();
            }
        }
        public void ShowErrorMessage(string message, object context = null)
        {
            if (context is Activity activity)
                DialogHelper.ShowAlertDialog(message, activity);
        }
    }
}
