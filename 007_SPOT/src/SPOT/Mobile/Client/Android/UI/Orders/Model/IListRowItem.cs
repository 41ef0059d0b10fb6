/*
 * Base row for order lists; each subclass fixes its row kind, and every row carries a store id.
 */
using System;
using Android.OS;
using Java.Lang;

namespace SPOT.Mobile.Client.Android.UI.Orders.Model
{
    public abstract class IListRowItem : Java.Lang.Object
    {
        public abstract ListRowType Type { get; }

        public Guid StoreId { get; set; }
    }
}
