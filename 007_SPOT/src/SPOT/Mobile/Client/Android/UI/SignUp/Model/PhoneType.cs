namespace SPOT.Mobile.Client.Android.UI.SignUp.Model
{
    public class PhoneType
    {
        public PhoneType(Core.Common.Enums.PhoneType key, string name)
        {
            Key = key;
            Name = name;
        }

        public Core.Common.Enums.PhoneType Key { get; }

        public string Name { get; }
    }
}
