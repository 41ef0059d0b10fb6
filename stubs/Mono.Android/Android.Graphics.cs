// Stand-in for Mono.Android's Android.Graphics and Android.Graphics.Drawables types: colours, bitmaps (pixel data kept,
// nothing drawn), typefaces and drawables that keep what is set on them.
using System;
using Android.Content.Res;
using Android.Views;

namespace Android.Graphics
{
    public struct Color
    {
        public Color(int argb)
        {
            value = argb;
        }

        public Color(int r, int g, int b, int a)
        {
            value = ((a & 0xff) << 24) | ((r & 0xff) << 16) | ((g & 0xff) << 8) | (b & 0xff);
        }

        public Color(byte r, byte g, byte b, byte a) : this((int)r, g, b, a)
        {
        }

        readonly int value;

        public byte A => (byte)(value >> 24);
        public byte R => (byte)(value >> 16);
        public byte G => (byte)(value >> 8);
        public byte B => (byte)value;

        public int ToArgb() => value;
        public static implicit operator int(Color color) => color.value;

        public static Color Transparent => new Color(0);
        public static Color White => new Color(unchecked((int)0xffffffff));
        public static Color Black => new Color(unchecked((int)0xff000000));
        public static Color Blue => new Color(unchecked((int)0xff0000ff));
        public static Color Red => new Color(unchecked((int)0xffff0000));
        public static Color Gray => new Color(unchecked((int)0xff888888));
        public static Color DarkGray => new Color(unchecked((int)0xff444444));
        public override string ToString() => "#" + value.ToString("x8");
    }

    public static class PorterDuff
    {
        public enum Mode
        {
            Clear = 0,
            SrcIn = 5,
            SrcAtop = 9
        }
    }

    public class ColorFilter : Java.Lang.Object
    {
    }

    public class PorterDuffColorFilter : ColorFilter
    {
        public PorterDuffColorFilter(Color color, PorterDuff.Mode mode)
        {
            Color = color;
        }

        public Color Color { get; }
    }

    public class Rect : Java.Lang.Object
    {
        public Rect()
        {
        }

        public Rect(int left, int top, int right, int bottom)
        {
            Set(left, top, right, bottom);
        }

        public int Left { get; set; }
        public int Top { get; set; }
        public int Right { get; set; }
        public int Bottom { get; set; }

        public void Set(int left, int top, int right, int bottom)
        {
            Left = left;
            Top = top;
            Right = right;
            Bottom = bottom;
        }

        public int Width() => Right - Left;
        public int Height() => Bottom - Top;
    }

    // A bitmap keeps its size and the encoded bytes it was decoded from.
    public class Bitmap : Java.Lang.Object
    {
        Bitmap(int width, int height, byte[] data)
        {
            Width = width;
            Height = height;
            Data = data;
        }

        public int Width { get; }
        public int Height { get; }
        internal byte[] Data { get; }

        public static Bitmap CreateBitmap(int width, int height, Config config) => new Bitmap(width, height, null);
        public static Bitmap CreateBitmap(Bitmap source, int x, int y, int width, int height) => new Bitmap(width, height, source.Data);
        public static Bitmap CreateBitmap(Bitmap source, int x, int y, int width, int height, Matrix m, bool filter) => new Bitmap(width, height, source.Data);
        public static Bitmap CreateScaledBitmap(Bitmap src, int dstWidth, int dstHeight, bool filter) => new Bitmap(dstWidth, dstHeight, src.Data);

        public sealed class Config : Java.Lang.Object
        {
            public static Config Argb8888 { get; } = new Config();
        }

        internal static Bitmap Decode(byte[] data) => new Bitmap(ImageSize(data).width, ImageSize(data).height, data);

        // The size written in a PNG, GIF or JPEG header; 1 x 1 when it can't be read.
        static (int width, int height) ImageSize(byte[] d)
        {
            if (d.Length > 24 && d[0] == 0x89 && d[1] == 'P')
            {
                return ((d[16] << 24) | (d[17] << 16) | (d[18] << 8) | d[19], (d[20] << 24) | (d[21] << 16) | (d[22] << 8) | d[23]);
            }
            if (d.Length > 10 && d[0] == 'G' && d[1] == 'I')
            {
                return (d[6] | (d[7] << 8), d[8] | (d[9] << 8));
            }
            for (int i = 2; d.Length > 3 && d[0] == 0xff && d[1] == 0xd8 && i + 9 < d.Length;)
            {
                if (d[i] != 0xff)
                {
                    break;
                }
                var marker = d[i + 1];
                var length = (d[i + 2] << 8) | d[i + 3];
                if (marker >= 0xc0 && marker <= 0xc3)
                {
                    return ((d[i + 7] << 8) | d[i + 8], (d[i + 5] << 8) | d[i + 6]);
                }
                i += 2 + length;
            }
            return (1, 1);
        }
    }

    public static class BitmapFactory
    {
        public static Bitmap DecodeByteArray(byte[] data, int offset, int length)
        {
            var bytes = new byte[length];
            Array.Copy(data, offset, bytes, 0, length);
            return length == 0 ? null : Bitmap.Decode(bytes);
        }
    }

    public class Matrix : Java.Lang.Object
    {
    }

    public class Canvas : Java.Lang.Object
    {
        public Canvas()
        {
        }

        public Canvas(Bitmap bitmap)
        {
        }

        public void DrawBitmap(Bitmap bitmap, float left, float top, Paint paint)
        {
        }
    }

    public class Paint : Java.Lang.Object
    {
        public Paint()
        {
        }

        public Paint(PaintFlags flags)
        {
        }

        public Color Color { get; set; }
        public ColorFilter ColorFilter { get; set; }
        public float TextSize { get; set; }
        public Typeface Typeface { get; set; }
        public void SetColorFilter(ColorFilter filter) => ColorFilter = filter;
        public Typeface SetTypeface(Typeface typeface) => Typeface = typeface;
    }

    [Flags]
    public enum PaintFlags
    {
        UnderlineText = 8
    }

    public enum TypefaceStyle
    {
        Normal = 0,
        Bold = 1
    }

    // A typeface is its family (or font file) name and style; the stand-in draws no text.
    public class Typeface : Java.Lang.Object
    {
        Typeface(string family, TypefaceStyle style)
        {
            Family = family;
            Style = style;
        }

        public string Family { get; }
        public TypefaceStyle Style { get; }

        public static Typeface Default { get; } = new Typeface("sans-serif", TypefaceStyle.Normal);
        public static Typeface Create(string familyName, TypefaceStyle style) => new Typeface(familyName, style);
        public static Typeface Create(Typeface family, TypefaceStyle style) => new Typeface(family?.Family ?? "sans-serif", style);
        public static Typeface CreateFromAsset(AssetManager mgr, string path) => new Typeface(path, TypefaceStyle.Normal);
    }
}

namespace Android.Graphics.Drawables
{
    public class Drawable : Java.Lang.Object
    {
        public Rect Bounds { get; private set; }
        public ColorFilter ColorFilter { get; private set; }
        public int Alpha { get; set; } = 255;
        public void SetAlpha(int alpha) => Alpha = alpha;
        public virtual int IntrinsicWidth => -1;
        public virtual int IntrinsicHeight => -1;

        public void SetBounds(int left, int top, int right, int bottom) => Bounds = new Rect(left, top, right, bottom);
        public void SetColorFilter(ColorFilter colorFilter) => ColorFilter = colorFilter;
        public void SetColorFilter(Color color, PorterDuff.Mode mode) => ColorFilter = new PorterDuffColorFilter(color, mode);
    }

    public class ColorDrawable : Drawable
    {
        public ColorDrawable(Color color)
        {
            Color = color;
        }

        public Color Color { get; set; }
    }

    public class BitmapDrawable : Drawable
    {
        public BitmapDrawable(Resources res, Bitmap bitmap)
        {
            Bitmap = bitmap;
        }

        public BitmapDrawable(Bitmap bitmap) : this(null, bitmap)
        {
        }

        public Bitmap Bitmap { get; }
        public override int IntrinsicWidth => Bitmap?.Width ?? -1;
        public override int IntrinsicHeight => Bitmap?.Height ?? -1;
    }

    public class GradientDrawable : Drawable
    {
        public GradientDrawable()
        {
        }

        public GradientDrawable(Orientation orientation, int[] colors)
        {
            GradientOrientation = orientation;
            Colors = colors;
        }

        public Orientation GradientOrientation { get; set; }
        public int[] Colors { get; private set; }
        public float CornerRadius { get; private set; }
        public Color StrokeColor { get; private set; }
        public int StrokeWidth { get; private set; }

        public void SetColor(int argb) => Colors = new[] { argb };
        public float GradientCenterX { get; private set; } = 0.5f;
        public float GradientCenterY { get; private set; } = 0.5f;

        public void SetGradientCenter(float x, float y)
        {
            GradientCenterX = x;
            GradientCenterY = y;
        }

        public void SetCornerRadius(float radius) => CornerRadius = radius;

        public void SetStroke(int width, Color color)
        {
            StrokeWidth = width;
            StrokeColor = color;
        }

        public enum Orientation
        {
            TopBottom,
            TrBl,
            RightLeft,
            BrTl,
            BottomTop,
            BlTr,
            LeftRight,
            TlBr
        }
    }

    public class ScaleDrawable : Drawable
    {
        public ScaleDrawable(Drawable drawable, GravityFlags gravity, float scaleWidth, float scaleHeight)
        {
            Drawable = drawable;
        }

        public Drawable Drawable { get; }
    }
}

namespace Android.Content.Res
{
    public class ColorStateList : Java.Lang.Object
    {
        public ColorStateList(int[][] states, int[] colors)
        {
            DefaultColor = new Android.Graphics.Color(colors.Length > 0 ? colors[colors.Length - 1] : 0);
        }

        public Android.Graphics.Color DefaultColor { get; private set; }
    }
}

namespace Android.Animation
{
    public class StateListAnimator : Java.Lang.Object
    {
    }
}
