/*
 * Validates the status of an international transfer by adding three checks to the inherited status
 * rules and handing them to two helper rule objects, one for external rules and one for
 * international rules. StartCheck creates both helpers for the transfer before the base check
 * runs. EndCheck ends and drops them, so each check cycle gets fresh helpers. Dispose releases
 * whichever helpers are still held.
 */
using Raldevio.Universe.Payment.Core.Services.Extentions;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
	internal class InternationalStatusValidator : TypedPaymentBaseStatusValidator<IInternationalTransfer>
	{
		private PaymentExternalRules<IInternationalTransfer> externalRules;
		private PaymentInternationalRules<IInternationalTransfer> _paymentInternationalRules;
		/// <summary>
		/// Readonly and set only in the constructor body, so any InitializeRules call made before
		/// that assignment sees false and registers no rules.
		/// </summary>
		private readonly bool doInitialize;

		public InternationalStatusValidator()
		{
			doInitialize = true;
			Initialization();
		}

		public override void Dispose()
		{
			if (externalRules != null)
			{
				// Nulling after disposing means a second Dispose, or a Dispose after EndCheck,
				// skips this helper.
				externalRules.Dispose();	externalRules = null;
			}
			if (_paymentInternationalRules != null)
			{
				_paymentInternationalRules.Dispose(); _paymentInternationalRules = null;
			}
			base.Dispose();
		}

		protected override void InitializeRules()
		{
			if (doInitialize)
			{
				base.InitializeRules();

				// The lambda reads the property when the rule runs, so it uses the helper that
				// StartCheck created for the current transfer.
				AddCheckRule(10, () => PaymentInternationalRules.ReferenceRequiredValidation());
				AddCheckRule(10, RequiredBeneficiaryValidation);
				AddCheckRule(20, RateValidation);
			}
		}

		public PaymentExternalRules<IInternationalTransfer> ExternalRules
		{
			get
			{
				if (externalRules == null)
				{
					externalRules = new PaymentExternalRules<IInternationalTransfer>();
				}
				return externalRules;
			}
		}
		public PaymentInternationalRules<IInternationalTransfer> PaymentInternationalRules
		{
			get
			{
				if (_paymentInternationalRules == null)
				{
					_paymentInternationalRules = new PaymentInternationalRules<IInternationalTransfer>();
				}
				return _paymentInternationalRules;
			}
		}

		public override void StartCheck(IInternationalTransfer transfer)
		{
			ExternalRules.StartCheck(transfer);
			PaymentInternationalRules.StartCheck(transfer);

			base.StartCheck(transfer);
		}

		/// <summary>
		/// Ends the check. Reset variables
		/// </summary>
		public override void EndCheck()
		{
			if (externalRules != null)
			{
				externalRules.EndCheck(); externalRules = null;
			}
			if (_paymentInternationalRules != null)
			{
				_paymentInternationalRules.EndCheck(); _paymentInternationalRules = null;
			}

			base.EndCheck();
		}

		protected bool RequiredBeneficiaryValidation()
		{
			return ExternalRules.RequiredBeneficiaryValidation();
		}

		protected bool RateValidation()
		{
			// Reads the field rather than the lazy property, so this rule must run between
			// StartCheck and EndCheck, while the helper exists.
			return _paymentInternationalRules.RateValidation(Transfer.Rate);
		}
	}
}
