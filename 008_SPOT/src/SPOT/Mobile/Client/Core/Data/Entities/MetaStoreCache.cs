/*
 * Single-row cache with Id fixed at 0, holding two lexical keys and a node-instance list
 * serialized into MetaStoreNodeInstancesBlob. Preserve is fully qualified because both
 * SPOT.AppFramework and SQLite are imported.
 */
using SPOT.AppFramework;
using SQLite;
using SQLiteNetExtensions.Attributes;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [SPOT.AppFramework.Preserve(AllMembers = true)]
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
