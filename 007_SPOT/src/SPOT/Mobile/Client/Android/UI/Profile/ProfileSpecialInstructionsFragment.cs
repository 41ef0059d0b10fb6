/*
 * Embedded form for the customer's pickup, delivery and cleaning instructions, held in a
 * ProfileSpecialInstructionsModel kept by the RestoreFragment base. OnCreateView inflates the
 * layout, binds the fields and styles them, but fills nothing in; the model's data reaches the
 * views only through RestoreFromModel, which SetModel calls after storing a new model. The model's
 * flags decide which sections are visible and whether the fields can be edited. Pressing save
 * copies the field text back into that same model object and raises OnSave, so listeners read the
 * results through GetModel.
 */
using Android.App;
using Android.OS;
using Android.Runtime;
using Android.Support.V7.Widget;
using Android.Util;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.Profile.Model;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using System;

namespace SPOT.Mobile.Client.Android.UI.Profile
{
    public class ProfileSpecialInstructionsFragment : RestoreFragment<ProfileSpecialInstructionsModel>
    {
        /// <summary>
        /// Starting with an empty handler means raising the event needs no null check; code outside
        /// the class can only add and remove handlers, so the initial one stays.
        /// </summary>
        public event EventHandler OnSave = (sender, args) => { };

        View _llSpecialEdit;
        TextViewBase _tvTitle;
        TextViewBase _tvPickupInstructionsTitle;
        EditWithIcon _etPickupInstructions;
        TextViewBase _tvDeliveryInstructionsTitle;
        EditWithIcon _etDeliveryInstructions;

        TextViewBase _tvCleaningInstructionsTitle;
        EditWithIcon _etCleaningInstructions;

        View _llDeliverySpecialInstructions;
        View _llPickupSpecialInstructions;
        View _llCleaningInstructions;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
        }

        /// <summary>
        /// Writes to views assigned in OnCreateView, so it only works once the view has been
        /// created.
        /// </summary>
        protected override void RestoreFromModel()
        {
            // With no model, the views keep whatever they already show.
            if (Model == null)
                return;

            // Non-counter customers always see the cleaning section; pickup and delivery each
            // appear only when their on-demand flag is set, and editing of all three follows
            // IsEditMode.
            if (!Model.IsCounter)
            {
                _llDeliverySpecialInstructions.Visibility = Model.IsDeliveryOnDemand ? ViewStates.Visible : ViewStates.Gone;
                _llPickupSpecialInstructions.Visibility = Model.IsPickupOnDemand ? ViewStates.Visible : ViewStates.Gone;
                _llCleaningInstructions.Visibility = ViewStates.Visible;
                _etPickupInstructions.Text = Model.PickupSpecialInstruction;
                _etDeliveryInstructions.Text = Model.DeliverySpecialInstruction;
                _etCleaningInstructions.Text = Model.CleaningInstructions;
                _etPickupInstructions.ControlEnabled = Model.IsEditMode;
                _etDeliveryInstructions.ControlEnabled = Model.IsEditMode;
                _etCleaningInstructions.ControlEnabled = Model.IsEditMode;
            }
            else
            {
                // Counter customers see only cleaning instructions; the pickup and delivery fields
                // are neither filled nor enabled here.
                _llDeliverySpecialInstructions.Visibility = ViewStates.Gone;
                _llPickupSpecialInstructions.Visibility = ViewStates.Gone;
                _llCleaningInstructions.Visibility = ViewStates.Visible;
                _etCleaningInstructions.Text = Model.CleaningInstructions;
                _etCleaningInstructions.ControlEnabled = Model.IsEditMode;
            }
        }

        /// <summary>
        /// Only binds and styles the views; model data is not shown until RestoreFromModel runs.
        /// </summary>
        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var view = inflater.Inflate(Resource.Layout.UI_Profile_SpecialInstructions, container, false);
            _llSpecialEdit = view.FindViewById(Resource.Id.ll_special_instructions_edit);

            _llDeliverySpecialInstructions = view.FindViewById(Resource.Id.ll_delivery_special_instructions);
            _llPickupSpecialInstructions = view.FindViewById(Resource.Id.ll_pickup_special_instructions);
            _llCleaningInstructions = view.FindViewById(Resource.Id.ll_cleaning_instructions);
            _tvTitle = (TextViewBase)view.FindViewById(Resource.Id.tv_ssi_caption);
            _tvTitle.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.Profile.SpecialInstructionsCaption, FragmentWithContextProperty.Settings.Views.General.ViewTitleFont, FragmentWithContextProperty.Settings.Views.General.LabelAppearance.TextColor);
            _tvPickupInstructionsTitle = (TextViewBase)view.FindViewById(Resource.Id.tvSpecialInstructionsCaption);
            _tvPickupInstructionsTitle.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.Profile.PickupInstructionsCaption, FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontBold, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _etPickupInstructions = (EditWithIcon)view.FindViewById(Resource.Id.et_pickup_instructions);
            _etPickupInstructions.SetFrameworkEditWithIconAttributes(FragmentWithContextProperty.Settings.Views.Profile.SpecialInstructionsInputFieldHint, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _tvDeliveryInstructionsTitle = (TextViewBase)view.FindViewById(Resource.Id.tvDeliveryInstructionsCaption);
            _tvDeliveryInstructionsTitle.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.Profile.DeliveryInstructionsCaption, FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontBold, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _etDeliveryInstructions = (EditWithIcon)view.FindViewById(Resource.Id.et_delivery_instructions);
            _etDeliveryInstructions.SetFrameworkEditWithIconAttributes(FragmentWithContextProperty.Settings.Views.Profile.SpecialInstructionsInputFieldHint, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _tvCleaningInstructionsTitle = (TextViewBase)view.FindViewById(Resource.Id.tv_cleaning_instructions_caption);
            _tvCleaningInstructionsTitle.SetFrameworkLabelAttributes(FragmentWithContextProperty.Settings.Views.Profile.CleaningInstructionsCaption, FragmentWithContextProperty.Settings.Views.General.LabelAppearance.LabelFontBold, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            _etCleaningInstructions = (EditWithIcon)view.FindViewById(Resource.Id.et_cleaning_instructions);
            _etCleaningInstructions.SetFrameworkEditWithIconAttributes(FragmentWithContextProperty.Settings.Views.Profile.CleaningInstructionsHint, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldFont, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, FragmentWithContextProperty.Settings.Views.General.InputFieldAppearance.TextColor);
            TextView bSave = (TextView)view.FindViewById(Resource.Id.bSave);
            bSave.SetFrameworkButtonAttributes(FragmentWithContextProperty.Settings.Views.General.Buttons.SaveButtonCaption, FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.ButtonFontBold, FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, FragmentWithContextProperty.Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);
            bSave.Click += (sender, args) =>
            {
                // Save needs a model: SetResult reads Model.IsCounter without a null check.
                SetResult(Result.Ok);
            };

            return view;
        }

        /// <summary>
        /// Returns the same object that SetResult updates, so after OnSave it already holds the
        /// saved text.
        /// </summary>
        public ProfileSpecialInstructionsModel GetModel()
        {
            return Model;
        }

        /// <summary>
        /// The model must be set after OnCreateView, since restoring writes into the views created
        /// there.
        /// </summary>
        public void SetModel(ProfileSpecialInstructionsModel model)
        {
            Model = model;
            RestoreFromModel();
        }

        /// <summary>
        /// The result argument is not read; the branch on IsCounter decides which model fields are
        /// overwritten.
        /// </summary>
        private void SetResult(Result result)
        {
            // Copies all three texts, including the cleaning field, which is visible for every
            // customer type.
            if (!Model.IsCounter)
            {
                Model.PickupSpecialInstruction = _etPickupInstructions.Text;
                Model.DeliverySpecialInstruction = _etDeliveryInstructions.Text;
                Model.CleaningInstructions = _etCleaningInstructions.Text;
                OnSave(this, EventArgs.Empty);
            }
            else
            {
                // In counter mode only the cleaning text is saved, so the pickup and delivery
                // values in the model stay as they were.
                Model.CleaningInstructions = _etCleaningInstructions.Text;
                OnSave(this, EventArgs.Empty);
            }
        }
    }
}
