/*
 * Email validation request and reply; the reply carries a message and the Vaild flag.
 */
namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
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
