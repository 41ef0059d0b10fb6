using System;
using SQLite;
using SQLiteNetExtensions.Attributes;

namespace SPOT.Mobile.Client.Core.Data.Entities
{
    [Preserve(AllMembers = true)]
    public class CachedGetSettings_CustomerConnectSettings
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        [OneToOne("AccountUpdateId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_AccountUpdateSetting AccountUpdate { get; set; }
        [ForeignKey(typeof(CachedGetSettings_AccountUpdateSetting))]
        public int? AccountUpdateId { get; set; }
        [OneToOne("ARPaymentId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_ARPaymentSetting ARPayment { get; set; }
        [ForeignKey(typeof(CachedGetSettings_ARPaymentSetting))]
        public int? ARPaymentId { get; set; }
        [OneToOne("CancellationId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_CancellationSetting Cancellation { get; set; }
        [ForeignKey(typeof(CachedGetSettings_CancellationSetting))]
        public int? CancellationId { get; set; }
        [OneToOne("CreditCardsId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_CreditCardsSetting CreditCards { get; set; }
        [ForeignKey(typeof(CachedGetSettings_CreditCardsSetting))]
        public int? CreditCardsId { get; set; }
        [OneToOne("EmailId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_EmailSetting Email { get; set; }
        [ForeignKey(typeof(CachedGetSettings_EmailSetting))]
        public int? EmailId { get; set; }
        [OneToOne("GeneralId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_GeneralSetting General { get; set; }
        [ForeignKey(typeof(CachedGetSettings_GeneralSetting))]
        public int? GeneralId { get; set; }
        [OneToOne("PickupId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_PickupSetting Pickup { get; set; }
        [ForeignKey(typeof(CachedGetSettings_PickupSetting))]
        public int? PickupId { get; set; }
        [OneToOne("SignupId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_SignupSetting Signup { get; set; }
        [ForeignKey(typeof(CachedGetSettings_SignupSetting))]
        public int? SignupId { get; set; }
        [OneToOne("RequestVisitsId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_RequestVisitsSetting RequestVisits { get; set; }
        [ForeignKey(typeof(CachedGetSettings_RequestVisitsSetting))]
        public int? RequestVisitsId { get; set; }
        public DateTime Timestamp { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_AccountUpdateSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string BypassWebRequests { get; set; }
        public string SendCustomerEmail { get; set; }
        public string SendManagerEmail { get; set; }
        public string ShowBillingAddress { get; set; }
        public string ShowCashCredit { get; set; }
        public string ShowDeliveryAddress { get; set; }
        public string ShowRewardsPoints { get; set; }
        public string SubmittedMessage { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_ARPaymentSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string SendCustomerEmail { get; set; }
        public string SendManagerEmail { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_CancellationSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string BypassWebRequests { get; set; }
        public string MenuSynonym { get; set; }
        public string SendCustomerEmail { get; set; }
        public string SendManagerEmail { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_CreditCardsSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string EnableTokens { get; set; }
        public string CreditCardProfile { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_EmailSetting
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string CustomerEmailRedirect { get; set; }
        public string ManagerEmail { get; set; }
        public string SMTPServer { get; set; }
        public string SMTPPort { get; set; }
        public string SMTPUsername { get; set; }
        public string SMTPPassword { get; set; }
        public string TemplateDirectory { get; set; }
        public string UseSSL { get; set; }
        [OneToOne("TemplatesId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_Templates Templates { get; set; }
        [ForeignKey(typeof(CachedGetSettings_Templates))]
        public int? TemplatesId { get; set; }
        public string FromAddress { get; set; }
        public string FromName { get; set; }
        public string OnBehalfOfAddress { get; set; }
        public string OnBehalfOfName { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_Templates
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        [OneToOne("AccountUpdateId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_AccountUpdateTemplate AccountUpdate { get; set; }
        [ForeignKey(typeof(CachedGetSettings_AccountUpdateTemplate))]
        public int? AccountUpdateId { get; set; }
        [OneToOne("ARPaymentId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_ARPaymentTemplate ARPayment { get; set; }
        [ForeignKey(typeof(CachedGetSettings_ARPaymentTemplate))]
        public int? ARPaymentId { get; set; }
        [OneToOne("CancellationId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_CancellationTemplate Cancellation { get; set; }
        [ForeignKey(typeof(CachedGetSettings_CancellationTemplate))]
        public int? CancellationId { get; set; }
        [OneToOne("PasswordReminderId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_PasswordReminderTemplate PasswordReminder { get; set; }
        [ForeignKey(typeof(CachedGetSettings_PasswordReminderTemplate))]
        public int? PasswordReminderId { get; set; }
        [OneToOne("PickupId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_PickupTemplate Pickup { get; set; }
        [ForeignKey(typeof(CachedGetSettings_PickupTemplate))]
        public int? PickupId { get; set; }
        [OneToOne("ReferralId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_ReferralTemplate Referral { get; set; }
        [ForeignKey(typeof(CachedGetSettings_ReferralTemplate))]
        public int? ReferralId { get; set; }
        [OneToOne("SendMessageId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_SendMessageTemplate SendMessage { get; set; }
        [ForeignKey(typeof(CachedGetSettings_SendMessageTemplate))]
        public int? SendMessageId { get; set; }
        [OneToOne("SignupId", CascadeOperations = CascadeOperation.CascadeInsert)]
        public CachedGetSettings_SignupTemplate Signup { get; set; }
        [ForeignKey(typeof(CachedGetSettings_SignupTemplate))]
        public int? SignupId { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_Template
    {
        [PrimaryKey, AutoIncrement]
        public int? Id { get; set; }
        public string FromAddress { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public string Filename { get; set; }
        public string FromName { get; set; }
        public string OnBehalfOfAddress { get; set; }
        public string OnBehalfOfName { get; set; }
    }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_AccountUpdateTemplate : CachedGetSettings_Template { }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_ARPaymentTemplate : CachedGetSettings_Template { }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_CancellationTemplate : CachedGetSettings_Template { }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_PasswordReminderTemplate : CachedGetSettings_Template { }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_PickupTemplate : CachedGetSettings_Template { }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_SendMessageTemplate : CachedGetSettings_Template { }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_SignupTemplate : CachedGetSettings_Template { }

    [Preserve(AllMembers = true)]
    public class CachedGetSettings_ReferralTemplate : CachedGetSettings_Template
    {
        public string URL { get; set; }
        public string CouponDescription { get; set; }
    }
}
