using System.Collections.Generic;
using System.Linq;
using Android.App;
using Android.Runtime;
using Android.Views;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.UI.Address.Models;
using Object = Java.Lang.Object;

namespace SPOT.Mobile.Client.Android.UI.Address.Adapter
{
    /// <summary>
    /// The address suggestions of an address field: filtering asks the address service for the typed text.
    /// </summary>
    public class AddressAutoCompleteAdapter : BaseAdapter<AddressAutocomplete>, IFilterable
    {
        private static AppSettings Settings => AndroidApp.Settings;

        private readonly Activity _activity;
        private List<AddressAutocomplete> _items = new List<AddressAutocomplete>();

        public AddressAutoCompleteAdapter(Activity activity)
        {
            _activity = activity;
            Filter = new AddressFilter(this);
        }

        public Filter Filter { get; }

        public override AddressAutocomplete this[int position] => _items[position];

        public override int Count => _items.Count;

        public override Object GetItem(int position)
        {
            return new Java.Lang.String(_items[position].ToString());
        }

        public override long GetItemId(int position)
        {
            return position;
        }

        public override View GetView(int position, View convertView, ViewGroup parent)
        {
            var view = convertView ?? LayoutInflater.From(_activity).Inflate(Resource.Layout.addressPickerList, parent, false);
            view.FindViewById<TextView>(Resource.Id.textField).SetFrameworkLabelAttributes(_items[position].ToString(),
                Settings.Views.General.LabelAppearance.LabelFont, Settings.Views.General.LabelAppearance.TextColor);
            return view;
        }

        private class AddressFilter : Filter
        {
            private readonly AddressAutoCompleteAdapter _adapter;

            public AddressFilter(AddressAutoCompleteAdapter adapter)
            {
                _adapter = adapter;
            }

            protected override FilterResults PerformFiltering(Java.Lang.ICharSequence constraint)
            {
                var found = new AddressAutocomplete[0];
                if (!string.IsNullOrWhiteSpace(constraint?.ToString()))
                {
                    try
                    {
                        found = AndroidApp.VELRENIAApp.Services.Address.GetAutocomplete(constraint.ToString()).GetAwaiter().GetResult() ?? found;
                    }
                    catch (System.Exception)
                    {
                        // No suggestions while the lookup fails (offline, server error).
                    }
                }

                return new FilterResults { Values = new JavaList<AddressAutocomplete>(found), Count = found.Length };
            }

            protected override void PublishResults(Java.Lang.ICharSequence constraint, FilterResults results)
            {
                _adapter._items = ((JavaList<AddressAutocomplete>)results.Values).ToList();
                _adapter.NotifyDataSetChanged();
            }
        }
    }
}
