/*
 * Holds the state of a locker drop-off flow in a JSON-serializable model and runs the final
 * confirm-and-submit screen for it. The model is serialized to a JSON string and passed under the
 * "LockerExt" Intent extra. The fragment reads that extra back in OnCreate and renders the
 * selected bank address and locker number. On submit, the steps run in a fixed order: a
 * confirmation dialog, then posting a locker event of type "D", then a completion dialog. OK on
 * the completion dialog closes the host activity with Result.Ok. The model tracks separate nearby
 * and recent bank lists, and LockerBanksType selects which one every bank lookup uses.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Text;
using Android.Text.Method;
using Android.Text.Style;
using Android.Views;
using Android.Widget;
using static SPOT.Mobile.Client.Android.AndroidApp;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System;
using System.Linq;
using System.Text;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop
{
    /// <summary>
    /// Every piece of flow state is a public get/set property, so it survives ToJson/FromJson and
    /// the round trip through Intent extras.
    /// </summary>
    public class LockerDropOffModel
    {
        public GeoLocation Location { get; set; }
        public LockerBankEntry[] NearbyLockerBanks { get; set; }
        public LockerBankEntry[] RecentLockerBanks { get; set; }
        public LockerBanksRequestType LockerBanksType { get; set; }

        public Guid LockerBankId { get; set; }
        public LockerUnit[] LockerUnits { get; set; }
        public Guid LockerUnitId { get; set; }
        public string LockerNumber { get; set; }
        public ZXing.BarcodeFormat? BarcodeFormat { get; set; }
        public LockerDropOffStage CurrentStage { get; set; }

        public bool IsUserLocation { get; set; }
        public string Instructions { get; set; }

        /// <summary>
        /// Nearby returns NearbyLockerBanks; any other type value returns RecentLockerBanks.
        /// </summary>
        public LockerBankEntry[] GetLockerBanks()
        {
            return LockerBanksType == LockerBanksRequestType.Nearby ? NearbyLockerBanks : RecentLockerBanks;
        }

        /// <summary>
        /// Stores into the list chosen by LockerBanksType; a type equal to neither Nearby nor
        /// Recent leaves both lists unchanged.
        /// </summary>
        public void SetLockerBanks(LockerBankEntry[] lockerBanks)
        {
            if (LockerBanksType == LockerBanksRequestType.Nearby)
            {
                NearbyLockerBanks = lockerBanks;
            }
            if (LockerBanksType == LockerBanksRequestType.Recent)
            {
                RecentLockerBanks = lockerBanks;
            }
        }

        /// <summary>
        /// Guid.Empty means no bank is selected, so null is returned without searching.
        /// </summary>
        public LockerBankEntry GetLockerBank()
        {
            if (LockerBankId != Guid.Empty)
            {
                return GetLockerBank(LockerBankId);
            }
            return null;
        }

        /// <summary>
        /// Searches only the list chosen by LockerBanksType, so after the type changes, a bank held
        /// only in the other list is not found and null is returned.
        /// </summary>
        public LockerBankEntry GetLockerBank(Guid lockerBankId)
        {
            var lockerBanks = GetLockerBanks();
            if (lockerBanks == null)
            {
                return null;
            }
            return lockerBanks.FirstOrDefault(b => {
                return b.ID.Equals(lockerBankId);
            });
        }

        /// <summary>
        /// Returns null when LockerUnits has not been loaded or when no unit has this ID.
        /// </summary>
        public LockerUnit GetLockerUnitWithId(Guid id)
        {
            return LockerUnits?.FirstOrDefault(u => {
                return u.ID.Equals(id); });
        }

        /// <summary>
        /// A unit matches when BarcodeHelper.Compare of the scanned barcode and the unit's
        /// GlobalNodeKey returns 0.
        /// </summary>
        public LockerUnit GetLockerUnitWithBarcode(string barcode)
        {
            return LockerUnits?.FirstOrDefault(u => { return BarcodeHelper.Compare(barcode, u.GlobalNodeKey) == 0; });
        }

        /// <summary>
        /// Units with an empty LocalNodeKey are skipped, and the comparison ignores case, so "a12"
        /// matches a unit keyed "A12".
        /// </summary>
        public LockerUnit GetLockerUnitWithNumber(string number)
        {
            return LockerUnits
               ?.Where(u => !string.IsNullOrEmpty(u.LocalNodeKey))
               ?.FirstOrDefault(u => string.Compare(u.LocalNodeKey, number, true) == 0);
        }

        /// <summary>
        /// Null or empty input throws, but malformed JSON returns null instead of throwing, so
        /// callers must check the result for null.
        /// </summary>
        public static LockerDropOffModel FromJson(string jsonData)
        {
            if (string.IsNullOrEmpty(jsonData))
            {
                throw new ArgumentNullException(nameof(jsonData));
            }

            try
            {
                return JsonConvert.DeserializeObject<LockerDropOffModel>(jsonData);
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Returns false for null, true for an unoccupied unit, and true for an occupied unit whose
        /// IsDropoff is false. An occupied unit whose IsDropoff is true or null (null counts as
        /// true) is available only to the customer who holds it.
        /// </summary>
        public static bool IsLockerAvailable(LockerUnit lockerUnit)
        {
            if (lockerUnit == null)
            {
                return false;
            }
            if (!lockerUnit.Occupied)
            {
                return true;
            }
            var t = lockerUnit.IsDropoff ?? true;
            if (!t)
            {
                return true;
            }
            // new Guid(string) throws if the stored customer ID is not a valid GUID string. A unit
            // with a null CustomerID is compared as Guid.Empty.
            var customerId = new Guid(VELRENIAApp.Services.Customer.GetCustomerID());
            return customerId == lockerUnit.CustomerID.GetValueOrDefault();
        }

        public string ToJson()
        {
            return JsonConvert.SerializeObject(this);
        }

        /// <summary>
        /// Clears only the unit selection; bank, location, lists and instructions stay, so another
        /// locker can be picked at the same bank.
        /// </summary>
        public void ResetLocker()
        {
            // reset locker
            LockerUnits = null;
            LockerUnitId = Guid.Empty;
            LockerNumber = string.Empty;
            BarcodeFormat = null;
        }
    }

    /// <summary>
    /// Hosts the confirmation screen; the layout it sets is the same one LockerInstructionFragment
    /// inflates.
    /// </summary>
    [Activity(Label = nameof(LockerInstructionActivity))]
    public class LockerInstructionActivity : AuthorizeActivity
    {

        public const string LockerExt = "LockerExt";

        /// <summary>
        /// The model goes in as a JSON string under LockerExt, the key LockerInstructionFragment
        /// reads in its OnCreate.
        /// </summary>
        public static Intent CreateIntent(Context context, LockerDropOffModel model)
        {
            var intent = new Intent(context, typeof(LockerInstructionActivity));
            intent.PutExtra(LockerExt, JsonConvert.SerializeObject(model));
            return intent;
        }

        protected override void OnCreate(Bundle savedInstanceState)
        {
            Title = Settings.Views.LockerDropOff.LockerConfirmViewTitle.Value;
            base.OnCreate(savedInstanceState);
            IsReturnBack = true;

            SetContentView(Resource.Layout.FragmentSpecialInstruction);

            LeftIcon = LeftIconType.Back;
            SetActionBar();
            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.FragmentContainer), Settings.Views.General.BackgroundImage);
        }

        /// <summary>
        /// requestCode is ignored. The method returns null unless the result is Ok and the extra is
        /// non-empty, in which case the extra is parsed as a LockerUnit.
        /// </summary>
        public static LockerUnit GetResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            if (resultCode == Result.Ok && data != null && !string.IsNullOrEmpty(data.GetStringExtra(LockerExt)))
            {
                return JsonConvert.DeserializeObject<LockerUnit>(
                    data.GetStringExtra(LockerExt));
            }
            return null;
        }

        /// <summary>
        /// This method used to finish  LockerInstructionActivity from LockerInstructionFragment
        /// </summary>
        public void CloseAfterConfirm()
        {
            // Reports success to the caller with an Intent that carries no extras, then finishes
            // the activity.
            Intent i = new Intent();
            SetResult(Result.Ok, i);
            Finish();
        }
    }

    public class LockerInstructionFragment : FragmentWithContextProperty
    {
        private TextView tvAddress;
        private EditWithIcon _etInstructions;
        /// <summary>
        /// Deserialized in OnCreate, which runs before OnCreateView, where the model is first used.
        /// </summary>
        private LockerDropOffModel model;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // The literal key must match LockerInstructionActivity.LockerExt, or the model is not
            // found.
            model = JsonConvert.DeserializeObject<LockerDropOffModel>(
                Activity.Intent.GetStringExtra("LockerExt"));
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            base.OnCreateView(inflater, container, savedInstanceState);
            View view = inflater.Inflate(Resource.Layout.FragmentSpecialInstruction, container, false);

            TextView tvLockerConfirmPromptMessage = view.FindViewById<TextView>(Resource.Id.tvLockerConfirmPromptMessage);
            ResourceHelpers.SetFrameworkLabelAttributes(tvLockerConfirmPromptMessage, Settings.Views.LockerDropOff.LockerIdPromptMessage,
                    Settings.Views.General.ViewSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);
            tvAddress = view.FindViewById<TextView>(Resource.Id.tvAddress);

            ResourceHelpers.SetFrameworkLabelAttributes(tvAddress, string.Empty,
                Settings.Views.General.ViewSubtitleFont, Settings.Views.General.LabelAppearance.TextColor);

            _etInstructions = view.FindViewById<EditWithIcon>(Resource.Id.etInstructions);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(_etInstructions,
                Settings.Views.LockerDropOff.SpecialInstructionsTitle,
                Settings.Views.General.InputFieldAppearance.InputFieldFont,
                Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                Settings.Views.General.InputFieldAppearance.TextColor);

            SYTANOR.Mobile.Client.Android.UI.Widget.ViewBase.Button btnSubmit = view.FindViewById<SYTANOR.Mobile.Client.Android.UI.Widget.ViewBase.Button>(Resource.Id.btnSubmit);
            ResourceHelpers.SetFrameworkButtonAttributes(btnSubmit, Settings.Views.General.Buttons.ContinueButtonCaption,
                Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);
            btnSubmit.Click += OnSubmitClick;
            // Prefills the field from the model; edits are not written back to the model but are
            // read from this field as Comments when the request is posted.
            _etInstructions.Text = model.Instructions;
            ReloadData();
            return view;
        }

        /// <summary>
        /// Builds the address text as lines in this order: bank key, Address1, "City, State Zip",
        /// Address2, a blank line, then "hint: locker key" with the key colored blue.
        /// </summary>
        private void ReloadData()
        {
            var builder = new StringBuilder();
            var lockerBank = model.GetLockerBank();
            var nodeKey = lockerBank?.LocalNodeKey;
            if (!string.IsNullOrEmpty(nodeKey))
            {
                builder.AppendLine(nodeKey);
            }
            var addressLine = lockerBank?.Address?.Address1;
            if (!string.IsNullOrEmpty(addressLine))
            {
                builder.AppendLine(addressLine);
            }
            // Appended even without a bank or address, in which case the line is just ", "
            // followed by a space.
            var cityStateZip = lockerBank?.Address?.City + ", " + lockerBank?.Address?.State + " " + lockerBank?.Address?.Zip;
            builder.AppendLine(cityStateZip);

            addressLine = lockerBank?.Address?.Address2;
            if (!string.IsNullOrEmpty(addressLine))
            {
                builder.AppendLine(addressLine);
            }

            builder.AppendLine(string.Empty);

            nodeKey = model.GetLockerUnitWithId(model.LockerUnitId)?.LocalNodeKey;
            var startIndex = 0;
            var finishIndex = 0;
            if (!string.IsNullOrEmpty(nodeKey))
            {
                var prompt = Settings.Views.General.InputFields.LockerIDHint.Value + ": ";
                // The offsets count the newlines already in the builder. For example, with 40
                // characters built and the 11-character prompt "Locker ID: ", startIndex is 51; a
                // key "A12" gives finishIndex 54, so the span covers only the key.
                startIndex = builder.ToString().Length + prompt.Length;
                finishIndex = startIndex + nodeKey.Length;
                builder.AppendLine(prompt + nodeKey);
            }
            var address = builder.ToString();

            // startIndex is non-zero exactly when the locker line was appended, because it always
            // includes the text built before it.
            if (startIndex != 0)
            {
                var spanned = new SpannableString(address);
                spanned.SetSpan(new ForegroundColorSpan(global::Android.Graphics.Color.Blue), startIndex, finishIndex, SpanTypes.ExclusiveExclusive);
                tvAddress.TextFormatted = spanned;
                tvAddress.MovementMethod = new LinkMovementMethod();
            }
            else
            {
                tvAddress.Text = address;
            }
        }

        private void OnSubmitClick(object sender, EventArgs e)
        {
            PerformRequest();
        }

        /// <summary>
        /// The event is posted only after the user confirms, and the completion dialog appears only
        /// after the post succeeds.
        /// </summary>
        private void PerformRequest()
        {
            ConfirmRequest(() =>
            {
                var args = new PostLockerEventParams()
                {
                    EventType = "D",
                    LockerID = model.LockerUnitId,
                    Comments = _etInstructions.Text
                };

                PostLockerEvent(args, () =>
                {
                    VELRENIAApp.EventLogger.NotifyEvent("locker_drop_event", new Tuple<string, string>("value", "SUBMIT_LOCKER"));

                    var dialogArgument = new DialogHelper.DialogHelperArgument()
                    {
                        Title = Settings.Views.LockerDropOff.RequestCompletedTitle.Value,
                        Text = (string)Settings.Views.LockerDropOff.RequestCompletedMessage,
                        ActiveButton = new DialogHelper.DialogHelperButtonArgs()
                        {
                            Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                            OnClick = (object s, Dialog a) =>
                            {
                                // Sets the drop-off return alert flag before closing. The cast
                                // assumes the host is LockerInstructionActivity and throws
                                // InvalidCastException otherwise.
                                SharedHelper.SetDisabledDropOffReturnAlert(Context, true);
                                ((LockerInstructionActivity)Activity).CloseAfterConfirm();
                            }
                        }
                    };
                    SYTANOR.Mobile.Client.Android.Code.DialogHelper.CreateDialog(dialogArgument, Context, null).Show();
                });
            });
        }

        /// <summary>
        /// Requires a selected bank present in the current list, because lockerBank is dereferenced
        /// without a null check. The summary shows bank key, address, any instructions saved in the
        /// model, and the locker key.
        /// </summary>
        private void ConfirmRequest(Action confirmHandler)
        {
            var builder = new StringBuilder();
            var lockerBank = model.GetLockerBank();
            var nodeKey = lockerBank.LocalNodeKey;
            builder.AppendLine(nodeKey);
            var addressLine = ((lockerBank.Address)?.ToString());
            if (!string.IsNullOrEmpty(addressLine))
            {
                builder.AppendLine(addressLine);
            }
            addressLine = lockerBank.Address?.Address2;
            if (!string.IsNullOrEmpty(addressLine))
            {
                builder.AppendLine(addressLine);
            }


            var instructions = model.Instructions;
            if (!string.IsNullOrEmpty(instructions))
            {
                builder.AppendLine(string.Empty);
                builder.AppendLine(Settings.Views.LockerDropOff.SpecialInstructionsTitle.Value + ":\n" + instructions);
            }

            builder.AppendLine(string.Empty);

            // When no unit matches LockerUnitId, the line ends after the hint and newline with an
            // empty value.
            builder.AppendLine(Settings.Views.General.InputFields.LockerIDHint.Value + ":\n" + model.GetLockerUnitWithId(model.LockerUnitId)?.LocalNodeKey?.ToString());

            var dialogArgument = new DialogHelper.DialogHelperArgument()
            {
                Title = Settings.Views.LockerDropOff.LockerConfirmPromptMessage.Value,
                Text = builder.ToString(),

                ActiveButton = new DialogHelper.DialogHelperButtonArgs()
                {
                    Text = Settings.Views.General.Buttons.ConfirmButtonCaption.Value,
                    OnClick = (object s, Dialog a) =>
                    {
                        // The confirmation dialog is dismissed before the handler runs, so it is
                        // gone by the time the request starts.
                        a.Dismiss();
                        confirmHandler.Invoke();
                    }
                },
                NegativeButton = new DialogHelper.DialogHelperButtonArgs()
                {
                    Text = Settings.Views.General.Buttons.CancelButtonCaption.Value
                }
            };
            SYTANOR.Mobile.Client.Android.Code.DialogHelper.CreateDialog(dialogArgument, Context, null).Show();
        }

        /// <summary>
        /// handler runs only after PostLockerEvent completes without throwing. A failure skips it
        /// and is routed to the exception handler, so the completion dialog never appears after an
        /// error.
        /// </summary>
        async void PostLockerEvent(PostLockerEventParams args, Action handler)
        {
            await RequestWrapper.ExecuteRequest(Activity, async helper =>
            {
                await VELRENIAApp.Services.Locker.PostLockerEvent(args);
                handler?.Invoke();
            },
            new RequestWrapper.ExceptionHandler(exception =>
            {
                // The error dialog's OK only dismisses it, leaving the fragment open so the user
                // can submit again.
                var dialogArgument = new DialogHelper.DialogHelperArgument()
                {
                    Text = ExceptionHelper.GetMessage(exception),
                    Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, (object s, Dialog dialog) =>
                    {
                        dialog.Dismiss();
                    })
                };
                SYTANOR.Mobile.Client.Android.Code.DialogHelper.ShowDialog(dialogArgument, Context);
            }));
        }
    }
}
