// Stand-in for Mono.Android's Android.Text, Android.Text.Style, Android.Text.Method and Android.Util types: text with spans
// (kept, not drawn), text change events, input types, attribute sets, display metrics and the framework's log.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Android.Graphics;
using Android.Runtime;

namespace Android.Text
{
    [Flags]
    public enum InputTypes
    {
        Null = 0,
        ClassText = 1,
        ClassNumber = 2,
        ClassPhone = 3,
        TextFlagCapCharacters = 0x1000,
        TextFlagCapWords = 0x2000,
        TextFlagCapSentences = 0x4000,
        TextVariationPassword = 0x80
    }

    [Flags]
    public enum SpanTypes
    {
        ExclusiveExclusive = 0x21,
        ExclusiveInclusive = 0x22
    }

    public enum FromHtmlOptions
    {
        ModeLegacy = 0
    }

    public interface ISpanned : Java.Lang.ICharSequence
    {
        IList<(Java.Lang.Object what, int start, int end)> Spans { get; }
    }

    public interface IEditable : ISpanned
    {
    }

    // Text with the spans set on it; its string is the text.
    public class SpannableString : Java.Lang.Object, ISpanned
    {
        readonly string text;

        public SpannableString(string text)
        {
            this.text = text ?? "";
        }

        public SpannableString(Java.Lang.ICharSequence text) : this(text?.ToString())
        {
        }

        public IList<(Java.Lang.Object what, int start, int end)> Spans { get; } = new List<(Java.Lang.Object, int, int)>();
        public int Length() => text.Length;
        public void SetSpan(Java.Lang.Object what, int start, int end, SpanTypes flags) => Spans.Add((what, start, end));
        public override string ToString() => text;
    }

    public class SpannableStringBuilder : SpannableString, IEditable
    {
        readonly System.Text.StringBuilder builder;

        public SpannableStringBuilder() : this("")
        {
        }

        public SpannableStringBuilder(string text) : base(text)
        {
            builder = new System.Text.StringBuilder(text ?? "");
        }

        public SpannableStringBuilder Append(string text)
        {
            builder.Append(text);
            return this;
        }

        public SpannableStringBuilder Append(Java.Lang.ICharSequence text)
        {
            var start = builder.Length;
            builder.Append(text?.ToString());
            if (text is ISpanned spanned)
            {
                foreach (var span in spanned.Spans)
                {
                    Spans.Add((span.what, span.start + start, span.end + start));
                }
            }
            return this;
        }

        public new int Length() => builder.Length;
        public override string ToString() => builder.ToString();
    }

    public static class Html
    {
        // The text of the HTML, tags taken out and entities decoded.
        public static ISpanned FromHtml(string source) => new SpannableString(System.Net.WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(source ?? "", @"<br\s*/?>|</p>", "\n", RegexOptions.IgnoreCase), "<[^>]*>", "")));
        public static ISpanned FromHtml(string source, FromHtmlOptions flags) => FromHtml(source);
    }

    public class TextChangedEventArgs : EventArgs
    {
        public TextChangedEventArgs(Java.Lang.ICharSequence text, int start, int beforeCount, int afterCount)
        {
            Text = text?.ToString() ?? "";
            Start = start;
            BeforeCount = beforeCount;
            AfterCount = afterCount;
        }

        public IEnumerable<char> Text { get; }
        public int Start { get; }
        public int BeforeCount { get; }
        public int AfterCount { get; }
    }

    public class AfterTextChangedEventArgs : EventArgs
    {
        public AfterTextChangedEventArgs(IEditable editable)
        {
            Editable = editable;
        }

        public IEditable Editable { get; }
    }

    public interface ITransformationMethod : IJavaObject
    {
    }

    public interface IMovementMethod : IJavaObject
    {
    }
}

namespace Android.Text.Method
{
    public class PasswordTransformationMethod : Java.Lang.Object, Android.Text.ITransformationMethod
    {
        public static PasswordTransformationMethod Instance { get; } = new PasswordTransformationMethod();
    }

    public class HideReturnsTransformationMethod : Java.Lang.Object, Android.Text.ITransformationMethod
    {
        public static HideReturnsTransformationMethod Instance { get; } = new HideReturnsTransformationMethod();
    }

    public class LinkMovementMethod : Java.Lang.Object, Android.Text.IMovementMethod
    {
        public static LinkMovementMethod Instance { get; } = new LinkMovementMethod();
    }
}

namespace Android.Text.Style
{
    public class CharacterStyle : Java.Lang.Object
    {
    }

    public class ForegroundColorSpan : CharacterStyle
    {
        public ForegroundColorSpan(Color color)
        {
            ForegroundColor = color;
        }

        public ForegroundColorSpan(int color) : this(new Color(color))
        {
        }

        public Color ForegroundColor { get; }
    }

    public class StyleSpan : CharacterStyle
    {
        public StyleSpan(TypefaceStyle style)
        {
            Style = style;
        }

        public TypefaceStyle Style { get; }
    }

    public class UnderlineSpan : CharacterStyle
    {
    }

    public class TypefaceSpan : CharacterStyle
    {
        public TypefaceSpan(string family)
        {
            Family = family;
        }

        public string Family { get; }
    }
}

namespace Android.Util
{
    public interface IAttributeSet : IJavaObject
    {
        int AttributeCount { get; }
        string GetAttributeName(int index);
        string GetAttributeValue(int index);
        string GetAttributeValue(string namespaceUri, string name);
    }

    public class DisplayMetrics : Java.Lang.Object
    {
        // A medium-density (160 dpi) screen of 1080 x 1920 pixels.
        public float Density { get; set; } = 1f;
        public float ScaledDensity { get; set; } = 1f;
        public int WidthPixels { get; set; } = 1080;
        public int HeightPixels { get; set; } = 1920;
    }

    public enum ComplexUnitType
    {
        Px = 0,
        Dip = 1,
        Sp = 2
    }

    public static class TypedValue
    {
        public static float ApplyDimension(ComplexUnitType unit, float value, DisplayMetrics metrics) =>
            unit == ComplexUnitType.Px ? value : unit == ComplexUnitType.Sp ? value * metrics.ScaledDensity : value * metrics.Density;
    }

    public static class Log
    {
        public static int Debug(string tag, string msg) => Write("D", tag, msg);
        public static int Info(string tag, string msg) => Write("I", tag, msg);
        public static int Error(string tag, string msg) => Write("E", tag, msg);

        // The device's log goes to standard error.
        static int Write(string level, string tag, string msg)
        {
            Console.Error.WriteLine(level + "/" + tag + ": " + msg);
            return msg?.Length ?? 0;
        }
    }

    [Flags]
    public enum Base64Flags
    {
        Default = 0,
        NoWrap = 2
    }

    public static class Base64
    {
        public static byte[] Decode(string str, Base64Flags flags) => Convert.FromBase64String(str);
    }

    public static class Patterns
    {
        public static Java.Util.Regex.Pattern EmailAddress { get; } = new Java.Util.Regex.Pattern(@"[a-zA-Z0-9\+\._\%\-\+]{1,256}\@[a-zA-Z0-9][a-zA-Z0-9\-]{0,64}(\.[a-zA-Z0-9][a-zA-Z0-9\-]{0,25})+");
    }
}

namespace Java.Util.Regex
{
    public class Pattern : Java.Lang.Object
    {
        readonly System.Text.RegularExpressions.Regex regex;

        internal Pattern(string pattern)
        {
            regex = new System.Text.RegularExpressions.Regex(pattern);
        }

        public Matcher Matcher(string input) => new Matcher(regex, input);
        public Matcher Matcher(Java.Lang.ICharSequence input) => new Matcher(regex, input?.ToString());
    }

    public class Matcher : Java.Lang.Object
    {
        readonly System.Text.RegularExpressions.Regex regex;
        readonly string input;

        internal Matcher(System.Text.RegularExpressions.Regex regex, string input)
        {
            this.regex = regex;
            this.input = input ?? "";
        }

        public bool Matches() => regex.Match(input) is var m && m.Success && m.Index == 0 && m.Length == input.Length;
    }
}
