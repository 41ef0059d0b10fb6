/*
 * User profile plus user settings that hold a rights tree with one flag,
 * AllowActivityInOtherStores. Telemetry reads Username, Firstname, Lastname and UserID from the
 * current user; the nullable fields may be left unset, and non-nullable Guids default to
 * Guid.Empty.
 */
using System;

namespace SPOT.App.Core
{
    public class UserInfo
    {
        public Guid UserID { get; set; }
        public string Username { get; set; }
        public string Lastname { get; set; }
        public string Firstname { get; set; }
        public string Initials { get; set; }
        public string EmailAddress { get; set; }
        public Guid? PrincipalSPAccountNodeID { get; set; }
        public DateTime? Birthdate { get; set; }
        public int? LanguageID { get; set; }
        public string EmployeeID { get; set; }
        public string MobilePhoneNumber { get; set; }
        public string SessionID { get; set; }
        public Guid PublishableInstanceID { get; set; }
    }
    
    public class UserSettings
    {
        public Guid UserID { get; set; }
        public UserRights Rights { get; set; }
    }

    public class UserRights
    {
        public RightsCategory System { get; set; }
    }

    public class RightsCategory
    {
        public bool AllowActivityInOtherStores { get; set; }
    }
}
