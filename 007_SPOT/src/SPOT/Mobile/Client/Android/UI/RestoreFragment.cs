/*
 * Fragment base that keeps a model of type T across instance-state saves by storing it as JSON in
 * the bundle under the ArgumentModel key. On save, SetModel lets a subclass fill Model, which is
 * written only when it is not null. OnCreate reads it back and then calls the RestoredModel hook.
 * It also shows validation and message toasts, one of each at a time.
 */
using System;
using System.Linq;
using Android.OS;
using Android.Widget;

using SPOT.Mobile.Client.Core.Common.Validation;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI
{
    public abstract class RestoreFragment<T> : FragmentWithContextProperty where T : class
    {
        /// <summary>
        /// Because the event starts with an empty delegate, raising it never hits a null invocation
        /// list.
        /// </summary>
        public event EventHandler Offline = delegate { };
        protected string ArgumentModel = "T";
        protected Toast ShowErorsToast;
        protected Toast ShowMessageToast;
        protected T Model { get; set; }

        /// <summary>
        /// True when the fragment is not added to an activity or has been detached.
        /// </summary>
        protected bool IsNotReadyWork => !IsAdded || IsDetached;

        protected abstract void RestoreFromModel();
        public void OnOffline()
        {
            Offline(this, EventArgs.Empty);
        }

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            RestoreModel(savedInstanceState);
        }

        protected virtual void GetModelAndRestore()
        {
            
            RestoreFromModel();
        }

        protected void RestoreModel(Bundle savedInstanceState)
        {
            if (savedInstanceState == null)
            {
                return;
            }

            // A missing or blank entry leaves Model unchanged and skips RestoredModel.
            var restoreItemString = savedInstanceState.GetString(ArgumentModel);
            if (!string.IsNullOrWhiteSpace(restoreItemString))
            {
                // Uses the same contract resolver as the save path, so the JSON maps back onto the
                // same members.
                var settings = new JsonSerializerSettings
                {
                    ContractResolver = new SerializableContractResolver()
                };

                Model = JsonConvert.DeserializeObject<T>(restoreItemString, settings);
                RestoredModel();
            }
        }

        public virtual void RestoredModel()
        {

        }

        public override void OnSaveInstanceState(Bundle outState)
        {
            base.OnSaveInstanceState(outState);
            // Runs before the null check so a subclass can fill Model from the current screen
            // state.
            SetModel();
            if (Model == null)
            {
                return;
            }

            var settings = new JsonSerializerSettings
            {
                ContractResolver = new SerializableContractResolver()
            };

            var itemModel = JsonConvert.SerializeObject(Model, settings);
            outState.PutString(ArgumentModel, itemModel);
        }

        /// <summary>
        /// Prepare model for save
        /// </summary>
        protected virtual void SetModel()
        {
        }

        protected void ShowValidateError(string messageError)
        {
            // Cancelling the previous toast keeps rapid errors from queuing, so only the newest
            // one shows.
            ShowErorsToast?.Cancel();
            ShowErorsToast = Toast.MakeText(Context, messageError, ToastLength.Short);
            ShowErorsToast.Show();
        }

        protected void ShowValidateError(ModelValidationResult validationResult)
        {
            // All error messages go into a single toast, one message per line.
            ShowValidateError(string.Join(System.Environment.NewLine, validationResult.Results.Select(r => r.ErrorMessage).ToList()));
        }

        protected void ShowMessage(string message)
        {
            ShowMessageToast?.Cancel();
            ShowMessageToast = Toast.MakeText(Context, message, ToastLength.Short);
            ShowMessageToast.Show();
        }

        /// <summary>
        /// A null date gives an empty string, and text that DateTime.TryParse cannot read under the
        /// current culture comes back unchanged. Any other value is reformatted with dateFormat.
        /// </summary>
        protected string FormatDate(string date, string dateFormat)
        {
            if (date == null)
            {
                return String.Empty;
            }

            if (DateTime.TryParse(date, out var temporaryDate))
            {
                return temporaryDate.ToString(dateFormat);
            }

            return date;
        }
    }
}
