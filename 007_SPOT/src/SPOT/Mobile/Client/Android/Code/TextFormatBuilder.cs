/*
 * A fluent builder over one SpannableString. Each Set method adds a span and returns the builder
 * so calls chain. Build returns that same SpannableString, not a copy. The plain string is kept in
 * _value to locate substrings.
 */
using System;
using Android.Content.Res;
using Android.Graphics;
using Android.Text;
using Android.Text.Style;
using SPOT.Mobile.Client.Android.UI.Widget;

namespace SPOT.Mobile.Client.Android.Code
{
    public class TextFormatBuilder
    {
        private SpannableString _content;
        private string _value;
        public TextFormatBuilder(string value)
        {
            _content = new SpannableString(value);
            _value = value;
        }

        public TextFormatBuilder SetUnderline()
        {
            // The span covers the whole text; with ExclusiveInclusive, text appended at the end
            // also gets underlined.
            _content.SetSpan(new UnderlineSpan(), 0, _content.Length(), SpanTypes.ExclusiveInclusive);
            return this;
        }

        public TextFormatBuilder SetStringWithBoldPart(string boldPart, AssetManager assetManager, string fontBold = null)
        {
            // Only the first ordinal match is formatted. For "Tap Help now" and "Help", start is 4
            // and end is 8. A missing part gives start -1 and is skipped, and an empty part gives
            // start 0, end 0 and is also skipped.
            var startIndex = _value.IndexOf(boldPart, StringComparison.Ordinal);
            var endIndex = startIndex + boldPart.Length;

            if (startIndex >= 0 && endIndex > 0)
            {
                // A blank fontBold uses the default bold typeface; otherwise the named font is
                // loaded through the asset manager.
                var boldfont = string.IsNullOrWhiteSpace(fontBold) ? TypefaceStyleHelper.GetTypefaceBold(assetManager) : TypefaceStyleHelper.GetTypeface(assetManager, fontBold);
                _content.SetSpan(new UI.Widget.TypefaceSpan.TypefaceSpanCustomFont("", boldfont), startIndex, endIndex, SpanTypes.ExclusiveInclusive);
            }

            return this;
        }

        public TextFormatBuilder SetStringOtherColor(string value, Color color, AssetManager assetManager)
        {
            // Matches the same way as the bold method: only the first occurrence is coloured, and
            // empty or missing values are skipped.
            var startIndex = _value.IndexOf(value, StringComparison.Ordinal);
            var endIndex = startIndex + value.Length;

            if (startIndex >= 0 && endIndex > 0)
            {
                _content.SetSpan(new ForegroundColorSpan(color), startIndex, endIndex, SpanTypes.ExclusiveInclusive);
            }

            return this;
        }

        public ISpanned Build()
        {
            return _content;
        }
    }
}
