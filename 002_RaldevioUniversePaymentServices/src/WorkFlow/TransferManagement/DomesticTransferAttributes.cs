/*
 * Maps domestic-transfer attribute names to string keys; the class holds only compile-time
 * constants and has no behavior. Five keys carry a Dom suffix: ApplicantCode, ValueDate, Purpose,
 * SiteNumber and TransactionNumber. The suffix keeps them apart from the same-named members of the
 * international, treasury and commercial attribute classes. Many of the other keys, such as
 * MethodOfPayment, PriorityFlag or RTGSFlag, are the same strings used in those classes.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class DomesticTransferAttributes
    {
        public const string ApplicantCode = "ApplicantCodeDom";
        public const string IssuingBranch = "IssuingBranch";
        public const string ApplicantSuffix = "ApplicantSuffix";
        public const string CompanySuffix = "CompanySuffix";
        public const string ValueDate = "ValueDateDom";
        public const string Purpose = "PurposeDom";
        public const string DisbursementFlag = "DisbursementFlag";
        public const string MethodOfPayment = "MethodOfPayment";
        public const string Purpose2 = "Purpose2";
        public const string PayeeReminderFlag = "PayeeReminderFlag";
        public const string PayeeReminderMode = "PayeeReminderMode";
        public const string PayeeReminderNumber = "PayeeReminderNumber";
        public const string PayeeBankReminderFlag = "PayeeBankReminderFlag";
        public const string PayeeBankReminderMode = "PayeeBankReminderMode";
        public const string PayeeBankReminderNumber = "PayeeBankReminderNumber";
        public const string ContractSettlementFlag = "ContractSettlementFlag";
        public const string IntercompanyFlag = "IntercompanyFlag";
        public const string BeneficiaryIDRequiredFlag = "BeneficiaryIDRequiredFlag";
        public const string ExclusiveSettlementFlag = "ExclusiveSettlementFlag";
        public const string PriorityFlag = "PriorityFlag";
        public const string RTGSFlag = "RTGSFlag";
        /// <summary>
        /// FreeText3 is the same string as DomesticTreasuryTransferAttributes.FreeText3, which
        /// DomesticTreasuryTransferFields maps to VARIOUS_LINE3.
        /// </summary>
        public const string FreeText3 = "FreeText3";
        public const string TicketFlag = "TicketFlag";
        public const string ConfirmFlag = "ConfirmFlag";
        public const string RemittanceFlag = "RemittanceFlag";
        public const string DomesticTransferID = "DomesticTransferID";
        public const string SiteNumber = "SiteNumberDom";
        public const string TransactionNumber = "TransactionNumberDom";

        public const string DueDate = "DueDate";
        public const string Direct = "Direct";
        public const string BenefRef = "BenefRef";

        public const string GoodsPurchase = "GoodsPurchase";
        //SWIFT
        public const string NIF = "NIF";
        /// <summary>
        /// NOF and ISINCode match InternationalTransferAttributes exactly, and
        /// InternationalTransferFields maps ISINCode to ISIN_CODE.
        /// </summary>
        public const string NOF = "NOF";
        public const string ISINCode = "ISINCode";
    }
}
