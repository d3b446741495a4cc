namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
	using System;
	using Raldevio.Universe.Payment.Core.Services;
	using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
	using Raldevio.Universe.Payment.Core.Services.TransferManagement;
	using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;

	/// <summary>
	/// Validate typed payment base entity
	/// </summary>
	/// <typeparam name="T">Type of entity</typeparam>
	internal class TypedPaymentBaseStatusValidator<T> : PaymentBaseStatusValidator<T>
	where T : class, ITypedPaymentBaseEntity
	{
		#region ************************** P r o t e c t e d   m e t h o d s ***********************

		/// <summary>
		/// Initialize validation rules
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();
			// Added after the base rules, so debit account, currency and amount checks also apply
			// to typed entities.
			this.AddCheckRule(10, this.ApplicantCodeRequiredValidation);
		}

		#endregion

		#region ************************** P r i v a t e   m e t h o d s ***************************

		/// <summary>
		/// Required validation of Applicant code
		/// </summary>
		/// <returns>The validation result</returns>
		protected bool ApplicantCodeRequiredValidation()
		{
			return this.StringRequiredValidation(this.Transfer.ApplicantCode, "Applicant");
		}

		#endregion
	}
}
