/*
 * A fragment that edits a profile's credit card list, held as the base class's Model. OnCreateView
 * finds and styles the input fields and the card list. SetModel stores the list and calls
 * RestoreFromModel, which builds the adapter and wires its remove, select and reorder callbacks.
 * The add button validates the typed card and appends it to Model. The camera icon opens a card
 * scanner whose result fills the fields. Every change rewrites each card's SetPrimary and
 * CardOrdinal before the adapter is given a fresh copy of Model. SetModel relies on
 * _lvCreditCards, so it must run after OnCreateView.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Support.V7.Widget;
using Android.Text.Style;
using Android.Text;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.CreditCard.Adapter;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;
using SPOT.Mobile.Client.Core.UI.CreditCard.Validators;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.CreditCard
{
    /// <summary>
    /// Model is a JavaList kept by RestoreFragment; callers read it back through GetModel as a
    /// plain List.
    /// </summary>
    public class CreditCardFragment : RestoreFragment<JavaList<CreditCardModel>>
    {
        #region Private Fields

        /// <summary>
        /// Passed to StartActivityForResult for the scanner and compared again in OnActivityResult,
        /// so those two must stay in step.
        /// </summary>
        private readonly int _cardReaderRequestCode = 101;

        private TextView _tvCreditCardsTitle;
        private RecyclerView _lvCreditCards;
        private EditText _etCreditCardNumber;
        private EditWithIcon _etCreditCardExpiration;
        private EditWithIcon _etCreditCardBillingZip;
        private ImageView _ivCreditCardNumber;
        private Button _btnAdd;
        /// <summary>
        /// Null until RestoreFromModel runs; the add, select and remove paths all dereference it.
        /// </summary>
        private CreditCardAdapter adapter;
        #endregion

        #region Public Methods
        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            // attachToRoot is false because the fragment framework attaches the returned view
            // itself.
            var view = inflater.Inflate(Resource.Layout.creditcard, container, false);

            _tvCreditCardsTitle = view.FindViewById<TextView>(Resource.Id.tvCreditCardsTitle);
            _tvCreditCardsTitle.SetFrameworkLabelAttributes(Settings.Views.Profile.CreditCardsTitle.Value,
                Settings.Views.General.ViewSubtitleFont, Settings.Views.General.PrimaryColor);

            _lvCreditCards = view.FindViewById<RecyclerView>(Resource.Id.lvCreditCards);

            _etCreditCardNumber = view.FindViewById<EditText>(Resource.Id.etCreditCardNumber);
            _etCreditCardNumber.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.CreditCardNumberInputFieldHint,
                Settings.Views.General.InputFieldAppearance.InputFieldFont,
                Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor,
                Settings.Views.General.InputFieldAppearance.TextColor);
            view.FindViewById<ImageView>(Resource.Id.ivCreditCardTextField).SetImageBitmap(Settings.Views.General.InputFields.CreditCardNumberInputFieldIcon.Bitmap());

            _etCreditCardExpiration = view.FindViewById<EditWithIcon>(Resource.Id.etCreditCardExpiration);
            _etCreditCardExpiration.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.CreditCardExpirationInputFieldIcon,
                Settings.Views.General.InputFields.CreditCardNumberExpirationInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont,
                Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);
            var expirationView = (TextView)_etCreditCardExpiration.EditText;
            // The mask delegate runs on every text change, so typed expiration input is reshaped
            // to the locality's expiration mask.
            expirationView.TextChanged += new EditMaskDelegate(Settings.System.Locality.CreditCardExpirationMask.Value, EditMaskDelegate.EditMaskType.ExpireDate).Delegate;

            _etCreditCardBillingZip = view.FindViewById<EditWithIcon>(Resource.Id.etCreditCardBillingZip);
            _etCreditCardBillingZip.SetFrameworkEditWithIconAttributes(Settings.Views.General.InputFields.BillingPostalCodeInputFieldIcon,
                Settings.Views.General.InputFields.BillingPostalCodeInputFieldHint, Settings.Views.General.InputFieldAppearance.InputFieldFont,
                Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor, Settings.Views.General.InputFieldAppearance.TextColor);

            // All configured postal code masks are handed to one delegate, so the billing zip can
            // follow any of them.
            var masks = Settings.System.Locality.PostalCodeMasks.Items.Select(m => m.Mask.Value).ToArray();

            var textView = (TextView)_etCreditCardBillingZip.EditText;
            textView.TextChanged += new EditMaskDelegate(masks, EditMaskDelegate.EditMaskType.PostCode).Delegate;

            // The numeric input class is chosen only when MaskHelper.IsAllNumericMasks returns
            // true for the mask set; otherwise the field takes general text.
            textView.InputType = MaskHelper.IsAllNumericMasks(masks) ? InputTypes.ClassNumber : InputTypes.ClassText;

            _ivCreditCardNumber = view.FindViewById<ImageView>(Resource.Id.ivCreditCardNumber);
            _ivCreditCardNumber.SetFrameworkImage(Settings.Views.General.InputFields.CameraIcon);

            _btnAdd = view.FindViewById<Button>(Resource.Id.btnAdd);
            _btnAdd.SetFrameworkButtonAttributes(Settings.Views.Profile.AddCreditCardButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor, false);

            return view;
        }
        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);

            // Handlers are attached here rather than in OnCreateView, once the views found there
            // exist.
            _btnAdd.Click += BtnAddOnClick;
            _ivCreditCardNumber.Click += IvCreditCardNumberOnClick;
        }

        /// <summary>
        /// Replacing the model rebuilds the adapter and its callbacks from scratch.
        /// </summary>
        public void SetModel(JavaList<CreditCardModel> model)
        {
            Model = model;
            RestoreFromModel();
        }

        public List<CreditCardModel> GetModel()
        {
            // Returns a new list, so adding or removing entries does not touch Model, but the card
            // objects themselves are shared.
            return Model.ToList();
        }
        #endregion

        #region Private Methods

        private void BtnAddOnClick(object sender, EventArgs eventArgs)
        {
            // Only dashes are stripped, so "4111-1111" is stored as "41111111"; other separators
            // stay in the number.
            var cardNumber = _etCreditCardNumber.Text.Replace("-", "");

            var newCardModel = new CreditCardModel
            {
                CardExpiration = _etCreditCardExpiration.Text,
                CardNumber = cardNumber,
                PostalCode = _etCreditCardBillingZip.Text,
                IsNewCard = true
            };

            var validationResult = new CreditCardModelValidator().Validate(Settings, newCardModel);

            if (validationResult.IsValid)
            {
                if (Model != null && Model.Count > 0)
                {
                    // The new card goes one past the highest ordinal. With ordinals 1 and 2 it
                    // gets 3. If every existing card has ordinal 0, as removed saved cards do,
                    // max+1 is 1, and the branch below makes it primary.
                    newCardModel.CardOrdinal = Model.Max(c => c.CardOrdinal) + 1;
                    if (newCardModel.CardOrdinal <= 1)
                    {
                        newCardModel.CardOrdinal = 1;
                        newCardModel.SetPrimary = true;
                    }
                }
                else
                {
                    newCardModel.CardOrdinal = 1;
                    newCardModel.SetPrimary = true;
                }

                Model.Add(newCardModel);

                // Posting defers the adapter refresh to the list view's message queue, and the
                // adapter is handed a copy of Model.
                _lvCreditCards.Post(() =>
                {
                    adapter.Update(Model.ToList());
                    SetListViewHeight();
                });

                // Fields are cleared only after a successful add, so invalid input stays in place
                // for the user to correct.
                ResetEditBlock();

                VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "ADD_CREDIT_CARD"));
            }
            else
            {
                // On failure nothing is added to Model, and the validation result decides what the
                // user is shown.
                ShowValidateError(validationResult);
            }
        }

        private void ResetEditBlock()
        {
            _etCreditCardExpiration.Text = "";
            _etCreditCardNumber.Text = "";
            _etCreditCardBillingZip.Text = "";
            // Focus returns to the number field so the next card can be typed straight away.
            _etCreditCardNumber.RequestFocus();
        }

        private void SetListViewHeight()
        {
            // Only a layout pass is requested; the list measures itself for the current item
            // count.
            _lvCreditCards.RequestLayout();
        }

        private void IvCreditCardNumberOnClick(object sender, EventArgs eventArgs)
        {
            var scanIntent = new Intent(Context, typeof(Card.IO.CardIOActivity));
            // Asking the scanner for expiry lets OnActivityResult fill the expiration field as
            // well as the number.
            scanIntent.PutExtra(Card.IO.CardIOActivity.ExtraRequireExpiry, true);
            scanIntent.PutExtra(Card.IO.CardIOActivity.ExtraUseCardioLogo, true);            

            StartActivityForResult(scanIntent, _cardReaderRequestCode);
        }

        public override void OnActivityResult(int requestCode, Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);

            // resultCode is not checked; any returned intent for this request code is read as a
            // scan result.
            if (_cardReaderRequestCode == requestCode && data != null)
            {
                var scanResult = Java.Interop.JavaObjectExtensions.JavaCast<Card.IO.CreditCard>(data.GetParcelableExtra(Card.IO.CardIOActivity.ExtraScanResult));

                _etCreditCardNumber.Text = scanResult.CardNumber;
                if (scanResult.IsExpiryValid)
                {
                    // The day is fixed at 1 because only month and year are shown. "MM/yy" gives a
                    // two-digit month and year, such as "03/" followed by the last two digits of
                    // the year for month 3.
                    var dt = new DateTime(scanResult.ExpiryYear, scanResult.ExpiryMonth, 1);
                    _etCreditCardExpiration.Text = dt.ToString("MM/yy");
                }

                // The zip field keeps any typed value when the scanner returns no postal code.
                if (scanResult.PostalCode != null)
                {
                    _etCreditCardBillingZip.Text = scanResult.PostalCode;
                }
            }
        }

        protected override void RestoreFromModel()
        {
            // The adapter works on a copy of Model, so every later change must call adapter.Update
            // to be shown.
            adapter = new CreditCardAdapter(_lvCreditCards, Model.ToList(), true);

            // A one-column vertical staggered grid lays the cards out as a simple vertical list.
            _lvCreditCards.SetLayoutManager(new StaggeredGridLayoutManager(1, StaggeredGridLayoutManager.Vertical));
            _lvCreditCards.SetItemAnimator(new DefaultItemAnimator());
            _lvCreditCards.SetAdapter(adapter);

            adapter.OnRemove = OnAdapterOnRemoved;
            // After a card is picked in the dialog, all primary flags are cleared and the chosen
            // card is moved to the front of Model and made primary. Cards are then renumbered in
            // order. Example: Model [A deleted, B, C] with C chosen becomes [C, A, B] with
            // ordinals C=1, A=0, B=2.
            adapter.OnSelect = () =>
            {
                var dialog = new CreditCardSelectDialog(Context, Model.ToList(), (selectedCard) =>
                {
                    foreach (var card in Model)
                    {
                        card.SetPrimary = false;                        
                    }

                    // Cards are matched by concatenating number and expiration rather than by
                    // reference.
                    var primaryCard = Model.FirstOrDefault(c => (c.CardNumber + c.CardExpiration) == (selectedCard.CardNumber+selectedCard.CardExpiration));
                    primaryCard.SetPrimary = true;
                    Model.Remove(primaryCard);
                    Model.Insert(0, primaryCard);

                    var index = 1;
                    foreach (var card in Model)
                    {
                        if (!card.MarkDeleted)
                        {
                            card.CardOrdinal = index++;
                        }
                        else
                        {
                            card.CardOrdinal = 0;
                        }
                    }

                    adapter.Update(Model.ToList());
                });
                dialog.Show();
            };
            // After a drag reorder, the first non-header item becomes primary, along with the
            // Model card that has the same number and expiration. Non-header items are then
            // numbered 1, 2, 3… in their new order, and each ordinal is copied to the Model card
            // with the same number and expiration.
            adapter.ReorderHappened += (sender, list) =>
            {
                var card = (list as List<CreditCardItem>).FirstOrDefault(c => c.IsHeader == false);
                var prevPrimary = Model.ToList().FirstOrDefault(c => (c.CardNumber + c.CardExpiration) == (card.Model.CardNumber+card.Model.CardExpiration));

                // ToList copies the list but not the cards, so this clears the flag on Model's own
                // cards.
                Model.ToList().ForEach(c => c.SetPrimary = false);
                (list as List<CreditCardItem>).ForEach(c => { if (!c.IsHeader) c.Model.SetPrimary = false; });
                card.Model.SetPrimary = true;
                prevPrimary.SetPrimary = true;

                var index = 1;
                foreach (var crd in (from c in list where !c.IsHeader select c))
                {
                    prevPrimary = Model.FirstOrDefault(c => (c.CardNumber + c.CardExpiration) == (crd.Model.CardNumber + crd.Model.CardExpiration));
                    crd.Model.CardOrdinal = index++;
                    if (prevPrimary != null) prevPrimary.CardOrdinal = crd.Model.CardOrdinal;
                }
            };

            SetListViewHeight();
        }

        private void OnAdapterOnRemoved(CreditCardItem item)
        {
            // Removal happens only after the user confirms in the OK/cancel dialog.
            DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
            {
                Title = Settings.Views.Profile.RemoveCreditCardMessage.Value,
                ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value,
                    (btnOk, dialog) =>
                    {
                        var removeItem = item.Model;

                        var isPrimary = removeItem.SetPrimary;

                        // A card added in this session is dropped from Model entirely. A
                        // previously saved card stays in Model, flagged MarkDeleted and no longer
                        // primary.
                        if (removeItem.IsNewCard)
                        {
                            var crd = Model.FirstOrDefault(c => c == removeItem);
                            Model.Remove(crd);
                        }
                        else
                        {
                            removeItem.SetPrimary = false;
                            removeItem.MarkDeleted = true;
                        }

                        // When the removed card was primary, the first card in Model that is not
                        // marked deleted takes over. If none is left, no card is primary.
                        if (isPrimary && Model.Any())
                        {
                            foreach (var card in Model)
                            {
                                card.SetPrimary = false;
                            }

                            var nonDeleted = Model.FirstOrDefault(c => !c.MarkDeleted);

                            if (nonDeleted != null)
                                nonDeleted.SetPrimary = true;
                        }
                        
                        // Cards still shown get ordinals 1..n in Model order, and deleted ones get
                        // 0. This keeps the add path's max+1 rule starting at 1 once only deleted
                        // cards remain.
                        var index = 1;
                        foreach (var card in Model)
                        {
                            if (!card.MarkDeleted)
                            {
                                card.CardOrdinal = index++;
                            }
                            else
                            {
                                card.CardOrdinal = 0;
                            }
                        }

                        adapter.Update(Model.ToList());                        
                        // The adapter gets a fresh copy of Model and then a full data-set change
                        // notice, so the removed row disappears.
                        adapter.NotifyDataSetChanged();
                        dialog.Dismiss();

                        VELRENIAApp.EventLogger.NotifyEvent("profile_event", new Tuple<string, string>("method", "EDIT"), new Tuple<string, string>("value", "REMOVE_CREDIT_CARD"));

                        SetListViewHeight();
                    }),
                NegativeButton = DialogHelper.DialogHelperButtonArgs.CreateCancelButton(),
            }, Context);
        }
        #endregion
    }
}
