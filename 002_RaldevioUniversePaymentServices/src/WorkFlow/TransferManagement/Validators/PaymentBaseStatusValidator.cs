namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
	using System;
	using Raldevio.Universe.Kernel.Entities;
	using Raldevio.Universe.Payment.Core.Services;
	using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
	using Raldevio.Universe.Payment.Core.Services.TransferManagement;
	using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

	/// <summary>
	/// Validate payment base entity
	/// </summary>
	/// <typeparam name="T">Type of entity</typeparam>
	internal class PaymentBaseStatusValidator<T> : BaseStatusValidator<T>
	where T : class, IPaymentBaseEntity
	{
		#region ************************** P r o t e c t e d   m e t h o d s ***********************

		/// <summary>
		/// Initialize validation rules
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();
			// Both the account code and its ID are checked, so a code without a resolved ID still
			// fails.
			this.AddCheckRule(10, this.DebitAccountRequiredValidation);
			this.AddCheckRule(10, this.DebitAccountIDValidation);
			this.AddCheckRule(20, this.RequiredAmountCurrencyCodeValidation);
			this.AddCheckRule(20, this.AmountMinValueValidation);
		}

		#endregion

		#region ************************** P r i v a t e   m e t h o d s ***************************

		/// <summary>
		/// Required validation of Debit account
		/// </summary>
		/// <returns>The validation result</returns>
		protected bool DebitAccountRequiredValidation()
		{
			return this.StringRequiredValidation(this.Transfer.DebitAccount, "Payer debit account code");
		}

		/// <summary>
		/// Required validation of DebitAccountID
		/// </summary>
		/// <returns>The validation result</returns>
		protected bool DebitAccountIDValidation()
		{
			// A null ID and a zero or negative ID are treated alike as missing.
			if (this.Transfer.DebitAccountID == null || this.Transfer.DebitAccountID <= 0)
			{
				this.Transfer.AddWarning("The debit account RIB is required");
				return false;
			}
			return true;
		}

		/// <summary>
		/// Required validation of Amount currency code
		/// </summary>
		/// <returns>The validation result</returns>
		protected bool RequiredAmountCurrencyCodeValidation()
		{
			bool result = true;
			if (StringRequiredValidation(this.Transfer.CurrencyCode, "Amount currency") == false)
			{
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Validation of minimal value of amount
		/// </summary>
		/// <returns>The validation result</returns>
		protected bool AmountMinValueValidation()
		{
			// Amounts below 0.001 are rejected, so zero and negative amounts fail while 0.001
			// itself is checked by the shared service.
			return TransferService.AmountMinValueValidation(this.Transfer.Amount, 0.001m, this.Transfer, "Transaction amount");
		}

		#endregion
	}
}
