/*
 * Lets the user pick a default credit card from a list in a dialog and reports the choice through
 * a callback. The dialog styles its title and two buttons from app settings and fills a ListView
 * with a nested adapter over the same list object it was given. Tapping a row's select area sets
 * SetPrimary on that card and clears it on every other card, directly on the shared models, then
 * redraws the list. Save passes the first card still marked primary, or null if none is, to the
 * callback and dismisses. Cancel only dismisses and leaves any flag changes already made on the
 * models.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using Android.App;
using Android.Content;
using Android.Graphics.Drawables;
using Android.OS;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.UI.CreditCard.Models;

namespace SPOT.Mobile.Client.Android.UI.CreditCard
{
    public class CreditCardSelectDialog : Dialog
    {
        private List<CreditCardModel> _creditCards;
        private static AppSettings Settings => AndroidApp.Settings;
        private Action<CreditCardModel> callback;

        public CreditCardSelectDialog(Context context, List<CreditCardModel> creditCards, Action<CreditCardModel> action) : base(context, 16973840)
        {
            _creditCards = creditCards;
            callback = action;

            // NoTitle is requested before SetContentView, because Android requires window features
            // to be set before content is added.
            RequestWindowFeature((int)WindowFeatures.NoTitle);
            SetContentView(Resource.Layout.credit_card_select_dialog);

            //Title
            TextView title = FindViewById<TextView>(Resource.Id.viewTitle);

            //Buttons
            UI.Widget.ViewBase.Button ok = (UI.Widget.ViewBase.Button)FindViewById(Resource.Id.supplementalActionButton);
            UI.Widget.ViewBase.Button cancel = (UI.Widget.ViewBase.Button)FindViewById(Resource.Id.alertActionButton);

            //Set text sizes and font
            title.SetFrameworkLabelAttributes(Settings.Views.Profile.SelectDefaultCreditCardViewTitle, Settings.Views.General.AlertAppearance.AlertTitleFont, Settings.Views.General.PrimaryColor);

            //Button styles
            ok.SetFrameworkButtonAttributes(Settings.Views.General.Buttons.SaveButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                          Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.PrimaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);
            cancel.SetFrameworkButtonAttributes(Settings.Views.General.Buttons.CancelButtonCaption, Settings.Views.General.ButtonAppearance.ButtonFontBold, Settings.Views.General.ButtonAppearance.PrimaryButtonForeColor,
                                          Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor1, Settings.Views.General.ButtonAppearance.SecondaryButtonBackgroundGradientColor2, Settings.Views.General.ButtonAppearance.CornerRadiusFactor);

            //list
            ListView list = FindViewById<ListView>(Resource.Id.creditCards);
            // The adapter gets the same list, so selection changes made in it are seen by the Save
            // handler below.
            CreditCardSelectAdapter adapter = new CreditCardSelectAdapter(_creditCards);
            list.Adapter = adapter;

            // FirstOrDefault returns null when no card is flagged, and the callback then receives
            // that null.
            ok.Click += (s, a) => { callback(_creditCards.FirstOrDefault(i => i.SetPrimary)); Dismiss(); };
            // Cancel does not restore SetPrimary flags already changed by row taps.
            cancel.Click += (s, a) => Dismiss();
        }

        /// <summary>
        /// Adapter over the caller's card list. It keeps no selection state of its own and uses
        /// each model's SetPrimary instead.
        /// </summary>
        class CreditCardSelectAdapter : BaseAdapter<CreditCardModel>
        {
            List<CreditCardModel> items;
            private static AppSettings Settings => AndroidApp.Settings;

            public CreditCardSelectAdapter(List<CreditCardModel> items)
            {
                this.items = items;
            }

            public override long GetItemId(int position)
            {
                // Every row reports id 0.
                return 0;
            }

            public override View GetView(int position, View convertView, ViewGroup parent)
            {
                View view = convertView;
                // A new row is inflated on every call instead of reusing convertView, so the click
                // handler added below goes on a fresh view each time and never stacks.
                view = LayoutInflater.From(parent.Context).Inflate(Resource.Layout.route_pickup_card_row, parent, false);
                CreditCardModel data = this[position];

                //Find view objects
                TextView cardTitle = view.FindViewById<TextView>(Resource.Id.cardNumber);
                ImageView state = view.FindViewById<ImageView>(Resource.Id.selectedImage);
                View select = view.FindViewById<View>(Resource.Id.select);

                //Setup view appearance
                cardTitle.SetFrameworkLabelAttributes(data.CardNumber, Settings.Views.General.TableAppearance.TableEntryTextFontSemibold, Settings.Views.General.TableAppearance.TableEntryTextColor2);
                // Both icons are tinted with the primary color; only SetPrimary decides whether
                // the checked or unchecked icon is shown.
                state.SetImageBitmap(data.SetPrimary ? Settings.Views.RoutePickup.TableEntryCheckedIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()) : Settings.Views.RoutePickup.TableEntryUncheckedIcon.BitmapWithTint(Settings.Views.General.PrimaryColor.Color()));
                // Alternates backgrounds by position: rows 0, 2 and 4 use the even colors, and
                // rows 1, 3 and 5 use the odd ones.
                view.Background = ResourceHelpers.GetTableEntryBackground(position % 2 == 0, Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor1,
                                                                          Settings.Views.General.TableAppearance.TableEntryEvenBackgroundGradientColor2, Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor1,
                                                                          Settings.Views.General.TableAppearance.TableEntryOddBackgroundGradientColor2);

                // Makes this card the only primary one. For example, with cards A (primary) and B,
                // tapping B clears A and sets B, then NotifyDataSetChanged redraws both icons.
                select.Click += (s, a) => { items.ForEach(i => i.SetPrimary = false); data.SetPrimary = true; NotifyDataSetChanged(); };

                return view;
            }

            /// <summary>
            /// Reads the live list, so cards added to or removed from the caller's list change the
            /// count on the next refresh.
            /// </summary>
            public override int Count => items.Count();

            public override CreditCardModel this[int position]
            {
                get
                {
                    return items[position];
                }
            }
        }
    }
}
