/*
 * Lists the customer's gift cards and lets the user link a new one. On start, while Model is null,
 * OnStart fetches the cards from the customer service behind a progress overlay and stores them as
 * Model. SetGiftCards then builds a new GiftCardAdapter from Model, dropping cards without a
 * positive balance when the hide-zero switch is on. The switch state is kept in shared
 * preferences, and changing it filters the list again. Tapping a row opens GiftCardDetailsActivity
 * with that card. The add button opens GiftCardsAddDialogFragment, whose Ok result links the new
 * card, appends it to Model and redraws the list.
 */
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.GiftCards.Adapter;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.UI.GiftCard.Models;
using Exception = System.Exception;

namespace SPOT.Mobile.Client.Android.UI.GiftCards
{
    public class GiftCardsFragment : RestoreFragment<JavaList<GiftCardModel>>
    {
        /// <summary>
        /// Separate request codes tell the dialog result apart from the details activity result in
        /// OnActivityResult; only the add code is acted on.
        /// </summary>
        private readonly int _addGiftCardRequestCode = 10002;
        private readonly int _giftCardDetailsRequestCode = 10003;
        private readonly string _addGiftCardTag = "addGiftCardTag";
        private Widget.ViewBase.Button _btnAdd;
        private ListView _lvGiftCards;
        private CustomerService _customerService;
        private SwitchCompat _swHideZero;

        /// <summary>
        /// Redraws the list from the held Model; SetGiftCards returns at once while no cards are
        /// loaded.
        /// </summary>
        protected override void RestoreFromModel()
        {
            SetGiftCards();
        }

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);

            _customerService = VELRENIAApp.Services.Customer;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            View view = inflater.Inflate(Resource.Layout.GiftCardsFragment, container, false);

            _btnAdd = view.FindViewById<Widget.ViewBase.Button>(Resource.Id.btnAdd);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnAdd, Settings.Views.GiftCards.LinkGiftCardButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            _lvGiftCards = view.FindViewById<ListView>(Resource.Id.lvGiftCards);
            _swHideZero = view.FindViewById<SwitchCompat>(Resource.Id.swHideZero);
            ResourceHelpers.SetFrameworkLabelAttributes(_swHideZero, Settings.Views.GiftCards.HideZeroBalanceSwitchCaption, Settings.Views.General.LabelAppearance.LabelFontBold, Settings.Views.General.LabelAppearance.TextColor);
            ResourceHelpers.SetFrameworkSelectedColor(_swHideZero, Settings.Views.General.ButtonAppearance.CautionButtonBackgroundGradientColor1);

            _btnAdd.Click += (sender, args) =>
            {
                ShowAddGiftCardDialog();
            };

            return view;
        }

        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);
            _lvGiftCards.ItemClick += (sender, args) =>
            {
                // The adapter's indexer reads from the filtered list it was built with, so the
                // tapped card is the one opened even when zero-balance cards are hidden.
                if(_lvGiftCards.Adapter is GiftCardAdapter adapter)
                {
                    var item = adapter[args.Position];
                    Intent intent = new Intent(Context, typeof(GiftCardDetailsActivity));
                    GiftCardDetailsActivity.SetModelToIntent(intent, item);
                    StartActivityForResult(intent, _giftCardDetailsRequestCode);
                }
            };
            _swHideZero.CheckedChange += (sender, args) =>
            {
                // The new switch state is saved before redrawing, so the choice persists; Commit
                // writes synchronously.
                var editor = Application.Context.GetSharedPreferences("VELRENIAMobile", FileCreationMode.Private).Edit();
                editor.PutBoolean("GC_HideZeroBalance", args.IsChecked);

                editor.Commit();
                SetGiftCards();
            };

            var prefs = Application.Context.GetSharedPreferences("VELRENIAMobile", FileCreationMode.Private);
            // The handler above is already attached, so when the saved value differs from the
            // switch's current state this assignment fires CheckedChange. That writes the value
            // back and calls SetGiftCards, which does nothing while Model is null. The default is
            // true, so zero-balance cards are hidden until the user turns the switch off.
            _swHideZero.Checked = prefs.GetBoolean("GC_HideZeroBalance", true);
        }

        public override async void OnStart()
        {
            base.OnStart();

            // Cards are fetched only while Model is null, so later starts reuse the held list
            // instead of calling the service again.
            if (Model == null)
            {
                try
                {
                    // Dispose hides the overlay, which happens once the await completes or throws.
                    using (new Helper.ProgressHolderHelper(Activity))
                    {
                        try
                        {
                            await _customerService.GetGiftCards(model =>
                            {
                                // The service hands the cards to this callback; they are converted
                                // to a JavaList, stored as Model and shown.
                                Model = model.ToJavaList();
                                SetGiftCards();
                            });
                        }
                        catch (SPOTAPILoginException e)
                        {
                            // A login failure logs the user out instead of showing an error. It is
                            // caught inside the using block, so the overlay is hidden after the
                            // logout call.
                            LogoutHandler.PerformLogout(Activity, e);
                        }
                    }
                }
                catch (SPOTAPIException e)
                {
                    DialogHelper.ShowAlertDialog(e.ToString(), Activity);
                }
                catch (Exception e)
                {
                    string error = e.ToString();
                    VELRENIAApp.Logger.Error(string.Format("Gift Cards Fragment ERROR: {0}", error));
                    DialogHelper.ShowAlertDialog(error, Activity);
                }
            }
        }

        private void SetGiftCards()
        {
            if (Model == null)
            {
                return;
            }

            JavaList<GiftCardModel> giftCards = new JavaList<GiftCardModel>();
            // With the switch on, a card is kept only if its Balance parses as a decimal above
            // zero under the current culture. For example, "12.50" is kept, while a blank,
            // unparseable, zero or negative balance is dropped. With the switch off, Model itself
            // goes to the adapter.
            if (_swHideZero.Checked)
            {
                foreach (var gc in Model)
                {
                    if (!string.IsNullOrEmpty(gc.Balance))
                    {
                        decimal balance;
                        if (decimal.TryParse(gc.Balance, out balance) && balance > decimal.Zero)
                        {
                            giftCards.Add(gc);
                        }
                    }
                }
            }
            else
                giftCards = Model;

            // A fresh adapter replaces the whole list contents, so no change notification is
            // needed.
            GiftCardAdapter adapter = new GiftCardAdapter(Context, giftCards);
            _lvGiftCards.Adapter = adapter;
        }

        private void ShowAddGiftCardDialog()
        {
            GiftCardsAddDialogFragment dialog = GiftCardsAddDialogFragment.NewInstance(_addGiftCardRequestCode);
            // Setting the target fragment lets the dialog deliver its result straight to
            // OnActivityResult here.
            dialog.SetTargetFragment(this, _addGiftCardRequestCode);
            dialog.Show(FragmentManager, _addGiftCardTag);
        }

        public override async void OnActivityResult(int requestCode, Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);

            // Results from the details activity reach this handler too, but they are ignored.
            if (requestCode == _addGiftCardRequestCode && resultCode == Result.Ok)
            {
                await AddGiftCardModel(data);
            }
        }

        public async System.Threading.Tasks.Task AddGiftCardModel(Intent data)
        {
            // RequestWrapper runs the first delegate. The second delegate calls this method again
            // with the same Intent, and the third reports failures.
            await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
            {
                string giftCardsNumber = GiftCardsAddDialogFragment.GetGiftCardsNumberFromIntent(data);
                GiftCardModel model = await _customerService.AddGiftCards(new AddGiftCardModel(giftCardsNumber));
                // The linked card is appended to the full Model and then drawn through
                // SetGiftCards. Because SetGiftCards applies the hide-zero filter, a new card with
                // no positive balance stays hidden while the switch is on.
                Model.Add(model);

                VELRENIAApp.EventLogger.NotifyEvent("giftcard_event", new System.Tuple<string, string>("value", "LINK_CARD"));

                SetGiftCards();
            }, async () => { await AddGiftCardModel(data); },
            exception =>
            {
                // API errors show only their message, while other exceptions are logged and shown
                // in full.
                if (exception is SPOTAPIException)
                {
                    DialogHelper.ShowAlertDialog(exception.Message, Activity);
                }
                else
                {
                    string error = exception.ToString();
                    VELRENIAApp.Logger.Error(string.Format("Gift Cards Fragment ERROR: {0}", error));
                    DialogHelper.ShowAlertDialog(error, Activity);
                }
            });
        }
    }
}
