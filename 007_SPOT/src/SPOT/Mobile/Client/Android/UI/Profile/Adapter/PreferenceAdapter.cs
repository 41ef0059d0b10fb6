using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.Profile.Adapter
{
    /// <summary>
    /// The profile's account lines and preferences. In edit mode a preference is changed by picking one of its values,
    /// and a line with an action (the home store) runs it.
    /// </summary>
    public class PreferenceAdapter : BaseAdapter<ProfilePreferenceViewModel>
    {
        private static SPOT.Mobile.Client.AppFramework.AppSettings Settings => AndroidApp.Settings;

        private readonly Activity _activity;
        private readonly List<ProfilePreferenceViewModel> _items;
        private bool _editMode;

        public PreferenceAdapter(Activity activity, List<ProfilePreferenceViewModel> items)
        {
            _activity = activity;
            _items = items;
        }

        public void SetEditMode(bool editMode)
        {
            _editMode = editMode;
            NotifyDataSetChanged();
        }

        public override ProfilePreferenceViewModel this[int position] => _items[position];

        public override int Count => _items.Count;

        public override long GetItemId(int position)
        {
            return position;
        }

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            var item = _items[position];
            var view = LayoutInflater.From(_activity).Inflate(Resource.Layout.profile_preference_item, parent, false);
            view.FindViewById<TextView>(Resource.Id.tvTitle).SetFrameworkLabelAttributes(item.Title ?? string.Empty,
                Settings.Views.General.LabelAppearance.LabelFontSemibold, Settings.Views.General.LabelAppearance.TextColor);
            view.FindViewById<TextView>(Resource.Id.tvValue).SetFrameworkLabelAttributes(item.Value ?? string.Empty,
                Settings.Views.General.LabelAppearance.LabelFontBold, _editMode && item.Action != null ? Settings.Views.General.PrimaryColor : Settings.Views.General.LabelAppearance.TextColor);
            view.FindViewById(Resource.Id.divider).Visibility = position == _items.Count - 1 ? ViewStates.Gone : ViewStates.Visible;

            if (_editMode && item.Action != null)
            {
                view.Click += (sender, args) =>
                {
                    if (!item.Values.Any())
                    {
                        item.Action(item);
                        return;
                    }

                    new AlertDialog.Builder(_activity)
                        .SetTitle(item.Title)
                        .SetItems(item.Values.ToArray(), (s, e) =>
                        {
                            item.SelectedValue = e.Which;
                            item.Value = item.Values[e.Which];
                            item.Action(item);
                            NotifyDataSetChanged();
                        })
                        .Show();
                };
            }

            return view;
        }
    }
}
