using System;
using Android.App;
using Android.Support.V4.Hardware.Fingerprint;
using Android.Support.V4.OS;
using Android.Widget;

namespace SPOT.Mobile.Client.Android.Code
{
    /// <summary>
    /// Asks the fingerprint sensor for the enrolled fingerprint; once one matches, the callback runs on the UI thread.
    /// No crypto object is bound to the authentication (the key store is not used).
    /// </summary>
    public class FingerprintCryptoObject
    {
        private readonly FingerprintManagerCompat _fingerprintManager;

        public FingerprintCryptoObject(Application application)
        {
            _fingerprintManager = FingerprintManagerCompat.From(application);
        }

        public void Print(Activity activity, Action onAuthenticated)
        {
            _fingerprintManager.Authenticate(null, 0, new CancellationSignal(), new AuthenticationCallback(activity, onAuthenticated), null);
        }

        private class AuthenticationCallback : FingerprintManagerCompat.AuthenticationCallback
        {
            private readonly Activity _activity;
            private readonly Action _onAuthenticated;

            public AuthenticationCallback(Activity activity, Action onAuthenticated)
            {
                _activity = activity;
                _onAuthenticated = onAuthenticated;
            }

            public override void OnAuthenticationSucceeded(FingerprintManagerCompat.AuthenticationResult result)
            {
                _activity.RunOnUiThread(_onAuthenticated);
            }

            public override void OnAuthenticationError(int errMsgId, Java.Lang.ICharSequence errString)
            {
                _activity.RunOnUiThread(() => Toast.MakeText(_activity, errString?.ToString(), ToastLength.Short).Show());
            }
        }
    }
}
