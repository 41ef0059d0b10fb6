// Stand-in for Mono.Android's Android.Webkit types: a WebView that records what it was asked to load and loads nothing;
// the person at the text screen answers its JavaScript ("web" requests). The cookie store is empty, since no page is ever loaded.
using System;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Android.Util;
using Android.Views;
using AndroidDevice;

namespace Android.Webkit
{
    public class WebView : ViewGroup
    {
        public WebView(Context context) : base(context)
        {
        }

        public WebView(Context context, IAttributeSet attrs) : base(context, attrs)
        {
        }

        public WebSettings Settings { get; } = new WebSettings();
        public WebViewClient WebViewClient { get; private set; }

        // What the view was last asked to show: a URL, or the data as a data: URL.
        public string Url { get; private set; }

        public virtual void LoadUrl(string url) => Url = url;
        public virtual void LoadData(string data, string mimeType, string encoding) => Url = "data:" + mimeType + "," + data;

        public void SetWebViewClient(WebViewClient client) => WebViewClient = client;
        public void SetInitialScale(int scaleInPercent)
        {
        }

        // No page runs here, so no script calls the object.
        public void AddJavascriptInterface(Java.Lang.Object @object, string name)
        {
        }

        // The page's JavaScript runs on the person's side: they hand back its result (JSON, as Android does; "null" if they cancel).
        public void EvaluateJavascript(string script, IValueCallback resultCallback) =>
            Device.System.Request("web", script).ContinueWith(answer =>
                Looper.MainLooper.Post(() => resultCallback?.OnReceiveValue(new Java.Lang.String(answer.Result ?? "null"))));

        public void StopLoading()
        {
        }

        public void ClearView() => Url = null;
        public void ClearCache(bool includeDiskFiles)
        {
        }

        public void ClearFormData()
        {
        }

        public void ClearHistory()
        {
        }
    }

    // No page is loaded, so no page finishes loading: the person calls the page's side of the JavaScript instead.
    public class WebViewClient : Java.Lang.Object
    {
        public virtual void OnPageFinished(WebView view, string url)
        {
        }
    }

    public class WebSettings : Java.Lang.Object
    {
        internal WebSettings()
        {
        }

        public bool JavaScriptEnabled { get; set; }
        public bool DomStorageEnabled { get; set; }
        public bool LoadsImagesAutomatically { get; set; } = true;
        public bool SaveFormData { get; set; } = true;
        public bool UseWideViewPort { get; set; }
        public string DefaultTextEncodingName { get; set; } = "UTF-8";
        public MixedContentHandling MixedContentMode { get; set; } = MixedContentHandling.NeverAllow;
        LayoutAlgorithm layoutAlgorithm = LayoutAlgorithm.Normal;

        public void SetLayoutAlgorithm(LayoutAlgorithm l) => layoutAlgorithm = l;

        // A Java enum, bound as a class with one instance a value.
        public sealed class LayoutAlgorithm : Java.Lang.Object
        {
            readonly string name;

            LayoutAlgorithm(string name)
            {
                this.name = name;
            }

            public static LayoutAlgorithm Normal { get; } = new LayoutAlgorithm("NORMAL");
            public override string ToString() => name;
        }
    }

    public enum MixedContentHandling
    {
        NeverAllow = 1
    }

    public interface IValueCallback : IJavaObject
    {
        void OnReceiveValue(Java.Lang.Object value);
    }

    // Marks a method that a page's JavaScript may call on an object given to AddJavascriptInterface.
    [AttributeUsage(AttributeTargets.Method)]
    public sealed class JavascriptInterfaceAttribute : Attribute
    {
    }

    // The WebViews' cookies: none, since no page is loaded.
    public sealed class CookieManager : Java.Lang.Object
    {
        CookieManager()
        {
        }

        public static CookieManager Instance { get; } = new CookieManager();

        public void RemoveAllCookie()
        {
        }

        public void RemoveSessionCookie()
        {
        }

        // Tells the callback whether any cookie was removed.
        public void RemoveAllCookies(IValueCallback callback)
        {
            if (callback != null)
            {
                Looper.MainLooper.Post(() => callback.OnReceiveValue(new Java.Lang.Boolean(false)));
            }
        }

        public void Flush()
        {
        }
    }

    public sealed class CookieSyncManager : Java.Lang.Object
    {
        CookieSyncManager()
        {
        }

        public static CookieSyncManager CreateInstance(Context context) => new CookieSyncManager();

        public void StartSync()
        {
        }

        public void StopSync()
        {
        }

        public void Sync()
        {
        }
    }
}
