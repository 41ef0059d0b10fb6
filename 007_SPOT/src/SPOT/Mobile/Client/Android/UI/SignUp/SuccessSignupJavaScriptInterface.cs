/*
 * Bridges page JavaScript to C#. SuccessSignupJavaScriptInterface exposes onUrlChange and showBody
 * to the WebView and forwards each call to an optional delegate, while JavaScriptValueCallback
 * passes an EvaluateJavascript result to its OnValue delegate.
 */
using System;
using Android.Webkit;

namespace SPOT.Mobile.Client.Android.UI.SignUp
{
    class SuccessSignupJavaScriptInterface : Java.Lang.Object
    {
        public Action<string> OnRetrieveData { get; set; }
        public Action<string> OnResponse { get; set; }

        public SuccessSignupJavaScriptInterface()
        { }
        /// <summary>
        /// Used by the Xamarin runtime when it wraps an existing Java instance.
        /// </summary>
        public SuccessSignupJavaScriptInterface(IntPtr handle, global::Android.Runtime.JniHandleOwnership transfer) : base(handle, transfer)
        { }
        /// <summary>
        /// Export and JavascriptInterface together make this method callable from page script; an
        /// unset delegate turns the call into a no-op.
        /// </summary>
        [Java.Interop.Export]
        [JavascriptInterface]
        public void onUrlChange(string url)
        {
            if (OnRetrieveData != null)
            {
                OnRetrieveData(url);
            }
        }
        [Java.Interop.Export]
        [JavascriptInterface]
        public void showBody(string html)
        {
            if (OnResponse != null)
            {
                OnResponse(html);
            }
        }
    }
    class JavaScriptValueCallback : Java.Lang.Object, IValueCallback
    {
        public Action<Java.Lang.Object> OnValue { get; set; }

        public void OnReceiveValue(Java.Lang.Object value)
        {
            OnValue?.Invoke(value);
        }
    }
}
