namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class ValidateEmailArgs
    {
        public string EmailAddress { get; set; }
    }

    public class ValidateEmailReturnObject
    {
        public string Message { get; set; }
        public bool Vaild { get; set; }
    }
}
