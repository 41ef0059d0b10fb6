/*
 * A visit type holding only its name.
 */
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class VisitType
    {
        public string Name { get; set; }
    }
}
