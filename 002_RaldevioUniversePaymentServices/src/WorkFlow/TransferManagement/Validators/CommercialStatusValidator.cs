namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
	using System;
	using System.Linq;
	using Raldevio.Universe.Kernel.Entities;
	using Raldevio.Universe.Payment.Core.Services;
	using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
	using Raldevio.Universe.Payment.Core.Services.TransferManagement;
	using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
	using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

	/// <summary>
	/// The commercial transfer status validator
	/// </summary>
	internal class CommercialStatusValidator : TypedPaymentBaseStatusValidator<ICommercialTransfer>
	{
		private PaymentExternalRules<ICommercialTransfer> externalRules;
		private readonly bool doInitialize;

		#region **************************** C o n s t r u c t o r s ********************************

		/// <summary>
		/// Initializes a new instance of the CommercialStatusValidator class
		/// </summary>
		public CommercialStatusValidator()
		{
			// Set before Initialization so that InitializeRules, which reads this flag, adds the
			// rules during construction.
			this.doInitialize = true;
			this.Initialization();
		}

		#endregion

		#region ************************** P r o t e c t e d   m e t h o d s ***********************

		/// <summary>
		/// Free allocated resources
		/// </summary>
		public override void Dispose()
		{
			if (this.externalRules != null)
			{
				this.externalRules.Dispose();
				this.externalRules = null;
			}
			base.Dispose();
		}

		/// <summary>
		/// Initialize validation rules
		/// </summary>
		protected override void InitializeRules()
		{
			// The flag is readonly and only the constructor sets it, so a rule-setup call before
			// that point adds nothing.
			if (this.doInitialize == true)
			{
				base.InitializeRules();
				// The rules read ExternalRules when they run, so they use the helper of the current check.
				this.AddCheckRule(10, () => this.ExternalRules.ReferenceRequiredValidation());
				this.AddCheckRule(10, () => this.ExternalRules.RequiredBeneficiaryValidation());
				this.AddCheckRule(20, this.AllocationOfChargesValidation);
				this.AddCheckRule(20, this.MethodOfPaymentCommentValidation);
				this.AddCheckRule(30, this.InvoicesValidation);
			}
		}

		#endregion

		#region **************************** P r o p e r t i e s ***********************

		/// <summary>
		/// Gets external rules providing
		/// </summary>
		private PaymentExternalRules<ICommercialTransfer> ExternalRules
		{
			get
			{
				// Created lazily because EndCheck and Dispose set the field back to null.
				if (this.externalRules == null)
				{
					this.externalRules = new PaymentExternalRules<ICommercialTransfer>();
				}
				return this.externalRules;
			}
		}

		#endregion

		#region ************************** P u b l i c   m e t h o d s ***************************

		/// <summary>
		/// Adds transfer for validation
		/// </summary>
		/// <param name="transfer">Transfer to validate</param>
		public override void StartCheck(ICommercialTransfer transfer)
		{
			// The helper must see the transfer before the base starts its checks, because the
			// reference and beneficiary rules run on it.
			this.ExternalRules.StartCheck(transfer);
			base.StartCheck(transfer);
		}

		/// <summary>
		/// End transfer validation
		/// </summary>
		public override void EndCheck()
		{
			// Checks the field instead of the property so ending a check never creates a new
			// helper.
			if (this.externalRules != null)
			{
				this.ExternalRules.EndCheck();
				// Dropped after each check; the next StartCheck builds a fresh helper through the
				// property.
				this.externalRules = null;
			}
			base.EndCheck();
		}

		#endregion

		#region ************************** P r i v a t e   m e t h o d s ***************************

		/// <summary>
		/// Validate allocation of charges
		/// </summary>
		/// <returns>Validation result</returns>
		protected bool AllocationOfChargesValidation()
		{
			// Only regime type 122 forbids a disbursement account; other regimes pass this rule.
			if (this.Transfer.SetupProfileInfo.RegimeType == (int)VB6RegimsEnum.PAI_RGM_COM_PAYEXT912CL)
			{
				// Either a disbursement account code or its ID is enough to fail.
				if (!string.IsNullOrEmpty(this.Transfer.DisbursementAccount) || this.Transfer.DisbursementAccountID.HasValue)
				{
					this.Transfer.AddWarning("The allocation of charges is not correct");
					return false;
				}
			}
			return true;
		}

		/// <summary>
		/// Validate invoices
		/// </summary>
		/// <returns>Validation result</returns>
		protected bool InvoicesValidation()
		{
			// Both sides are rounded to the currency's decimal places, so 100.004 and 100.00 match
			// for a currency with two places.
			int decPlaces = this.Transfer.CurrencyDecimalPlaces;
			if (Math.Round(this.Transfer.Amount, decPlaces) != Math.Round(this.Transfer.GetInvoicesTotal(), decPlaces))
			{
				this.Transfer.AddWarning("The Transaction amount is different from the sum of the entered invoices");
				return false;
			}
			return true;
		}

		/// <summary>
		/// Validate MethodOfPaymentComment
		/// </summary>
		/// <returns>Validation result</returns>
		protected bool MethodOfPaymentCommentValidation()
		{
			// This comment must stay empty; any text fails the rule.
			return this.EmptyStringRequiredValidation(this.Transfer.MethodOfPaymentComment, "Payment mode comment");
		}

		#endregion
	}
}
