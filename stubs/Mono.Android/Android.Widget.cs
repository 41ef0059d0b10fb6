// Stand-in for Mono.Android's Android.Widget types: widgets that keep their state (text, hint, checked, selection, images)
// and raise their events; adapter views that ask their adapters for their rows as Android would; toasts. No drawing.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Android.Content;
using Android.Graphics;
using Android.Graphics.Drawables;
using Android.OS;
using Android.Runtime;
using Android.Text;
using Android.Util;
using Android.Views;
using Android.Views.InputMethods;
using AndroidDevice;

namespace Android.Widget
{
    public enum Orientation
    {
        Horizontal = 0,
        Vertical = 1
    }

    public class FrameLayout : ViewGroup
    {
        public FrameLayout(Context context) : base(context)
        {
        }

        public FrameLayout(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public FrameLayout(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
        }

        protected FrameLayout(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public new class LayoutParams : MarginLayoutParams
        {
            public LayoutParams(int width, int height) : base(width, height)
            {
            }

            public LayoutParams(int width, int height, GravityFlags gravity) : base(width, height)
            {
                Gravity = gravity;
            }

            public GravityFlags Gravity { get; set; }
        }
    }

    public class LinearLayout : ViewGroup
    {
        public LinearLayout(Context context) : base(context)
        {
        }

        public LinearLayout(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public LinearLayout(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
        }

        public LinearLayout(Context context, IAttributeSet attrs, int defStyleAttr, int defStyleRes) : base(context, attrs, defStyleAttr)
        {
        }

        protected LinearLayout(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public Orientation Orientation { get; set; }
        public void SetGravity(GravityFlags gravity)
        {
        }

        public new class LayoutParams : MarginLayoutParams
        {
            public LayoutParams(int width, int height) : base(width, height)
            {
            }

            public LayoutParams(int width, int height, float weight) : base(width, height)
            {
                Weight = weight;
            }

            public LayoutParams(ViewGroup.LayoutParams source) : base(source)
            {
            }

            public float Weight { get; set; }
            public GravityFlags Gravity { get; set; }
        }
    }

    public class RelativeLayout : ViewGroup
    {
        public RelativeLayout(Context context) : base(context)
        {
        }

        public RelativeLayout(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public RelativeLayout(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
        }

        protected RelativeLayout(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public new class LayoutParams : MarginLayoutParams
        {
            public LayoutParams(int width, int height) : base(width, height)
            {
            }

            public LayoutParams(ViewGroup.LayoutParams source) : base(source)
            {
            }
        }
    }

    public class ScrollView : FrameLayout
    {
        public ScrollView(Context context) : base(context)
        {
        }

        public ScrollView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }
    }

    public class TextView : View
    {
        readonly Drawable[] compoundDrawables = new Drawable[4];
        string text = "";
        Java.Lang.ICharSequence formatted;

        public TextView(Context context) : this(context, null)
        {
        }

        public TextView(Context context, IAttributeSet attrs) : this(context, attrs, 0)
        {
        }

        public TextView(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
            if (attrs is LayoutAttributes layout)
            {
                text = layout.Text ?? "";
                Hint = layout.Hint;
            }
        }

        protected TextView(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        // Setting the text tells the watchers, as typing does.
        public virtual string Text
        {
            get => text;
            set
            {
                var old = text;
                var now = value ?? "";
                var before = new TextChangedEventArgs(new Java.Lang.String(old), 0, old.Length, now.Length);
                BeforeTextChanged?.Invoke(this, before);
                text = now;
                formatted = null;
                var args = new TextChangedEventArgs(new Java.Lang.String(now), 0, old.Length, now.Length);
                TextChanged?.Invoke(this, args);
                var editable = new SpannableStringBuilder(now);
                AfterTextChanged?.Invoke(this, new AfterTextChangedEventArgs(editable));
            }
        }

        // As on Android, text set with its spans is the view's text.
        public Java.Lang.ICharSequence TextFormatted
        {
            get => formatted;
            set
            {
                Text = value?.ToString();
                formatted = value;
            }
        }

        public string Hint { get; set; }
        public Color CurrentTextColor { get; private set; }
        public Color CurrentHintTextColor { get; private set; }
        public Typeface Typeface { get; set; }
        public float TextSize { get; set; } = 14;
        public GravityFlags Gravity { get; set; }
        public InputTypes InputType { get; set; }
        public ImeAction ImeOptions { get; set; }
        public IEditable EditableText => new SpannableStringBuilder(Text);
        public int Length() => Text.Length;
        public ITransformationMethod TransformationMethod { get; set; }
        public IMovementMethod MovementMethod { get; set; }
        public bool IsAllCaps { get; private set; }
        public PaintFlags PaintFlags { get; set; }
        public int SelectionStart { get; private set; }

        public event EventHandler<TextChangedEventArgs> TextChanged;
        public event EventHandler<TextChangedEventArgs> BeforeTextChanged;
        public event EventHandler<AfterTextChangedEventArgs> AfterTextChanged;
        public event EventHandler<EditorActionEventArgs> EditorAction;

        public void SetText(string value, BufferType type) => Text = value;

        public void SetText(Java.Lang.ICharSequence value, BufferType type) => TextFormatted = value;

        public void SetText(int resid) => Text = Context.GetString(resid);
        public void Append(string value) => Text += value;
        public void SetTextColor(Color color) => CurrentTextColor = color;
        public void SetTextColor(Android.Content.Res.ColorStateList colors) => CurrentTextColor = colors.DefaultColor;
        public void SetHintTextColor(Color color) => CurrentHintTextColor = color;
        public void SetTextSize(ComplexUnitType unit, float size) => TextSize = size;
        public void SetTypeface(Typeface tf) => Typeface = tf;
        public void SetTypeface(Typeface tf, TypefaceStyle style) => Typeface = tf;
        public void SetAllCaps(bool allCaps) => IsAllCaps = allCaps;
        public void SetMaxEms(int maxEms)
        {
        }

        public void SetCompoundDrawables(Drawable left, Drawable top, Drawable right, Drawable bottom)
        {
            compoundDrawables[0] = left;
            compoundDrawables[1] = top;
            compoundDrawables[2] = right;
            compoundDrawables[3] = bottom;
        }

        public Drawable[] GetCompoundDrawables() => (Drawable[])compoundDrawables.Clone();

        // The keyboard's action key (Done, Next, Go...): what the person's "done" command presses.
        public bool OnEditorAction(ImeAction action)
        {
            var args = new EditorActionEventArgs(false, action, null);
            EditorAction?.Invoke(this, args);
            return args.Handled;
        }

        public void SetSelection(int index) => SelectionStart = index;

        public sealed class BufferType : Java.Lang.Enum
        {
            BufferType(string name) : base(name)
            {
            }

            public static BufferType Normal { get; } = new BufferType("NORMAL");
            public static BufferType Spannable { get; } = new BufferType("SPANNABLE");
            public static BufferType Editable { get; } = new BufferType("EDITABLE");
        }

        public class EditorActionEventArgs : EventArgs
        {
            public EditorActionEventArgs(bool handled, ImeAction actionId, KeyEvent e)
            {
                Handled = handled;
                ActionId = actionId;
                Event = e;
            }

            public bool Handled { get; set; }
            public ImeAction ActionId { get; }
            public KeyEvent Event { get; }
        }
    }

    public class EditText : TextView
    {
        public EditText(Context context) : base(context)
        {
            Focusable = true;
        }

        public EditText(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Focusable = true;
        }

        public EditText(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
            Focusable = true;
        }

        protected EditText(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public IEditable Editable => EditableText;
    }

    public class Button : TextView
    {
        public Button(Context context) : base(context)
        {
            Clickable = true;
        }

        public Button(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Clickable = true;
        }

        public Button(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
            Clickable = true;
        }

        protected Button(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }
    }

    public abstract class CompoundButton : Button, ICheckable
    {
        bool isChecked;

        protected CompoundButton(Context context) : this(context, null)
        {
        }

        protected CompoundButton(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            if (attrs is LayoutAttributes layout)
            {
                isChecked = layout.Checked;
            }
        }

        protected CompoundButton(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public event EventHandler<CheckedChangeEventArgs> CheckedChange;

        public bool Checked
        {
            get => isChecked;
            set
            {
                if (isChecked != value)
                {
                    isChecked = value;
                    CheckedChange?.Invoke(this, new CheckedChangeEventArgs(this, value));
                }
            }
        }

        public void Toggle() => Checked = !Checked;

        // A tap toggles the button, then clicks.
        public override bool PerformClick()
        {
            if (!Enabled)
            {
                return false;
            }
            Toggle();
            base.PerformClick();
            return true;
        }

        public class CheckedChangeEventArgs : EventArgs
        {
            public CheckedChangeEventArgs(CompoundButton buttonView, bool isChecked)
            {
                ButtonView = buttonView;
                IsChecked = isChecked;
            }

            public CompoundButton ButtonView { get; }
            public bool IsChecked { get; }
        }
    }

    public interface ICheckable : IJavaObject
    {
        bool Checked { get; set; }
        void Toggle();
    }

    public class CheckBox : CompoundButton
    {
        public CheckBox(Context context) : base(context)
        {
        }

        public CheckBox(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }
    }

    public class Switch : CompoundButton
    {
        public Switch(Context context) : base(context)
        {
        }

        public Switch(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }
    }

    public class ImageView : View
    {
        public ImageView(Context context) : base(context)
        {
        }

        public ImageView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public ImageView(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
        }

        protected ImageView(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        // The picture last set: a bitmap.
        public Drawable Drawable { get; private set; }
        public Bitmap Bitmap => (Drawable as BitmapDrawable)?.Bitmap;
        public ColorFilter ColorFilter { get; private set; }
        ScaleType scaleType = ScaleType.FitCenter;

        public virtual void SetImageBitmap(Bitmap bm) => Drawable = bm == null ? null : new BitmapDrawable(Resources, bm);
        public void SetColorFilter(Color color, PorterDuff.Mode mode) => ColorFilter = new PorterDuffColorFilter(color, mode);
        public void SetColorFilter(Color color) => ColorFilter = new PorterDuffColorFilter(color, PorterDuff.Mode.SrcAtop);
        public void SetColorFilter(ColorFilter filter) => ColorFilter = filter;
        public void SetScaleType(ScaleType scaleType) => this.scaleType = scaleType;

        public sealed class ScaleType : Java.Lang.Enum
        {
            ScaleType(string name) : base(name)
            {
            }

            public static ScaleType Matrix { get; } = new ScaleType("MATRIX");
            public static ScaleType FitXy { get; } = new ScaleType("FIT_XY");
            public static ScaleType FitCenter { get; } = new ScaleType("FIT_CENTER");
            public static ScaleType Center { get; } = new ScaleType("CENTER");
        }
    }

    public class ImageButton : ImageView
    {
        public ImageButton(Context context) : base(context)
        {
            Clickable = true;
        }

        public ImageButton(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Clickable = true;
        }
    }

    public class ProgressBar : View
    {
        public ProgressBar(Context context) : base(context)
        {
        }

        public ProgressBar(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public ProgressBar(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
        }

        public int Progress { get; set; }
        public int Max { get; set; } = 100;
        public bool Indeterminate { get; set; }
    }

    // Stars the person sets (0 to NumStars).
    public class RatingBar : ProgressBar
    {
        public RatingBar(Context context) : base(context)
        {
        }

        public RatingBar(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        float rating;

        public int NumStars { get; set; } = 5;

        public float Rating
        {
            get => rating;
            set => rating = Math.Max(0, Math.Min(NumStars, value));
        }
    }

    public class Toast : Java.Lang.Object
    {
        Toast(Context context, string text, ToastLength duration)
        {
            Text = text;
            Duration = duration;
        }

        public string Text { get; private set; }
        public ToastLength Duration { get; set; }
        public View View { get; set; }

        public static Toast MakeText(Context context, string text, ToastLength duration) => new Toast(context, text, duration);
        public static Toast MakeText(Context context, Java.Lang.ICharSequence text, ToastLength duration) => new Toast(context, text?.ToString(), duration);
        public static Toast MakeText(Context context, int resId, ToastLength duration) => new Toast(context, context.GetString(resId), duration);

        public void SetText(string text) => Text = text;
        public void SetGravity(GravityFlags gravity, int xOffset, int yOffset)
        {
        }

        public void Show() => Device.System.ShowToast(Text);
        public void Cancel()
        {
        }
    }

    public enum ToastLength
    {
        Short = 0,
        Long = 1
    }

    // ---- adapters and the views that show them ----------------------------------------------------------------

    public interface IAdapter : IJavaObject
    {
        int Count { get; }
        Java.Lang.Object GetItem(int position);
        long GetItemId(int position);
        View GetView(int position, View convertView, ViewGroup parent);
        void RegisterDataSetObserver(Android.Database.DataSetObserver observer);
        void UnregisterDataSetObserver(Android.Database.DataSetObserver observer);
    }

    public interface IListAdapter : IAdapter
    {
    }

    public interface ISpinnerAdapter : IAdapter
    {
        View GetDropDownView(int position, View convertView, ViewGroup parent);
    }

    public interface IFilterable : IJavaObject
    {
        Filter Filter { get; }
    }

    public abstract class BaseAdapter : Java.Lang.Object, IListAdapter, ISpinnerAdapter
    {
        readonly List<Android.Database.DataSetObserver> observers = new List<Android.Database.DataSetObserver>();

        protected BaseAdapter()
        {
        }

        protected BaseAdapter(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public abstract int Count { get; }
        public abstract Java.Lang.Object GetItem(int position);
        public abstract long GetItemId(int position);
        public abstract View GetView(int position, View convertView, ViewGroup parent);
        public virtual View GetDropDownView(int position, View convertView, ViewGroup parent) => GetView(position, convertView, parent);
        public virtual int ViewTypeCount => 1;
        public virtual int GetItemViewType(int position) => 0;
        public virtual bool HasStableIds => false;
        public virtual bool IsEmpty => Count == 0;

        public void RegisterDataSetObserver(Android.Database.DataSetObserver observer) => observers.Add(observer);
        public void UnregisterDataSetObserver(Android.Database.DataSetObserver observer) => observers.Remove(observer);

        public virtual void NotifyDataSetChanged()
        {
            foreach (var observer in observers.ToList())
            {
                observer.OnChanged();
            }
        }
    }

    public abstract class BaseAdapter<T> : BaseAdapter
    {
        protected BaseAdapter()
        {
        }

        protected BaseAdapter(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public abstract T this[int position] { get; }

        public override Java.Lang.Object GetItem(int position) => this[position] as Java.Lang.Object ?? (this[position] is string s ? new Java.Lang.String(s) : null);
    }

    // A list adapter over items: each row a TextView made from the given layout (or the framework's simple row).
    public class ArrayAdapter : BaseAdapter, IFilterable
    {
        readonly int resource;
        readonly int textViewResourceId;
        readonly List<object> original;
        List<object> shown;

        public ArrayAdapter(Context context, int resource) : this(context, resource, 0, new List<object>())
        {
        }

        protected ArrayAdapter(IntPtr handle, JniHandleOwnership transfer) : this(null, 0, 0, new List<object>())
        {
        }

        public ArrayAdapter(Context context, int resource, IList objects) : this(context, resource, 0, objects.Cast<object>().ToList())
        {
        }

        public ArrayAdapter(Context context, int resource, int textViewResourceId, IList objects) : this(context, resource, textViewResourceId, objects.Cast<object>().ToList())
        {
        }

        ArrayAdapter(Context context, int resource, int textViewResourceId, List<object> objects)
        {
            Context = context;
            this.resource = resource;
            this.textViewResourceId = textViewResourceId;
            original = objects;
            shown = objects;
            Filter = new ArrayFilter(this);
        }

        public Context Context { get; }
        public Filter Filter { get; }
        public override int Count => shown.Count;
        public override Java.Lang.Object GetItem(int position) => shown[position] as Java.Lang.Object ?? new Java.Lang.String(shown[position]?.ToString());
        public override long GetItemId(int position) => position;
        internal object ItemAt(int position) => shown[position];

        public void Add(object item)
        {
            original.Add(item);
            NotifyDataSetChanged();
        }

        public void Clear()
        {
            original.Clear();
            shown = original;
            NotifyDataSetChanged();
        }

        public override View GetView(int position, View convertView, ViewGroup parent) => Row(position, convertView, parent, resource);

        View Row(int position, View convertView, ViewGroup parent, int layout)
        {
            var view = convertView ?? (layout >> 24 == 0x01 ? new TextView(Context) : LayoutInflater.From(Context).Inflate(layout, parent, false));
            var text = textViewResourceId == 0 ? view as TextView : view.FindViewById<TextView>(textViewResourceId);
            if (text != null)
            {
                text.Text = shown[position]?.ToString();
            }
            return view;
        }

        sealed class ArrayFilter : Filter
        {
            readonly ArrayAdapter adapter;

            public ArrayFilter(ArrayAdapter adapter)
            {
                this.adapter = adapter;
            }

            protected override FilterResults PerformFiltering(Java.Lang.ICharSequence constraint)
            {
                var prefix = constraint?.ToString() ?? "";
                var matches = adapter.original.Where(o => (o?.ToString() ?? "").StartsWith(prefix, StringComparison.OrdinalIgnoreCase)).ToList();
                return new FilterResults { Values = new JavaList(matches), Count = matches.Count };
            }

            protected override void PublishResults(Java.Lang.ICharSequence constraint, FilterResults results)
            {
                adapter.shown = ((JavaList)results.Values).Cast<object>().ToList();
                adapter.NotifyDataSetChanged();
            }
        }
    }

    public class ArrayAdapter<T> : ArrayAdapter
    {
        public ArrayAdapter(Context context, int resource) : base(context, resource)
        {
        }

        public ArrayAdapter(Context context, int resource, IList<T> objects) : base(context, resource, objects.ToList())
        {
        }

        public ArrayAdapter(Context context, int resource, T[] objects) : base(context, resource, objects.ToList())
        {
        }

        public ArrayAdapter(Context context, int resource, int textViewResourceId, IList<T> objects) : base(context, resource, textViewResourceId, objects.ToList())
        {
        }

        protected ArrayAdapter(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public T this[int position] => (T)ItemAt(position);
        public new T GetItem(int position) => (T)ItemAt(position);
    }

    // Filtering as Android does it: PerformFiltering off the UI thread, PublishResults back on it.
    public abstract class Filter : Java.Lang.Object
    {
        protected Filter()
        {
        }

        protected Filter(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        protected abstract FilterResults PerformFiltering(Java.Lang.ICharSequence constraint);
        protected abstract void PublishResults(Java.Lang.ICharSequence constraint, FilterResults results);

        public virtual Java.Lang.ICharSequence ConvertResultToStringFormatted(Java.Lang.Object resultValue) => resultValue == null ? new Java.Lang.String("") : new Java.Lang.String(resultValue.ToString());

        public void InvokeFilter(string constraint) => InvokeFilter(constraint == null ? null : new Java.Lang.String(constraint));

        public void InvokeFilter(Java.Lang.ICharSequence constraint, Action<int> done = null)
        {
            var looper = Looper.MainLooper;
            var context = looper.Context;
            context.OperationStarted();
            System.Threading.Tasks.Task.Run(() => PerformFiltering(constraint)).ContinueWith(t => looper.Post(() =>
            {
                try
                {
                    if (t.Status == System.Threading.Tasks.TaskStatus.RanToCompletion)
                    {
                        PublishResults(constraint, t.Result);
                        done?.Invoke(t.Result?.Count ?? 0);
                    }
                }
                finally
                {
                    context.OperationCompleted();
                }
            }));
        }

        public class FilterResults : Java.Lang.Object
        {
            public Java.Lang.Object Values { get; set; }
            public int Count { get; set; }
        }
    }

    public abstract class AdapterView : ViewGroup
    {
        protected AdapterView(Context context) : base(context)
        {
        }

        protected AdapterView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        protected AdapterView(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
        }

        public event EventHandler<ItemClickEventArgs> ItemClick;
        public event EventHandler<ItemSelectedEventArgs> ItemSelected;
        public event EventHandler<NothingSelectedEventArgs> NothingSelected;

        public int SelectedItemPosition { get; private set; } = -1;

        internal abstract IAdapter RawAdapter { get; }
        public Java.Lang.Object SelectedItem => SelectedItemPosition >= 0 && SelectedItemPosition < (RawAdapter?.Count ?? 0) ? RawAdapter.GetItem(SelectedItemPosition) : null;
        public long GetItemIdAtPosition(int position) => RawAdapter?.GetItemId(position) ?? -1;
        public int Count => RawAdapter?.Count ?? 0;

        public virtual void SetSelection(int position)
        {
            SelectedItemPosition = position;
            if (position >= 0 && position < Count)
            {
                ItemSelected?.Invoke(this, new ItemSelectedEventArgs(this, RowView(position), position, GetItemIdAtPosition(position)));
            }
            else
            {
                NothingSelected?.Invoke(this, new NothingSelectedEventArgs(this));
            }
        }

        // A tap on a row.
        public bool PerformItemClick(View view, int position, long id)
        {
            if (ItemClick == null)
            {
                return false;
            }
            ItemClick?.Invoke(this, new ItemClickEventArgs(this, view, position, id));
            return true;
        }

        public bool PerformItemClick(int position) => PerformItemClick(RowView(position), position, GetItemIdAtPosition(position));

        // The row views, asked of the adapter as Android asks when it lays the list out; the rows are the list's children.
        bool stale = true;

        internal void Observe(IAdapter old, IAdapter adapter)
        {
            old?.UnregisterDataSetObserver(Observer);
            adapter?.RegisterDataSetObserver(Observer);
            stale = true;
        }

        Android.Database.DataSetObserver Observer => observerInstance ??= new Android.Database.DataSetObserver(() => stale = true);
        Android.Database.DataSetObserver observerInstance;

        internal View RowView(int position)
        {
            Layout();
            return GetChildAt(position);
        }

        internal void Layout()
        {
            if (!stale)
            {
                return;
            }
            stale = false;
            var old = Enumerable.Range(0, ChildCount).Select(GetChildAt).ToList();
            RemoveAllViews();
            var adapter = RawAdapter;
            for (int i = 0; i < (adapter?.Count ?? 0); i++)
            {
                var view = MakeRow(adapter, i, i < old.Count ? old[i] : null);
                if (view.Parent is ViewGroup parent)
                {
                    parent.RemoveView(view);
                }
                AddView(view);
            }
        }

        internal virtual View MakeRow(IAdapter adapter, int position, View convertView) => adapter.GetView(position, convertView, this);

        internal override bool RowsAreItems => true;

        // A row that listens for clicks itself takes the tap, as on Android; other rows are the list's item clicks.
        internal override bool TapRow(int position) => position >= 0 && position < Count && (RowView(position).PerformClick() || PerformItemClick(position));

        internal override IEnumerable<View> Shown
        {
            get
            {
                Layout();
                return base.Shown;
            }
        }

        public class ItemClickEventArgs : EventArgs
        {
            public ItemClickEventArgs(AdapterView parent, View view, int position, long id)
            {
                Parent = parent;
                View = view;
                Position = position;
                Id = id;
            }

            public AdapterView Parent { get; }
            public View View { get; }
            public int Position { get; }
            public long Id { get; }
        }

        public class ItemSelectedEventArgs : ItemClickEventArgs
        {
            public ItemSelectedEventArgs(AdapterView parent, View view, int position, long id) : base(parent, view, position, id)
            {
            }
        }

        public class NothingSelectedEventArgs : EventArgs
        {
            public NothingSelectedEventArgs(AdapterView parent)
            {
                Parent = parent;
            }

            public AdapterView Parent { get; }
        }
    }

    public abstract class AdapterView<T> : AdapterView where T : class, IAdapter
    {
        T adapter;

        protected AdapterView(Context context) : base(context)
        {
        }

        protected AdapterView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public virtual T Adapter
        {
            get => adapter;
            set
            {
                Observe(adapter, value);
                adapter = value;
            }
        }

        internal override IAdapter RawAdapter => adapter;
    }

    public abstract class AbsListView : AdapterView<IListAdapter>
    {
        protected AbsListView(Context context) : base(context)
        {
        }

        protected AbsListView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public ChoiceMode ChoiceMode { get; set; }
        public bool TextFilterEnabled { get; set; }

        [Obsolete("Please use the Adapter property setter")]
        public void SetAdapter(IListAdapter adapter) => Adapter = adapter;
    }

    public enum ChoiceMode
    {
        None = 0,
        Single = 1,
        Multiple = 2
    }

    public class ListView : AbsListView
    {
        readonly List<View> headers = new List<View>();
        readonly List<View> footers = new List<View>();

        public ListView(Context context) : base(context)
        {
        }

        public ListView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public Drawable Divider { get; set; }
        public int DividerHeight { get; set; }

        public void AddHeaderView(View view) => headers.Add(view);
        public void AddFooterView(View view) => footers.Add(view);
        public bool RemoveHeaderView(View view) => headers.Remove(view);

        internal override IEnumerable<View> Shown => headers.Concat(base.Shown).Concat(footers);

        // Row N counts the header views first, as Android's list puts them before the adapter's rows.
        internal override bool TapRow(int position) =>
            position >= 0 && position < headers.Count ? headers[position].PerformClick() : base.TapRow(position - headers.Count);
    }

    public abstract class AbsSpinner : AdapterView<ISpinnerAdapter>
    {
        protected AbsSpinner(Context context) : base(context)
        {
        }

        protected AbsSpinner(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public override ISpinnerAdapter Adapter
        {
            get => base.Adapter;
            set
            {
                base.Adapter = value;
                if (value != null && value.Count > 0)
                {
                    Looper.MainLooper.Post(() => SetSelection(SelectedItemPosition < 0 ? 0 : SelectedItemPosition));
                }
            }
        }
    }

    // A spinner shows its selected row; the person picks another with "tap ID N".
    public class Spinner : AbsSpinner
    {
        public Spinner(Context context) : base(context)
        {
        }

        public Spinner(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public string Prompt { get; set; }
        public void SetSelection(int position, bool animate) => SetSelection(position);

        internal override View MakeRow(IAdapter adapter, int position, View convertView) => ((ISpinnerAdapter)adapter).GetDropDownView(position, convertView, this);

        // A spinner shows only its selected row; a tap on row N selects it.
        internal override IEnumerable<View> Shown => base.Shown.Skip(SelectedItemPosition).Take(SelectedItemPosition < 0 ? 0 : 1).ToList();

        internal override bool TapRow(int position)
        {
            if (position < 0 || position >= Count)
            {
                return false;
            }
            SetSelection(position);
            return true;
        }
    }

    // Typing asks the adapter's filter for suggestions; the drop-down shows them as rows the person can tap.
    public class AutoCompleteTextView : EditText
    {
        IListAdapter adapter;
        bool dropDown;

        public AutoCompleteTextView(Context context) : base(context)
        {
            Init();
        }

        public AutoCompleteTextView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
            Init();
        }

        public AutoCompleteTextView(Context context, IAttributeSet attrs, int defStyleAttr) : base(context, attrs, defStyleAttr)
        {
            Init();
        }

        protected AutoCompleteTextView(IntPtr handle, JniHandleOwnership transfer) : base(handle, transfer)
        {
            Init();
        }

        void Init()
        {
            DropDown = new DropDownList(Context);
            DropDown.ItemClick += (s, e) => PickItem(e.Position);
            TextChanged += (s, e) =>
            {
                if (!replacing && Enabled && EnoughToFilter())
                {
                    PerformFiltering(new Java.Lang.String(Text), 0);
                }
                else if (!replacing)
                {
                    DismissDropDown();
                }
            };
        }

        bool replacing;
        internal DropDownList DropDown { get; private set; }
        public int Threshold { get; set; } = 2;
        public bool IsPopupShowing => dropDown;

        public event EventHandler<AdapterView.ItemClickEventArgs> ItemClick;
        public event EventHandler DismissEvent;

        public IListAdapter Adapter
        {
            get => adapter;
            set
            {
                adapter = value;
                DropDown.Adapter = value;
            }
        }

        public void SetAdapter<T>(T value) where T : IListAdapter, IFilterable => Adapter = value;

        public virtual bool EnoughToFilter() => Text.Length >= Threshold;

        protected virtual void PerformFiltering(Java.Lang.ICharSequence text, int keyCode)
        {
            var filter = (adapter as IFilterable)?.Filter;
            if (filter == null)
            {
                return;
            }
            filter.InvokeFilter(text, OnFilterComplete);
        }

        // The filter's results are in: the list drops down when there are any.
        public virtual void OnFilterComplete(int count)
        {
            if (count > 0 && Enabled)
            {
                ShowDropDown();
            }
            else
            {
                DismissDropDown();
            }
        }

        protected virtual void ReplaceText(Java.Lang.ICharSequence text)
        {
            replacing = true;
            try
            {
                Text = text?.ToString();
            }
            finally
            {
                replacing = false;
            }
        }

        public void ShowDropDown() => dropDown = true;

        public void DismissDropDown()
        {
            if (dropDown)
            {
                dropDown = false;
                DismissEvent?.Invoke(this, EventArgs.Empty);
            }
        }

        internal void PickItem(int position)
        {
            if (adapter == null || position < 0 || position >= adapter.Count)
            {
                return;
            }
            var item = adapter.GetItem(position);
            var filter = (adapter as IFilterable)?.Filter;
            ReplaceText(filter != null ? filter.ConvertResultToStringFormatted(item) : new Java.Lang.String(item?.ToString()));
            ItemClick?.Invoke(this, new AdapterView.ItemClickEventArgs(DropDown, DropDown.RowView(position), position, adapter.GetItemId(position)));
            DismissDropDown();
        }

        internal sealed class DropDownList : ListView
        {
            public DropDownList(Context context) : base(context)
            {
            }
        }
    }

    public class DatePicker : FrameLayout
    {
        public DatePicker(Context context) : base(context)
        {
            var today = DateTime.Today;
            UpdateDate(today.Year, today.Month - 1, today.Day);
        }

        public DatePicker(Context context, IAttributeSet attrs) : this(context)
        {
        }

        public int Year { get; private set; }
        public int Month { get; private set; }
        public int DayOfMonth { get; private set; }

        public void UpdateDate(int year, int month, int dayOfMonth)
        {
            Year = year;
            Month = month;
            DayOfMonth = dayOfMonth;
        }
    }

    public class NumberPicker : LinearLayout
    {
        int value;

        public NumberPicker(Context context) : base(context)
        {
        }

        public NumberPicker(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public int MinValue { get; set; }
        public int MaxValue { get; set; }
        public bool WrapSelectorWheel { get; set; }
        public string[] GetDisplayedValues() => displayed;
        public void SetDisplayedValues(string[] values) => displayed = values;
        string[] displayed;

        public event EventHandler<ValueChangeEventArgs> ValueChanged;

        public int Value
        {
            get => value;
            set
            {
                var old = this.value;
                this.value = Math.Max(MinValue, Math.Min(MaxValue, value));
                if (old != this.value)
                {
                    ValueChanged?.Invoke(this, new ValueChangeEventArgs(this, old, this.value));
                }
            }
        }

        public string DisplayedValue => displayed != null && Value - MinValue >= 0 && Value - MinValue < displayed.Length ? displayed[Value - MinValue] : Value.ToString();

        public class ValueChangeEventArgs : EventArgs
        {
            public ValueChangeEventArgs(NumberPicker picker, int oldVal, int newVal)
            {
                Picker = picker;
                OldVal = oldVal;
                NewVal = newVal;
            }

            public NumberPicker Picker { get; }
            public int OldVal { get; }
            public int NewVal { get; }
        }
    }
}
