/*
 * Dialog for viewing or editing pickup and delivery instructions, or cleaning instructions for
 * counter customers. NewInstance packs every input into the fragment's argument Bundle, OnCreate
 * takes the request code from it, and OnCreateView reads the rest to choose visible sections, fill
 * the text fields and enable or disable them. Pressing the save button builds an Intent holding
 * the edited text under the same keys used for the arguments, sends it to the target fragment's
 * OnActivityResult and dismisses the dialog. The caller then reads the texts back with the static
 * getters. The caller must set a target fragment before showing the dialog, since the result is
 * delivered only there.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Support.V4.App;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using System.Text;
using DialogFragment = Android.Support.V4.App.DialogFragment;

namespace SPOT.Mobile.Client.Android.UI.Profile
{
    public class ProfileSpecialInstructionsDialogFragment : DialogFragment
    {
        /// <summary>
        /// Each key is used both for the argument Bundle and for the result Intent extras, so
        /// putting and reading stay in step only while one constant serves both sides.
        /// </summary>
        private static readonly string PickupSpecialInstructionArgs = "PickupSpecialInstructionArgs";
        private static readonly string DeliverySpecialInstructionArgs = "DeliverySpecialInstructionArgs";
        private static readonly string CleaningInstructionArgs = "CleaningInstructionArgs";
        private static readonly string IsEditModeArgs = "IsEditModeArgs";
        private static readonly string IsDeliveryOnDemandArgs = "IsDeliveryOnDemandArgs";
        private static readonly string IsPickupOnDemandArgs = "IsPickupOnDemandArgs";
        private static readonly string RequestCodeArgs = "RequestCodeArgs";
        /// <summary>
        /// Only needs to match between NewInstance and OnCreateView; its value follows a different
        /// pattern from the other keys.
        /// </summary>
        private static readonly string IsCounterCustomerArgs = "IsCounterCustomer";

        View _llSpecialView;
        View _llSpecialEdit;

        TextViewBase _tvTitle;
        TextViewBase _tvPickupInstructionsTitle;
        EditWithIcon _etPickupInstructions;
        TextViewBase _tvDeliveryInstructionsTitle;
        EditWithIcon _etDeliveryInstructions;

        View _llDeliverySpecialInstructions;
        View _llPickupSpecialInstructions;

        /// <summary>
        /// Set in OnCreateView and read again in SetResult, so the result layout matches the fields
        /// that were shown.
        /// </summary>
        private bool IsCounter;

        private static SPOT.Mobile.Client.AppFramework.AppSettings Settings => AndroidApp.Settings;

        /// <summary>
        /// Returned unchanged to the target fragment so it can tell this dialog's result from
        /// others; a missing argument reads as 0.
        /// </summary>
        private int RequestCode { get; set; }

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            RequestCode = Arguments.GetInt(RequestCodeArgs);
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.UI_Profile_SpecialInstructions, container, false);

            _llSpecialView = view.FindViewById(Resource.Id.ll_special_instructions_view);
            _llSpecialEdit = view.FindViewById(Resource.Id.ll_special_instructions_edit);

            _llDeliverySpecialInstructions = view.FindViewById(Resource.Id.ll_delivery_special_instructions);
            _llPickupSpecialInstructions = view.FindViewById(Resource.Id.ll_pickup_special_instructions);

            _tvTitle = (TextViewBase)view.FindViewById(Resource.Id.tv_ssi_caption);
            _tvTitle.SetFrameworkLabelAttributes(Settings.Views.Profile.SpecialInstructionsCaption, Settings.Views.General.ViewTitleFont, Settings.Views.General.LabelAppearance.TextColor);
            _tvPickupInstructionsTitle = (TextViewBase)view.FindViewById(Resource.Id.tvSpecialInstructionsCaption);
            _tvPickupInstructionsTitle.SetFrameworkLabelAttributes(Settings.Views.Profile.PickupInstructionsCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.InputFieldAppearance.TextColor);
            _etPickupInstructions = (EditWithIcon)view.FindViewById(Resource.Id.et_pickup_instructions);
            _etPickupInstructions.SetFrameworkEditWithIconAttributes(Settings.Views.Profile.SpecialInstructionsInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
            _tvDeliveryInstructionsTitle = (TextViewBase)view.FindViewById(Resource.Id.tvDeliveryInstructionsCaption);
            _tvDeliveryInstructionsTitle.SetFrameworkLabelAttributes(Settings.Views.Profile.DeliveryInstructionsCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.InputFieldAppearance.TextColor);
            _etDeliveryInstructions = (EditWithIcon)view.FindViewById(Resource.Id.et_delivery_instructions);
            _etDeliveryInstructions.SetFrameworkEditWithIconAttributes(Settings.Views.Profile.SpecialInstructionsInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

            TextView bSave = (TextView)view.FindViewById(Resource.Id.bSave);
            // The final false is passed straight through to SetFrameworkButtonAttributes.
            bSave.SetFrameworkButtonAttributes(Settings.Views.General.Buttons.OKButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);
            bSave.Click += (sender, args) =>
            {
                // The save button sends Result.Ok; no other result is sent from this class.
                SetResult(RequestCode, Result.Ok);
            };
            string pickupSpecialInstructions = Arguments.GetString(PickupSpecialInstructionArgs);
            string deliverySpecialInstructions = Arguments.GetString(DeliverySpecialInstructionArgs);
            // A missing flag reads as false, so a dialog built without these arguments opens
            // read-only with both on-demand sections hidden.
            bool isEditMode = Arguments.GetBoolean(IsEditModeArgs, false);
            bool isDeliveryOnDemand = Arguments.GetBoolean(IsDeliveryOnDemandArgs, false);
            bool isPickupOnDemand = Arguments.GetBoolean(IsPickupOnDemandArgs, false);
            string cleaningInstructions = Arguments.GetString(CleaningInstructionArgs);
            IsCounter = Arguments.GetBoolean(IsCounterCustomerArgs, false);

            // Non-counter customers see pickup and delivery sections, each shown only when its
            // on-demand flag is set; for example, pickup on demand true and delivery false shows
            // only the pickup field.
            if (!IsCounter)
            {
                _llDeliverySpecialInstructions.Visibility = isDeliveryOnDemand ? ViewStates.Visible : ViewStates.Gone;
                _llPickupSpecialInstructions.Visibility = isPickupOnDemand ? ViewStates.Visible : ViewStates.Gone;

                _etPickupInstructions.Text = pickupSpecialInstructions;
                _etDeliveryInstructions.Text = deliverySpecialInstructions;
                _etPickupInstructions.ControlEnabled = isEditMode;
                _etDeliveryInstructions.ControlEnabled = isEditMode;
            }
            else
            {
                // Counter customers reuse the pickup field for cleaning instructions: it gets the
                // cleaning hint and text, while the delivery section is hidden.
                _llDeliverySpecialInstructions.Visibility = ViewStates.Gone;
                _llPickupSpecialInstructions.Visibility = ViewStates.Visible;
                _etPickupInstructions.Hint = Settings.Views.Profile.CleaningInstructionsCaption.Value;
                _etPickupInstructions.Text = cleaningInstructions;
                _etPickupInstructions.ControlEnabled = isEditMode;
            }

            // The edit and view containers swap: exactly one of them is visible, according to
            // isEditMode.
            var editVisibility = isEditMode ? ViewStates.Visible : ViewStates.Gone;

            _llSpecialEdit.Visibility = editVisibility;
            _llSpecialView.Visibility = isEditMode ? ViewStates.Gone : ViewStates.Visible;

            return view;
        }

        /// <summary>
        /// Uses IsCounter to decide which fields to return, so the intent holds either pickup and
        /// delivery text or cleaning text, never all three.
        /// </summary>
        private void SetResult(int requestCode, Result result)
        {
            var intent = new Intent();
            if (!IsCounter)
            {
                intent.PutExtra(PickupSpecialInstructionArgs, _etPickupInstructions.Text);
                intent.PutExtra(DeliverySpecialInstructionArgs, _etDeliveryInstructions.Text);
            }
            else
            {
                // Cleaning text comes from the pickup field because in counter mode that field was
                // filled and hinted as cleaning instructions.
                intent.PutExtra(CleaningInstructionArgs, _etPickupInstructions.Text);
            }

            // Casting Result.Ok gives Android's RESULT_OK code; the result goes straight to the
            // target fragment and not through an activity.
            TargetFragment.OnActivityResult(requestCode, (int)result, intent);
            // Dismiss runs only after the result has been delivered, so the target sees the text
            // while the dialog still exists.
            Dismiss();
        }

        /// <summary>
        /// Reads the result intent with the same key used by SetResult; if that extra was never
        /// written, as for a counter customer, it returns null.
        /// </summary>
        public static string GetPickupSpecialInstruction(Intent intent)
        {
            return intent.GetStringExtra(PickupSpecialInstructionArgs);
        }

        public static string GetDeliverySpecialInstruction(Intent intent)
        {
            return intent.GetStringExtra(DeliverySpecialInstructionArgs);
        }

        public static string GetCleaningInstruction(Intent intent)
        {
            // Set only in counter mode; otherwise this returns null.
            return intent.GetStringExtra(CleaningInstructionArgs);
        }

        /// <summary>
        /// Every argument goes into the Bundle and none into fields, so the values come back
        /// through Arguments when Android recreates the fragment.
        /// </summary>
        public static ProfileSpecialInstructionsDialogFragment NewInstance(string pickupSpecialInstructions, string deliverySpecialInstructions, bool isEditMode, int requestCode, bool isDeliveryOnDemand, bool isPickupOnDemand, bool isCounterCustomer, string cleaningInstructions)
        {
            var fragment = new ProfileSpecialInstructionsDialogFragment();
            var bundle = new Bundle();
            bundle.PutString(PickupSpecialInstructionArgs, pickupSpecialInstructions);
            bundle.PutString(DeliverySpecialInstructionArgs, deliverySpecialInstructions);
            bundle.PutBoolean(IsEditModeArgs, isEditMode);
            bundle.PutBoolean(IsDeliveryOnDemandArgs, isDeliveryOnDemand);
            bundle.PutBoolean(IsPickupOnDemandArgs, isPickupOnDemand);
            bundle.PutInt(RequestCodeArgs, requestCode);
            bundle.PutBoolean(IsCounterCustomerArgs, isCounterCustomer);
            bundle.PutString(CleaningInstructionArgs, cleaningInstructions);
            fragment.Arguments = bundle;

            return fragment;
        }
    }
}
