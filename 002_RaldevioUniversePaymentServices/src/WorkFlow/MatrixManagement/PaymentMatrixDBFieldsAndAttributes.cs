/*
 * Holds two sets of string constants for the payment matrix. PaymentMatrixDBFields gives the table
 * name and column names that PaymentMatrix binds to; the attributes there use TableName but spell
 * the column names as literals. PaymentMatrixAttributes gives the names under which
 * PaymentMatrix's setters raise changes through SetPropertyValue. The first class is internal to
 * this assembly, and the second is public.
 */
#region Using Directives

using Raldevio.Universe.Core.Security;
using System;

using Raldevio.Universe.Core.Udf.Services.Entities;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Setup.Services;

#endregion

namespace Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement
{
    /// <summary>
    /// Database fields of the payment matrix
    /// </summary>
    class PaymentMatrixDBFields
    {
        #region Constants

        #region Table
        /// <summary>
        /// Every TableBinding and ConvertableTableBinding in PaymentMatrix refers to this constant.
        /// Changing it retargets all of them at once.
        /// </summary>
        internal const string TableName = "DOMESTIC_MOULD";
        #endregion

        #region Fields
        /// <summary>
        /// Column names. PaymentMatrix's attributes repeat these strings as literals instead of
        /// using the constants, so renaming a column means editing both this list and the matching
        /// attribute.
        /// </summary>
        internal const string MatrixCode = "MOULD_CODE";
        internal const string Description = "DESCRIPTION";
        internal const string TransactionCode = "TRANSACTION_CODE";
        internal const string Reference = "REFERENCE";
        internal const string ApplicantCode = "BENEFICIARY_CMP";
        internal const string PayerCode = "CMP_CODE";
        internal const string DebitAccount = "ACC_CODE";
        internal const string IssuingBranch = "BRANCH_CODE";
        internal const string THPPayeeCode = "CLIENT_CODE";
        internal const string CurrencyCode = "CUR_CODE";
        internal const string TransactionAmount = "AMOUNT";
        internal const string Rate = "RATE";
        internal const string BudgetCode = "BUDGET_CODE";
        internal const string Purpose = "AIM";
        /// <summary>
        /// The four reason columns, filled through GroupName.Line1 to Line4 of the Reasons object.
        /// </summary>
        internal const string Reason1 = "PURPOSE_LINE1";
        internal const string Reason2 = "PURPOSE_LINE2";
        internal const string Reason3 = "PURPOSE_LINE3";
        internal const string Reason4 = "PURPOSE_LINE4";
        internal const string DisbursementFlag = "CHARGE_FLAG";
        internal const string MethodOfPayment = "PAYMENT_MODE";
        internal const string PayeeReminderFlag = "PAID_WARN_FLAG";
        internal const string PayeeReminderMode = "PAID_WARN_MODE";
        internal const string PayeeReminderNumber = "PAID_WARN_CODE";
        internal const string PayeeBankReminderFlag = "WARN_BANK_FLAG";
        internal const string PayeeBankReminderMode = "WARN_BANK_MODE";
        internal const string PayeeBankReminderNumber = "WARN_BANK_CODE";
        internal const string ContractSettlementFlag = "CONTRACT_PAY";
        internal const string IntercompanyFlag = "INTRA_GROUP_PAY";
        internal const string BeneficiaryIDRequiredFlag = "IDENT_FLAG";
        internal const string ExclusiveSettlementFlag = "PAY_EXC_FLAG";
        /// <summary>
        /// The three free-text columns behind FreeText.
        /// </summary>
        internal const string FreeText1 = "VARIOUS_LINE1";
        internal const string FreeText2 = "VARIOUS_LINE2";
        internal const string FreeText3 = "VARIOUS_LINE3";
        /// <summary>
        /// The seven invoice columns behind Invoices, in Line1 to Line7 order.
        /// </summary>
        internal const string Invoice1 = "INVOICE1";
        internal const string Invoice2 = "INVOICE2";
        internal const string Invoice3 = "INVOICE3";
        internal const string Invoice4 = "INVOICE4";
        internal const string Invoice5 = "INVOICE5";
        internal const string Invoice6 = "INVOICE6";
        internal const string Invoice7 = "INVOICE7";
        internal const string StartDate = "BEGINNING_DATE";
        internal const string Frequency = "PERIODICITY";
        internal const string Gap = "GAP";
        /// <summary>
        /// The column used by the nullable DeadLine property.
        /// </summary>
        internal const string DaedLine = "DEADLINE";
        internal const string NextExpiry = "NEXT_EXPIRY";
        internal const string CreateBefore = "EXPIRY_ANTICIP";
        /// <summary>
        /// CREATION_DATE and CREATION_USER_ID together feed the Creation object. UPDATE_DATE and
        /// UPDATE_USER_ID feed Update.
        /// </summary>
        internal const string CreationDate = "CREATION_DATE";
        internal const string UpdateDate = "UPDATE_DATE";
        internal const string Rank = "RANK";
        internal const string EconomicCode = "ECO_CODE";
        internal const string CountryCode = "COUNTRY_CODE";
        internal const string THPPayeeCurrencyCode = "CLIENT_BANK_CUR";
        internal const string LinkNumber = "LINK_NUMBER";
        /// <summary>
        /// The optional-field columns carry the same names as the ZU_ properties.
        /// </summary>
        internal const string ZU_01 = "ZU_01";
        internal const string ZU_02 = "ZU_02";
        internal const string ZU_03 = "ZU_03";
        internal const string ZU_04 = "ZU_04";
        internal const string ZU_05 = "ZU_05";
        internal const string ZU_06 = "ZU_06";
        internal const string ZU_07 = "ZU_07";
        internal const string ZU_08 = "ZU_08";
        internal const string ZU_09 = "ZU_09";
        internal const string ZU_10 = "ZU_10";
        internal const string CreationUserID = "CREATION_USER_ID";
        internal const string UpdateUserID = "UPDATE_USER_ID";
        /// <summary>
        /// The ID columns sit beside the code columns ACC_CODE and CLIENT_CODE and are bound to
        /// separate nullable properties.
        /// </summary>
        internal const string DebitAccountID = "R_ACCOUNT_ID";
        internal const string THPPayeeAccountID = "R_CLIENT_BANK_ID";
        internal const string PriorityFlag = "PRIORITY";
        #endregion

        #endregion
    }

    /// <summary>
    /// Attributes for the Attribute list of this entity
    /// </summary>
    public class PaymentMatrixAttributes
    {
        /// <summary>
        /// Each value is the exact name passed to SetPropertyValue by the matching PaymentMatrix
        /// setter. Editing a value without editing that setter breaks the match.
        /// </summary>
        public const string LinkNumber = "LinkNumber";
        /// <summary>
        /// The value "CompanyCode" differs from the constant's name, and PaymentMatrix.PayerCode
        /// raises this same string.
        /// </summary>
        public const string PayerCode = "CompanyCode";
        public const string DebitAccount = "DebitAccount";
        public const string DebitAccountID = "DebitAccountID";
        public const string THPPayeeCode = "THPPayeeCode";
        public const string THPPayeeAccountID = "THPPayeeAccountID";
        /// <summary>
        /// PaymentMatrix.ApplicantCode raises this value, "ApplicantCodeDom", not its own property
        /// name.
        /// </summary>
        public const string ApplicantCode = "ApplicantCodeDom";
        public const string IssuingBranch = "IssuingBranch";
        public const string TransactionAmount = "TransactionAmount";
        public const string CurrencyCode = "CurrencyCode";
        public const string BudgetCode = "BudgetCode";

        public const string Rate = "Rate";
        /// <summary>
        /// Its value differs from the constant's name, as with ApplicantCode and Purpose.
        /// </summary>
        public const string ValueDate = "ValueDateDom";
        /// <summary>
        /// PaymentMatrix.Purpose raises this string.
        /// </summary>
        public const string Purpose = "PurposeDom";
        public const string DisbursementFlag = "DisbursementFlag";
        public const string MethodOfPayment = "MethodOfPayment";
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
        public const string PriorityFlag= "PriorityFlag";
        public const string StartDate = "StartDate";
        public const string Frequency = "Frequency";
        public const string DeadLine ="DeadLine";
        /// <summary>
        /// The value is "NextExpiry", the name the NextExpiry setter passes to SetPropertyValue.
        /// </summary>
        public const string NextExpery = "NextExpiry";
        public const string CreateBefore = "CreateBefore";
        public const string Gap = "Gap";
        public const string RemittanceFlag = "RemittanceFlag";

        /// <summary>
        /// From here on, the values equal both the constant names and the PaymentMatrix property
        /// names.
        /// </summary>
        public const string MatrixCode = "MatrixCode";
        public const string TransactionCode = "TransactionCode";
        public const string Description = "Description";
        public const string Reference = "Reference";        
        public const string Rank = "Rank";
        public const string THPPayeeCurrencyCode = "THPPayeeCurrencyCode";
        public const string EconomicCode = "EconomicCode";
        public const string CountryCode = "CountryCode";
    }
}
