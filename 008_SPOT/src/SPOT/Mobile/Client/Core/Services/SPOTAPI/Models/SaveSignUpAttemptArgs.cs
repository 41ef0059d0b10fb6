/*
 * Captures a sign-up attempt: contact details, referral data, chosen service, and a route or
 * locker. SignupAttemptID and RouteID are nullable, so either can be omitted. Addresses are plain
 * strings here, unlike the address objects in SaveCustomerArgs. SaveSignUpAttemptReturnObject
 * holds a non-nullable SignupAttemptID.
 */
using System;
using SPOT.Mobile.Client.Core.Services.SPOTAPI;

namespace SPOT.Mobile.Client.Core.Services.SPOTAPI.Models
{
    public class SaveSignUpAttemptArgs
	{
		public Guid? SignupAttemptID { get; set; }
		public string SignupType { get; set; }
		public string EmailAddress { get; set; }
		public string FirstName { get; set; }
		public string LastName { get; set; }
		public string MobilePhone { get; set; }
		public string ReferringCustomerKey { get; set; }
		public string ReferralCode { get; set; }
		public string ReferralSource { get; set; }
		public string ReferralDetail { get; set; }
		public string AwardId { get; set; }
		public string PrimaryAddress { get; set; }
		public string DeliveryAddress { get; set; }
		public Guid? RouteID { get; set; }
		public string Locker { get; set; }
		public string LockerPIN { get; set; }
		public string ServiceType { get; set; }
		public string Comments { get; set; }
	}
}
