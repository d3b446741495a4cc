namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.CommercialFormatValidators
{
	using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
	using Raldevio.Universe.Payment.Services.CommonElements;
	using Raldevio.Universe.Payment.Services.CommonElements.Formats;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
	using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

	/// <summary>
	/// Validator of Andorre format VIRCOM400
	/// </summary>
	internal class Commercial_VIRCOM400_FormatValidator : CommercialFormatValidator
	{
		#region **************************** C o n s t r u c t o r s ********************************

		/// <summary>
		/// Initializes a new instance of the Commercial_VIRCOM400_FormatValidator class
		/// </summary>
		public Commercial_VIRCOM400_FormatValidator()
			: this(new RuleValidator())
		{
			// Nothing
		}

		/// <summary>
		/// Initializes a new instance of the Commercial_VIRCOM400_FormatValidator class
		/// </summary>
		/// <param name="validator">Validator</param>
		public Commercial_VIRCOM400_FormatValidator(RuleValidator validator)
			: base(validator)
		{
			// Nothing
		}

		#endregion

		#region ************************** P r o t e c t e d   m e t h o d s ***********************

		/// <summary>
		/// Initialize fields
		/// </summary>
		protected override void InitializeFields()
		{
			base.InitializeFields();
			// References are limited to 10 characters for this format, against 12 for PAYEXT96A.
			this.referenceLength = 10;
			this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Com_VIRCOM400, CommercialMethodOfPayment>(typeof(MethodOfPayment_Com_VIRCOM400));
			this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Com_VIRCOM400, InternationalAllocationOfCharges>(typeof(AllocationOfCharges_Com_VIRCOM400));
		}

		/// <summary>
		/// Initialize validation rules
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();
			// Uses the plain applicant and payer check, where PAYEXT96A uses the
			// interchange-issuer variant.
			this.AddCheckRule(10, this.ApplicantAndPayerValidation);
			this.AddCheckRule(20, this.ReasonsValidation);
			// The disbursement flag is required here, with no fixed value enforced.
			this.AddCheckRule(20, this.RequiredDisbursementFlagValidation);
			this.AddCheckRule(60, this.CountryCodeEconomicTypeVIRCOM400Validation);
		}

		#endregion

		#region **************************** P r i v a t e   m e t h o d s ***************************

		/// <summary>
		/// Validation of country code and economic type
		/// </summary>
		/// <returns>The validation result</returns>
		protected bool CountryCodeEconomicTypeVIRCOM400Validation()
		{
			// Passes false to the shared check, which is the one difference from the PAYEXT96A
			// rule.
			return this.CountryCodeEconomicTypeValidation(false);
		}

		#endregion
	}
}
