/*
 * Keeps a user's ID, initials, login flag and login time; the ID and initials start at fixed
 * default values.
 */
using System;

namespace SPOT.App.Core
{
    public class LoginProfile
    {
        public Guid SPUserID { get; set; } = Guid.Parse("{644ACAB3-27C3-4E5D-9478-8DFA00B2D749}");
        public string Initials { get; set; } = "ABC";
        public bool IsLoggedIn { get; set; }
        public DateTime LoginDateTime { get; set; }
    }
}
