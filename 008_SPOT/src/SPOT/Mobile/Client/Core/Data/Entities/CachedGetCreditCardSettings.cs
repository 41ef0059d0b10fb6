/*
 * Holds one set of payment processor settings per row of its own SQLite table. The autoincrement
 * _Id stays null on a new object until the insert assigns a key.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetCreditCardSettings
    {
        [PrimaryKey, AutoIncrement]
        public int? _Id { get; set; }

        public string ProcessorName { get; set; }
        public string URL { get; set; }
        public string Port { get; set; }
        public string AccountID { get; set; }
        public string MerchantID { get; set; }
        public string TerminalID { get; set; }
        public string[] CardTypesAllowed { get; set; }
        public bool NotifyTokenExpiration { get; set; }
    }
}
