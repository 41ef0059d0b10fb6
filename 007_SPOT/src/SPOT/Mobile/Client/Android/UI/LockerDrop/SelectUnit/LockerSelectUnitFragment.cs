/*
 * Drives the locker unit picker. It reads the drop-off model from the host activity's intent,
 * shows the chosen locker bank's details and lists that bank's available units in a RecyclerView.
 * The adapter reports a tap through LockerSelect, which stores the unit ID on the model and
 * enables Next; Next then hands the same model to the instruction screen. Typing into the number
 * field narrows the list by a case-insensitive match on each unit's LocalNodeKey. ReloadData
 * writes into the views, so it runs from OnViewCreated, after OnCreateView has found them.
 */
using System;
using System.Linq;
using Android.Content;
using Android.Graphics.Drawables;
using Android.OS;
using Android.Support.V4.App;
using Android.Support.V7.Widget;
using Android.Views;
using Android.Widget;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerInstruction;
using SPOT.Mobile.Client.Android.UI.LockerDrop.LockerOrder.Models;
using SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit.Models;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.SelectUnit
{
    public class LockerSelectUnitFragment : FragmentWithContextProperty
    {
        private LinearLayout bankContainer;
        private ImageView ivPin;
        private ImageView lockerImageView;
        private TextView tvName;
        private TextView tvAddress;
        private ImageView ivLockeCount;
        private TextView tvLockeCount;
        private ImageView ivLockerType;
        private TextView tvLockerType;
        private ImageView ivGetDirections;
        private TextView tvGetDirections;
        private TextView tvDistance;
        private EditWithIcon tvNumberInput;
        private RecyclerView rvLockerNumbers;
        private Button previousButton;
        private Button nextButton;

        //model
        private LockerUnitAdapter _adapter;
        /// <summary>
        /// Shared state for the whole screen: a selection writes LockerUnitId here, and
        /// OnSubmitClick serializes the model to the next activity.
        /// </summary>
        private LockerDropOffModel _lockerDropOff;
        private LockerBankViewModel _lockerBank;
        /// <summary>
        /// Full list of available units. The text filter always starts from this list rather than
        /// from the last filtered result. It stays null when no locker bank entry is found.
        /// </summary>
        private LockerUnitViewModel[] lockerUnits;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // Needs the extra written by LockerSelectUnitActivity.CreateIntent. The adapter is
            // built here so it exists before OnCreateView attaches it to the list.
            _lockerDropOff = JsonConvert.DeserializeObject<LockerDropOffModel>(Activity.Intent.GetStringExtra(LockerSelectUnitActivity.LockerUnits));
            _adapter = new LockerUnitAdapter(LockerSelect);
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            base.OnCreateView(inflater, container, savedInstanceState);

            View view = inflater.Inflate(Resource.Layout.locker_select_unit_fragment_layout, container, false);
            bankContainer = view.FindViewById<LinearLayout>(Resource.Id.bank_sec);
            
            ivPin = view.FindViewById<ImageView>(Resource.Id.ivSelectedPin);
            ivPin.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankCheckedIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor1.Color()));
            
            lockerImageView = view.FindViewById<ImageView>(Resource.Id.bank_thumbnail_view);
            // Without a configured default image, the thumbnail is removed from the layout instead
            // of leaving an empty space.
            var defaultImage = AndroidApp.Settings.Views.LockerDropOff.DefaultLockerBankImage.Bitmap();
            if (defaultImage != null)
            {
                lockerImageView.SetImageBitmap(defaultImage);
                lockerImageView.Visibility = ViewStates.Visible;
            }
            else
            {
                lockerImageView.Visibility = ViewStates.Gone;
            }

            tvName = view.FindViewById<TextView>(Resource.Id.tvName);
            ResourceHelpers.SetFrameworkLabelAttributes(tvName, string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTitleFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor1);

            tvAddress = view.FindViewById<TextView>(Resource.Id.tvAddress);
            ResourceHelpers.SetFrameworkLabelAttributes(tvAddress, string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTextFontLight,
                Settings.Views.General.TableAppearance.TableEntryTextColor1);
            
            ivLockeCount = view.FindViewById<ImageView>(Resource.Id.iv_locker_count);
            ivLockeCount.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankLockersIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor2.Color()));

            tvLockeCount = view.FindViewById<TextView>(Resource.Id.tv_locker_count);
            ResourceHelpers.SetFrameworkLabelAttributes(tvLockeCount, string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTextFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor2);
            
            ivLockerType = view.FindViewById<ImageView>(Resource.Id.iv_locker_type);
            ivLockerType.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankPrivateIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor2.Color()));

            tvLockerType = view.FindViewById<TextView>(Resource.Id.tv_locker_type);
            ResourceHelpers.SetFrameworkLabelAttributes(tvLockerType, string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTextFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor2);

            ivGetDirections = view.FindViewById<ImageView>(Resource.Id.iv_directions);
            ivGetDirections.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankRouteIcon.BitmapWithTint(Settings.Views.General.TableAppearance.TableEntryTextColor1.Color()));

            tvGetDirections = view.FindViewById<TextView>(Resource.Id.tvGetDirections);
            ResourceHelpers.SetFrameworkLabelAttributes(tvGetDirections, Settings.Views.LockerDropOff.LockerBankDirectionTitle,
                Settings.Views.General.TableAppearance.TableEntryTextFontSemibold,
                Settings.Views.General.TableAppearance.TableEntryTextColor1);

            tvDistance = view.FindViewById<TextView>(Resource.Id.tv_distance);
            ResourceHelpers.SetFrameworkLabelAttributes(tvDistance, string.Empty,
                Settings.Views.General.TableAppearance.TableEntryTextFont,
                Settings.Views.General.TableAppearance.TableEntryTextColor2);

            tvNumberInput = view.FindViewById<EditWithIcon>(Resource.Id.tvLockerNumber);
            ResourceHelpers.SetFrameworkEditWithIconAttributes(tvNumberInput, Settings.Views.LockerDropOff.TypeInLockerHint,
                Settings.Views.General.LabelAppearance.LabelFontBold,
                Settings.Views.General.PrimaryColor,
                Settings.Views.General.LabelAppearance.TextColor);
            // Each keystroke rebuilds the list through TvNumberInput_TextChanged.
            tvNumberInput.EditText.TextChanged += TvNumberInput_TextChanged;

            rvLockerNumbers = view.FindViewById<RecyclerView>(Resource.Id.rvLockerNumbers);
            rvLockerNumbers.HasFixedSize = true;
            rvLockerNumbers.SetLayoutManager(new LinearLayoutManager(Context));
            rvLockerNumbers.SetAdapter(_adapter);

            previousButton = view.FindViewById<Button>(Resource.Id.btnLeft);
            ResourceHelpers.SetFrameworkButtonAttributes(previousButton,
                Settings.Views.General.Buttons.BackButtonCaption,
                Settings.Views.General.ButtonAppearance.ButtonFontBold,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                false);
            // This button calls the activity's normal back handling instead of closing the screen
            // directly.
            previousButton.Click += delegate
            {
                Activity.OnBackPressed();
            };

            Button backButton = view.FindViewById<Button>(Resource.Id.btnLeft);
            ResourceHelpers.SetFrameworkButtonAttributes(backButton,
                Settings.Views.General.Buttons.BackButtonCaption,
                Settings.Views.General.ButtonAppearance.ButtonFontBold,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                true);
            backButton.Click += delegate
            {
                OnBackBtnClick();
            };

            nextButton = view.FindViewById<Button>(Resource.Id.btnRight);
            // Next starts disabled; ReloadData enables it if the model already holds the ID of an
            // available unit.
            SetNextButtonEnabled(false);
            nextButton.Click += OnSubmitClick;

            return view;
        }

        public override void OnViewCreated(View view, Bundle savedInstanceState)
        {
            base.OnViewCreated(view, savedInstanceState);
            ReloadData();
        }

        private void ReloadData()
        {
            // Only a LockerBankEntry result produces a view model. Anything else leaves
            // _lockerBank null, so the bank card, the list and the Next button keep their initial
            // state.
            _lockerBank = _lockerDropOff.GetLockerBank() is LockerBankEntry entry ? new LockerBankViewModel(entry, true) : null;
            if (_lockerBank != null)
            {
                //setup the drawble border background
                GradientDrawable drawable = new GradientDrawable();
                drawable.SetColor(Settings.Views.General.TableAppearance.TableEntryHighlightColor2.Color()); //background
                int borderThickness = Context.Resources.GetDimensionPixelSize(Resource.Dimension.LockerBank_BorderThickness);
                drawable.SetStroke(borderThickness, Settings.Views.General.TableAppearance.TableEntryBorderColor2.Color()); //border color
                bankContainer.Background = drawable;

                tvName.Text = _lockerBank.Entry.LocalNodeKey;
                // A missing address falls back to the configured undefined-address text.
                tvAddress.Text = _lockerBank.Entry.Address?.ToString() ?? Settings.Views.General.AlertsErrors.AddressUndefinedError.Value;
                tvLockeCount.Text = $"{_lockerBank.LockersCount} {Settings.Views.LockerDropOff.LockerBankLockersTitle.Value}";
                tvLockerType.Text = Settings.Views.LockerDropOff.LockerBankPrivateTitle.Value ?? "";

                // A distance of zero or less is treated as unknown and shows nothing.
                if (_lockerBank.Entry.Distance > 0)
                {
                    var miles = FormatHelper.MetersToMiles(_lockerBank.Entry.Distance);
                    // The 0.0 format keeps one decimal, so 2.34 displays as 2.3 followed by the
                    // configured distance title.
                    tvDistance.Text = $"{miles:0.0} {Settings.Views.LockerDropOff.LockerBankDistanceTitle.Value}";
                }
                else
                {
                    tvDistance.Text = string.Empty;
                }

                //locker availibilty is controled by the IsLockerAvailable
                lockerUnits = _lockerDropOff.LockerUnits?.Where(u => LockerDropOffModel.IsLockerAvailable(u))?.Select(u => LockerUnitViewModel.Create(u)).ToArray() ?? new LockerUnitViewModel[0];
                foreach (var locker in lockerUnits)
                {
                    // Restores an earlier choice, for example when the model arrives with
                    // LockerUnitId already set.
                    locker.Selected = locker.Unit.ID == _lockerDropOff.LockerUnitId;
                }
                // OrderBy uses the default string comparison, not numeric order, so keys 2 and 10
                // are listed as 10 then 2.
                _adapter.Update(lockerUnits.OrderBy(i => i.Unit.LocalNodeKey).ToList());

                var selectedLocker = lockerUnits.FirstOrDefault(u => u.Selected);
                // Next is enabled only if the stored ID matches one of the available units. An ID
                // that belongs to no available unit leaves Next disabled.
                SetNextButtonEnabled(selectedLocker != null);
            }
        }
        private void TvNumberInput_TextChanged(object sender, global::Android.Text.TextChangedEventArgs e)
        {
            // Both sides are lowercased and tested for containment, so typing a1 keeps a unit
            // keyed A12. Input that is empty or only whitespace shows the full list again.
            var lockerOrdinal = tvNumberInput.Text.Trim();
            if (!string.IsNullOrEmpty(lockerOrdinal))
            {
                // The filtered list holds the same view model objects as lockerUnits, so Selected
                // flags set by the adapter carry over when the filter text changes.
                _adapter.Update(lockerUnits.Where(l => l.Unit.LocalNodeKey.ToLower().Contains(lockerOrdinal.ToLower())).OrderBy(i => i.Unit.LocalNodeKey).ToList());
            }
            else
            {
                _adapter.Update(lockerUnits.OrderBy(i => i.Unit.LocalNodeKey).ToList());
            }
        }

        private void SetNextButtonEnabled(bool enabled)
        {
            nextButton.Enabled = enabled;
            // Both branches reapply the full button style because the two states use different
            // backgrounds; the disabled look uses a single secondary gradient colour.
            if (enabled)
            {
                ResourceHelpers.SetFrameworkButtonAttributes(nextButton,
                    Settings.Views.General.Buttons.NextButtonCaption,
                    Settings.Views.General.ButtonAppearance.ButtonFontBold,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                    Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
               false);
            }
            else
            {
                ResourceHelpers.SetFrameworkButtonAttributes(nextButton,
                    Settings.Views.General.Buttons.NextButtonCaption,
                    Settings.Views.General.ButtonAppearance.ButtonFontBold,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                    Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2,
                    Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            }
        }
        private void OnBackBtnClick()
        {
            // No result is set before the activity closes.
            Activity.Finish();
        }
        /// <summary>
        /// Callback from LockerUnitAdapter, made after the adapter has marked the tapped unit as
        /// selected in its current list.
        /// </summary>
        private void LockerSelect(LockerUnitViewModel locker)
        {
            _lockerDropOff.LockerUnitId = locker.Unit.ID;
            SetNextButtonEnabled(true);
        }
        private void OnSubmitClick(object sender, EventArgs e)
        {
            // The model is passed on with the chosen LockerUnitId. The current activity is not
            // finished here.
            StartActivity(LockerInstruction.LockerInstructionActivity.CreateIntent(Context, _lockerDropOff));
        }
    }
}
