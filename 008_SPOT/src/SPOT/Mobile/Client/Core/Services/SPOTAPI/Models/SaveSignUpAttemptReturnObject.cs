/*
 * Reply holding one SignupAttemptID as a non-nullable Guid.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class SaveSignUpAttemptReturnObject
	{
		public Guid SignupAttemptID { get; set; }
    }
}
