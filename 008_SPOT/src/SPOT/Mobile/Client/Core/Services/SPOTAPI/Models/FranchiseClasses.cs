using System;
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class GetFranchiseStoreListArgs
    {
        public string FranchiseKey { get; set; }
    }

    public class GetFranchiseConstituentAppSettingsArgs
    {
        public string ConstituentAppInstanceLexicalKey { get; set; }
    }

    public class GetFranchiseConstituentAppSettingsListReturnObject : List<GetFranchiseConstituentAppSettingsListReturnObjectItem>, ISPOTAPIReturnObject
    {
    }

    /// <summary>
    /// One settings value of a constituent app; maps onto a MetaStoreNodeInstance.
    /// </summary>
    public class GetFranchiseConstituentAppSettingsListReturnObjectItem
    {
        public Guid InstanceID { get; set; }
        public Guid SPApplicationID { get; set; }
        public string InstanceType { get; set; }
        public Guid ParentSPApplicationMetaStoreNodeInstanceID { get; set; }
        public Guid? SPApplicationMetaStoreNodeID { get; set; }
        public int? Ordinal { get; set; }
        public string LevelType { get; set; }
        public string LevelSpecifier { get; set; }
        public string Tag { get; set; }
        public string ValueKind { get; set; }
        public string SerializedValue { get; set; }
        public string OriginalSerializedValue { get; set; }
        public string DisplayValue { get; set; }
        public byte[] BinaryValue { get; set; }
        public string VersionKey { get; set; }
        public bool IsDeleted { get; set; }
    }
}
