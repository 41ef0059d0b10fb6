/*
 * Cached message routing values naming recipient group, recipient user and sender, reached from a
 * general settings row via SendMessageId.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_SendMessageSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string RecipientGroup { get; set; }
        public string RecipientUser { get; set; }
        public string SenderUser { get; set; }
    }
}
