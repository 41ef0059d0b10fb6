/*
 * Registers two-way AutoMapper conversions between the franchise app-settings list item from the
 * API and the app framework's MetaStoreNodeInstance, with members matched by name.
 */
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPIFranchiseMapper : AutoMapper.Profile
    {
        public SPOTAPIFranchiseMapper()
        {
            // ValueNotLoaded, RetrievedFromStorage and OriginalValueKind are passed to the Ignore
            // extension, so this direction does not fill them by name matching.
            CreateMap<GetFranchiseConstituentAppSettingsListReturnObjectItem, SPOT.AppFramework.MetaStoreNodeInstance>()
                .Ignore(x => x.ValueNotLoaded)
                .Ignore(x => x.RetrievedFromStorage)
                .Ignore(x => x.OriginalValueKind);

            CreateMap<SPOT.AppFramework.MetaStoreNodeInstance, GetFranchiseConstituentAppSettingsListReturnObjectItem>();
        }
    }
}
