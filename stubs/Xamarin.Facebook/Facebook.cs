// Stand-in for the Facebook SDK as Xamarin binds it (Xamarin.Facebook: Xamarin.Facebook, .Login, .AppLinks). Sign-in runs as
// on a phone: LoginManager starts Facebook's sign-in activity for a result, the person at the device hands it an access token
// (with the profile Facebook would keep for it: first name, last name, e-mail) or cancels, and the app's callback manager
// passes the result to the registered callback. Facebook's servers are not here: a graph request answers with that profile.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Android.App;
using Android.Content;
using Android.OS;
using Android.Runtime;
using Org.Json;

namespace Xamarin.Facebook
{
    public static class FacebookSdk
    {
        public static Context ApplicationContext { get; private set; }

        public static void SdkInitialize(Context applicationContext) => ApplicationContext = applicationContext;
    }

    public interface ICallbackManager : IJavaObject
    {
        bool OnActivityResult(int requestCode, int resultCode, Intent data);
    }

    public static class CallbackManagerFactory
    {
        public static ICallbackManager Create() => new CallbackManager();
    }

    // Routes an activity result to the callback registered for its request code.
    sealed class CallbackManager : Java.Lang.Object, ICallbackManager
    {
        readonly Dictionary<int, Action<int, Intent>> callbacks = new Dictionary<int, Action<int, Intent>>();

        internal void Register(int requestCode, Action<int, Intent> callback) => callbacks[requestCode] = callback;

        public bool OnActivityResult(int requestCode, int resultCode, Intent data)
        {
            if (!callbacks.TryGetValue(requestCode, out var callback))
            {
                return false;
            }
            callback(resultCode, data);
            return true;
        }
    }

    public interface IFacebookCallback : IJavaObject
    {
        void OnCancel();
        void OnError(FacebookException error);
        void OnSuccess(Java.Lang.Object result);
    }

    public class FacebookException : Java.Lang.Exception
    {
        public FacebookException(string message) : base(message)
        {
        }
    }

    public sealed class AccessToken : Java.Lang.Object
    {
        internal AccessToken(string token, string profile)
        {
            Token = token;
            Profile = profile;
        }

        public string Token { get; }

        // The person's profile as Facebook's servers would hand it over for this token.
        internal string Profile { get; }

        // Facebook's servers tell whose token it is; the token alone does not, so it is null here.
        public string UserId => null;
    }

    // Facebook's sign-in screen: it waits for the person to hand over an access token and their profile ("TOKEN FIRST LAST
    // EMAIL", _ for a space), or cancel, and returns them as its result.
    [Activity(Label = "Facebook")]
    public class FacebookActivity : Activity
    {
        internal const string TokenExtra = "access_token";
        internal const string ProfileExtra = "profile";

        protected override void OnCreate(Bundle savedInstanceState)
        {
            base.OnCreate(savedInstanceState);
            AndroidDevice.Device.Ask("facebook", "Facebook sign-in (facebook TOKEN [FIRST LAST EMAIL] | facebook cancel)", answer =>
            {
                if (IsFinishing)
                {
                    return;
                }
                if (answer != null)
                {
                    var parts = answer.Split(' ');
                    var profile = new System.Text.Json.Nodes.JsonObject();
                    foreach (var (field, value) in new[] { "first_name", "last_name", "email" }.Zip(parts.Skip(1)))
                    {
                        profile[field] = value.Replace('_', ' ');
                    }
                    SetResult(Result.Ok, new Intent().PutExtra(TokenExtra, parts[0]).PutExtra(ProfileExtra, profile.ToJsonString()));
                }
                Finish();
            });
        }

        protected override void OnDestroy()
        {
            base.OnDestroy();
            AndroidDevice.Device.Current?.CancelRequests("facebook");
        }
    }

    public class GraphRequest : Java.Lang.Object
    {
        readonly AccessToken accessToken;
        readonly IGraphJSONObjectCallback callback;

        GraphRequest(AccessToken accessToken, IGraphJSONObjectCallback callback)
        {
            this.accessToken = accessToken;
            this.callback = callback;
        }

        public Bundle Parameters { get; } = new Bundle();

        public static GraphRequest NewMeRequest(AccessToken accessToken, IGraphJSONObjectCallback callback) => new GraphRequest(accessToken, callback);

        // The profile of the token's owner (the person handed it over with the token).
        public GraphRequestAsyncTask ExecuteAsync()
        {
            var json = new JSONObject(accessToken.Profile);
            var response = new GraphResponse(json);
            return new GraphRequestAsyncTask(response, () => callback?.OnCompleted(json, response));
        }

        public interface IGraphJSONObjectCallback : IJavaObject
        {
            void OnCompleted(JSONObject @object, GraphResponse response);
        }
    }

    public class GraphResponse : Java.Lang.Object
    {
        internal GraphResponse(JSONObject jsonObject)
        {
            JSONObject = jsonObject;
        }

        public JSONObject JSONObject { get; }
    }

    // The request runs in the background; its callback runs on the UI thread, then GetAsync's task ends with the responses.
    public class GraphRequestAsyncTask : Java.Lang.Object
    {
        readonly TaskCompletionSource<Java.Lang.Object> result = new TaskCompletionSource<Java.Lang.Object>();

        internal GraphRequestAsyncTask(GraphResponse response, Action completed)
        {
            new Handler(Looper.MainLooper).Post(() =>
            {
                completed();
                result.SetResult(new JavaList<GraphResponse>(new[] { response }));
            });
        }

        public Task<Java.Lang.Object> GetAsync() => result.Task;
    }
}

namespace Xamarin.Facebook.Login
{
    public sealed class LoginResult : Java.Lang.Object
    {
        internal LoginResult(AccessToken accessToken)
        {
            AccessToken = accessToken;
        }

        public AccessToken AccessToken { get; }
    }

    public class LoginManager : Java.Lang.Object
    {
        // Facebook's request code for sign-in (its offset 0xface plus the login's 0).
        const int LoginRequestCode = 0xface;

        LoginManager()
        {
        }

        public static LoginManager Instance { get; } = new LoginManager();

        public void LogInWithReadPermissions(Activity activity, ICollection<string> permissions) =>
            activity.StartActivityForResult(new Intent(activity, typeof(FacebookActivity)), LoginRequestCode);

        public void RegisterCallback(ICallbackManager callbackManager, IFacebookCallback callback) =>
            ((CallbackManager)callbackManager).Register(LoginRequestCode, (resultCode, data) =>
            {
                var token = data?.GetStringExtra(FacebookActivity.TokenExtra);
                if ((Result)resultCode == Result.Ok && token != null)
                {
                    callback.OnSuccess(new LoginResult(new AccessToken(token, data.GetStringExtra(FacebookActivity.ProfileExtra))));
                }
                else
                {
                    callback.OnCancel();
                }
            });
    }
}

namespace Xamarin.Facebook.AppLinks
{
    // A deferred app link comes from Facebook's servers, which the stand-in device has none of.
    public sealed class AppLinkData : Java.Lang.Object
    {
        AppLinkData()
        {
        }
    }
}
