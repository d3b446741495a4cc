/*
 * Validates the format of commercial transfers. Two things are layered on the typed payment base
 * validator: allowed sets for method of payment and allocation of charges, and a
 * `PaymentExternalRules` helper that is created on first use and used for the economic-code and
 * country-code checks. `StartCheck` starts that helper on the transfer before the base check
 * begins. `EndCheck` ends the helper and drops it, so the next check builds a new one. The
 * PAYEXT912 subclass replaces both allowed sets with regime-specific subsets and adds rules for
 * applicant flags, regime reasons and charges, interest values and the residency-driven economic
 * and country codes.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.CommonElements.Formats;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.AccountsID;
using Raldevio.Universe.Setup.Services.CountryManagement;
using Raldevio.Universe.Setup.Services.CurrencyManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.CommercialFormatValidators
{
    internal class CommercialFormatValidator : TypedPaymentBaseFormatValidator<ICommercialTransfer>
    {
        /// <summary>
        /// Created on demand by `ExternalRules` and set back to null by `EndCheck` and `Dispose`,
        /// so each check after an `EndCheck` works with a fresh instance.
        /// </summary>
        private PaymentExternalRules<ICommercialTransfer> externalRules;
        protected CommercialMethodOfPayment[] methodsOfPayment;
        protected InternationalAllocationOfCharges[] allocationOfCharges;

        public CommercialFormatValidator(RuleValidator validator) : base(validator)
        {
            referenceLength = 16;
        }
        protected override void InitializeFields()
        {
            base.InitializeFields();
            // By default every value of each enum is allowed. The `as` cast turns the untyped
            // array from `Enum.GetValues` into a typed array.
            methodsOfPayment = Enum.GetValues(typeof(CommercialMethodOfPayment)) as CommercialMethodOfPayment[];
            allocationOfCharges = Enum.GetValues(typeof(InternationalAllocationOfCharges)) as InternationalAllocationOfCharges[];
        }
        public override void Dispose()
        {
            if (externalRules != null)
            {
                externalRules.Dispose();
                externalRules = null;
            }
            base.Dispose();
        }
        protected override void InitializeRules()
        {
            base.InitializeRules();
            AddCheckRule(10, ReferenceLengthValidation);
            AddCheckRule(20, MethodOfPaymentValidation);
            AddCheckRule(20, DisbursementFlagValidation);
            AddCheckRule(20, CommetioalFunctionValidation);
        }

        public PaymentExternalRules<ICommercialTransfer> ExternalRules
        {
            get
            {
                // Lazy creation means reading this property after `EndCheck` or `Dispose` quietly
                // creates a new helper.
                if (externalRules == null)
                {
                    externalRules = new PaymentExternalRules<ICommercialTransfer>();
                }
                return externalRules;
            }
        }

        public CommercialMethodOfPayment[] MethodsOfPayment
        {
            get
            {
                return methodsOfPayment;
            }
        }

        public InternationalAllocationOfCharges[] AllocationOfCharges
        {
            get
            {
                return allocationOfCharges;
            }
        }

        public override void StartCheck(ICommercialTransfer transfer)
        {
            // The external rules are started on the same transfer before the base check begins, so
            // they are ready when the rules call into them.
            ExternalRules.StartCheck(transfer);
            base.StartCheck(transfer);
        }
        public override void EndCheck()
        {
            if (externalRules != null)
            {
                externalRules.EndCheck();
                externalRules = null;
            }
            base.EndCheck();
        }

        protected bool MethodOfPaymentValidation()
        {
            // In GUI-only mode the membership test is skipped and the rule passes.
            if(ForGUIonly)
            {
                return true;
            }
            return ConditionValidation(!IsIn(Transfer.MethodOfPayment, MethodsOfPayment), ValidationMessages.PaymentMode);
        }
        protected bool DisbursementFlagValidation()
        {
            if (ForGUIonly)
            {
                return true;
            }
            return ConditionValidation(!IsIn(Transfer.DisbursementFlag, AllocationOfCharges), ValidationMessages.AllocationOfCharges);
        }
        protected bool CountryCodeEconomicTypeValidation(bool useNonResidentFlags)
        {
            // The economic-code requirement and the country comparison are both evaluated. For
            // example, with the payee non-resident and the payer resident, a missing economic code
            // and differing country codes can both add warnings. When the residency flags are
            // ignored or equal, both codes must instead be empty.
            if (useNonResidentFlags && (Transfer.PayeeIsNonResident != Transfer.PayerIsNonResident))
            {
                var result = ExternalRules.EconomicCodeRequiredValidation();
                if (ExternalRules.AreInternationalCountryCodesDifferent())
                {
                    Transfer.AddWarning(ValidationMessages.CountryIsNotCorrect);
                    result = false;
                }
                return result;
            }
            return ExternalRules.CountryCodeEconomicTypeEmptyValidation();
        }
        public bool RequiredDisbursementFlagValidation()
        {
            // Only the PAYEXT912CL regime constrains this: it must use the issuer allocation.
            // Every other regime passes.
            if (Transfer.SetupProfileInfo.RegimeType == (int)VB6RegimsEnum.PAI_RGM_COM_PAYEXT912CL && Transfer.DisbursementFlag != InternationalAllocationOfCharges.IntChgMode_Issuer)
            {
                Transfer.AddWarning(ValidationMessages.AllocationOfChargesIsNotCorrect);
                return false;
            }
            return true;
        }

        public bool ReasonsValidation()
        {
            // The four lines are concatenated; C# treats null parts as empty. The combined string
            // is therefore empty only when every line is empty, and a single message covers all
            // four.
            return EmptyStringRequiredValidation(Transfer.Reasons.Line1 + Transfer.Reasons.Line2 + Transfer.Reasons.Line3 + Transfer.Reasons.Line4, ValidationMessages.Reason);
        }
   
        protected virtual bool CommetioalFunctionValidation()
        {
            return EmptyStringRequiredValidation(Transfer.CommercialFunction, CommonMessages.CommercialFunction);
        }
    }

    internal class Commercial_PAYEXT912_FormatValidator : CommercialFormatValidator
    {

        public Commercial_PAYEXT912_FormatValidator() : this(new RuleValidator())
        {
        }
        public Commercial_PAYEXT912_FormatValidator(RuleValidator validator) : base(validator)
        {
        }

        protected override void InitializeFields()
        {
            // This replaces the full enum sets with the regime-specific values, converted into the
            // commercial enum types, so the membership rules accept only that subset.
            methodsOfPayment = ruleValidator.ConvertArray<MethodOfPayment_Com_PAYEXT912, CommercialMethodOfPayment>(typeof(MethodOfPayment_Com_PAYEXT912));
            allocationOfCharges = ruleValidator.ConvertArray<AllocationOfCharges_Com_PAYEXT912, InternationalAllocationOfCharges>(typeof(AllocationOfCharges_Com_PAYEXT912));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();
            AddCheckRule(10, ApplicantAndPayerInterchangeIssuerFlagValidation);
            AddCheckRule(20, PAYEXT912CLValidate);
            AddCheckRule(40, InterestValuesValidation);
            AddCheckRule(60, CountryCodeEconomicTypeValidation);
        }

        protected bool PAYEXT912CLValidate()
        {
            // `&&` binds tighter than `||`, so other regimes pass at once. Under PAYEXT912CL the
            // charges check runs only if the reasons check passes, which yields at most one of the
            // two warnings.
            return (Transfer.SetupProfileInfo.RegimeType != (int)VB6RegimsEnum.PAI_RGM_COM_PAYEXT912CL) ||
                EmptyStringRequiredValidation(Transfer.Reasons.Line1 + Transfer.Reasons.Line2 + Transfer.Reasons.Line3 + Transfer.Reasons.Line4, ValidationMessages.Reason)
                && RequiredDisbursementFlagValidation();

        }

        protected bool CountryCodeEconomicTypeValidation()
        {
            // This parameterless overload serves as a rule and always applies the residency
            // comparison.
            return CountryCodeEconomicTypeValidation(true);
        }

        protected bool InterestValuesValidation()
        {
            // The interest rate is required and the margin must be zero. Both are checked, so both
            // warnings can be added in one pass.
            bool result = StringRequiredValidation(Transfer.InterestRate, CommonMessages.InterestRate);
            if (Transfer.InterestMargin != 0)
            {
                Transfer.AddWarning(ValidationMessages.InterestMarginShouldBeZero);
                result = false;
            }
            return result;
        }

    }


}
