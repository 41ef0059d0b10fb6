using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.PELTATRA.Models
{
    public class RetrieveGiftCardsReturnObject : List<GiftCardInfoReturnObject>, ISPOTAPIReturnObject { }
}
