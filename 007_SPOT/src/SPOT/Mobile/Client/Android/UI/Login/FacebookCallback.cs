using System;
using Android.Runtime;
using Xamarin.Facebook;

namespace SPOT.Mobile.Client.Android.UI.Login
{
    /// <summary>
    /// Facebook sign-in's outcome as events: the result when it succeeds, a cancel, or the error.
    /// </summary>
    public class FacebookCallback<TResult> : Java.Lang.Object, IFacebookCallback where TResult : Java.Lang.Object
    {
        public event EventHandler<TResult> HandleSuccess;
        public event EventHandler HandleCancel;
        public event EventHandler<FacebookException> HandleError;

        public void OnSuccess(Java.Lang.Object result)
        {
            HandleSuccess?.Invoke(this, result.JavaCast<TResult>());
        }

        public void OnCancel()
        {
            HandleCancel?.Invoke(this, EventArgs.Empty);
        }

        public void OnError(FacebookException error)
        {
            HandleError?.Invoke(this, error);
        }
    }
}
