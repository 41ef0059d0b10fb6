using Android.Webkit;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// Keeps the sign-up pages in the app's WebView and, when a page has loaded, hands its address and body
    /// to the app's JavaScript interface ("Device").
    /// </summary>
    public class CustomClientWebView : WebViewClient
    {
        private const string ReportPageScript = "Device.onUrlChange(window.location.href); Device.showBody(document.body.innerHTML);";

        public override void OnPageFinished(WebView view, string url)
        {
            base.OnPageFinished(view, url);
            view.EvaluateJavascript(ReportPageScript, null);
        }
    }
}
