/*
 * Describes one notification method as a Guid identifier plus three text fields, and lists fixed
 * name strings for a disabled choice, four email slots and six phone kinds.
 */
using System;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI
{
    public class NotificationMethod
    {
        /// <summary>
        /// No member of this class reads these constants.
        /// </summary>
        public const string MethodNameDisabled = "Disabled";

        public const string MethodNameEmail1 = "Email1";
        public const string MethodNameEmail2 = "Email2";
        public const string MethodNameEmail3 = "Email3";
        public const string MethodNameEmail4 = "Email4";
        public const string MethodNamePhoneCell = "PhoneCell";
        public const string MethodNamePhoneHome = "PhoneHome";
        public const string MethodNamePhoneWork = "PhoneWork";
        public const string MethodNamePhonePrimary = "PhonePrimary";
        public const string MethodNamePhoneOther = "PhoneOther";
        public const string MethodNamePhoneSMS = "PhoneSMS";

        /// <summary>
        /// Nothing here checks that the identifier is non-empty or unique.
        /// </summary>
        public Guid ID { get; set; }

        public string Name { get; set; }

        public string Abbreviation { get; set; }

        public string Description { get; set; }
    }
}
