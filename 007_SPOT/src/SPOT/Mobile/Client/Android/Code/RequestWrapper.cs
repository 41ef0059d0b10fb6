/*
 * Runs an awaited request while progress helpers are active, and turns its failures into callbacks
 * or dialogs. Both Execute methods catch in the same order. WebException and
 * SPOTAPINetworkConnectException go to offline handling. SPOTAPIException shows only its Message,
 * and any other exception shows its full ToString. ExecuteRequest sends offline errors to a
 * callback or a stock offline dialog, while ExecuteRetriableRequest opens a dialog whose retry
 * button calls the supplied method.
 */
using System;
using System.Net;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.AppFramework;
using SPOT.Mobile.Client.Android.UI.Helper;
using SPOT.Mobile.Client.Android.UI.Widget;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Android.Code
{
    public class RequestWrapper
    {
        /// <summary>
        /// Read from AndroidApp.Settings on each access; it supplies the texts and captions for the
        /// offline dialog.
        /// </summary>
        private static AppSettings Settings => AndroidApp.Settings;

        public static async Task ExecuteRequest(Activity activity, Func<ProgressHolderHelper, Task> request,
            ExceptionHandler exceptionHandler = null)
        {
            // Both helpers are built before the request runs, and the request receives
            // progressHolder to drive it. The finally block hides them on success and on failure
            // alike.
            var progressHolder = new ProgressHolderHelper(activity);
            var progressLineHelper = new ProgressLineHelper(activity);
            // Stays false if any exception is thrown, and is passed to progressLineHelper when it
            // is hidden.
            var success = false;
            try
            {
                // Request.
                await request(progressHolder);
                success = true;
            }
            catch (WebException ex)
            {
                // A set OfflineExceptionAction replaces the stock dialog entirely.
                // CloseDialogOfflineExceptionAction is used only when the stock dialog is shown.
                if (exceptionHandler?.OfflineExceptionAction != null)
                    exceptionHandler.OfflineExceptionAction(ex);
                else
                    DialogHelper.ShowAlertOfflineDialog(activity, exceptionHandler?.CloseDialogOfflineExceptionAction);
            }
            catch (SPOTAPINetworkConnectException ex)
            {
                if (exceptionHandler?.OfflineExceptionAction != null)
                    exceptionHandler.OfflineExceptionAction(ex);
                else
                    DialogHelper.ShowAlertOfflineDialog(activity, exceptionHandler?.CloseDialogOfflineExceptionAction);
            }
            catch (SPOTAPIException ex)
            {
                // Caught before the general Exception so the user sees the API's message rather
                // than a stack trace.
                HandeException(activity, exceptionHandler?.ExceptionAction, ex, ex.Message);
            }
            catch (Exception ex)
            {
                // ToString includes the exception type and stack trace, not just the message.
                HandeException(activity, exceptionHandler?.ExceptionAction, ex, ex.ToString());
            }
            finally
            {
                progressHolder.HideProgressBarHolder();
                progressLineHelper.HideProgressBarHolder(success);
            }
        }

        /// <summary>
        /// Unlike ExecuteRequest, offline errors never reach exceptionHandler here; they always
        /// lead to the retry dialog. Only the progress holder is used, with no progress line.
        /// </summary>
        public static async Task ExecuteRetriableRequest(Activity activity, Func<ProgressHolderHelper, Task> request,
            Func<Task> retriableMethod, Action<Exception> exceptionHandler = null,
            Action offlineExceptionAddedHandler = null)
        {
            var progressHolder = new ProgressHolderHelper(activity);
            try
            {
                // Request.
                await request(progressHolder);
            }
            catch (WebException _)
            {
                await ShowOfflineEx(activity, retriableMethod, offlineExceptionAddedHandler);
            }
            catch (SPOTAPINetworkConnectException _)
            {
                await ShowOfflineEx(activity, retriableMethod, offlineExceptionAddedHandler);
            }
            catch (SPOTAPIException ex)
            {
                HandeException(activity, exceptionHandler, ex, ex.Message);
            }
            catch (Exception ex)
            {
                HandeException(activity, exceptionHandler, ex, ex.ToString());
            }
            finally
            {
                progressHolder.HideProgressBarHolder();
            }
        }

        /// <summary>
        /// Returns an already completed task once the dialog is shown, so awaiting it does not wait
        /// for the user; any retry runs later from the button. With a null activity nothing is
        /// shown and offlineExceptionAddedHandler is not called.
        /// </summary>
        private static Task ShowOfflineEx(Activity activity, Func<Task> retryableMethod, Action offlineExceptionAddedHandler)
        {
            if (activity == null)
                return Task.CompletedTask;
            // The NetworkConnectError setting is a format string, and the menu caption fills its
            // {0} slot.
            var messageOfflineError = string.Format(Settings.Views.General.AlertsErrors.NetworkConnectError.Value, Settings.Views.Menu.MenuCaption.Value);
            // Runs before the dialog appears.
            if (offlineExceptionAddedHandler != null)
                offlineExceptionAddedHandler();
            DialogHelper.ShowDialog
            (
                new DialogHelper.DialogHelperArgument
                {
                    Text = messageOfflineError,
                    Title = Settings.Views.General.AlertsErrors.OfflineAlertTitle.Value,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.RetryButtonCaption.Value,
                        async (o, dialog) =>
                        {
                            // The dialog is dismissed before the retry starts, so a retry that
                            // fails again can open a fresh dialog.
                            dialog.Dismiss();
                            await retryableMethod();
                        }),
                    NegativeButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.CancelButtonCaption.Value, (o, dialog) => { dialog.Dismiss(); })
                }, activity);
            return Task.CompletedTask;
        }

        /// <summary>
        /// A supplied callback takes the place of the alert dialog. Only the dialog path needs the
        /// activity, so a null activity with no callback reports nothing.
        /// </summary>
        private static void HandeException(Activity activity, Action<Exception> exceptionHandler, Exception ex, string message)
        {
            if (exceptionHandler != null)
                exceptionHandler(ex);
            else
            {
                if (activity == null)
                    return;
                DialogHelper.ShowAlertDialog(message, activity);
            }
        }

        /// <summary>
        /// Содержит потенциальные обработчики
        /// для конкретных типов исключений.
        /// </summary>
        public class ExceptionHandler
        {
            /// <summary>
            /// Receives non-offline failures in place of the alert dialog.
            /// </summary>
            public Action<Exception> ExceptionAction { get; set; }
            /// <summary>
            /// Passed to the stock offline dialog, so it applies only when OfflineExceptionAction
            /// is null.
            /// </summary>
            public Action CloseDialogOfflineExceptionAction { get; set; }
            /// <summary>
            /// Receives WebException and SPOTAPINetworkConnectException in place of the stock
            /// offline dialog.
            /// </summary>
            public Action<Exception> OfflineExceptionAction { get; set; }

            public ExceptionHandler()
            {
            }

            public ExceptionHandler(Action<Exception> exceptionAction)
            {
                ExceptionAction = exceptionAction;
            }

            public ExceptionHandler(Action closeDialogOfflineExceptionAction)
            {
                CloseDialogOfflineExceptionAction = closeDialogOfflineExceptionAction;
            }

            public ExceptionHandler(Action<Exception> exceptionAction, Action closeDialogOfflineExceptionAction)
            {
                ExceptionAction = exceptionAction;
                CloseDialogOfflineExceptionAction = closeDialogOfflineExceptionAction;
            }

            /// <summary>
            /// Sets only offline handling; other failures still show the alert dialog.
            /// </summary>
            public static ExceptionHandler ExceptionHandlerOffline(Action<Exception> exceptionAction)
            {
                return new ExceptionHandler
                {
                    OfflineExceptionAction = exceptionAction
                };
            }

            /// <summary>
            /// All three callbacks do nothing, so ExecuteRequest shows no dialog for any failure.
            /// </summary>
            public static ExceptionHandler CreateFakeExceptionHandler()
            {
                return new ExceptionHandler
                {
                    OfflineExceptionAction = _ => { },
                    CloseDialogOfflineExceptionAction = () => { },
                    ExceptionAction = _ => { }
                };
            }
        }
    }
}
