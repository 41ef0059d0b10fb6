/*
 * Cached gift card details with a database-assigned Id. Balance, activation time and ids are kept
 * as strings, while Active and TransactionID are typed.
 */
using SQLite;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGiftCardInfoItem
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }

        public string AccountInfo { get; set; }

        public string ActivationDateTime { get; set; }

        public bool Active { get; set; }

        public string Balance { get; set; }

        public string GiftCardBarcode { get; set; }

        public string GiftCardID { get; set; }

        public int TransactionID { get; set; }

    }
}
