/*
 * Links the two sign-in provider rows to one parent row through nullable foreign keys, so
 * SQLite-net Extensions can store and reload them together.
 */
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [PreserveAttribute(AllMembers = true)]
    public class CachedGetSettings_AuthenticationProvidersSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        /// <summary>
        /// CascadeInsert means a recursive insert of this row also writes the Facebook row and
        /// records its Id in FacebookId.
        /// </summary>
        [OneToOne("FacebookId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_Facebook Facebook { get; set; }
        [ForeignKey(typeof(CachedGetSettings_Facebook))]
        public int? FacebookId { get; set; }
        [OneToOne("GoogleId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_Google Google { get; set; }
        [ForeignKey(typeof(CachedGetSettings_Google))]
        public int? GoogleId { get; set; }
    }
}
