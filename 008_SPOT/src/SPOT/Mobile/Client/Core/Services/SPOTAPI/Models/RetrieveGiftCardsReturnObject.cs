/*
 * Gift card result whose type is itself the List, also marked ISPOTAPIReturnObject.
 */
using System.Collections.Generic;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class RetrieveGiftCardsReturnObject : List<GiftCardInfoReturnObject>, ISPOTAPIReturnObject { }
}
