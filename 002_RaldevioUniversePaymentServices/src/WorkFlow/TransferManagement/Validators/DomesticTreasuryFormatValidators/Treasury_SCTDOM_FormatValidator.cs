/*
 * Configures the domestic treasury validator for the SCTDOM format. InitializeFields keeps the
 * base defaults, sets a 35-character reference length, and loads the payment method, charge
 * allocation and purpose lists from the Tre_SCTDOM types, leaving reminderModes as the base sets
 * it. InitializeRules adds reference, SEPA account format and branch country checks at 10, and a
 * SEPA currency check at 20.
 */
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;


namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticTreasuryFormatValidators
{
    internal class Treasury_SCTDOM_FormatValidator : DomesticTreasuryFormatValidator
    {
        protected override void InitializeFields()
        {
            base.InitializeFields();

            referenceLength = 35;

            methodsOfPayment = ruleValidator.ConvertArray<CommonElements.Formats.MethodOfPayment_Tre_SCTDOM, Raldevio.Universe.Payment.WorkFlow.TransferManagement.DomesticMethodOfPayment>(typeof(CommonElements.Formats.MethodOfPayment_Tre_SCTDOM));
            allocationOfCharges = ruleValidator.ConvertArray<CommonElements.Formats.AllocationOfCharges_Tre_SCTDOM, CommonElements.DomesticAllocationOfCharges>(typeof(CommonElements.Formats.AllocationOfCharges_Tre_SCTDOM));
            purposeTypes = ruleValidator.ConvertArray<CommonElements.Formats.Purpose_Tre_SCTDOM, Raldevio.Universe.Payment.WorkFlow.TransferManagement.PurposeType>(typeof(CommonElements.Formats.Purpose_Tre_SCTDOM));
        }

        protected override void InitializeRules()
        {
            base.InitializeRules();

            AddCheckRule(10, () => PaymantBaseRules.ReferenceRequiredValidation());
            // The debit and credit sides each get a format type check and a branch country check.
            AddCheckRule(10, SEPADebitAccountFormatTypeValidation);
            AddCheckRule(10, SEPACreditAccountFormatTypeValidation);
            AddCheckRule(10, DebitAccountBranchCountrySEPAValidation);
            AddCheckRule(10, CreditAccountBranchCountrySEPAValidation);
            AddCheckRule(20, CurrencyCodeSEPAValidation);
        }
    }
}
