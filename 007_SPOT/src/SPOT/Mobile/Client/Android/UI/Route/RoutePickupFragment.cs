using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.UI.CreditCard;
using SPOT.Mobile.Client.Android.UI.Route.Adapter;
using SPOT.Mobile.Client.Android.UI.Route.Model;
using SPOT.Mobile.Client.Android.UI.TermsOfUse;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using SPOT.Mobile.Client.Core.Common.Enums;
using SPOT.Mobile.Client.Core.Services;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using Button = SPOT.Mobile.Client.Android.UI.Widget.ViewBase.Button;
using RouteVisit = SPOT.Mobile.Client.Core.Services.SPOTAPI.Models.GetProspectiveRouteVisitsReturnObject_RouteVisit;

namespace SPOT.Mobile.Client.Android.UI.Route
{
    /// <summary>
    /// Route pickup and delivery requests in RoutePickupActivity: the customer's prospective route visits, a pickup
    /// (with the deliveries that can follow it) or, with "HidePickupSection", a delivery alone; the request is saved
    /// with its instructions, and a visit already requested can be cancelled while its vehicle is not on the road.
    /// </summary>
    public class RoutePickupFragment : FragmentWithContextProperty
    {
        private const int PickupSectionId = 0;
        private const int DeliverySectionId = 1;
        private const int TermsRequestCode = 3001;
        private const int CreditCardRequestCode = 3002;

        private readonly ListRowContainer _pickupSection = new ListRowContainer { ID = PickupSectionId };
        private readonly ListRowContainer _deliverySection = new ListRowContainer { ID = DeliverySectionId };
        private CustomerService _customerService;
        private bool _deliveryOnly;
        private TermsRequirementType _termsRequirement;
        private bool _acceptTerms;
        private GetCustomerReturnObject _customer;
        private GetProspectiveRouteVisitsReturnObject _visits;
        private int _pickupOrdinal = -1;
        private int _deliveryOrdinal = -1;

        private ListView _lvVisits;
        private RouteAdapter _adapter;
        private EditWithIcon _etInstructions;
        private EditWithIcon _etCleaningInstructions;
        private Button _btnSubmit;
        private Button _btnCancel;

        public override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            _customerService = VELRENIAApp.Services.Customer;
            _deliveryOnly = Activity.Intent.GetBooleanExtra("HidePickupSection", false);

            var route = Settings.Views.RoutePickup;
            var termsRequired = route.TermsAndConditionsContentLink.Value?.Length > 0 || route.TermsAndConditionsContentBody.Value?.Length > 0
                ? route.TermsAndConditionsRequirement.Value?.ToUpper()
                : string.Empty;
            _termsRequirement = termsRequired == "VISIBLE" ? TermsRequirementType.Visable
                : termsRequired == "ACKNOWLEDGE" ? TermsRequirementType.Agree
                : TermsRequirementType.Disable;
        }

        public override View OnCreateView(LayoutInflater inflater, ViewGroup container, Bundle savedInstanceState)
        {
            var route = Settings.Views.RoutePickup;
            var general = Settings.Views.General;
            var view = inflater.Inflate(Resource.Layout.route_pickup_fragment, container, false);

            _pickupSection.RoutePickupGroupName = route.TableHeaderPickup.Value;
            _pickupSection.HideSection = _deliveryOnly;
            _deliverySection.RoutePickupGroupName = route.TableHeaderDelivery.Value;
            _adapter = new RouteAdapter(Context, new List<ListRowContainer> { _pickupSection, _deliverySection });
            _lvVisits = view.FindViewById<ListView>(Resource.Id.lvRouteVisits);
            _lvVisits.Adapter = _adapter;
            _lvVisits.ItemClick += (sender, args) => OnVisitClick(_adapter.GetItem(args.Position) as ListRowItem);

            _etInstructions = view.FindViewById<EditWithIcon>(Resource.Id.etRouteInstructions);
            _etInstructions.SetFrameworkEditWithIconAttributes(route.SpecialInstructionsTitle, general.InputFieldAppearance.InputFieldFont,
                general.InputFieldAppearance.InputFieldHintTextColor, general.InputFieldAppearance.TextColor);
            _etCleaningInstructions = view.FindViewById<EditWithIcon>(Resource.Id.etRouteCleaningInstructions);
            _etCleaningInstructions.SetFrameworkEditWithIconAttributes(route.CleaningInstructionsTitle, general.InputFieldAppearance.InputFieldFont,
                general.InputFieldAppearance.InputFieldHintTextColor, general.InputFieldAppearance.TextColor);
            _etCleaningInstructions.Visibility = route.ShowCleaningInstructions.Value ? ViewStates.Visible : ViewStates.Gone;

            var terms = view.FindViewById<TextView>(Resource.Id.tvRouteTerms);
            terms.SetFrameworkLabelAttributes(route.TermsAndConditionsLinkText, general.LabelAppearance.LinkTitleFont, general.PrimaryColor);
            terms.Visibility = _termsRequirement == TermsRequirementType.Disable ? ViewStates.Gone : ViewStates.Visible;
            terms.Click += (sender, args) => ShowTerms(null);

            _btnSubmit = view.FindViewById<Button>(Resource.Id.btnRouteSubmit);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnSubmit, _deliveryOnly ? route.SubmitDeliveryButtonCaption : route.SubmitButtonCaption, general.ButtonAppearance.ButtonFontBold,
                general.ButtonAppearance.PrimaryButtonForeColor, general.ButtonAppearance.PrimaryButtonBackgroundGradientColor1,
                general.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, general.ButtonAppearance.CornerRadiusFactor);
            _btnSubmit.Click += (sender, args) => Submit();

            _btnCancel = view.FindViewById<Button>(Resource.Id.btnRouteCancel);
            ResourceHelpers.SetFrameworkButtonAttributes(_btnCancel, _deliveryOnly ? route.CancelDeliveryButtonCaption : route.CancelButtonCaption, general.ButtonAppearance.ButtonFontBold,
                general.ButtonAppearance.PrimaryButtonForeColor, general.ButtonAppearance.SecondaryButtonBackgroundGradientColor1,
                general.ButtonAppearance.SecondaryButtonBackgroundGradientColor2, general.ButtonAppearance.CornerRadiusFactor);
            _btnCancel.Click += async (sender, args) => await CancelVisit();
            _btnCancel.Visibility = ViewStates.Gone;

            return view;
        }

        public override async void OnActivityCreated(Bundle savedInstanceState)
        {
            base.OnActivityCreated(savedInstanceState);
            await Load(CachePolicy.CachedOrActualData);
        }

        public override void OnStart()
        {
            base.OnStart();
            var title = Activity.FindViewById<TextView>(Resource.Id.header_app_title);
            if (_deliveryOnly && title != null)
            {
                title.Text = Settings.Views.RoutePickup.ViewDeliveryTitle.Value;
            }
        }

        public override async void OnActivityResult(int requestCode, [GeneratedEnum] Result resultCode, Intent data)
        {
            base.OnActivityResult(requestCode, resultCode, data);
            if (requestCode == CreditCardRequestCode)
            {
                await Load(CachePolicy.OnlyActualData);
            }
        }

        // The customer (card on file, route, instructions), then the visits.
        private async Task Load(CachePolicy customerPolicy)
        {
            await RequestWrapper.ExecuteRetriableRequest(Activity, async helper =>
            {
                try
                {
                    GetCustomerReturnObject customer = null;
                    await _customerService.GetCustomer(result => customer = result, customerPolicy);
                    _customer = customer;
                    if (IsDetached || !IsAdded || _customer == null)
                    {
                        return;
                    }

                    var route = Settings.Views.RoutePickup;
                    if (!_customer.IsAR && !(_customer.CreditCards?.Any(c => !c.CardDisabled) ?? false))
                    {
                        DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = Settings.Views.General.AlertsErrors.ErrorTitle.Value,
                            Text = _deliveryOnly ? route.CCOFIsRequiredToDeliveryServiceText.Value : route.CCOFIsRequiredToSchedulePickupText.Value,
                            ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, (o, dialog) =>
                            {
                                var intent = new Intent(Activity, typeof(CreditCardActivity));
                                CreditCardActivity.SetWithSavingToIntent(intent);
                                CreditCardActivity.SetProcessDataIndependentlyToIntent(intent);
                                Activity.StartActivityForResult(intent, CreditCardRequestCode);
                            }),
                            NegativeButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.CancelButtonCaption.Value, (o, dialog) => Activity.Finish())
                        }, Activity);
                        return;
                    }

                    if (_customer.RouteID == Guid.Empty)
                    {
                        DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                        {
                            Title = route.RoutePendingTitle.Value,
                            Text = route.RoutePendingText.Value,
                            ActiveButton = new DialogHelper.DialogHelperButtonArgs(Settings.Views.General.Buttons.OKButtonCaption.Value, (o, dialog) => Activity.Finish())
                        }, Activity);
                        return;
                    }

                    _etInstructions.Text = (_deliveryOnly ? _customer.CustomerRouteInfo?.DeliveryInstructions : _customer.CustomerRouteInfo?.PickupInstructions) ?? string.Empty;
                    _etCleaningInstructions.Text = _customer.CleaningInstructions ?? string.Empty;

                    await LoadVisits();
                }
                catch (SPOTAPILoginException e)
                {
                    LogoutHandler.PerformLogout(Activity, e);
                }
            }, () => Load(customerPolicy));
        }

        private async Task LoadVisits()
        {
            GetProspectiveRouteVisitsReturnObject visits = null;
            await _customerService.GetProspectiveRouteVisits(result => visits = result);
            if (IsDetached || !IsAdded)
            {
                return;
            }

            _visits = visits ?? new GetProspectiveRouteVisitsReturnObject();
            _visits.PickupVisits = _visits.PickupVisits ?? new List<RouteVisit>();
            _visits.DeliveryVisits = _visits.DeliveryVisits ?? new List<RouteVisit>();
            _visits.PickupDeliveryAssociationList = _visits.PickupDeliveryAssociationList ?? new List<GetProspectiveRouteVisitsReturnObject_PickupDeliveryAssociation>();
            if (!string.IsNullOrEmpty(_visits.ErrorMessage))
            {
                DialogHelper.ShowAlertDialog(_visits.ErrorMessage, Activity);
            }

            if (_deliveryOnly)
            {
                var delivery = _visits.DeliveryVisits.FirstOrDefault(v => v.CustomerIsScheduled) ?? _visits.DeliveryVisits.FirstOrDefault(v => !v.ServiceIsSuspended);
                _deliveryOrdinal = delivery?.Ordinal ?? -1;
            }
            else
            {
                _pickupOrdinal = _visits.GetDefaultPickupVisit();
                _deliveryOrdinal = DefaultDelivery();
            }

            ShowVisits();
        }

        // A pickup's delivery is chosen for the customer only when deliveries are scheduled with pickups.
        private int DefaultDelivery()
        {
            return Settings.Views.RoutePickup.AutoScheduleDelivery.Value && _pickupOrdinal >= 0 ? _visits.GetDefaultDeliveryVisit(_pickupOrdinal) : -1;
        }

        private void ShowVisits()
        {
            _pickupSection.Items = _deliveryOnly ? new List<ListRowItem>() : _visits.PickupVisits.Select(v => ToRow(v, null, v.Ordinal == _pickupOrdinal)).ToList();
            _deliverySection.Items = DeliveryChoices().Select(d => ToRow(d.Visit, d.Entry, d.Visit.Ordinal == _deliveryOrdinal)).ToList();
            _adapter.NotifyDataSetChanged();

            var visit = SelectedVisit();
            _btnCancel.Visibility = visit != null && visit.CustomerIsScheduled && !string.IsNullOrEmpty(visit.ScheduledVisitID) ? ViewStates.Visible : ViewStates.Gone;
        }

        // The deliveries that may follow the chosen pickup, or every delivery visit for a delivery alone.
        private List<(RouteVisit Visit, GetProspectiveRouteVisitsReturnObject_DeliveryEntry Entry)> DeliveryChoices()
        {
            if (_deliveryOnly)
            {
                return _visits.DeliveryVisits.Select(v => (v, (GetProspectiveRouteVisitsReturnObject_DeliveryEntry)null)).ToList();
            }

            var entries = _visits.PickupDeliveryAssociationList.FirstOrDefault(a => a.PickupVisitOrdinal == _pickupOrdinal)?.DeliveryList
                ?? new List<GetProspectiveRouteVisitsReturnObject_DeliveryEntry>();
            return entries.Select(e => (Visit: Visit(_visits.DeliveryVisits, e.DeliveryVisitOrdinal), Entry: e)).Where(d => d.Visit != null).ToList();
        }

        private ListRowItem ToRow(RouteVisit visit, GetProspectiveRouteVisitsReturnObject_DeliveryEntry delivery, bool selected)
        {
            var route = Settings.Views.RoutePickup;
            var start = Eta(visit);
            var step = int.TryParse(route.TableEntryTimeRounding.Value, out var minutes) && minutes > 0 ? TimeSpan.FromMinutes(minutes).Ticks : 1;
            var from = new DateTime((start.Ticks + step / 2) / step * step);
            var to = new DateTime((start.AddMinutes(visit.ETADuration).Ticks + step / 2) / step * step);
            return new ListRowItem
            {
                ID = visit.Ordinal,
                Ordinal = visit.Ordinal,
                Date = start.ToString(route.TableEntryDateFormat.Value),
                TimeVisit = visit.ETADuration > 0 ? FormatTime(from) + route.TableEntryTimeSeparator.Value + FormatTime(to) : FormatTime(from),
                TimeRange = visit.TimeRange,
                InRoute = visit.CustomerIsInRoute,
                Suspended = visit.ServiceIsSuspended,
                Scheduled = visit.CustomerIsScheduled ? 1 : visit.CustomerIsInRoute ? 2 : 0,
                EnRoute = visit.RouteIsInSession,
                ServiceFee = visit.ServiceFee,
                IsRush = delivery?.IsRush ?? false,
                RushCaption = delivery?.RushCaption,
                RushSurcharge = delivery?.RushSurcharge ?? 0,
                Selected = selected
            };
        }

        private static string FormatTime(DateTime time)
        {
            var text = time.ToString(Settings.Views.RoutePickup.TableEntryTimeFormat.Value);
            switch (Settings.Views.RoutePickup.TableEntryTimeCase.Value?.ToUpperInvariant())
            {
                case "LOWER": return text.ToLower();
                case "UPPER": return text.ToUpper();
                default: return text;
            }
        }

        private static DateTime Eta(RouteVisit visit)
        {
            return DateTime.TryParse(visit.ETAStart, CultureInfo.InvariantCulture, DateTimeStyles.None, out var eta) ? eta : DateTime.MinValue;
        }

        private static RouteVisit Visit(List<RouteVisit> visits, int ordinal)
        {
            return ordinal < 0 ? null : visits.FirstOrDefault(v => v.Ordinal == ordinal);
        }

        // The visit a cancel applies to: the pickup, or the delivery when it comes alone.
        private RouteVisit SelectedVisit()
        {
            return _deliveryOnly ? Visit(_visits.DeliveryVisits, _deliveryOrdinal) : Visit(_visits.PickupVisits, _pickupOrdinal);
        }

        private void OnVisitClick(ListRowItem item)
        {
            if (item == null || item.Suspended || _visits == null)
            {
                return;
            }

            if (_pickupSection.Items.Contains(item))
            {
                _pickupOrdinal = item.Ordinal;
                if (!DeliveryChoices().Any(d => d.Visit.Ordinal == _deliveryOrdinal))
                {
                    _deliveryOrdinal = DefaultDelivery();
                }
            }
            else
            {
                // With a pickup the delivery is optional: tapping the chosen one again leaves the pickup alone.
                _deliveryOrdinal = !_deliveryOnly && _deliveryOrdinal == item.Ordinal ? -1 : item.Ordinal;
            }

            ShowVisits();
        }

        private void ShowTerms(Action agreed)
        {
            var dialog = TermsOfUseDialogFragment.NewInstance(TermsOfUseType.Delivery,
                _termsRequirement == TermsRequirementType.Agree ? TermsRequirementType.Agree : TermsRequirementType.View, TermsRequestCode);
            dialog.Agree += (sender, args) =>
            {
                if (_termsRequirement == TermsRequirementType.Agree)
                {
                    _acceptTerms = true;
                }
                agreed?.Invoke();
            };
            dialog.Show(FragmentManager, "RouteTerms");
        }

        private void Submit()
        {
            if (_visits == null)
            {
                return;
            }

            var route = Settings.Views.RoutePickup;
            var pickup = _deliveryOnly ? null : Visit(_visits.PickupVisits, _pickupOrdinal);
            var delivery = Visit(_visits.DeliveryVisits, _deliveryOrdinal);
            string problem = null;
            if (_deliveryOnly)
            {
                problem = delivery == null ? route.SelectDeliveryVisitText.Value
                    : delivery.CustomerIsScheduled ? route.DeliveryAlreadyRequestedText.Value
                    : ScheduledOnSameDate(_visits.DeliveryVisits, delivery) ? route.DeliveryAlreadyScheduledOnDateText.Value
                    : null;
            }
            else if (pickup == null || (route.AutoScheduleDelivery.Value && delivery == null && DeliveryChoices().Any()))
            {
                problem = route.AutoScheduleDelivery.Value ? route.SelectPickupAndDeliveryVisitText.Value : route.SelectPickupVisitText.Value;
            }
            else if (pickup.CustomerIsScheduled && (delivery == null || delivery.CustomerIsScheduled))
            {
                problem = delivery == null ? route.PickupAlreadyRequestedText.Value : route.VisitsAlreadyRequestedText.Value;
            }
            else if (!pickup.CustomerIsScheduled && ScheduledOnSameDate(_visits.PickupVisits, pickup))
            {
                problem = route.PickupAlreadyScheduledOnDateText.Value;
            }
            else if (delivery != null && !delivery.CustomerIsScheduled && ScheduledOnSameDate(_visits.DeliveryVisits, delivery))
            {
                problem = route.DeliveryAlreadyScheduledOnDateText.Value;
            }

            if (problem != null)
            {
                DialogHelper.ShowAlertDialog(problem, Activity);
                return;
            }

            if (_termsRequirement == TermsRequirementType.Agree && !_acceptTerms)
            {
                ShowTerms(Submit);
                return;
            }

            // A pickup already requested leaves only its delivery to request.
            if (pickup != null && !pickup.CustomerIsScheduled && route.PromptForStandby.Value && pickup.RouteIsInSession)
            {
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = route.PromptForStandbyCaption.Value,
                    Text = route.PromptForStandbyText.Value,
                    ActiveButton = new DialogHelper.DialogHelperButtonArgs(route.PromptForStandbyYesButtonText.Value, async (o, dialog) => await Send(pickup, delivery, true)),
                    DefaultButton = new DialogHelper.DialogHelperButtonArgs(route.PromptForStandbyNoButtonText.Value, async (o, dialog) => await Send(pickup, delivery, false)),
                    NegativeButton = new DialogHelper.DialogHelperButtonArgs(route.PromptForStandbyCancelButtonText.Value, null)
                }, Activity);
                return;
            }

            _ = Send(pickup != null && !pickup.CustomerIsScheduled ? pickup : null, delivery, false);
        }

        private static bool ScheduledOnSameDate(List<RouteVisit> visits, RouteVisit visit)
        {
            return visits.Any(v => v != visit && v.CustomerIsScheduled && Eta(v).Date == Eta(visit).Date);
        }

        private async Task Send(RouteVisit pickup, RouteVisit delivery, bool standby)
        {
            var route = Settings.Views.RoutePickup;
            var title = pickup != null ? route.SubmitResponseTitle.Value : route.SubmitDeliveryResponseTitle.Value;
            await RequestWrapper.ExecuteRequest(Activity, async helper =>
            {
                try
                {
                    if (pickup != null)
                    {
                        await VELRENIAApp.SPOTAPIClient.SaveRouteVisitRequest(VisitRequest(pickup, delivery, standby));
                    }
                    else
                    {
                        await VELRENIAApp.SPOTAPIClient.SaveRouteDeliveryRequest(DeliveryRequest(delivery));
                    }
                }
                catch (SPOTAPILoginException e)
                {
                    LogoutHandler.PerformLogout(Activity, e);
                    return;
                }

                helper.HideProgressBarHolder();
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = title,
                    Text = route.VisitScheduledText.Value,
                    ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
                }, Activity);
                await LoadVisits();
            }, new RequestWrapper.ExceptionHandler(e => DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
            {
                Title = title,
                Text = route.VisitNotScheduledText.Value + System.Environment.NewLine + e.Message,
                ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
            }, Activity)));
        }

        private SaveRouteVisitRequestArgs VisitRequest(RouteVisit pickup, RouteVisit delivery, bool standby)
        {
            var start = Eta(pickup);
            var args = new SaveRouteVisitRequestArgs
            {
                VisitType = delivery == null ? "Pickup" : "PickupAndDelivery",
                PickupDate = start.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture),
                RouteSessionID = pickup.RouteSessionID,
                InsertAsStopNumber = pickup.InsertAsStopNumber,
                ETAOffset = pickup.ETAOffset,
                DetourTime = pickup.DetourTime,
                DetourDistance = pickup.DetourDistance,
                Comments = _etInstructions.Text,
                InstructionsRequests = _etCleaningInstructions.Text,
                DeliveryType = _customer.CustomerRouteInfo?.DeliveryType ?? 0,
                PickupTimeRange = pickup.TimeRange,
                PickupStartTime = start.ToString("HH:mm", CultureInfo.InvariantCulture),
                PickupEndTime = start.AddMinutes(pickup.ETADuration).ToString("HH:mm", CultureInfo.InvariantCulture),
                PickupRouteID = pickup.RouteID,
                PickupRouteName = pickup.RouteName,
                PickupIsRegular = pickup.CustomerIsInRoute,
                PickupServiceFee = pickup.ServiceFee,
                PickupServiceFeeAdjName = pickup.ServiceFeeAdjName,
                AcceptTerms = _acceptTerms,
                AcceptTermsBypass = _termsRequirement != TermsRequirementType.Agree,
                StandbyEnabled = standby
            };
            CopyAddress(pickup.Address, args.PickupAddress);

            if (delivery != null)
            {
                var end = Eta(delivery);
                var entry = DeliveryChoices().FirstOrDefault(d => d.Visit == delivery).Entry;
                args.DeliveryDate = end.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
                args.DeliveryComments = _etInstructions.Text;
                args.DeliveryTimeRange = delivery.TimeRange;
                args.DeliveryStartTime = end.ToString("HH:mm", CultureInfo.InvariantCulture);
                args.DeliveryEndTime = end.AddMinutes(delivery.ETADuration).ToString("HH:mm", CultureInfo.InvariantCulture);
                args.DeliveryRouteID = delivery.RouteID;
                args.DeliveryRouteName = delivery.RouteName;
                args.DeliveryIsRegular = delivery.CustomerIsInRoute;
                args.DeliveryIsRush = entry?.IsRush ?? false;
                args.DeliveryRushCaption = entry?.RushCaption;
                args.DeliveryRushFee = entry?.RushSurcharge ?? 0;
                args.DeliveryRushFeeAdjName = entry?.RushSurchargeAdjName;
                args.DeliveryRushDate = entry?.IsRush == true ? args.DeliveryDate : null;
                CopyAddress(delivery.Address, args.DeliveryAddress);
            }

            return args;
        }

        private SaveRouteDeliveryRequestArgs DeliveryRequest(RouteVisit delivery)
        {
            var start = Eta(delivery);
            var entry = DeliveryChoices().FirstOrDefault(d => d.Visit == delivery).Entry;
            var args = new SaveRouteDeliveryRequestArgs
            {
                RouteSessionID = delivery.RouteSessionID,
                InsertAsStopNumber = delivery.InsertAsStopNumber,
                ETAOffset = delivery.ETAOffset,
                DetourTime = delivery.DetourTime,
                DetourDistance = delivery.DetourDistance,
                DeliveryDate = start.Date,
                InstructionsRequests = _etCleaningInstructions.Text,
                DeliveryType = _customer.CustomerRouteInfo?.DeliveryType ?? 0,
                DeliveryComments = _etInstructions.Text,
                DeliveryTimeRange = delivery.TimeRange,
                DeliveryStartTime = start.ToString("HH:mm", CultureInfo.InvariantCulture),
                DeliveryEndTime = start.AddMinutes(delivery.ETADuration).ToString("HH:mm", CultureInfo.InvariantCulture),
                DeliveryRouteID = delivery.RouteID,
                DeliveryRouteName = delivery.RouteName,
                DeliveryIsRegular = delivery.CustomerIsInRoute,
                DeliveryIsRush = entry?.IsRush ?? false,
                DeliveryRushCaption = entry?.RushCaption,
                DeliveryRushFee = entry?.RushSurcharge ?? 0,
                DeliveryRushFeeAdjName = entry?.RushSurchargeAdjName,
                DeliveryRushDate = entry?.IsRush == true ? start.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) : null,
                AcceptTerms = _acceptTerms,
                AcceptTermsBypass = _termsRequirement != TermsRequirementType.Agree
            };
            CopyAddress(delivery.Address, args.DeliveryAddress);
            return args;
        }

        private static void CopyAddress(GetProspectiveRouteVisitsReturnObject_Address from, SaveCustomerArgs_Address to)
        {
            if (from == null)
            {
                return;
            }

            to.Addressee = from.Addressee;
            to.Address1 = from.Address1;
            to.Address2 = from.Address2;
            to.City = from.City;
            to.State = from.State;
            to.Zip = from.Zip;
        }

        private async Task CancelVisit()
        {
            var route = Settings.Views.RoutePickup;
            var visit = SelectedVisit();
            if (visit == null || string.IsNullOrEmpty(visit.ScheduledVisitID))
            {
                return;
            }

            if (visit.RouteIsInSession)
            {
                DialogHelper.ShowAlertDialog(route.CannotCancelVehicleUnderwayText.Value, Activity);
                return;
            }

            await RequestWrapper.ExecuteRequest(Activity, async helper =>
            {
                try
                {
                    await VELRENIAApp.SPOTAPIClient.SaveRouteVisitDelete(visit.ScheduledVisitID, Eta(visit).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), _etInstructions.Text);
                }
                catch (SPOTAPILoginException e)
                {
                    LogoutHandler.PerformLogout(Activity, e);
                    return;
                }

                helper.HideProgressBarHolder();
                DialogHelper.ShowDialog(new DialogHelper.DialogHelperArgument
                {
                    Title = _deliveryOnly ? route.CancelDeliveryResponseTitle.Value : route.CancelResponseTitle.Value,
                    Text = route.VisitCancelledText.Value,
                    ActiveButton = DialogHelper.DialogHelperButtonArgs.CreateActiveButton(Settings.Views.General.Buttons.OKButtonCaption.Value)
                }, Activity);
                await LoadVisits();
            });
        }
    }
}
