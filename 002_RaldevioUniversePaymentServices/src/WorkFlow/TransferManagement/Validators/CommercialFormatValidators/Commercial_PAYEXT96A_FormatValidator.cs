namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.CommercialFormatValidators
{
	using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
	using Raldevio.Universe.Payment.Services.CommonElements;
	using Raldevio.Universe.Payment.Services.CommonElements.Formats;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
	using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

	/// <summary>
	/// Validator of Andorre format PAYEXT96A
	/// </summary>
	internal class Commercial_PAYEXT96A_FormatValidator : CommercialFormatValidator
	{
		#region **************************** C o n s t r u c t o r s ********************************

		/// <summary>
		/// Initializes a new instance of the Commercial_PAYEXT96A_FormatValidator class
		/// </summary>
		public Commercial_PAYEXT96A_FormatValidator()
			: this(new RuleValidator())
		{
			// Nothing
		}

		/// <summary>
		/// Initializes a new instance of the Commercial_PAYEXT96A_FormatValidator class
		/// </summary>
		/// <param name="validator">Validator</param>
		public Commercial_PAYEXT96A_FormatValidator(RuleValidator validator)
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
			// The base runs first so the format-specific reference length, payment methods and
			// charge codes below overwrite its defaults.
			base.InitializeFields();
			this.referenceLength = 12;
			// Both arrays are built from the format's own enum type, so adding a member to that
			// enum widens what this format accepts.
			this.methodsOfPayment = this.ruleValidator.ConvertArray<MethodOfPayment_Com_PAYEXT96A, CommercialMethodOfPayment>(typeof(MethodOfPayment_Com_PAYEXT96A));
			this.allocationOfCharges = this.ruleValidator.ConvertArray<AllocationOfCharges_Com_PAYEXT96A, InternationalAllocationOfCharges>(typeof(AllocationOfCharges_Com_PAYEXT96A));
		}

		/// <summary>
		/// Initialize validation rules
		/// </summary>
		protected override void InitializeRules()
		{
			base.InitializeRules();
			// The first argument groups rules by level; the format rules are added after the base
			// rules so both sets run.
			this.AddCheckRule(10, this.ApplicantAndPayerInterchangeIssuerFlagValidation);
            this.AddCheckRule(20, this.CommercialDisbursementFlagValidation);
			this.AddCheckRule(20, this.ReasonsValidation);
			this.AddCheckRule(60, this.CountryCodeEconomicTypeValidation);
		}

		#endregion

		#region **************************** P r i v a t e   m e t h o d s ***************************

		/// <summary>
		/// Validation of country code and economic type
		/// </summary>
		/// <returns>The validation result</returns>
		protected bool CountryCodeEconomicTypeValidation()
		{
			// Passes true, unlike VIRCOM400 which passes false to the same check.
			return this.CountryCodeEconomicTypeValidation(true);
		}

        /// <summary>
        /// Validation of commercial disbursement flag
        /// </summary>
        /// <returns>The validation result</returns>
        protected bool CommercialDisbursementFlagValidation()
        {
            bool result = true;
            // Only the issuer allocation is accepted here, even though the allowed charge codes
            // are also loaded from the format enum.
            if (this.Transfer.DisbursementFlag != InternationalAllocationOfCharges.IntChgMode_Issuer)
            {
                // A mismatch adds a warning and fails the rule rather than throwing.
                this.Transfer.AddWarning("The allocation of charges is not correct");
                result = false;
            }
            return result;
        }

        #endregion
	}
}
