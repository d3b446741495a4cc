/*
 * Defines shared payment enums and one struct: the generic domestic and international charge
 * allocations, the fields that identify an occasional beneficiary's transaction, and the numeric
 * error and reject codes that validators attach to entity fields. The allocation enums use the
 * same numbers as the per-format enums (Issuer 10, Beneficiary 20, IssuerAndBeneficiary 30), so
 * values convert by cast. PaymentTransferErrorCode and RejectCode share many member names but not
 * always their numbers, so any conversion between them must go by name, not by value.
 */
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Payment.Services.CommonElements
{
    /// <summary>
    /// Варианты покрытия издержек для внутриреспубликанского платежного ордера.
    /// </summary>
    public enum DomesticAllocationOfCharges : short
    {
        /// <summary>
        /// Нет.
        /// </summary>
        None = 0,
        /// <summary>
        /// Отправитель.
        /// </summary>
        Issuer = 10,
        /// <summary>
        /// Получатель.
        /// </summary>
        Beneficiary = 20,
        /// <summary>
        /// Отправитель и получатель.
        /// </summary>
        IssuerAndBeneficiary = 30,
        /// <summary>
        /// Отправитель Банк.
        /// </summary>
        IssuerBank = 40
    }

    /// <summary>
    /// Варианты покрытия издержек для международного платежного ордера.
    /// </summary>
    public enum InternationalAllocationOfCharges : short
    {
        /// <summary>
        /// Нет.
        /// </summary>
        IntChgMode_None = 0,
        /// <summary>
        /// Покрытие издержек отправителем.
        /// </summary>
        IntChgMode_Issuer = 10,
        /// <summary>
        /// Покрытие издержек получателем.
        /// </summary>
        IntChgMode_Beneficiary = 20,
        /// <summary>
        /// Покрытие издержек отправителем и получателем.
        /// </summary>
        IntChgMode_IssuerAndBeneficiary = 30
    }

    /// <summary>
    /// Mutable value type: assigning it copies all three fields, so changing a field on a copy
    /// leaves the source untouched. In a default instance TransactionNumber is null and
    /// TransactionSiteNumber is 0.
    /// </summary>
    public struct OccasionalBeneficiaryTHPyProperties
    {
        public string TransactionNumber;
        public short TransactionSiteNumber;
        public TransactionCategories TransactionType;
    }

    /// <summary>
    /// Коды ошибок архива третьих лиц.
    /// </summary>
    public enum OccasionalThirdPartyArchErrorCode
    {
        /// <summary>
        /// Незаполненные обязательные поля.
        /// </summary>
        EmptyMandatoryField = 1,
        /// <summary>
        /// Код не найден.
        /// </summary>
        NotFoundCode = 2
    }

    /// <summary>
    /// Коды ошибок платежного перевода.
    /// </summary>
    public enum PaymentTransferErrorCode
    {
        /// <summary>
        /// Numbering starts at 8, so no member covers 1 to 7; a literal code below 8 passed
        /// alongside these values has no name here. PaymentInternalValidator raises
        /// MismatchTresuryPayorPayeeAccountCodes (10) and MismatchAccountAndCompany (11), and
        /// PaymentOrderValidator raises MismatchCashFlagAndTHPOccasionalFlag (12).
        /// </summary>
        NotModifiableField = 8,
        MismatchCashFlagAndTransactionCode = 9,
        MismatchTresuryPayorPayeeAccountCodes = 10,
        MismatchAccountAndCompany = 11,
        MismatchCashFlagAndTHPOccasionalFlag = 12,
        NotAllowedCurrencyCode = 13,
        MismatchIssuingBranchAndDebitAccountBranch = 14,
        NotAllowedMethodOfPayment = 15,
        NotAllowedReminderMode = 16,
        NotAllowedReminderNumber = 17,
        NotAllowedBankReminderMode = 18,
        NotAllowedBankReminderNumber = 19,
        FieldMustBeEmpty = 20,
        InvoicedAmountField = 21,
        InvoiceError = 22,
        UpdateDeleteUserSecurityRightViolation = 23,
        EmptyMandatoryInvoceField = 24,
        IncorrectFormatInvoceField = 25,
        NotFoundInvoiceFieldCode = 26,
        DebitAccountIsRestricted = 27,
        CreditAccountIsRestricted = 28,
        PayeeAndPayorAccountCodeAreTheSame = 29,
        InconsistentIssuingBranchTrxCurrency = 30,
        InvalidCurrencyBuyDate = 31,
        ZeroAmount = 32,
        /// <summary>
        /// Sits far outside the sequential run from 8 to 32, so a cast from any code in that run
        /// never yields UnknownError.
        /// </summary>
        UnknownError = 10001
    }

    /// <summary>
    /// Коды отклонения.
    /// </summary>
    public enum RejectCode
    {
        /// <summary>
        /// Codes 10 to 13 agree with PaymentTransferErrorCode, but later shared names drift apart.
        /// For example, MismatchIssuingBranchAndDebitAccountBranch is 14 there and 18 here, and
        /// InvalidCurrencyBuyDate is 31 there and 65 here. Casting error code 14 straight to
        /// RejectCode therefore gives an undefined value.
        /// </summary>
        MismatchTresuryPayorPayeeAccountCodes = 10,
        MismatchAccountAndCompany = 11,
        MismatchCashFlagAndTHPOccasionalFlag = 12,
        NotAllowedCurrencyCode = 13,
        MismatchIssuingBranchAndDebitAccountBranch = 18,
        NotAllowedMethodOfPayment = 19,
        NotAllowedReminderMode = 20,
        NotAllowedReminderNumber = 21,
        NotAllowedBankReminderMode = 22,
        NotAllowedBankReminderNumber = 23,
        InvoicedAmountField = 25,
        EmptyMandatoryInvoceField = 27,
        IncorrectFormatInvoceField = 28,
        NotFoundInvoiceFieldCode = 29,
        DebitAccountIsRestricted = 33,
        CreditAccountIsRestricted = 34,
        InvalidInvoiceInfo = 35,
        PayeeAndPayorAccountCodeAreTheSame = 36,
        AccountIDNotFoundReason_NotAllowedBySecurity = 43,
        /// <summary>
        /// Invoice rejects are split per field, from 48 to 62. PaymentTransferErrorCode covers the
        /// same ground with just EmptyMandatoryInvoceField and IncorrectFormatInvoceField.
        /// </summary>
        InvoiceEmptyMandatoryFieldInvoiceType = 48,
        InvoiceEmptyMandatoryFieldInternalReference = 49,
        InvoiceEmptyMandatoryFieldBeneficiaryReference = 50,
        InvoiceEmptyMandatoryFieldIssueDate = 51,
        InvoiceEmptyMandatoryFieldAmountPaid = 52,
        InvoiceEmptyMandatoryFieldInvoicedAmount = 53,
        InvoiceEmptyMandatoryFieldJustificationType = 54,
        InvoiceEmptyMandatoryFieldStatus = 55,
        InvoiceEmptyMandatoryFieldMethodOfCommunication = 56,
        InvoiceIncorrectFormatFieldJustificationType = 57,
        InvoiceIncorrectFormatFieldStatus = 58,
        InvoiceIncorrectFormatFieldMethodOfCommunication = 59,
        InvoiceIncorrectFormatFieldAmountPaid = 60,
        InvoiceIncorrectFormatFieldInvoicedAmount = 61,
        InvoiceIncorrectFormatFieldIssueDate = 62,
        /// <summary>
        /// Has no same-named counterpart in PaymentTransferErrorCode, whose nearest currency check
        /// is InconsistentIssuingBranchTrxCurrency (30).
        /// </summary>
        InconsistentTrxDbitCreditAccCurrency = 64,
        InvalidCurrencyBuyDate = 65
    }
}
