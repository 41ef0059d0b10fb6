using System;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Widget;
using SPOT.Mobile.Client.Android.Code;

namespace SPOT.Mobile.Client.Android.UI.OrderDetail
{
    [Activity(Label = "OrderDetailActivity")]
    public class OrderDetailActivity : AuthorizeActivity
    {
        private static readonly string InvoiceIdArgs = "InvoiceIdArgs";
        private static readonly string InvoiceNumberArgs = "InvoiceNumberArgs";
        private static readonly string PcsCountArgs = "PcsCountArgs";

        public static void Open(Context context, string invoiceId, string invoiceNumber, int pcsCount)
        {
            var intent = new Intent(context, typeof(OrderDetailActivity));
            intent.PutExtra(InvoiceIdArgs, invoiceId);
            intent.PutExtra(InvoiceNumberArgs, invoiceNumber);
            intent.PutExtra(PcsCountArgs, pcsCount);
            context.StartActivity(intent);
        }

        protected override async void OnCreate(Bundle savedInstanceState)
        {
            Title = $"{Settings.Views.Orders.InvoiceNumberHeader.Value} {Intent.GetStringExtra(InvoiceNumberArgs)}";
            IsReturnBack = true;

            base.OnCreate(savedInstanceState);
            SetContentView(Resource.Layout.OrderDetailActivity);

            LeftIcon = LeftIconType.Back;
            SetActionBar();

            ResourceHelpers.SetFrameworkImage(FindViewById<RelativeLayout>(Resource.Id.LayoutRoot), Settings.Views.General.BackgroundImage);

            var fragment = (OrderDetailFragment)FragmentManager.FindFragmentById(Resource.Id.orderDetailFragment);
            fragment.Arguments.PutInt("PcsCountArg", Intent.GetIntExtra(PcsCountArgs, 0));
            await fragment.SetOrderId(Guid.Parse(Intent.GetStringExtra(InvoiceIdArgs)));
        }
    }
}
