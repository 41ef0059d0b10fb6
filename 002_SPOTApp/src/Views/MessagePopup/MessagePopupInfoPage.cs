/*
 * Builds a modal information dialog with an info icon above a bold caption and a wrapped message,
 * on a white card over a half-dimmed backdrop, followed by one button per supplied action. Each
 * button, when clicked, first pops the topmost popup from the shared popup navigation stack and
 * only then runs that action's callback, so the callback runs with the dialog already gone.
 * Tapping the backdrop does not close the dialog.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using FFImageLoading.Forms;
using FFImageLoading.Svg.Forms;
using Rg.Plugins.Popup.Pages;
using Rg.Plugins.Popup.Services;
using SPOT.App.Core;
using Telerik.XamarinForms.Input;
using Xamarin.Forms;

namespace SPOT.App.Views.MessagePopup
{
    public class MessagePopupInfoPage : PopupPage
    {
        public MessagePopupInfoPage(string caption, string message, IEnumerable<PopupAction> actions)
        {
            Content = new StackLayout
            {
                Children =
                {
                    new Label { Text = caption, FontSize = 20,AutomationId = "textMessage1", FontAttributes = FontAttributes.Bold, TextColor = Color.Black, HorizontalTextAlignment = TextAlignment.Center,
                        Margin = new Thickness(0, 0, 0, 20) },
                    new Label { Text = message, FontSize = 17, AutomationId = "textMessage2",TextColor = Color.Black,  LineBreakMode=LineBreakMode.WordWrap, HorizontalTextAlignment = TextAlignment.Center,
                        Margin = new Thickness(0, 0, 0, 20) }
                },
                VerticalOptions = LayoutOptions.Center,
                BackgroundColor = Color.White, Margin = new Thickness(20, 20, 20, 20), Padding = new Thickness(30, 30, 30, 30)
            };
            // Content was just assigned a StackLayout, so this cast cannot fail; inserting the
            // icon at index 0 pushes the caption and message down one slot.
            var stackLayout = (StackLayout) Content;
            stackLayout.Children.Insert(0, new SvgCachedImage {Margin = new Thickness(0,20,0,20) ,HorizontalOptions = LayoutOptions.Center,WidthRequest=48,HeightRequest = 48, Source = SvgImageSource.FromResource("SPOT.App.Resources.infoicon.svg", GetType().Assembly)});
            BackgroundColor = new Color(0, 0, 0, 0.5);

            var actionStyle = Application.Current.Resources["ActionButtonStyle"] as Style;

            if(actions != null)
                foreach (var action in actions)
                {
                    var actionButton = new RadButton {Text = action.Caption, Style = actionStyle};
                    // Whitespace is stripped, so a caption of "Save Changes" gets the id
                    // ID_SaveChanges; Caption must not be null, and equal captions give equal ids.
                    string stringNoSpaces = Regex.Replace(action.Caption, @"\s+", "");
                    actionButton.AutomationId = "ID_"+stringNoSpaces;
                    actionButton.Clicked +=
                        async (s, e) =>
                        {
                            // Popping before invoking lets the action push another popup or
                            // navigate without this dialog still on top.
                            await PopupNavigation.Instance.PopAsync();
                            action.Action?.Invoke();
                        };
                    stackLayout.Children.Add(actionButton);
                }
        }
        
                protected override bool OnBackgroundClicked()
        {
            return false;
        }
    }
}
