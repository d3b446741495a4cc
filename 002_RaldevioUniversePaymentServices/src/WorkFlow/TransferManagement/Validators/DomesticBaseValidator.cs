/*
 * Checks that the payee and the payee bank reminder settings of a domestic transfer agree with
 * each other. The constructor registers both checks as validation rules through the base
 * validator. Each check reads the entity held by the base class and, on a conflict, records an
 * error against the matching reminder number property and returns Exception; otherwise it returns
 * Success. Both checks pass at once when ForGUIonly is set.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
	using System;
	using Raldevio.Universe.Kernel.Entities;
	using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
	using Raldevio.Universe.Payment.Core.Services.TransferManagement;
	using Raldevio.Universe.Payment.Services.CommonElements;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
	using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

	/// <summary>
    /// Validates entity of domestic transfer
    /// </summary>
	public class DomesticBaseValidator<T> : BaseValidator<T>
		where T : class, IDomesticBaseEntity
    {
        #region **************************** C o n s t r u c t o r s ********************************

        /// <summary>
        /// Initializes a new instance of the DomesticBaseValidator class
        /// </summary>
        public DomesticBaseValidator()
        {
            // Both reminder checks are registered with the same priority, 40, so neither is
            // ordered ahead of the other by priority.
            this.AddValidationRule(40, this.PayeeReminderValidation);
            this.AddValidationRule(40, this.PayeeBankReminderValidation);
        }

        #endregion

        #region **************************** P r o t e c t e d   m e t h o d s ********************************

        /// <summary>
        /// Validates PayeeReminder
        /// </summary>
        /// <param name="changeType">The change type</param>
        /// <returns>Validation status</returns>
        [ValidatedProperty("PayeeReminderMode")]
        [ValidatedProperty("PayeeReminderFlag")]
        [ValidatedProperty("PayeeReminderNumber")]
        protected EntityValidationStatus PayeeReminderValidation(EntityChangeType changeType)
        {
            EntityValidationStatus result = EntityValidationStatus.Success;
            // With ForGUIonly set, no reminder rule is applied and the check passes.
            if (this.ForGUIonly == true)
            {
                return result;
            }
            
            if (this.Entity.PayeeReminderFlag == true)
            {
                // With the flag on, a number is allowed only in phone mode, and an empty number
                // passes in any mode. For example, flag on, non-phone mode and number "123" fails,
                // while flag on, phone mode and the same number passes.
                if (this.Entity.PayeeReminderMode != ReminderMode.RmdMode_Phone && !string.IsNullOrEmpty(this.Entity.PayeeReminderNumber))
                {
                    this.AddError("PayeeReminderNumber", (int)PaymentTransferErrorCode.NotAllowedReminderNumber, string.Empty);
                    result = EntityValidationStatus.Exception;
                }
            }
            else if (this.Entity.PayeeReminderMode != ReminderMode.RmdMode_None)
            {
                // With the flag off, any mode other than None is an error, and the error is still
                // keyed to PayeeReminderNumber. A filled number with mode None is not rejected
                // here.
                this.AddError("PayeeReminderNumber", (int)PaymentTransferErrorCode.NotAllowedReminderMode, string.Empty);
                result = EntityValidationStatus.Exception;
            }
            return result;
        }

        /// <summary>
        /// Validates PayeeBankReminder
        /// </summary>
        /// <param name="changeType">The change type</param>
        /// <returns>Validation status</returns>
        [ValidatedProperty("PayeeBankReminderMode")]
        [ValidatedProperty("PayeeBankReminderNumber")]
        [ValidatedProperty("PayeeBankReminderFlag")]
        protected EntityValidationStatus PayeeBankReminderValidation(EntityChangeType changeType)
        {
            EntityValidationStatus result = EntityValidationStatus.Success;
            if (this.ForGUIonly == true)
            {
                return result;
            }
            
            if (this.Entity.PayeeBankReminderFlag == true)
            {
                // Same rule as the payee check, applied to the bank reminder fields and reported
                // with the bank-specific error codes.
                if (this.Entity.PayeeBankReminderMode != ReminderMode.RmdMode_Phone && !string.IsNullOrEmpty(this.Entity.PayeeBankReminderNumber))
                {
                    this.AddError("PayeeBankReminderNumber", (int)PaymentTransferErrorCode.NotAllowedBankReminderNumber, string.Empty);
                    result = EntityValidationStatus.Exception;
                }
            }
            else if (this.Entity.PayeeBankReminderMode != ReminderMode.RmdMode_None)
            {
                // The mode error is keyed to PayeeBankReminderNumber, not to the mode property.
                this.AddError("PayeeBankReminderNumber", (int)PaymentTransferErrorCode.NotAllowedBankReminderMode, string.Empty);
                result = EntityValidationStatus.Exception;
            }
            return result;
        }

        #endregion
    }
}
