using System.Collections;
using System.Collections.Specialized;
using System.Linq;
using Xamarin.Forms;

namespace SPOT.App.Views.Licensing
{
    /// <summary>
    /// Makes a list as tall as its rows, so that it does not scroll inside the page.
    /// </summary>
    public class AutoSizeBehavior : Behavior<ListView>
    {
        const double DefaultRowHeight = 44;
        ListView list;

        protected override void OnAttachedTo(ListView bindable)
        {
            base.OnAttachedTo(bindable);
            list = bindable;
            list.PropertyChanged += OnListPropertyChanged;
            Watch(list.ItemsSource);
            Resize();
        }

        protected override void OnDetachingFrom(ListView bindable)
        {
            list.PropertyChanged -= OnListPropertyChanged;
            Unwatch(list.ItemsSource);
            list = null;
            base.OnDetachingFrom(bindable);
        }

        void OnListPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == ListView.ItemsSourceProperty.PropertyName)
            {
                Watch(list.ItemsSource);
                Resize();
            }
        }

        void Watch(IEnumerable items)
        {
            if (items is INotifyCollectionChanged changing)
                changing.CollectionChanged += OnItemsChanged;
        }

        void Unwatch(IEnumerable items)
        {
            if (items is INotifyCollectionChanged changing)
                changing.CollectionChanged -= OnItemsChanged;
        }

        void OnItemsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            Resize();
        }

        void Resize()
        {
            var rows = list.ItemsSource?.Cast<object>().Count() ?? 0;
            var rowHeight = list.RowHeight > 0 ? list.RowHeight : DefaultRowHeight;
            list.HeightRequest = rows * rowHeight;
        }
    }
}
