/*
 * Validates payment transfers by registering rule methods with the BaseValidator machinery; each
 * rule adds errors to named entity fields and returns Succeeded or Failed.
 * PaymentExternalValidator requires a third-party payee code, and PaymentInternalValidator checks
 * the company payee account against the debit account and the payee company. PaymentOrderValidator
 * is built with a cash flag that is fixed for its lifetime: cash orders get the internal
 * sub-validator, others the external one. It creates that sub-validator lazily in StartValidate,
 * merges its rules in, and removes and discards it in EndValidate, so the two calls must be
 * paired. PaymentInternationalRules checks international transfer fields against caller-supplied
 * allowed sets; two of its checks add warnings to the transfer instead.
 */
using System.Runtime.CompilerServices;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    /// <summary>
    /// Checks a transfer whose payee is a third party for a payee code. PaymentOrderValidator uses
    /// it for non-cash orders.
    /// </summary>
    public class PaymentExternalValidator<T> : BaseValidator<T> where T: class , IPaymentExternalBaseEntity
    {
        public PaymentExternalValidator()
        {
            AddValidationRule(10, new Validate(THPPayeeCodeMandatoryValidate));
        }

        [ValidatedProperty("THPPayeeCode")]
        [ValidatedProperty("TransactionCategory")]
        [ValidatedProperty("THPOccasionalFlag")]
        protected EntityValidationStatus THPPayeeCodeMandatoryValidate(EntityChangeType changeType)
        {
            // A treasury-cooperative transfer with WithTP set passes before the payee code is
            // looked at, even when the code is empty.
            if ((Entity.TransactionCategory == TransactionCategories.TreCooperative) && Entity.WithTP)
            {
                return EntityValidationStatus.Succeeded;
            }
            // Occasional payees need no code. Example: THPOccasionalFlag false and THPPayeeCode ""
            // gives error 1 on THPPayeeCode and Failed; with the flag true the same empty code
            // gives Succeeded.
            if (!Entity.THPOccasionalFlag && string.IsNullOrEmpty(Entity.THPPayeeCode))
            {
                AddError("THPPayeeCode", 1, string.Empty);
                return EntityValidationStatus.Failed;
            }
            return EntityValidationStatus.Succeeded;
        }
    }

    /// <summary>
    /// Rule helpers for international transfers; each returns true when the field passes. The
    /// forGUIonly overloads return true at once when that argument is set.
    /// </summary>
    internal class PaymentInternationalRules<T> : BasePaymentFormatRules<T> where T: class , IInternationalBaseEntity
    {
        public bool RateValidation(decimal rate)
        {
            // Only an exact zero rate fails, and only while CurrencyBuyFlag is set. Example: flag
            // true and rate 0 gives a warning and false; flag false and rate 0 gives true.
            if ((Transfer.CurrencyBuyFlag && (rate == decimal.Zero)))
            {
                Transfer.AddWarning("The rate is not correct");
                return false;
            }
            return true;
        }

        public bool AmountInTransactionCurrencyFlagValidation()
        {
            return ConditionValidation(!Transfer.AmountInTransactionCurrencyFlag, "Amount in transaction currency");
        }

        public bool MethodOfPaymentValidation(bool forGUIonly, InternationalMethodOfPayment[] methodsOfPayment)
        {
            // The || short-circuits: with forGUIonly true, neither IsIn nor ConditionValidation
            // runs and the result is true.
            return (forGUIonly || ConditionValidation(!IsIn<InternationalMethodOfPayment>(Transfer.MethodOfPayment, methodsOfPayment), "Payment mode"));
        }

        public bool PurposeValidation(bool forGUIonly, PurposeType[] purposeTypes)
        {
            if (forGUIonly)
            {
                return true;
            }
            // Unlike the other list checks, a purpose outside the allowed set adds a warning to
            // the transfer instead of going through ConditionValidation.
            if (!IsIn<PurposeType>(Transfer.Purpose, purposeTypes))
            {
                Transfer.AddWarning("Invalid purpose");
                return false;
            }
            return true;
        }

        public bool DisbursementFlagValidation(bool forGUIonly, InternationalAllocationOfCharges[] allocationOfCharges)
        {
            if (forGUIonly)
            {
                return true;
            }
            // The flag is true when DisbursementFlag is not in the allowed set, and that is what
            // ConditionValidation receives under the label "Allocation of charges".
            bool flag = !IsIn<InternationalAllocationOfCharges>(Transfer.DisbursementFlag, allocationOfCharges);
            return ConditionValidation(flag, "Allocation of charges");
        }

        public bool ReminderFlagComboTextValidation()
        {
            // Both reminder checks share one overload. This one passes the payee's flag, mode and
            // number; the bank variant below passes the payee bank's triple and its own label.
            return ReminderFlagComboTextValidation(Transfer.PayeeReminderFlag, Transfer.PayeeReminderMode, Transfer.PayeeReminderNumber, Transfer, "Beneficiary reminder number");
        }

        public bool BankReminderFlagComboTextValidation()
        {
            return ReminderFlagComboTextValidation(Transfer.PayeeBankReminderFlag, Transfer.PayeeBankReminderMode, Transfer.PayeeBankReminderNumber, Transfer, "Beneficiary bank reminder number");
        }

        public bool BeneficiaryIDRequiredFlagValidation()
        {
            return FlagValidation(Transfer.BeneficiaryIDRequiredFlag, "Beneficiary ID required");
        }

        public bool ExclusiveSettlementFlagValidation()
        {
            return FlagValidation(Transfer.ExclusiveSettlementFlag, "Exclusive payment");
        }

        public bool ContractSettlementFlagValidation()
        {
            return FlagValidation(Transfer.ContractSettlementFlag, "Contract settlement");
        }

        public bool IntercompanyFlagValidation()
        {
            return FlagValidation(Transfer.IntercompanyFlag, "Intercompany");
        }

        public bool PriorityFlagValidation()
        {
            return FlagValidation(Transfer.PriorityFlag, "Priority");
        }

        public bool NettingFlagValidation()
        {
            return FlagValidation(Transfer.NettingFlag, "Netting");
        }

        public bool BilateralInstructionFlagAndTextValidation()
        {
            // Pairs the bilateral-instruction flag with its free text, unlike the flag-only checks
            // around it.
            return FlagAndTextValidation(Transfer.BilateralInstructionFlag, Transfer.BilateralInstructionText, "Bilateral instruction option");
        }

        public bool RTGSFlagValidation()
        {
            return FlagValidation(Transfer.RTGSFlag, "RTGS");
        }
    }

    /// <summary>
    /// Checks a transfer's company payee against its debit account and company.
    /// PaymentOrderValidator uses it for cash orders.
    /// </summary>
    public class PaymentInternalValidator<T> : BaseValidator<T> where T: class , IPOInternalBaseEntity
    {
        /// <summary>
        /// Инициализирует валидатор.
        /// </summary>
        public PaymentInternalValidator()
        {
            // Both rules are registered with the same number, 10, in the constructor, so every
            // instance carries them.
            AddValidationRule(10, new Validate(CmpPayeeAccountDebitAccountValidation));
            AddValidationRule(10, new Validate(CmpPayeeCmpPayeeAccounCompanyCodestValidate));
        }

        [ValidatedProperty("DebitAccount")]
        [ValidatedProperty("CmpPayeeAccount")]
        protected EntityValidationStatus CmpPayeeAccountDebitAccountValidation(EntityChangeType changeType)
        {
            // Fails only when both accounts are set and ordinally equal, and then puts the error
            // on both fields. Example: "A1" and "A1" fails; "a1" and "A1" passes, because ordinal
            // comparison is case-sensitive; an empty value on either side passes.
            if ((!string.IsNullOrEmpty(Entity.DebitAccount) && !string.IsNullOrEmpty(Entity.CmpPayeeAccount)) && (string.CompareOrdinal(Entity.CmpPayeeAccount, Entity.DebitAccount) == 0))
            {
                AddError("CmpPayeeAccount", (int)PaymentTransferErrorCode.MismatchTresuryPayorPayeeAccountCodes, string.Empty);
                AddError("DebitAccount", (int)PaymentTransferErrorCode.MismatchTresuryPayorPayeeAccountCodes, string.Empty);
                return EntityValidationStatus.Failed;
            }
            return EntityValidationStatus.Succeeded;
        }

        [ValidatedProperty("CmpPayeeAccount")]
        [ValidatedProperty("CmpPayeeCode")]
        protected EntityValidationStatus CmpPayeeCmpPayeeAccounCompanyCodestValidate(EntityChangeType changeType)
        {
            // Succeeds only when the resolved CmpPayeeAccountEntity exists and either field is
            // empty or the entity's CompanyCode ordinally equals CmpPayeeCode. A null entity
            // reaches the error branch, which marks both fields.
            if ((Entity.CmpPayeeAccountEntity != null) && (string.IsNullOrEmpty(Entity.CmpPayeeAccount) || string.IsNullOrEmpty(Entity.CmpPayeeCode) || (string.CompareOrdinal(Entity.CmpPayeeAccountEntity.CompanyCode, Entity.CmpPayeeCode) == 0)))
            {
                return EntityValidationStatus.Succeeded;
            }
            AddError("CmpPayeeCode", (int)PaymentTransferErrorCode.MismatchAccountAndCompany, Raldevio.Universe.Payment.Core.Services.SR.Reject_Desc_AccountNotCorrespodentToCompany);
            AddError("CmpPayeeAccount", (int)PaymentTransferErrorCode.MismatchAccountAndCompany, Raldevio.Universe.Payment.Core.Services.SR.Reject_Desc_AccountNotCorrespodentToCompany);
            return EntityValidationStatus.Failed;
        }

        /// <summary>
        /// The null check on m_propValidationRules means a repeat call adds nothing.
        /// ZeroAmountValidation is added only after the base initialization has run.
        /// </summary>
        protected override void InitPropertyValidationRules()
        {
            if (m_propValidationRules == null)
            {
                base.InitPropertyValidationRules();
                PropValidationRules.Add(0x20, new ValidateProperty(ZeroAmountValidation));
            }
        }
    }

    /// <summary>
    /// Класс валидации платежного ордера.
    /// </summary>
    public class PaymentOrderValidator : PaymentBaseValidator<IPaymentOrder>
    {
        /// <summary>
        /// Exactly one of these is ever created, depending on isCashTransaction. Each stays null
        /// until first used in a validation pass and is set back to null by EndValidate and
        /// Dispose.
        /// </summary>
        private PaymentInternalValidator<IPaymentOrder> internalValidator;
        private PaymentExternalValidator<IPaymentOrder> externalValidator;
        /// <summary>
        /// Set once in the constructor. It decides which sub-validator is used and whether
        /// InternalPropertyValidation is registered.
        /// </summary>
        private readonly bool isCashTransaction;

        /// <summary>
        /// Инициализирует валидатор. Валидатор выполняет необходимые проверки.
        /// </summary>
        /// <param name="cashFlag">Параметр, определяющий являеться ли перевод кассовым.</param>
        public PaymentOrderValidator(bool cashFlag)
        {
            // Cash orders also get InternalPropertyValidation under 10; CurrencyValidation is
            // registered under 20 for every order.
            isCashTransaction = cashFlag;
            if (isCashTransaction)
            {
                AddValidationRule(10, new Validate(InternalPropertyValidation));
            }
            AddValidationRule(20, new Validate(CurrencyValidation));
        }
        /// <summary>
        /// Disposes whichever sub-validator still exists before the base cleanup, and clears the
        /// fields so that a second Dispose skips them.
        /// </summary>
        public override void Dispose()
        {
            if (internalValidator != null)
            {
                internalValidator.Dispose();
                internalValidator = null;
            }
            if (externalValidator != null)
            {
                externalValidator.Dispose();
                externalValidator = null;
            }
            base.Dispose();
        }

        /// <summary>
        /// Внутренний валидатор.
        /// </summary>
        public PaymentInternalValidator<IPaymentOrder> InternalValidator
        {
            get
            {
                // Returns null for a non-cash order, because the lazy creation only happens when
                // isCashTransaction is set. On creation, the new validator's rules are merged into
                // this one once.
                if (isCashTransaction && (internalValidator == null))
                {
                    internalValidator = new PaymentInternalValidator<IPaymentOrder>();
                    AddValidatorRules(internalValidator);
                }
                return internalValidator;
            }
        }

        /// <summary>
        /// Внешний валидатор.
        /// </summary>
        public PaymentExternalValidator<IPaymentOrder> ExternalValidator
        {
            get
            {
                // The mirror of InternalValidator: it stays null for a cash order. A new external
                // validator has its rules merged in when it is created.
                if (!isCashTransaction && (externalValidator == null))
                {
                    externalValidator = new PaymentExternalValidator<IPaymentOrder>();
                    AddValidatorRules(externalValidator);
                }
                return externalValidator;
            }
        }

        public override void StartValidate(object transfer)
        {
            // Going through the property creates the sub-validator and merges its rules before
            // base.StartValidate runs the combined rule set.
            if (isCashTransaction)
            {
                InternalValidator.StartValidate(transfer);
            }
            else
            {
                ExternalValidator.StartValidate(transfer);
            }
            base.StartValidate(transfer);
        }

        public override void EndValidate()
        {
            // The merged rules are removed before the sub-validator ends and is dropped, so the
            // next StartValidate builds a fresh one and merges its rules again.
            if (isCashTransaction)
            {
                if (internalValidator != null)
                {
                    RemoveRules(internalValidator);
                    internalValidator.EndValidate();
                    internalValidator = null;
                }
            }
            else if (externalValidator != null)
            {
                RemoveRules(externalValidator);
                externalValidator.EndValidate();
                externalValidator = null;
            }
            base.EndValidate();
        }

        /// <summary>
        /// Компонентный валидатор для внутренних платежей.
        /// </summary>
        [ValidatedProperty("THPOccasionalFlag")]
        [ValidatedProperty("CmpPayeeCode")]
        [ValidatedProperty("CashFlag")]
        protected EntityValidationStatus InternalPropertyValidation(EntityChangeType changeType)
        {
            // Both checks always run, so all their errors are collected. Example: an occasional
            // payee with an empty CmpPayeeCode gives errors on CashFlag, THPOccasionalFlag and
            // CmpPayeeCode, and the result is Failed.
            EntityValidationStatus status = EntityValidationStatus.Succeeded;
            if (Entity.THPOccasionalFlag)
            {
                AddError("CashFlag", (int)PaymentTransferErrorCode.MismatchCashFlagAndTHPOccasionalFlag, SR.Reject_Desc_OccIsNotCreatedForBalancingTrx);
                AddError("THPOccasionalFlag", (int)PaymentTransferErrorCode.MismatchCashFlagAndTHPOccasionalFlag, SR.Reject_Desc_OccIsNotCreatedForBalancingTrx);
                status = EntityValidationStatus.Failed;
            }
            if (string.IsNullOrEmpty(Entity.CmpPayeeCode))
            {
                AddError("CmpPayeeCode", 1, string.Empty);
                status = EntityValidationStatus.Failed;
            }
            return status;
        }
    }
}
