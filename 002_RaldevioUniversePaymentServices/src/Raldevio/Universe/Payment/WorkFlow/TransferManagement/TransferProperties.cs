/*
 * Declares the 16-bit enums for transfer properties: invoice direction and status, methods of
 * payment for commercial, domestic and international transfers, discrepancy reasons, method of
 * communication and financing mode. The transfer interfaces use these types as property types, for
 * example FinancingMode and CommercialMethodOfPayment in ICommercialTransfer. Most of the enums
 * number their members in steps of 10 from None = 0.
 */
using System;

namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{
    /// <summary>
    /// Тип ведомости
    /// </summary>
    public enum InvoiceDirection : Int16
    {
        /// <summary>
        /// Disbursement is 0, so a field of this type that is never assigned reads as Disbursement.
        /// </summary>
        Disbursement = 0,
        Receipts = 1
    }
    /// <summary>
    /// Статус ведомости
    /// </summary>
    public enum InvoiceStatus : Int16
    {
        /// <summary>
        /// Accepted is 0, the default value, so an InvoiceStatus that is never set reads as
        /// Accepted rather than Rejected.
        /// </summary>
        Accepted = 0,
        Rejected = 1
    }

    /// <summary>
    /// Standard (10) and Check (20) have the same numbers as in DomesticMethodOfPayment, so a cast
    /// by value between the two enums keeps those two members. Any other domestic code, such as 30,
    /// has no named member here.
    /// </summary>
    public enum CommercialMethodOfPayment : Int16
    {
        None = 0,
        Standard = 10,
        Check = 20
    }

    /// <summary>
    /// Reason codes step by 10 from None = 0, so a cast of 50 gives ProofOfDeliveryRequired. A
    /// value that is not a multiple of 10 still casts, but it matches no named member.
    /// </summary>
    public enum DiscrepancyJustificationType : short
    {
        None = 0,
        AgreedPayment = 10,
        DamagedGoods = 20,
        QuickDelivery = 30,
        PriceInformation = 40,
        ProofOfDeliveryRequired = 50,
        Deposit = 60,
        ContainerReturnChargesIncluded = 70,
        InvoiceError = 80,
        MutuallyDefined = 90
    }

    /// <summary>
    /// Тип расчетов внутро страны
    /// </summary>
    public enum DomesticMethodOfPayment : Int16
    {
        /// <summary>
        /// The codes run in steps of 10 from 0 to 160, which gives seventeen named members.
        /// </summary>
        None = 0,                                            
        Standard = 10,
        Check = 20,
        CheckSendBneficiary = 30,
        CheckSendAndPayBeneficiary = 40,
        CheckRemitOrderingCustomer = 50,
        CheckRemitOrderingCustomerAndPay = 60,
        PostalAllotmentPresentPayBeneficiary = 70,
        PostalAllotmentPayRecipient = 80,
        PostalAllotmentPayDomicile = 90,
        PostalAllotmentPresentPayBeneficiaryAndPayer = 100,
        CashierCheque = 110,
        Draft = 120,
        DraftLetter = 130,
        SweepAccount = 140,
        TopAccount = 150,
        ZeroBalanceAccount = 160

    }
    /// <summary>
    /// Тип расчетов с зарубежом
    /// </summary>
    public enum InternationalMethodOfPayment : short
    {
        /// <summary>
        /// The codes run from 0 to 120 in steps of 10. They overlap the domestic codes by number
        /// only, so PayerBankCheck (20) and the domestic Check (20) share a value.
        /// </summary>
        None = 0,
        Standard = 10,
        PayerBankCheck = 20,
        PayeeBankCheck = 30,
        MakeAvailable = 40,
        BankersDraft = 50,
        CheckCollectionLetter = 60,
        CheckCollectionCourier = 70,
        CheckCollectionLetterCourier = 80,
        CheckCollectionClientLetter = 90,
        CheckCollectionClientCourier = 100,
        CheckCollectionClientLetterCourier = 110,
        TransferAmountLess50000Euros = 120
    }
    /// <summary>
    /// Метод корреспондирования
    /// </summary>
    public enum MethodOfCommunicationType : short
    {
        None = 0,
        EDI = 10,
        Mail = 20,
        Fax = 30,
        SWIFT = 40,
        Phone = 50,
        Telex = 60,
        Email = 70,
        Teletext = 80
    }
    /// <summary>
    /// Вид управления финансированием внутренних расчетов
    /// </summary>
    public enum FinancingMode : short
    {
        /// <summary>
        /// The values here are consecutive, not spaced by 10, and Automatic is the default.
        /// </summary>
        Automatic = 0,
        Defined = 1,
        NotAuthorized = 2
    }
}
