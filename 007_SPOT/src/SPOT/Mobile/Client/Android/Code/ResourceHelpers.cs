/*
 * Extension methods that copy framework property values (text, font, colour, image, corner radius)
 * onto Android views, and build GradientDrawable backgrounds for buttons and table rows. Each
 * SetFramework overload sets the text first, then the font, then the colours, then the background,
 * reading values through .Value, Color() or Bitmap(). All font handling goes through SetFont.
 * SetFont turns a font name into a "fonts/" asset path with AdjustFontName and loads the Typeface
 * through a static cache shared by every view, so each asset is read once per process. Every
 * background overload ends in GetButtonBackground, which multiplies the corner factor by
 * radiusFactorBase.
 */
using System;
using System.Collections.Generic;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.Widget;
using Android.Runtime;
using SPOT.Mobile.Client.Android.Code.Extension;
using SPOT.Mobile.Client.Android.UI.Widget.ViewBase;
using LinearLayout = Android.Widget.LinearLayout;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Android.Code
{
    static class ResourceHelpers
    {
        /// <summary>
        /// Multiplier that turns a corner-radius factor into the radius given to SetCornerRadius,
        /// which GradientDrawable takes in pixels; a factor of 0.2 gives 0.2 × 100 = 20 px.
        /// </summary>
        private static float radiusFactorBase = 100f;

        #region Label

        /// <summary>
        /// Plain-string overload: the caption is used as given, while the StringProperty overloads
        /// read .Value. The font size is narrowed to float and applied in sp by SetFont.
        /// </summary>
        public static void SetFrameworkLabelAttributes(this TextView tv, string caption, FontProperty font, ColorProperty color)
        {
            tv.Text = caption;
            tv.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            tv.SetTextColor(color.Color());
        }

        public static void SetFrameworkLabelAttributes(this TextView label, StringProperty text, FontProperty description, ColorProperty color)
        {
            label.Text = text.Value;
            label.SetFont(description.Value.FontName, (float)description.Value.FontSize);
            label.SetTextColor(color.Color());
        }

        /// <summary>
        /// Same as the two-value label setter, plus a bold substring that is handed to the
        /// TextViewBase after the main text has been set; every bold overload keeps this order.
        /// </summary>
        public static void SetFrameworkLabelAttributes(this TextViewBase label, StringProperty text,  StringProperty boldText, FontProperty description, ColorProperty color)
        {
            label.Text = text.Value;
            label.SetBoldPartText(boldText.Value);
            label.SetFont(description.Value.FontName, (float)description.Value.FontSize);
            label.SetTextColor(color.Color());
        }

        /// <summary>
        /// The background comes from the one-colour GetButtonBackground: a flat fill with square
        /// corners and no border.
        /// </summary>
        public static void SetFrameworkLabelAttributes(this TextViewBase tv, StringProperty caption,  FontProperty font, ColorProperty foreColor, ColorProperty backColor)
        {
            tv.Text = caption.Value;
            tv.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            tv.SetTextColor(foreColor.Color());
            tv.Background = GetButtonBackground(backColor);
        }

        public static void SetFrameworkLabelAttributes(this TextView tv, string caption, FontProperty font, ColorProperty foreColor, ColorProperty backColor)
        {
            tv.Text = caption;
            tv.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            tv.SetTextColor(foreColor.Color());
            tv.Background = GetButtonBackground(backColor);
        }

        #endregion

        #region AutoCompleteWithIcon


        /// <summary>
        /// The icon bitmap goes to the inner icon view and the font to the wrapped EditText, while
        /// the hint and text colours are set through the AutoCompleteWithIcon itself.
        /// </summary>
        public static void SetFrameworkAutoCompleteWithIconAttributes(this AutoCompleteWithIcon ev, ImageProperty icon, StringProperty hintCaption,
            FontProperty font, ColorProperty hintColor, ColorProperty textColor) 
        {
            ev.Icon.SetImageBitmap(icon.Bitmap());
            ev.Hint = hintCaption.Value;
            ev.EditText.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            ev.SetHintColor(hintColor.Color());
            ev.SetTextColor(textColor.Color());
        }

        /// <summary>
        /// Same as above but leaves the icon alone, so the widget keeps whatever image it already
        /// shows.
        /// </summary>
        public static void SetFrameworkAutoCompleteWithIconAttributes(this AutoCompleteWithIcon ev,
            StringProperty hintCaption, FontProperty font, ColorProperty hintColor, ColorProperty textColor)
        {
            ev.Hint = hintCaption.Value;
            ev.EditText.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            ev.SetHintColor(hintColor.Color());
            ev.SetTextColor(textColor.Color());
        }

        #endregion

        #region EditWithIcon


        /// <summary>
        /// Uses the private EditWithIcon SetFont further down, which has no underline option.
        /// </summary>
        public static void SetFrameworkEditWithIconAttributes(this EditWithIcon eni, ImageProperty icon, StringProperty hint, FontProperty description, ColorProperty hintColor
            , ColorProperty textColor)
        {
            eni.Icon.SetImageBitmap(icon.Bitmap());
            eni.Hint = hint.Value;
            eni.SetFont(description.Value.FontName, (float)description.Value.FontSize);
            eni.SetHintColor(hintColor.Color());
            eni.SetTextColor(textColor.Color());
        }

        public static void SetFrameworkEditWithIconAttributes(this EditWithIcon ev, StringProperty hintCaption, FontProperty font, ColorProperty hintColor
            , ColorProperty textColor)
        {
            ev.Hint = hintCaption.Value;
            ev.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            ev.SetHintColor(hintColor.Color());
            ev.SetTextColor(textColor.Color());
        }

        /// <summary>
        /// Overload for a bare EditText: it resolves to the TextView SetFont, and the hint colour
        /// is set with the platform's SetHintTextColor rather than a widget helper.
        /// </summary>
        public static void SetFrameworkEditWithIconAttributes(this EditText eni, StringProperty hint, FontProperty description, ColorProperty hintColor
            , ColorProperty textColor)
        {
            eni.Hint = hint.Value;
            eni.SetFont(description.Value.FontName, (float)description.Value.FontSize);
            eni.SetHintTextColor(hintColor.Color());
            eni.SetTextColor(textColor.Color());
        }

        #endregion

        #region Button

        /// <summary>
        /// underlined is passed to SetFont, which can only add the underline flag; passing false
        /// never removes an underline already on the view.
        /// </summary>
        public static void SetFrameworkButtonAttributes(this TextViewBase button, StringProperty caption, StringProperty boldPartOfCaption, FontProperty font, 
            bool underlined, ColorProperty foreColor)
        {
            button.Text = caption.Value;
            button.SetBoldPartText(boldPartOfCaption.Value);
            button.SetFont(font.Value.FontName, (float)font.Value.FontSize, underlined);
            button.SetTextColor(foreColor.Color());
        }
        public static void SetFrameworkButtonAttributes(this TextViewBase button, StringProperty caption, FontProperty font,
            bool underlined, ColorProperty foreColor)
        {
            button.Text = caption.Value;
            button.SetFont(font.Value.FontName, (float)font.Value.FontSize, underlined);
            button.SetTextColor(foreColor.Color());
        }
        public static void SetFrameworkButtonAttributes(this TextViewBase button, StringProperty caption, FontProperty font, bool underlined, 
            ColorProperty foreColor, ColorProperty backColor)
        {
            button.Text = caption.Value;
            button.SetFont(font.Value.FontName, (float)font.Value.FontSize, underlined);
            button.SetTextColor(foreColor.Color());
            button.Background = GetButtonBackground(backColor);
        }

        /// <summary>
        /// backColor is passed as both gradient ends, so the result is a flat fill with rounded
        /// corners; the double factor is narrowed to float before it is scaled.
        /// </summary>
        public static void SetFrameworkButtonAttributes(this TextViewBase button, StringProperty caption, StringProperty boldPartOfCaption, FontProperty font, 
            ColorProperty foreColor, ColorProperty backColor, DoubleProperty cornerRadiusFactor)
        {
            button.Text = caption.Value;
            button.SetBoldPartText(boldPartOfCaption.Value);
            button.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            button.SetTextColor(foreColor.Color());
            button.Background = GetButtonBackground(backColor, backColor, (float)cornerRadiusFactor.Value);
        }
        /// <summary>
        /// Fills top to bottom from backColor1 to backColor2, with corners rounded by the scaled
        /// factor.
        /// </summary>
        public static void SetFrameworkButtonAttributes(this TextViewBase button, StringProperty caption, StringProperty boldPartOfCaption, FontProperty font, ColorProperty foreColor, 
            ColorProperty backColor1, ColorProperty backColor2, DoubleProperty cornerRadiusFactor)
        {
            button.Text = caption.Value;
            button.SetBoldPartText(boldPartOfCaption.Value);
            button.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            button.SetTextColor(foreColor.Color());
            button.Background = GetButtonBackground(backColor1, backColor2, (float) cornerRadiusFactor.Value);
        }

        public static void SetFrameworkButtonAttributes(this TextView button, StringProperty caption, FontProperty font, ColorProperty foreColor, ColorProperty backColor, DoubleProperty cornerRadiusFactor)
        {
            button.Text = caption.Value;
            button.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            button.SetTextColor(foreColor.Color());
            button.Background = GetButtonBackground(backColor, backColor, (float)cornerRadiusFactor.Value);
        }

        /// <summary>
        /// When isOutline is true, primaryGradientFromColor fills both ends and
        /// primaryGradientToColor becomes a 2 px border instead of the lower gradient colour.
        /// </summary>
        public static void SetFrameworkButtonAttributes(this TextView btn, StringProperty text, FontProperty bold, ColorProperty primaryForeColor, ColorProperty primaryGradientFromColor, ColorProperty primaryGradientToColor, DoubleProperty cornerRadiusFactor, bool isOutline = false)
        {
            btn.Text = text.Value;
            btn.SetFont(bold.Value.FontName, (float)bold.Value.FontSize);
            btn.SetTextColor(primaryForeColor.Color());
            btn.Background = GetButtonBackground(primaryGradientFromColor, primaryGradientToColor, (float)cornerRadiusFactor.Value, isOutline);
        }
        /// <summary>
        /// Leaves the text untouched and only restyles the font, text colour and background, for a
        /// view whose caption is set elsewhere.
        /// </summary>
        public static void SetFrameworkButtonAttributes(this TextView button, FontProperty font, ColorProperty foreColor, ColorProperty backColor1, ColorProperty backColor2, DoubleProperty cornerRadiusFactor)
        {
            button.SetFont(font.Value.FontName, (float)font.Value.FontSize);
            button.SetTextColor(foreColor.Color());
            button.Background = GetButtonBackground(backColor1, backColor2, (float)cornerRadiusFactor.Value);
        }
        #endregion

        #region SwitchCompat

        public static void SetFrameworkSelectedColor(this global::Android.Support.V7.Widget.SwitchCompat switchCompat, ColorProperty color)
        {
        }

        #endregion

        #region ImageView

        public static void SetFrameworkImage(this ImageView iv, ImageProperty image)
        {
            iv.SetImageBitmap(image.Bitmap());
        }

        /// <summary>
        /// The tint is baked into the bitmap that BitmapWithTint returns, not set as a tint on the
        /// view.
        /// </summary>
        public static void SetFrameworkImage(this ImageView image, ImageProperty path, ColorProperty tintColor)
        {
            image.SetImageBitmap(path.BitmapWithTint(tintColor.Color()));
        }

        #endregion

        #region LinearLayout

        /// <summary>
        /// The image is wrapped in a BitmapDrawable and set as the layout's background rather than
        /// as content.
        /// </summary>
        public static void SetFrameworkImage(this LinearLayout lv, ImageProperty image)
        {
            lv.Background = new BitmapDrawable(image.Bitmap());
        }

        #endregion

        #region RelativeLayout

        public static void SetFrameworkImage(this RelativeLayout rv, ImageProperty image)
        {
            rv.Background = new BitmapDrawable(image.Bitmap());
        }

        #endregion

        /// <summary>
        /// Builds a top-to-bottom two-colour GradientDrawable with rounded corners; for example, a
        /// factor of 0.08 gives an 8 px radius. When bordered, color1 fills both ends and color2 is
        /// drawn as a 2 px stroke; otherwise color1 runs into color2 and there is no stroke.
        /// </summary>
        public static GradientDrawable GetButtonBackground(ColorProperty color1, ColorProperty color2, float cornerRadiusFactor, bool bordered = false)
        {
            GradientDrawable _background;

            if (bordered)
            {
                // Both stops are color1, so the inside is one flat colour; color2 is used only for
                // the stroke.
                int[] colors = { (int)color1.Color(), (int)color1.Color() };
                _background = new GradientDrawable(GradientDrawable.Orientation.TopBottom, colors);
				_background.SetGradientCenter(0.9f, 0.0f);
				_background.SetStroke(2, color2.Color());
                _background.SetCornerRadius(cornerRadiusFactor * radiusFactorBase);
            }
            else
            {
                int[] colors = { (int)color1.Color(), (int)color2.Color() };
                _background = new GradientDrawable(GradientDrawable.Orientation.TopBottom, colors);
                _background.SetGradientCenter(0.9f, 0.0f);
                _background.SetCornerRadius(cornerRadiusFactor * radiusFactorBase);
            }

            return _background;

        }

        /// <summary>
        /// Extension form used by the label and button overloads that take one back colour: two
        /// equal stops give a flat fill with no corner radius and no stroke.
        /// </summary>
        public static GradientDrawable GetButtonBackground(this ColorProperty color1)
        {
            int[] colors = { (int)color1.Color(), (int)color1.Color() };
            
            GradientDrawable _background = new GradientDrawable(GradientDrawable.Orientation.TopBottom, colors);

            return _background;
        }

        /// <summary>
        /// Row background for alternating table entries: even picks the even colour pair, otherwise
        /// the odd pair is used, laid out left to right. No corner radius is set, so rows keep
        /// square corners.
        /// </summary>
        public static GradientDrawable GetTableEntryBackground(bool even, ColorProperty evenColor1, ColorProperty evenColor2
            , ColorProperty oddColor1, ColorProperty oddColor2)
        {
            int[] colors = new int[2];

            if (even)
            {
                colors[0] = (int)evenColor1.Color();
                colors[1] = (int)evenColor2.Color();       
            }
            else //odd
            {
                colors[0] = (int)oddColor1.Color();
                colors[1] = (int)oddColor2.Color();
            }

            GradientDrawable _background = new GradientDrawable(GradientDrawable.Orientation.LeftRight, colors);
            _background.SetGradientCenter(0.9f, 0.0f);

            return _background;
        }




        /// <summary>
        /// Turns a font name into the name of its ".ttf" asset file.
        /// </summary>
        /// <param name="fontName">Font name to adjust</param>
        /// <returns>Adjusted font name</returns>
        public static string AdjustFontName(string fontName)
        {
            // Only the exact name "OpenSans" gets the "-Regular" suffix: "OpenSans" →
            // "OpenSans-Regular.ttf", "Serif" → "Serif.ttf", and "Serif.ttf" comes back unchanged.
            // The test is Contains, so a name holding ".ttf" anywhere is returned as is.
            string adjustedFontName = fontName;

            if (adjustedFontName.Equals("OpenSans"))
            {
                return adjustedFontName + "-Regular.ttf";
            }

            if (!adjustedFontName.Contains(".ttf"))
            {
                return adjustedFontName + ".ttf";
            }

            return adjustedFontName;
        }

        /// <summary>
        /// Builds the asset path as "fonts/" plus the adjusted name, e.g. "OpenSans" →
        /// "fonts/OpenSans-Regular.ttf", then sets the size in sp so the text follows the user's
        /// system font scale.
        /// </summary>
        public static void SetFont(this TextView view, string fontName, float size, bool underlined = false)
        {
            view.SetTypeface("fonts/" + AdjustFontName(fontName));
            view.SetTextSize(global::Android.Util.ComplexUnitType.Sp, size);

            // The flag is only ever ORed in; no branch clears it.
            if (underlined)
            {
                view.PaintFlags |= global::Android.Graphics.PaintFlags.UnderlineText;
            }
        }

        /// <summary>
        /// Cache of loaded typefaces keyed by the full asset path. It is shared by the TextView and
        /// EditWithIcon paths, so each font file is read from assets once per process. Entries are
        /// never removed.
        /// </summary>
        private static Dictionary<string, Typeface> _typefaces = new Dictionary<string, Typeface>();

        private static void SetTypeface(this TextView view, string fontName)
        {
            // The first time a path is used, the typeface is created from the view's asset manager
            // and stored; later calls for any view reuse that instance.
            if (!_typefaces.ContainsKey(fontName))
            {
                _typefaces.Add(fontName, Typeface.CreateFromAsset(view.Context.Assets, fontName));
            }

            Typeface t = _typefaces[fontName];

            // A null cached entry leaves the view's current typeface unchanged.
            if (t != null)
            {
                view.SetTypeface(t, TypefaceStyle.Normal);
            }
        }

        /// <summary>
        /// Same path building and sp sizing as the TextView SetFont, but for EditWithIcon and
        /// without an underline option.
        /// </summary>
        private static void SetFont(this EditWithIcon view, string fontName, float size)
        {
            view.SetTypeface("fonts/" + AdjustFontName(fontName));
            view.SetTextSize(global::Android.Util.ComplexUnitType.Sp, size);
        }

        /// <summary>
        /// Shares _typefaces with the TextView version, so a font loaded for either kind of view is
        /// reused by the other.
        /// </summary>
        private static void SetTypeface(this EditWithIcon view, string fontName)
        {
            if (!_typefaces.ContainsKey(fontName))
            {
                _typefaces.Add(fontName, Typeface.CreateFromAsset(view.Context.Assets, fontName));
            }

            Typeface t = _typefaces[fontName];

            if (t != null)
            {
                view.SetTypeface(t, TypefaceStyle.Normal);
            }
        }

    }
}
