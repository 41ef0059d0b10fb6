/*
 * Runs the locker drop-off step. It reads a LockerDropOffModel from the hosting activity's intent,
 * lets the user type a locker barcode, shows the chosen locker bank and unit, and posts a drop-off
 * event once the user confirms. OnCreateView binds the views, routes the keyboard Go action to
 * FindLocker and the Next button to OnSubmitClick, then draws the screen with ReloadData. A
 * barcode lookup passes through SearchLocker and, when needed, FindLockerBanks; on success
 * SelectLocker writes the unit back to the model and ReloadData redraws. Submission runs
 * PerformRequest, then ConfirmRequest, then PostLockerEvent, then a completion dialog. Every
 * method reads or changes the one model held in _lockerDropOff.
 */
using System;
using System.Text;
using System.Linq;
using System.Collections.Generic;
using Android.Views;
using Android.OS;
using Android.Widget;
using Android.Content;
using Newtonsoft.Json;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using Color = Android.Graphics.Color;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.Mobile.Client.Core.Common;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Android.UI.Helper;

namespace SPOT.Mobile.Client.Android.UI.LockerDrop.LockerInstruction
{
    public class LockerInstructionFragment : FragmentWithContextProperty
    {
        #region Views

        /// <summary>
        /// Container for manual barcode entry. ReloadData hides it once the model leaves
        /// DestinationForScanned mode, and nothing here shows it again.
        /// </summary>
        private View manualLocker;
        private TextView titleManual;
        private EditText etManual;

        private View exampleLayout;
        private TextView exampleTitle;
        private TextView exampleValue;

        /// <summary>
        /// Bank and unit details. ReloadData keeps them hidden while scanned mode has no unit
        /// selected.
        /// </summary>
        private View lockerInfo;
        private TextView titleLocation;
        private TextView locationName;
        private ImageView locationImg;
        private TextView locationAddress;
        private ImageView lockerImg;
        private TextView lockerUnitLabel;
        private TextView titleInstructions;
        private TextView etInstructions;

        /// <summary>
        /// Next is only changed through SetNextButtonEnabled, so its enabled state and its styling
        /// stay in step.
        /// </summary>
        private SYTANOR.Mobile.Client.Android.UI.Widget.ViewBase.Button btnBack, btnNext;
        #endregion


        /// <summary>
        /// Shared state for the whole fragment. ReloadData, ConfirmRequest and PerformRequest read
        /// it. SearchLocker and SelectLocker change it in place.
        /// </summary>
        LockerDropOffModel _lockerDropOff;
        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            // The "LockerExt" string extra must hold a serialized model. Later methods use
            // _lockerDropOff without null checks.
            _lockerDropOff = JsonConvert.DeserializeObject<LockerDropOffModel>(Activity.Intent.GetStringExtra("LockerExt"));
        }



        public override global::Android.Views.View OnCreateView(global::Android.Views.LayoutInflater inflater, global::Android.Views.ViewGroup container, global::Android.OS.Bundle savedInstanceState)
        {
            base.OnCreateView(inflater, container, savedInstanceState);
            // attachToRoot is false because the fragment returns the view and its host attaches
            // it.
            var view = inflater.Inflate(SYTANOR.Mobile.Client.Android.Resource.Layout.LockerInstructionFragment, container, false);
            manualLocker = view.FindViewById(Resource.Id.manualLocker);
            titleManual = view.FindViewById<TextView>(Resource.Id.lockerDropTitle1);
            ResourceHelpers.SetFrameworkLabelAttributes(titleManual, Settings.Views.LockerDropOff.ManualEntryTitle, Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor1);

            etManual = view.FindViewById<EditText>(Resource.Id.etBarcode);
            ResourceHelpers.SetFrameworkLabelAttributes(etManual, string.Empty, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.TextColor);
            etManual.Hint = Settings.Views.LockerDropOff.ManualEntryHint.Value;
            etManual.SetHintTextColor(Settings.Views.General.InputFieldAppearance.InputFieldHintTextColor.Color());
            etManual.ImeOptions = global::Android.Views.InputMethods.ImeAction.Go;
            // Only the Go action starts a lookup. Other editor actions are ignored, and the
            // entered text is trimmed before the search.
            etManual.EditorAction += (object s, TextView.EditorActionEventArgs action) =>
            {
                if (action.ActionId == global::Android.Views.InputMethods.ImeAction.Go)
                {
                    FindLocker(etManual.Text.Trim());
                }
            };

            exampleLayout = view.FindViewById(Resource.Id.exampleLayout);
            exampleTitle = view.FindViewById<TextView>(Resource.Id.exampleTitle);
            ResourceHelpers.SetFrameworkLabelAttributes(exampleTitle, Settings.Views.LockerDropOff.ManualEntryExamplesTitle, Settings.Views.General.TableAppearance.TableEntryTextFontSemibold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
            exampleValue = view.FindViewById<TextView>(Resource.Id.exampleValue);
            ResourceHelpers.SetFrameworkLabelAttributes(exampleValue, Settings.Views.LockerDropOff.ManualEntryExamplesCodes, Settings.Views.General.TableAppearance.TableEntryTextFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);

            lockerInfo = view.FindViewById(Resource.Id.lockerInfoLayout);
            titleLocation = view.FindViewById<TextView>(Resource.Id.lockerDropTitle2);
            ResourceHelpers.SetFrameworkLabelAttributes(titleLocation, Settings.Views.LockerDropOff.LockerLocationTitle, Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor1);

            locationName = view.FindViewById<TextView>(Resource.Id.bankLocalNodeKey);
            ResourceHelpers.SetFrameworkLabelAttributes(locationName, string.Empty, Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor2);

            locationImg = view.FindViewById<ImageView>(Resource.Id.bankLocationImage);
            locationImg.SetImageBitmap(Settings.Views.LockerDropOff.LockerLocationIcon.Bitmap());

            locationAddress = view.FindViewById<TextView>(Resource.Id.bankAddress);
            ResourceHelpers.SetFrameworkLabelAttributes(locationAddress,string.Empty, Settings.Views.General.TableAppearance.TableEntryTextFontLight, Settings.Views.General.TableAppearance.TableEntryTextColor2);

            lockerImg = view.FindViewById<ImageView>(Resource.Id.lockerImage);
            lockerImg.SetImageBitmap(Settings.Views.LockerDropOff.LockerBankLockersIcon.Bitmap());

            lockerUnitLabel = view.FindViewById<TextView>(Resource.Id.genericLabel);
            ResourceHelpers.SetFrameworkLabelAttributes(lockerUnitLabel, string.Empty, Settings.Views.General.TableAppearance.TableEntryTextFontLight, Settings.Views.General.TableAppearance.TableEntryTextColor2);

            titleInstructions = view.FindViewById<TextView>(Resource.Id.lockerDropTitle3);
            ResourceHelpers.SetFrameworkLabelAttributes(titleInstructions, Settings.Views.LockerDropOff.SpecialInstructionsTitle, Settings.Views.General.TableAppearance.TableEntryTitleFont, Settings.Views.General.TableAppearance.TableEntryTextColor1);

            etInstructions = view.FindViewById<TextView>(Resource.Id.etComment);
            ResourceHelpers.SetFrameworkLabelAttributes(etInstructions, string.Empty, Settings.Views.General.InputFieldAppearance.InputFieldFont, Settings.Views.General.InputFieldAppearance.TextColor);

            btnBack = view.FindViewById<UI.Widget.ViewBase.Button>(Resource.Id.btnBack);
            ResourceHelpers.SetFrameworkButtonAttributes(btnBack,
                Settings.Views.General.Buttons.BackButtonCaption,
                Settings.Views.General.ButtonAppearance.ButtonFontBold,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                Settings.Views.General.ButtonAppearance.CornerRadiusFactor,
                isOutline: true);
            // Back hands off to the activity's own back handling, with no state saved here.
            btnBack.Click += (s, e) => Activity.OnBackPressed();

            btnNext = view.FindViewById<UI.Widget.ViewBase.Button>(Resource.Id.btnNext);
            // Next starts disabled. ReloadData enables it when a unit is set, or when the model is
            // not in scanned mode.
            SetNextButtonEnabled(false);
            btnNext.Click += OnSubmitClick;

            // ReloadData uses almost every view bound above, so it must run last.
            ReloadData();
            return view;
        }

        /// <summary>
        /// Sets the Enabled flag and restyles the button in one step. Enabled uses the primary
        /// gradient pair, and disabled uses only the secondary gradient colour. The caption is the
        /// same in both states.
        /// </summary>
        void SetNextButtonEnabled(bool enabled)
        {
            btnNext.Enabled = enabled;
            if (enabled)
            {
                ResourceHelpers.SetFrameworkButtonAttributes(btnNext,
                    Settings.Views.General.Buttons.NextButtonCaption,
                    Settings.Views.General.ButtonAppearance.ButtonFontBold,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2,
                    Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            }
            else
            {
                ResourceHelpers.SetFrameworkButtonAttributes(btnNext,
                    Settings.Views.General.Buttons.NextButtonCaption,
                    Settings.Views.General.ButtonAppearance.ButtonFontBold,
                    Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                    Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2,
                    Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            }
        }

        /// <summary>
        /// Null or empty input does nothing. On failure SearchLocker has already shown a dialog, so
        /// only success needs a redraw.
        /// </summary>
        void FindLocker(string barcode)
        {
            if (!string.IsNullOrEmpty(barcode))
            {
                SearchLocker(barcode, result =>
                {
                    if (result)
                    {
                        ReloadData();
                    }
                });
            }
        }


        /// <summary>
        /// Redraws from the model. In DestinationForScanned mode with no unit (LockerUnitId is
        /// Guid.Empty), it hides the details and disables Next. Otherwise it shows the details and
        /// enables Next. After a successful remote lookup, SearchLocker has switched the mode to
        /// Destination, so this also hides manual entry.
        /// </summary>
        void ReloadData()
        {
            // Each reload overwrites the instructions field with the model's Instructions. Text
            // typed before a successful lookup is replaced.
            etInstructions.Text = _lockerDropOff.Instructions;
            
            if (_lockerDropOff.LockerBanksType == LockerBanksRequestType.DestinationForScanned && _lockerDropOff.LockerUnitId == Guid.Empty)
            {
                lockerInfo.Visibility = ViewStates.Gone;
                SetNextButtonEnabled(false);
                return;
            }
            SetNextButtonEnabled(true);

            lockerInfo.Visibility = ViewStates.Visible;

            if (_lockerDropOff.LockerBanksType != LockerBanksRequestType.DestinationForScanned)
            {
                manualLocker.Visibility = ViewStates.Gone;
            }

            var lockerBank = _lockerDropOff.GetLockerBank();
            // A missing bank or an empty LocalNodeKey hides the name row instead of showing blank
            // text.
            var lockerBankName = lockerBank?.LocalNodeKey;
            if (!string.IsNullOrEmpty(lockerBankName))
            {
                locationName.Text = lockerBankName;
            }
            else
            {
                locationName.Visibility = ViewStates.Gone;
            }

            // Falls back to the configured undefined-address message when either the bank or its
            // address is null.
            var lockerBankAddress = lockerBank?.Address?.ToString() ?? Settings.Views.General.AlertsErrors.AddressUndefinedError.Value;
            locationAddress.Text = lockerBankAddress;

            var lockerUnit = _lockerDropOff.GetLockerUnitWithId(_lockerDropOff.LockerUnitId)?.LocalNodeKey;

            // Colours only the unit key. If the hint were "Locker" and the key "A12", textCombined
            // is "Locker: " (length 8), so the span runs from 8 to 11 and covers "A12". With no
            // unit key the text is empty and the span runs from 0 to 0.
            int start = 0;
            int end = 0;
            var textCombined = string.Empty;
            if (!string.IsNullOrEmpty(lockerUnit))
            {
                textCombined = $"{Settings.Views.General.InputFields.LockerIDHint.Value}: ";
                start = textCombined.Length;
                end = start + lockerUnit.Length;
            }

            var spannableString = new global::Android.Text.SpannableString(textCombined + lockerUnit);
            spannableString.SetSpan(new global::Android.Text.Style.ForegroundColorSpan(Color.Blue), start, end, global::Android.Text.SpanTypes.ExclusiveExclusive);
            lockerUnitLabel.TextFormatted = spannableString;
            lockerUnitLabel.MovementMethod = new global::Android.Text.Method.LinkMovementMethod();
        }
        void OnSubmitClick(object sender, EventArgs e)
        {
            PerformRequest();
        }

        /// <summary>
        /// Nothing is posted until the user confirms. The posted Comments come from the
        /// instructions view, while the confirmation text shows the model's Instructions.
        /// </summary>
        void PerformRequest()
        {
            ConfirmRequest(()=> {
                var args = new PostLockerEventParams
                {
                    EventType = "D",
                    LockerID = _lockerDropOff.LockerUnitId,
                    Comments = etInstructions.Text
                };

                PostLockerEvent(args, () =>
                {
                    // The event is logged only after PostLockerEvent completes, because this
                    // callback runs only on success.
                    VELRENIAApp.EventLogger.NotifyEvent("locker_drop_event", new Tuple<string, string>("value", "SUBMIT_LOCKER"));
                    DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                    {
                        Title = Settings.Views.LockerDropOff.RequestCompletedTitle.Value,
                        Text = Settings.Views.LockerDropOff.RequestCompletedMessage,
                        ActiveButton = new DialogHelper.DialogHelperButtonArgs
                        {
                            Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                            OnClick = (s, a) =>
                            {
                                // Sets the drop-off return alert flag before closing. The cast
                                // requires the host activity to be a LockerInstructionActivity.
                                SharedHelper.SetDisabledDropOffReturnAlert(Context, true);
                                ((LockerInstructionActivity)Activity).CloseAfterConfirm();
                            }
                        }
                    },
                        Context).Show();
                });
            });
        }

        /// <summary>
        /// Builds a multi-line summary and runs confirmHandler only from the Confirm button.
        /// GetLockerBank must return a bank here, because its LocalNodeKey is read without a null
        /// check.
        /// </summary>
        void ConfirmRequest(Action confirmHandler)
        {
            var builder = new StringBuilder();
            var lockerBank = _lockerDropOff.GetLockerBank();

            var lockerBankName = lockerBank.LocalNodeKey;
            builder.AppendLine(lockerBankName);

            // Each address line is appended only when non-empty, so a missing address leaves no
            // blank line.
            var lockerBankAddress = lockerBank.Address?.ToString();
            if (!string.IsNullOrEmpty(lockerBankAddress))
            {
                builder.AppendLine(lockerBankAddress);
            }

            var lockerBankAddress2 = lockerBank.Address?.Address2;
            if (!string.IsNullOrEmpty(lockerBankAddress2))
            {
                builder.AppendLine(lockerBankAddress2);
            }

            var instructions = _lockerDropOff.Instructions;
            if (!string.IsNullOrEmpty(instructions))
            {
                // An empty line separates the instructions block from the bank block. The same is
                // done before the locker ID.
                builder.AppendLine(string.Empty);
                builder.AppendLine($"{Settings.Views.LockerDropOff.SpecialInstructionsTitle.Value}:\n{instructions}");
            }

            builder.AppendLine(string.Empty);
            builder.AppendLine($"{Settings.Views.General.InputFields.LockerIDHint.Value}:\n{_lockerDropOff.GetLockerUnitWithId(_lockerDropOff.LockerUnitId)?.LocalNodeKey}");
            DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
            {
                Title = Settings.Views.LockerDropOff.LockerConfirmPromptMessage.Value,
                Text = builder.ToString(),
                ActiveButton = new DialogHelper.DialogHelperButtonArgs
                {
                    Text = Settings.Views.General.Buttons.ConfirmButtonCaption.Value,
                    OnClick = (s, a) =>
                    {
                        // The dialog is dismissed before the handler runs. Cancel has no handler,
                        // so cancelling leaves the model and screen unchanged.
                        a.Dismiss();
                        confirmHandler.Invoke();
                    }
                },
                NegativeButton = new DialogHelper.DialogHelperButtonArgs
                {
                    Text = Settings.Views.General.Buttons.CancelButtonCaption.Value
                }
            },
            Context).Show();
        }

        /// <summary>
        /// First tries a unit already in the model, using the raw barcode. Only when none matches
        /// does it query locker banks remotely. completionHandler gets true after SelectLocker, and
        /// false after the user taps OK on an error dialog. Cancel on those dialogs never calls it.
        /// </summary>
        void SearchLocker(string barcode, Action<bool> completionHandler)
        {
            var unit = _lockerDropOff.GetLockerUnitWithBarcode(barcode);
            if (unit == null)
            {
                // BarcodeHelper.Trim is applied only to the remote query. The local lookups before
                // and after it use the barcode unchanged.
                FindLockerBanks(BarcodeHelper.Trim(barcode), lockerBanks =>
                {
                    if (lockerBanks != null && lockerBanks.Any())
                    {
                        // Merges the recent banks with the new results and keeps the first entry
                        // per ID, so an existing recent entry wins over a returned one with the
                        // same ID. The list is then sorted by LocalNodeKey. Example: recent
                        // [B(id1)] plus results [A(id2), B'(id1)] gives [A, B].
                        var results = new List<LockerBankEntry>();
                        results.AddRange(_lockerDropOff.RecentLockerBanks ?? new LockerBankEntry[0]);
                        results.AddRange(lockerBanks);
                        // Leaving DestinationForScanned makes ReloadData hide manual entry from
                        // now on.
                        _lockerDropOff.LockerBanksType = LockerBanksRequestType.Destination;
                        _lockerDropOff.RecentLockerBanks = results.GroupBy(b => b.ID).Select(i => i.FirstOrDefault()).OrderBy(b => b.LocalNodeKey).ToArray();

                        // Only the first returned bank becomes current, and its lockers replace
                        // LockerUnits entirely. An empty array stands in when it has none.
                        var lockerBank = lockerBanks.First();
                        _lockerDropOff.LockerBankId = lockerBank.ID;
                        _lockerDropOff.LockerUnits = lockerBank.Lockers?.ToArray() ?? new LockerUnit[0];

                        // The barcode is looked up again in the newly loaded units, because the
                        // first local lookup ran against the old unit list.
                        var lockerUnit = _lockerDropOff.GetLockerUnitWithBarcode(barcode);
                        if (!LockerDropOffModel.IsLockerAvailable(lockerUnit))
                        {
                            DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                            {
                                Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                                Text = Settings.Views.LockerDropOff.LockerOccupiedMessage.Value,
                                ActiveButton = new DialogHelper.DialogHelperButtonArgs
                                {
                                    Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                    OnClick = (s, a) =>
                                    {
                                        a.Dismiss();
                                        completionHandler.Invoke(false);
                                    }
                                },
                                NegativeButton = new DialogHelper.DialogHelperButtonArgs
                                {
                                    Text = Settings.Views.General.Buttons.CancelButtonCaption.Value
                                }
                            },
                            Context).Show();
                            return;
                        }

                        SelectLocker(lockerUnit);
                        completionHandler.Invoke(true);
                        return;
                    }

                    // No banks returned. The message depends on whether a bank was chosen earlier:
                    // none gives the bank-not-found text, otherwise the locker-not-found text.
                    if (_lockerDropOff.LockerBankId == Guid.Empty)
                    {
                        DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                            Text = Settings.Views.LockerDropOff.LockerBankNotFoundMessage.Value,
                            ActiveButton = new DialogHelper.DialogHelperButtonArgs
                            {
                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                OnClick = (s, a) =>
                                {
                                    a.Dismiss();
                                    completionHandler.Invoke(false);
                                }
                            },
                            NegativeButton = new DialogHelper.DialogHelperButtonArgs
                            {
                                Text = Settings.Views.General.Buttons.CancelButtonCaption.Value
                            }
                        },
                            Context).Show();
                    }
                    else
                    {
                        DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                            Text = Settings.Views.LockerDropOff.LockerNotFoundMessage.Value,
                            ActiveButton = new DialogHelper.DialogHelperButtonArgs
                            {
                                Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                                OnClick = (s, a) =>
                                {
                                    a.Dismiss();
                                    completionHandler.Invoke(false);
                                }
                            },
                            NegativeButton = new DialogHelper.DialogHelperButtonArgs
                            {
                                Text = Settings.Views.General.Buttons.CancelButtonCaption.Value
                            }
                        },
                        Context).Show();
                    }
                });
                return;
            }

            // The unit matched locally but IsLockerAvailable rejects it. This gives the same
            // occupied dialog as the remote path.
            if (!LockerDropOffModel.IsLockerAvailable(unit))
            {
                DialogHelper.CreateDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                    Text = Settings.Views.LockerDropOff.LockerOccupiedMessage.Value,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs
                    {
                        Text = Settings.Views.General.Buttons.OKButtonCaption.Value,
                        OnClick = (s, a) =>
                        {
                            a.Dismiss();
                            completionHandler.Invoke(false);
                        }
                    },
                    NegativeButton = new DialogHelper.DialogHelperButtonArgs
                    {
                        Text = Settings.Views.General.Buttons.CancelButtonCaption.Value
                    }
                },
                Context).Show();
                return;
            }

            SelectLocker(unit);
            completionHandler.Invoke(true);
        }

        /// <summary>
        /// A null unit resets the ID to Guid.Empty and the number to an empty string. Guid.Empty is
        /// the value ReloadData treats as no unit chosen.
        /// </summary>
        void SelectLocker(LockerUnit lockerUnit)
        {
            _lockerDropOff.LockerUnitId = lockerUnit?.ID ?? Guid.Empty;
            _lockerDropOff.LockerNumber = lockerUnit?.LocalNodeKey ?? string.Empty;
        }

        /// <summary>
        /// Because this is async void, callers cannot await it. The result comes only through
        /// handler, and the list passed to it may be null or empty. SearchLocker checks for both.
        /// No exception handler is passed to the wrapper.
        /// </summary>
        async void FindLockerBanks(string lockerBarcode, Action<List<SYTANOR.Mobile.Client.Core.Services.SPOTAPI.Models.LockerBankEntry>> handler)
        {
            await RequestWrapper.ExecuteRequest(Activity, async (ProgressHolderHelper helper) =>
            {
                var args = new SYTANOR.Mobile.Client.Core.Services.SPOTAPI.Models.GetLockerBanksParams
                {
                    BarcodeData = lockerBarcode,
                    RequestType = LockerBanksRequestType.DestinationForScanned.ToString(),
                    IncludeLockers = true
                };

                // The request asks for DestinationForScanned banks that include their lockers, so
                // SearchLocker can take the units from the first bank.
                await VELRENIAApp.Services.Locker.GetLockerBanks(args, result =>
                {
                    handler?.Invoke(result);
                },
                CachePolicy.CacheOnly);
            },
            null);
        }

        /// <summary>
        /// Also async void. handler runs only after the post is awaited without throwing. A thrown
        /// exception goes to the ExceptionHandler below, which shows the error message with an OK
        /// button, so the completion dialog is skipped.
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
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Text = ExceptionHelper.GetMessage(exception),
                    Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, (sender, dialog) =>
                    {
                        dialog.Dismiss();
                    })
                },
                Context);
            }));
        }
    }
}
