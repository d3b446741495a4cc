/*
 * Pairs the PurposeType enumeration with Int16 through EnumNumBaseConverter. It also builds a
 * table from each listed PurposeType value to its display text in the Services.SR resources. A
 * PurposeTypeLoc fills its dictionary once, in its constructor, and exposes it as a public field
 * for lookups.
 */
using System;
using System.Collections.Generic;
using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Payment.WorkFlow.TransferManagement
{

	/// <summary>
	/// Adds no members; all behaviour comes from EnumNumBaseConverter with PurposeType and Int16 as
	/// its type arguments.
	/// </summary>
	public class PurposeTypePropertyConverter : EnumNumBaseConverter<PurposeType, Int16>
	{
	}

	public class PurposeTypeLoc
	{
		/// <summary>
		/// The field is public and writable, so callers can read or change entries after
		/// construction. For a value with no entry the indexer throws KeyNotFoundException, while
		/// TryGetValue returns false.
		/// </summary>
		public Dictionary<PurposeType, string> Localization;

		public PurposeTypeLoc ()
		{
			// The capacity is the number of enum members counted by Enum.GetValues; it only
			// presizes the dictionary and neither adds nor limits keys.
			Localization = new Dictionary<PurposeType, string>(Enum.GetValues(typeof(PurposeType)).Length);
			InitLocalizationList();
		}

		private void InitLocalizationList()
		{
			// Dictionary.Add throws ArgumentException when a key is already present, so listing a
			// PurposeType twice makes the constructor fail. The SR texts are read each time an
			// instance is built.
			Localization.Add( PurposeType.None, Services.SR.PurposeTypeNone );
			Localization.Add( PurposeType.Salary, Services.SR.PurposeTypeSalary );
			Localization.Add( PurposeType.Supplier, Services.SR.PurposeTypeSupplier );
			Localization.Add( PurposeType.Retirement, Services.SR.PurposeTypeRetirement );
			Localization.Add( PurposeType.HousingBenefit, Services.SR.PurposeTypeHousingBenefit );
			Localization.Add( PurposeType.Standard, Services.SR.PurposeTypeStandard );
			Localization.Add( PurposeType.FamilyAllowances, Services.SR.PurposeTypeFamilyAllowances );
			Localization.Add( PurposeType.IncomeSubstitutionBenefit, Services.SR.PurposeTypeIncomeSubstitutionBenefit );
			Localization.Add( PurposeType.PublicAuthorityPayments, Services.SR.PurposeTypePublicAuthorityPayments );  
			Localization.Add( PurposeType.SecretarialOffice, Services.SR.PurposeTypeSecretarialOffice );
			Localization.Add( PurposeType.ProcedureSecretarialOffice, Services.SR.PurposeTypeProcedureSecretarialOffice);
			Localization.Add( PurposeType.ExpenseAccount, Services.SR.PurposeTypeExpenseAccount);
			Localization.Add( PurposeType.ElectricityPayment, Services.SR.PurposeTypeElectricityPayment);
			Localization.Add( PurposeType.VATPayment, Services.SR.PurposeTypeVATPayment);
			Localization.Add( PurposeType.HouseRevenue, Services.SR.PurposeTypeHouseRevenue);
			Localization.Add( PurposeType.IntFXMarketTransaction, Services.SR.PurposeTypeIntFXMarketTransaction);
            Localization.Add(PurposeType.Other, Services.SR.PurposeTypeOther);
			Localization.Add( PurposeType.CashManagementTransfer, Services.SR.PurposeTypeCashManagementTransfer );
			Localization.Add( PurposeType.TradeSettlementPayment, Services.SR.PurposeTypeTradeSettlementPayment );
			Localization.Add( PurposeType.Dividend, Services.SR.PurposeTypeDividend );
			Localization.Add( PurposeType.Hedging, Services.SR.PurposeTypeHedging );
			Localization.Add( PurposeType.IntraCompanyPayment, Services.SR.PurposeTypeIntraCompanyPayment );
			Localization.Add( PurposeType.Interest, Services.SR.PurposeTypeInterest );
			Localization.Add( PurposeType.Loan, Services.SR.PurposeTypeLoan );
			Localization.Add( PurposeType.Securities, Services.SR.PurposeTypeSecurities );
			Localization.Add( PurposeType.SocialSecurityBenefit, Services.SR.PurposeTypeSocialSecurityBenefit );
			Localization.Add( PurposeType.TaxPayment, Services.SR.PurposeTypeTaxPayment );
			Localization.Add( PurposeType.Trade, Services.SR.PurposeTypeTrade );
			Localization.Add( PurposeType.ValueAddedTaxPayment, Services.SR.PurposeTypeValueAddedTaxPayment );
			Localization.Add( PurposeType.WithHolding, Services.SR.PurposeTypeWithHolding );
			Localization.Add( PurposeType.Treasury, Services.SR.PurposeTypeTreasury );
			Localization.Add( PurposeType.SettledViaNetSettlementSystem, Services.SR.PurposeTypeSettledViaNetSettlementSystem );
			Localization.Add( PurposeType.PayEquivalentInCurrency, Services.SR.PurposeTypePayEquivalentInCurrency );
		} // InitLocalizationList
	} // PurposeTypeLoc
}
