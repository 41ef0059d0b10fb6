using System.Collections.Generic;
using Xamarin.Forms;

namespace SPOT.App
{
    public partial class App : Application
    {
        /// <summary>
        /// Sets the resources.
        /// </summary>
        private void InitializeComponent()
        {
            Resources = new ResourceDictionary();

            //Color
            Resources.Add("PrimaryColor", Color.FromRgb(105, 35, 244));
            Resources.Add("Transparent", Color.Transparent);
            Resources.Add("PrimaryTextColor", Color.Black);
            Resources.Add("PrimaryWatermarkTextColor", Color.FromRgb(96, 96, 96));
            Resources.Add("ListTitleTextColor", Color.Black);
            Resources.Add("ListBackgroundColor", Color.FromRgb(247, 247, 247));
            Resources.Add("ScannerOffButtonColor", Color.FromRgb(105, 35, 244));
            Resources.Add("ScannerOnButtonColor", Color.FromRgb(105, 35, 244));
            Resources.Add("NavigationPrimary", Color.FromRgb(41, 38, 50));
            Resources.Add("NavigationBarTextColor", Color.White);
            Resources.Add("MediumBlueColor", Color.FromRgba(38, 153, 251, 255));
            Resources.Add("LightBlueColor", Color.FromRgba(188, 224, 253, 255));
            Resources.Add("LightColor", Color.White);
            Resources.Add("DarkTextColor", Color.Black);
            Resources.Add("PinBorderColor", Color.FromRgb(127, 127, 127));
            Resources.Add("LicMessageBorderColor", Color.FromRgb(105, 35, 244));
            Resources.Add("LicMessageBackColor", Color.FromRgba(254, 252, 245, 255));
            Resources.Add("LicMessageTextColor", Color.FromRgb(105, 35, 244));

            //NavigationPage.BarBackgroundColor
            //NavigationPage.BarTextColor
            var navigationBarBackgroundColor = new Style(typeof(NavigationPage))
            {
                Setters =
                {
                    new Setter {Property = NavigationPage.BarBackgroundColorProperty, Value = Resources["NavigationPrimary"]},
                    new Setter {Property = NavigationPage.BarTextColorProperty, Value = Resources["NavigationBarTextColor"]}
                }
            };
            Resources.Add(navigationBarBackgroundColor);

            //TitleLabelStyle
            var titleLabelStyle = new Style(typeof(Label))
            {
                Setters =
                {
                    new Setter {Property = Label.TextColorProperty, Value = Resources["PrimaryColor"]},
                    new Setter {Property = Label.FontSizeProperty, Value = 36},
                    new Setter {Property = Label.FontAttributesProperty, Value = FontAttributes.Bold},
                    new Setter {Property = Label.HorizontalTextAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Label.MarginProperty, Value = new Thickness(0, 30)}
                }
            };
            Resources.Add(@"TitleLabelStyle", titleLabelStyle);

            //PinButton
            var pinButtonStyle = new Style(typeof(Telerik.XamarinForms.Input.RadButton))
            {
                Setters =
                {
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.TextColorProperty, Value = Resources["DarkTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BorderThicknessProperty, Value = new Thickness(0)},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BackgroundColorProperty, Value = Resources["Transparent"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.FontSizeProperty, Value = 14},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.FontAttributesProperty, Value = FontAttributes.Bold},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.VerticalContentAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.HorizontalContentAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.HeightRequestProperty, Value = 55},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.CornerRadiusProperty, Value = 5},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BorderWidthProperty, Value = 1},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BorderColorProperty, Value = Resources["PinBorderColor"]},
                    new Setter
                    {
                        Property = Telerik.XamarinForms.Input.RadButton.MarginProperty, Value = new OnPlatform<Thickness>
                        {
                            Platforms =
                            {
                                new On
                                {
                                    Platform = new List<string> { Device.UWP },
                                    Value = new Thickness(0, 0, 0, 16)
                                }
                            }
                        }
                    }
                }
            };
            Resources.Add(@"PinButtonStyle", pinButtonStyle);

            //ActionButtonStyle
            var actionButtonStyle = new Style(typeof(Telerik.XamarinForms.Input.RadButton))
            {
                Setters =
                {
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.TextColorProperty, Value = Resources["LightColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BorderThicknessProperty, Value = new Thickness(0)},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BackgroundColorProperty, Value = Resources["PrimaryColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.FontSizeProperty, Value = 14},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.FontAttributesProperty, Value = FontAttributes.Bold},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.VerticalContentAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.HorizontalContentAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.HeightRequestProperty, Value = 55},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.CornerRadiusProperty, Value = 3},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BorderWidthProperty, Value = 0},
                    new Setter
                    {
                        Property = Telerik.XamarinForms.Input.RadButton.MarginProperty, Value = new OnPlatform<Thickness>
                        {
                            Platforms =
                            {
                                new On
                                {
                                    Platform = new List<string> { Device.UWP },
                                    Value = new Thickness(0, 0, 0, 16)
                                }
                            }
                        }
                    }
                }
            };
            Resources.Add(@"ActionButtonStyle", actionButtonStyle);

            //ActionStandartButtonStyle
            var actionStandartButtonStyle = new Style(typeof(Button))
            {
                Setters =
                {
                    new Setter {Property = Button.TextColorProperty, Value = Resources["LightColor"]},
                    new Setter {Property = Button.BackgroundColorProperty, Value = Resources["PrimaryColor"]},
                    new Setter {Property = Button.FontSizeProperty, Value = 14},
                    new Setter {Property = Button.FontAttributesProperty, Value = FontAttributes.Bold},
                    new Setter {Property = Button.HeightRequestProperty, Value = 55},
                    new Setter {Property = Button.PaddingProperty, Value = new Thickness(10)},
                    new Setter {Property = Button.CornerRadiusProperty, Value = 3},
                    new Setter {Property = Button.BorderWidthProperty, Value = 1},
                    new Setter
                    {
                        Property = Button.MarginProperty, Value = new OnPlatform<Thickness>
                        {
                            Platforms =
                            {
                                new On
                                {
                                    Platform = new List<string> { Device.UWP },
                                    Value = new Thickness(0, 0, 0, 16)
                                }
                            }
                        }
                    }
                }
            };
            Resources.Add(@"ActionStandartButtonStyle", actionStandartButtonStyle);

            //SecondaryActionButtonStyle
            var secondaryActionButtonStyle = new Style(typeof(Telerik.XamarinForms.Input.RadButton))
            {
                Setters =
                {
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.TextColorProperty, Value = Resources["PrimaryWatermarkTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BorderThicknessProperty, Value = new Thickness(0)},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BackgroundColorProperty, Value = Color.Transparent},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.FontSizeProperty, Value = 12},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.FontAttributesProperty, Value = FontAttributes.Bold},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.VerticalContentAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.HorizontalContentAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.CornerRadiusProperty, Value = 3},
                    new Setter {Property = Telerik.XamarinForms.Input.RadButton.BorderWidthProperty, Value = 1}
                }
            };
            Resources.Add(@"SecondaryActionButtonStyle", secondaryActionButtonStyle);

            //PINEntryStyle
            var pinEntryStyle = new Style(typeof(Telerik.XamarinForms.Input.RadEntry))
            {
                Setters =
                {
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.TextColorProperty, Value = Resources["PrimaryTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.WatermarkTextColorProperty, Value = Resources["PrimaryWatermarkTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.FontSizeProperty, Value = 36},
                    new Setter
                    {
                        Property = Telerik.XamarinForms.Input.RadEntry.BorderStyleProperty, Value = new Telerik.XamarinForms.Input.BorderStyle
                        {
                            BorderColor = (Color)Resources["DarkTextColor"],
                            BorderThickness = new Thickness(1),
                            CornerRadius = 3
                        }
                    }
                }
            };
            Resources.Add(@"PINEntryStyle", pinEntryStyle);

            //LoginEntryStyle
            var loginEntryStyle = new Style(typeof(Telerik.XamarinForms.Input.RadEntry))
            {
                Setters =
                {
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.TextColorProperty, Value = Resources["PrimaryTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.WatermarkTextColorProperty, Value = Resources["PrimaryWatermarkTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.FontSizeProperty, Value = 16},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.HeightRequestProperty, Value = 48},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.MarginProperty, Value = new Thickness(0, 0, 0, 16)},
                    new Setter
                    {
                        Property = Telerik.XamarinForms.Input.RadEntry.BorderStyleProperty, Value = new Telerik.XamarinForms.Input.BorderStyle
                        {
                            BorderColor = (Color)Resources["LightColor"],
                            BorderThickness = new Thickness(1),
                            CornerRadius = 3
                        }
                    }
                }
            };
            Resources.Add(@"LoginEntryStyle", loginEntryStyle);

            //NormalEntryStyle
            var normalEntryStyle = new Style(typeof(Telerik.XamarinForms.Input.RadEntry))
            {
                Setters =
                {
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.TextColorProperty, Value = Resources["PrimaryTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.WatermarkTextColorProperty, Value = Resources["PrimaryWatermarkTextColor"]},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.FontSizeProperty, Value = 16},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.HeightRequestProperty, Value = 48},
                    new Setter {Property = Telerik.XamarinForms.Input.RadEntry.MarginProperty, Value = new Thickness(0, 0, 0, 16)},
                    new Setter
                    {
                        Property = Telerik.XamarinForms.Input.RadEntry.BorderStyleProperty, Value = new Telerik.XamarinForms.Input.BorderStyle
                        {
                            BorderColor = (Color)Resources["PrimaryColor"],
                            BorderThickness = new Thickness(1),
                            CornerRadius = 3
                        }
                    }
                }
            };
            Resources.Add(@"NormalEntryStyle", normalEntryStyle);

            //MessageLabelStyle
            var messageLabelStyle = new Style(typeof(Label))
            {
                Setters =
                {
                    new Setter {Property = Label.TextColorProperty, Value = Color.Red},
                    new Setter {Property = Label.FontSizeProperty, Value = 18},
                    new Setter {Property = Label.VerticalTextAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Label.HorizontalTextAlignmentProperty, Value = TextAlignment.Center}
                }
            };
            Resources.Add(@"MessageLabelStyle", messageLabelStyle);

            //NormalLabelStyle
            var normalLabelStyle = new Style(typeof(Label))
            {
                Setters =
                {
                    new Setter {Property = Label.TextColorProperty, Value = Resources["PrimaryColor"]},
                    new Setter {Property = Label.FontSizeProperty, Value = 14},
                    new Setter {Property = Label.VerticalTextAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Label.HorizontalTextAlignmentProperty, Value = TextAlignment.Center}
                }
            };
            Resources.Add(@"NormalLabelStyle", normalLabelStyle);

            //SmallLabelStyle
            var smallLabelStyle = new Style(typeof(Label))
            {
                Setters =
                {
                    new Setter {Property = Label.TextColorProperty, Value = Resources["PrimaryColor"]},
                    new Setter {Property = Label.FontSizeProperty, Value = 10},
                    new Setter {Property = Label.VerticalTextAlignmentProperty, Value = TextAlignment.Center},
                    new Setter {Property = Label.HorizontalTextAlignmentProperty, Value = TextAlignment.Center}
                }
            };
            Resources.Add(@"SmallLabelStyle", smallLabelStyle);

            //RoundBorderStyle
            var roundBorderStyle = new Style(typeof(Telerik.XamarinForms.Primitives.RadBorder))
            {
                Setters =
                {
                    new Setter {Property = Telerik.XamarinForms.Primitives.RadBorder.CornerRadiusProperty, Value = new Thickness(3)},
                    new Setter {Property = Telerik.XamarinForms.Primitives.RadBorder.BorderColorProperty, Value = (Color)Color.FromHex("#BCE0FD")},
                    new Setter {Property = Telerik.XamarinForms.Primitives.RadBorder.BorderThicknessProperty, Value = new Thickness(1)}
                }
            };
            Resources.Add(@"RoundBorderStyle", roundBorderStyle);

            var licenseTextFrameStyle = new Style(typeof(Xamarin.Forms.Frame))
            {
                Setters =
                {
                    new Setter {Property = Xamarin.Forms.Frame.BorderColorProperty, Value = Resources["LicMessageBorderColor"]},
                    new Setter {Property = Xamarin.Forms.Frame.BackgroundColorProperty, Value = Resources["LicMessageBackColor"] },
                    new Setter {Property = Xamarin.Forms.Frame.CornerRadiusProperty, Value = 3f },
                    new Setter {Property = Xamarin.Forms.Frame.HasShadowProperty, Value = false },
                    new Setter {Property = Xamarin.Forms.Frame.PaddingProperty, Value = new Thickness(10,10,10,10) }
                }
            };
            Resources.Add(@"LicenseTextFrameStyle", licenseTextFrameStyle);

            //LicenseTextImageStyle
            var licenseTextImageStyle = new Style(typeof(FFImageLoading.Svg.Forms.SvgCachedImage))
            {
                Setters =
                {
                    new Setter {Property = FFImageLoading.Svg.Forms.SvgCachedImage.SourceProperty, Value = new FFImageLoading.Forms.ImageSourceConverter().ConvertFromInvariantString("resource://SPOT.App.Resources.infoicon.svg")},
                    new Setter {Property = Xamarin.Forms.View.VerticalOptionsProperty, Value = Xamarin.Forms.LayoutOptions.CenterAndExpand},
                    new Setter {Property = Xamarin.Forms.View.WidthRequestProperty, Value = 36d},
                    new Setter {Property = Xamarin.Forms.View.HeightRequestProperty, Value = 36d},
                    new Setter {Property = Xamarin.Forms.View.MarginProperty, Value = new Thickness(0,0,8,0) }
                }
            };
            Resources.Add(@"LicenseTextImageStyle", licenseTextImageStyle);

            var licenseTextLabelStyle = new Style(typeof(Xamarin.Forms.Label))
            {
                Setters =
                {
                    new Setter {Property = Xamarin.Forms.View.VerticalOptionsProperty, Value = Xamarin.Forms.LayoutOptions.CenterAndExpand},
                    new Setter {Property = Xamarin.Forms.View.HorizontalOptionsProperty, Value = Xamarin.Forms.LayoutOptions.StartAndExpand},
                    new Setter {Property = Xamarin.Forms.Label.FontSizeProperty, Value = 16},
                    new Setter {Property = Xamarin.Forms.Label.TextColorProperty, Value = Resources["LicMessageTextColor"]}
                }
            };
            Resources.Add(@"LicenseTextLabelStyle", licenseTextLabelStyle);

            var licenseTitleLabelStyle = new Style(typeof(Xamarin.Forms.Label))
            {
                Setters =
                {
                    new Setter {Property = Xamarin.Forms.VisualElement.BackgroundColorProperty, Value = Xamarin.Forms.Color.Transparent },
                    new Setter {Property = Xamarin.Forms.Label.FontSizeProperty, Value = 23},
                    new Setter {Property = Xamarin.Forms.Label.FontAttributesProperty, Value = Xamarin.Forms.FontAttributes.Bold},
                    new Setter {Property = Xamarin.Forms.VisualElement.HeightRequestProperty, Value = 40},
                    new Setter {Property = Xamarin.Forms.Label.HorizontalTextAlignmentProperty, Value = Xamarin.Forms.TextAlignment.Center},
                    new Setter {Property = Xamarin.Forms.View.VerticalOptionsProperty, Value = Xamarin.Forms.LayoutOptions.CenterAndExpand},
                    new Setter {Property = Xamarin.Forms.View.HorizontalOptionsProperty, Value = Xamarin.Forms.LayoutOptions.CenterAndExpand},
                    new Setter {Property = Xamarin.Forms.Label.LineBreakModeProperty, Value = Xamarin.Forms.LineBreakMode.CharacterWrap},
                    new Setter {Property = Xamarin.Forms.Label.TextColorProperty,Value = Xamarin.Forms.Color.Black},
                    new Setter {Property = Xamarin.Forms.View.MarginProperty, Value = new Thickness(0,15,0,15)}
                }
            };
            Resources.Add(@"LicenseTitleLabelStyle", licenseTitleLabelStyle);

            var licenseSubTitleLabelStyle = new Style(typeof(Xamarin.Forms.Label))
            {
                Setters =
                {
                    new Setter {Property = Xamarin.Forms.VisualElement.BackgroundColorProperty, Value = Xamarin.Forms.Color.Transparent },
                    new Setter {Property = Xamarin.Forms.Label.FontSizeProperty, Value = 23},
                    new Setter {Property = Xamarin.Forms.Label.FontAttributesProperty, Value = Xamarin.Forms.FontAttributes.Bold},
                    new Setter {Property = Xamarin.Forms.Label.HorizontalTextAlignmentProperty, Value = Xamarin.Forms.TextAlignment.Start},
                    new Setter {Property = Xamarin.Forms.View.VerticalOptionsProperty, Value = Xamarin.Forms.LayoutOptions.StartAndExpand},
                    new Setter {Property = Xamarin.Forms.View.HorizontalOptionsProperty, Value = Xamarin.Forms.LayoutOptions.StartAndExpand},
                    new Setter {Property = Xamarin.Forms.Label.LineBreakModeProperty, Value = Xamarin.Forms.LineBreakMode.WordWrap},
                    new Setter {Property = Xamarin.Forms.Label.TextColorProperty,Value = Resources["LicMessageTextColor"]}
                }
            };
            Resources.Add(@"LicenseSubTitleLabelStyle", licenseSubTitleLabelStyle);
        }
    }
}
