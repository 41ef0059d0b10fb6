/*
 * Defines AutoMapper conversions between the stored session record, the API session model and the
 * login result. Storage converts to the model directly, the model converts back to storage with
 * some members left out, and a login result converts to an authenticated model.
 */
using SPOT.AppFramework;
using SPOT.Mobile.Client.AppFramework;
using SPOT.Mobile.Client.Core.Common.Extensions;
using SPOT.Mobile.Client.Core.Data.Entities;
using SPOT.Mobile.Client.Core.Services.SPOTAPI.Models;
using System;

namespace SPOT.Mobile.Client.Core.Common.Mappers
{
    [Preserve(AllMembers = true)]
    public class SPOTAPISessionManagerMapper : AutoMapper.Profile
    {
        public SPOTAPISessionManagerMapper()
        {
            CreateMap<SessionStorage, SPOTAPISessionModel>();

            // Id, email, password, provider and both tokens go through Ignore here, and Timestamp
            // is taken from DateTime.Now, the device's local time at the moment of mapping.
            CreateMap<SPOTAPISessionModel, SessionStorage>()
                .Ignore(x => x.Id)
                .Ignore(x => x.EmailAddress)
                .Ignore(x => x.Password)
                .Ignore(x => x.AuthProvider)
                .Ignore(x => x.AuthToken)
                .Ignore(x => x.PushToken)
                .Map(dest => dest.Timestamp, x => DateTime.Now);

            // Every login result mapped this way yields a model with IsAuthenticated set to true.
            CreateMap<LoginReturnObject, SPOTAPISessionModel>()
                .Map(dest => dest.IsAuthenticated, x => true);
        }
    }
}
