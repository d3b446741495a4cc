namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators.DomesticFormatValidators
{
	using Raldevio.Universe.Payment.Core.Services.Extentions;
	using Raldevio.Universe.Payment.Services.CommonElements;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
	using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
	using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
	
	/// <summary>
	/// Base payment format validator rules
	/// </summary>
	/// <typeparam name="T">Type of domestic transfer</typeparam>
	internal class DomesticFormatRules<T> : BasePaymentFormatRules<T>
		where T : class, IDomesticBaseEntity
	{
		private bool forGUIonly;

		#region **************************** C o n s t r u c t o r s ********************************

		/// <summary>
		/// Initializes a new instance of the DomesticFormatRules class
		/// </summary>
		/// <param name="forGUIonly">For checks from GUI only flag</param>
		public DomesticFormatRules(bool forGUIonly)
		{
			// When this is true, most rules here return success without checking anything.
			this.forGUIonly = forGUIonly;
		}

		#endregion

		#region **************************** P r o p e r t i e s ***********************

		/// <summary>
		/// Gets or sets a value indicating whether use rule only for GUI validation
		/// </summary>
		public bool ForGUIonly
		{
			get
			{
				return this.forGUIonly;
			}
			set
			{
				this.forGUIonly = value;
			}
		}

		#endregion

		#region ************************** P u b l i c   m e t h o d s ***************************

		/// <summary>
		/// Validation of PriorityFlag
		/// </summary>
		/// <returns>The validation result</returns>
		public bool PriorityFlagValidation()
		{
			return this.FlagValidation(this.Transfer.PriorityFlag, "Priority");
		}

		/// <summary>
		/// Validation of flag of payee reminder
		/// </summary>
		/// <returns>The validation result</returns>
		public bool ReminderFlagValidation()
		{
			return this.FlagValidation(this.Transfer.PayeeReminderFlag, "Beneficiary reminder");
		}

		/// <summary>
		/// Validation of flag of payee reminder with combobox and textbox with phone number
		/// </summary>
		/// <returns>The validation result</returns>
		public bool ReminderFlagComboTextValidation()
		{
			// The phone number rule depends on flag, mode and number together, so all three are
			// passed.
			return this.ReminderFlagComboTextValidation(this.Transfer.PayeeReminderFlag, this.Transfer.PayeeReminderMode, this.Transfer.PayeeReminderNumber, this.Transfer, "Beneficiary reminder number");
		}

		/// <summary>
		/// Validation of flag of payee bank reminder with combobox and with phone number
		/// </summary>
		/// <returns>The validation result</returns>
		public bool BankReminderFlagComboTextValidation()
		{
			return this.ReminderFlagComboTextValidation(this.Transfer.PayeeBankReminderFlag, this.Transfer.PayeeBankReminderMode, this.Transfer.PayeeBankReminderNumber, this.Transfer, "Beneficiary bank reminder number");
		}

		/// <summary>
		/// Validation of flag of payee bank reminder
		/// </summary>
		/// <returns>The validation result</returns>
		public bool BankReminderFlagValidation()
		{
			// The message label names the number even though only the flag is checked.
			return this.FlagValidation(this.Transfer.PayeeBankReminderFlag, "Beneficiary bank reminder number");
		}

		/// <summary>
		/// Validation of BeneficiaryIDRequiredFlag
		/// </summary>
		/// <returns>The validation result</returns>
		public bool BeneficiaryIDRequiredFlagValidation()
		{
			return this.FlagValidation(this.Transfer.BeneficiaryIDRequiredFlag, "Beneficiary ID required");
		}

		/// <summary>
		/// Validation of ExclusiveSettlementFlag
		/// </summary>
		/// <returns>The validation result</returns>
		public bool ExclusiveSettlementFlagValidation()
		{
			return this.FlagValidation(this.Transfer.ExclusiveSettlementFlag, "Exclusive payment");
		}

		/// <summary>
		/// Validation of ContractSettlementFlag
		/// </summary>
		/// <returns>The validation result</returns>
		public bool ContractSettlementFlagValidation()
		{
			return this.FlagValidation(this.Transfer.ContractSettlementFlag, "Contract settlement");
		}

		/// <summary>
		/// Validation of IntercompanyFlag
		/// </summary>
		/// <returns>The validation result</returns>
		public bool IntercompanyFlagValidation()
		{
			return this.FlagValidation(this.Transfer.IntercompanyFlag, "Intercompany");
		}
		
		/// <summary>
		/// Validation of purpose with different DomesticFormatAddendaType
		/// </summary>
		/// <param name="purposes">Array of allowed purposes</param>		
		/// <returns>The validation result</returns>
		public bool PurposeValidation(PurposeType[] purposes)
		{
			// A GUI-only check always passes, so purpose is enforced only outside the GUI.
			if (this.ForGUIonly)
			{
				return true;
			}
			// A purpose not in the given array fails with a warning.
			if (!this.IsIn(this.Transfer.Purpose, purposes))
			{
				this.Transfer.AddWarning("Invalid purpose");
				return false;
			}
			return true;
		}

		/// <summary>
		/// Validation of allocation of charges
		/// </summary>
		/// <param name="allocationOfChargesArr">Array of allowed codes</param>		
		/// <returns>Validation result</returns>
		public bool AllocationOfChargesValidation(DomesticAllocationOfCharges[] allocationOfChargesArr)
		{
			if (this.ForGUIonly)
			{
				return true;
			}
			// The condition is negated because it describes the failing case: a flag not in the
			// allowed codes.
			return this.ConditionValidation(!this.IsIn(this.Transfer.DisbursementFlag, allocationOfChargesArr), "Allocation of charges");
		}

		/// <summary>
		/// Validation of domestic reason with diffrenet lengthes of lines
		/// </summary>
		/// <param name="len">Maximal length of single line</param>
		/// <returns>The validation result</returns>		
		public bool DomesticReason1Validation(int len)
		{
			if (this.ForGUIonly)
			{
				return true;
			}
			// Line 1 may be up to len characters and lines 2 to 4 must be empty, so the reason
			// fits a single line.
			if (!this.Transfer.Reasons.Line1.IsStringTooLong(len) &&
				string.IsNullOrEmpty(this.Transfer.Reasons.Line2) &&
				string.IsNullOrEmpty(this.Transfer.Reasons.Line3) &&
				string.IsNullOrEmpty(this.Transfer.Reasons.Line4)
				)
			{
				return true;
			}
			this.Transfer.AddWarning("The length of the Reason is too high");
			return false;
		}

		/// <summary>
		/// Validation of domestic reason with diffrenet lengthes of lines
		/// </summary>
		/// <returns>The validation result</returns>
		public bool DomesticReason2Validation()
		{
			if (this.ForGUIonly)
			{
				return true;
			}
			// Two lines of up to 35 characters each are allowed; lines 3 and 4 must be empty.
			if (!this.Transfer.Reasons.Line1.IsStringTooLong(35) &&
				!this.Transfer.Reasons.Line2.IsStringTooLong(35) &&
				string.IsNullOrEmpty(this.Transfer.Reasons.Line3) &&
				string.IsNullOrEmpty(this.Transfer.Reasons.Line4)
				)
			{
				return true;
			}
			this.Transfer.AddWarning("The length of the Reason is too high");
			return false;
		}

		/// <summary>
		/// Validation of domestic reason with diffrenet lengthes of lines
		/// </summary>
		/// <returns>The validation result</returns>
		public bool Reason3ACHValidation()
		{
			// Unlike the other reason rules, this one has no GUI-only bypass; line 3 is limited to
			// 10 characters.
			if (!this.Transfer.Reasons.Line1.IsStringTooLong(35) &&
				!this.Transfer.Reasons.Line2.IsStringTooLong(35) &&
				!this.Transfer.Reasons.Line3.IsStringTooLong(LimitConst.DomReason3LengthACH) &&
				string.IsNullOrEmpty(this.Transfer.Reasons.Line4)
				)
			{
				return true;
			}
			this.Transfer.AddWarning("The length of the Reason is too high");
			return false;
		}

		#endregion
	}
}
