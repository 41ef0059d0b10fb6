// Part of the Mono.Android stand-in: the device's screen and touch input. It describes what the top window shows (views
// by id name, their text, hint and checked state, list rows) and does what a finger and the hardware keys do.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Android.App;
using Android.Content;
using Android.Views;
using Android.Views.InputMethods;
using Android.Widget;

namespace AndroidDevice
{
    public sealed partial class Device
    {
        // The window on top: the last dialog shown over the top activity, else the activity.
        View TopWindowView() => TopDialog?.Window.DecorView ?? Top?.Window.DecorView;

        // The views of a kind shown in the window on top.
        public List<T> VisibleViews<T>() where T : View => Run(() => Visible(TopWindowView()).OfType<T>().ToList());

        static IEnumerable<View> Visible(View view)
        {
            if (view == null || view.Visibility != ViewStates.Visible)
            {
                yield break;
            }
            yield return view;
            if (view is ViewGroup group)
            {
                foreach (var child in group.Shown.SelectMany(Visible))
                {
                    yield return child;
                }
            }
        }

        public string IdName(View view) => view.Id == -1 ? null : Package?.GetName(view.Id) ?? view.Id.ToString();

        // The Nth visible view with that id name in the top window.
        public View Find(string idName, int occurrence = 0) =>
            Run(() => Visible(TopWindowView()).Where(v => IdName(v) == idName).Skip(occurrence).FirstOrDefault());

        View Require(string idName, int occurrence = 0) =>
            Find(idName, occurrence) ?? throw new ArgumentException("No view '" + idName + "' on the screen");

        // "tap ID": clicks the view; "tap ID N": row N of a list, of a field's drop-down (also inside a compound view),
        // N stars of a rating bar, value N of a number picker, or the Nth view with that id.
        public void Tap(string idName, int? row = null)
        {
            var target = row == null ? Require(idName) : Find(idName);
            Run(() =>
            {
                var auto = target as AutoCompleteTextView ?? Visible(target).OfType<AutoCompleteTextView>().FirstOrDefault();
                if (row != null && auto != null && auto.IsPopupShowing)
                {
                    auto.PickItem(row.Value);
                }
                else if (row != null && target is RatingBar stars)
                {
                    stars.Rating = row.Value;
                }
                else if (row != null && target is NumberPicker picker)
                {
                    picker.Value = row.Value;
                }
                else if (row != null && target is ViewGroup list && list.RowsAreItems)
                {
                    if (!list.TapRow(row.Value))
                    {
                        throw new ArgumentException("No row " + row + " in '" + idName + "'");
                    }
                }
                else
                {
                    var view = row == null ? target : Find(idName, row.Value) ?? throw new ArgumentException("No view '" + idName + "' number " + row);
                    view.RequestFocus();
                    // A view that takes no clicks leaves the touch to the nearest parent that takes them, as on Android.
                    var taker = view;
                    while (taker != null && !taker.Clickable && !taker.HandlesClick && !(taker is EditText)) taker = taker.Parent as View;
                    (taker ?? view).PerformClick();
                }
            });
            Settle();
        }

        // "drag ID FROM TO": a long press on row FROM of a list starts a drag; the finger passes over the rows one by one
        // to row TO and lets go there. The views that take the drag when it starts hear when it ends.
        public void Drag(string idName, int from, int to)
        {
            var list = Require(idName) as ViewGroup;
            Run(() =>
            {
                if (list == null || !list.RowsAreItems)
                {
                    throw new ArgumentException("'" + idName + "' is no list");
                }
                View Row(int row) => list.Shown.ElementAtOrDefault(row) ?? throw new ArgumentException("No row " + row + " in '" + idName + "'");
                Row(to);
                View.Dragging = false;
                if (!Row(from).PerformLongClick() || !View.Dragging)
                {
                    throw new ArgumentException("Row " + from + " of '" + idName + "' does not drag");
                }
                var taking = Visible(TopWindowView()).Where(v => v.DispatchDragEvent(new DragEvent(DragAction.Started))).ToList();
                var step = Math.Sign(to - from);
                for (int row = from; row != to; row += step)
                {
                    Row(row).DispatchDragEvent(new DragEvent(DragAction.Exited));
                    Row(row + step).DispatchDragEvent(new DragEvent(DragAction.Entered));
                }
                Row(to).DispatchDragEvent(new DragEvent(DragAction.Drop));
                View.Dragging = false;
                foreach (var view in taking)
                {
                    view.DispatchDragEvent(new DragEvent(DragAction.Ended));
                }
            });
            Settle();
        }

        // "type ID TEXT": the text goes into the field (or the first text field inside a compound view).
        public void Type(string idName, string text)
        {
            var view = Require(idName);
            Run(() =>
            {
                var field = view as TextView ?? Visible(view).OfType<EditText>().FirstOrDefault() ?? throw new ArgumentException("'" + idName + "' takes no text");
                field.RequestFocus();
                field.Text = text;
                field.SetSelection(text.Length);
            });
            Settle();
        }

        // "done ID": the keyboard's action key on that field.
        public void Done(string idName)
        {
            var view = Require(idName);
            Run(() =>
            {
                var field = view as TextView ?? Visible(view).OfType<EditText>().First();
                field.OnEditorAction(field.ImeOptions == ImeAction.Unspecified ? ImeAction.Done : field.ImeOptions);
            });
            Settle();
        }

        public void Back()
        {
            Run(() =>
            {
                if (TopDialog is Dialog dialog)
                {
                    if (!dialog.DispatchKey(new KeyEvent(KeyEventActions.Down, Keycode.Back)))
                    {
                        dialog.OnBackPressed();
                    }
                }
                else if (Top is Activity activity && !AtHome)
                {
                    PressKey(activity, Keycode.Back);
                }
            });
            Settle();
        }

        static void PressKey(Activity activity, Keycode code)
        {
            var down = new KeyEvent(KeyEventActions.Down, code);
            activity.OnKeyDown(code, down);
            if (down.IsTracking)
            {
                var up = new KeyEvent(KeyEventActions.Up, code);
                up.StartTracking();
                activity.OnKeyUp(code, up);
            }
        }

        public void Menu()
        {
            Run(() =>
            {
                if (Top != null && !AtHome)
                {
                    PressKey(Top, Keycode.Menu);
                }
            });
            Settle();
        }

        // The action bar's up button.
        public void Up()
        {
            Run(() => Top?.OnOptionsItemSelected(new MenuItem(Android.Resource.Id.Home)));
            Settle();
        }

        public void Home()
        {
            Run(GoHome);
            Settle();
        }

        // A link opened from another app (a deep link).
        public void Open(string uri)
        {
            Run(() => StartActivity(Application.Context, new Intent(Intent.ActionView, Android.Net.Uri.Parse(uri)).AddCategory(Intent.CategoryBrowsable).AddFlags(ActivityFlags.NewTask), -1, null));
            Settle();
        }

        // A tap on notification N (1-based, as the screen numbers them).
        public void TapNotification(int number)
        {
            var (tag, id, notification) = Notifications[number - 1];
            Run(() =>
            {
                notification.ContentIntent?.Send();
                if (notification.AutoCancel)
                {
                    Notifications.RemoveAll(n => n.tag == tag && n.id == id);
                }
            });
            Settle();
        }

        sealed class MenuItem : Java.Lang.Object, IMenuItem
        {
            public MenuItem(int id)
            {
                ItemId = id;
            }

            public int ItemId { get; }
            public string TitleFormatted => null;
        }

        // What the screen shows now: the top window's views that show something, then the news since the last look.
        public string Describe()
        {
            var text = new StringBuilder();
            Run(() =>
            {
                if (AtHome || Top == null)
                {
                    text.AppendLine("== Home screen ==");
                    foreach (var widget in Widgets)
                    {
                        text.AppendLine("Widget " + widget.Key + ": " + widget.Value);
                    }
                }
                else
                {
                    text.AppendLine("== " + Top.GetType().Name + (Top.Title != null && Top.Title != Top.GetType().Name ? " (" + Top.Title + ")" : "") + " ==");
                    var dialog = TopDialog;
                    Describe(text, dialog == null ? Top.Window.DecorView : dialog.Window.DecorView, "  ");
                    if (dialog != null)
                    {
                        text.Insert(text.ToString().IndexOf('\n') + 1, "  (a dialog over the screen)\n");
                    }
                }
                for (int i = 0; i < Notifications.Count; i++)
                {
                    text.AppendLine($"Notification {i + 1}: {Notifications[i].notification.Title} - {Notifications[i].notification.Text}");
                }
                foreach (var (kind, prompt) in Requests)
                {
                    text.AppendLine("Waiting for you: " + prompt);
                }
            });
            foreach (var line in TakeNews().Where(l => !l.StartsWith("Waiting: ", StringComparison.Ordinal)))
            {
                text.AppendLine(line);
            }
            return text.ToString();
        }

        void Describe(StringBuilder text, View view, string indent)
        {
            if (view == null || view.Visibility != ViewStates.Visible)
            {
                return;
            }
            var line = Line(view);
            if (line != null)
            {
                text.AppendLine(indent + line);
            }
            if (view is AutoCompleteTextView auto && auto.IsPopupShowing)
            {
                Rows(text, auto.DropDown, indent + "  ");
            }
            if (view is ViewGroup group)
            {
                if (group.RowsAreItems)
                {
                    Rows(text, group, indent + "  ");
                }
                else
                {
                    foreach (var child in group.Shown)
                    {
                        Describe(text, child, line == null ? indent : indent + "  ");
                    }
                }
            }
        }

        void Rows(StringBuilder text, ViewGroup list, string indent)
        {
            var rows = list.Shown.ToList();
            for (int i = 0; i < rows.Count; i++)
            {
                var parts = Visible(rows[i]).Select(Line).Where(l => l != null && !l.EndsWith("(list)", StringComparison.Ordinal)).ToList();
                text.AppendLine(indent + "[" + (list is Spinner spinner ? spinner.SelectedItemPosition : i) + "] " + (parts.Count == 0 ? "(row)" : string.Join("  |  ", parts)));
            }
        }

        string Line(View view)
        {
            var id = IdName(view);
            var name = id == null ? "" : id + " ";
            var kind = view.GetType().Name;
            var disabled = view.Enabled ? "" : " (disabled)";
            switch (view)
            {
                case CompoundButton check:
                    return name + kind + " [" + (check.Checked ? "x" : " ") + "] " + Quote(check.Text) + disabled;
                case EditText edit:
                    // A field without an id is typed into through the compound view that holds it (type ID finds its field).
                    var owner = view.Parent as View;
                    while (id == null && owner != null && IdName(owner) == null) owner = owner.Parent as View;
                    name = id == null && owner != null && Visible(owner).OfType<EditText>().Count() == 1 ? IdName(owner) + " " : name;
                    var shown = edit.InputType.HasFlag(Android.Text.InputTypes.TextVariationPassword) || edit.TransformationMethod is Android.Text.Method.PasswordTransformationMethod ? new string('*', edit.Text.Length) : edit.Text;
                    return name + kind + " " + Quote(shown) + (string.IsNullOrEmpty(edit.Hint) ? "" : " hint " + Quote(edit.Hint)) + disabled;
                case TextView label when !string.IsNullOrEmpty(label.Text) || !string.IsNullOrEmpty(label.Hint) || id != null:
                    var content = !string.IsNullOrEmpty(label.Text) ? Quote(label.Text) : string.IsNullOrEmpty(label.Hint) ? "" : "hint " + Quote(label.Hint);
                    return name + (label.Clickable || label is Button ? kind + " " : "") + content + disabled;
                case RatingBar stars:
                    return name + kind + " " + stars.Rating + "/" + stars.NumStars + disabled;
                case NumberPicker picker:
                    return name + kind + " " + Quote(picker.DisplayedValue) + " (" + string.Join(", ", (picker.GetDisplayedValues() ?? new string[0]).Select((v, i) => picker.MinValue + i + "=" + v)) + ")" + disabled;
                case ViewGroup group when group.RowsAreItems:
                    return name + kind + " (list)";
                case ImageView image when id != null && (image.Clickable || image.HandlesClick || image.Drawable != null):
                    return name + kind + (image.Bitmap != null ? $" {image.Bitmap.Width}x{image.Bitmap.Height}" : "") + disabled;
                default:
                    return id != null && view.Clickable ? name + kind + disabled : null;
            }
        }

        static string Quote(string text) => "\"" + (text ?? "").Replace("\r", "\\r").Replace("\n", "\\n") + "\"";
    }
}
