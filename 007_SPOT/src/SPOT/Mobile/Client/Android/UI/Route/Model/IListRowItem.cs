/*
 * Common base for flat-list entries, separating headers from items and exposing an ID.
 */
using System;

namespace SPOT.Mobile.Client.Android.UI.Route.Model
{
    public abstract class IListRowItem : Java.Lang.Object
    {
        public abstract bool isHeader{get;}
        public abstract int ID { get; set; }
    }
}
