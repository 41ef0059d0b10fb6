/*
 * Maps invoice summaries from the API into cached invoice rows and back, with AutoMapper matching
 * members by name.
 */
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using SPOT.AppFramework;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPIInvoicesMapper : AutoMapper.Profile
    {
        public SPOTAPIInvoicesMapper()
        {
            // Id and FilterTypeId are excluded here, so neither is filled from the summary.
            CreateMap<InvoiceSummary, CachedGetInvoicesItem>()
                .Ignore(x => x.Id)
                .Ignore(x => x.FilterTypeId);

            CreateMap<CachedGetInvoicesItem, InvoiceSummary>();
        }
    }
}
