using SYTANOR.AppFramework;
using SQLite;
using SQLiteNetExtensions.Attributes;
using System.Collections.Generic;

namespace SYTANOR.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class MetaStoreCache
    {
        [PrimaryKey]
        public int Id { get { return 0; } set { } }

        public string ContainerAppInstanceLexicalKey { get; set; }

        public string ConstituentAppInstanceLexicalKey { get; set; }

        [TextBlob("MetaStoreNodeInstancesBlob")]
        public List<MetaStoreNodeInstance> MetaStoreNodeInstances { get; set; }

        public string MetaStoreNodeInstancesBlob { get; set; }

    }
}
