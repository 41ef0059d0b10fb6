using Android.App;
using Android.Runtime;
using SPOT.Mobile.Client.Android.UI.Orders;

namespace SPOT.Mobile.Client.Android.UI.Widget.Adapter
{
    /// <summary>
    /// The pages of a tabbed pager: one order list fragment for each tab's source item.
    /// </summary>
    public class TabPageAdapter : global::Android.Support.V13.App.FragmentPagerAdapter
    {
        private readonly JavaList<ITabPageSourceItem> _items;

        public TabPageAdapter(FragmentManager fm, JavaList<ITabPageSourceItem> items) : base(fm)
        {
            _items = items;
        }

        public override int Count => _items.Count;

        public ITabPageSourceItem GetByPosition(int position)
        {
            return _items[position];
        }

        public override Fragment GetItem(int position)
        {
            return OrderFragment.NewInstance(_items[position]);
        }
    }
}
