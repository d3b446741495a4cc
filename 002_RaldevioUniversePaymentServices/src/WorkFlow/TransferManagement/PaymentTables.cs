/*
 * Holds the table, relation and column names used by the transfer managers and accessors as string
 * constants. PaymentTables names the database tables. PaymentRelations names the relations from
 * the PAYMENT table to each child table. PaymentOrderFields and DomesticTransferFields list the
 * column names of the PAYMENT table and of the domestic child table. Several column names appear
 * in both field classes with identical text, so a change to one constant does not carry over to
 * the other.
 */
namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// All members are const strings, so their values are compiled into each calling assembly, and
    /// changing one needs those callers rebuilt.
    /// </summary>
    public class PaymentTables
    {
        /// <summary>
        /// order table
        /// </summary>
        public const string PaymentOrder = "PAYMENT";
        
        /// <summary>
        /// domestic transfer table
        /// </summary>
		public const string DomesticTransfer = "DOMESTIC_TRANSFER";
        
        /// <summary>
        /// International transfer table
        /// </summary>
        public const string InternationalTransfer = "INTERNAT_TRANSFER";
        
        /// <summary>
        /// commercial transfer table
        /// </summary>
        public const string CommercialTransfer = "COMMERC_TRANSFER";

        /// <summary>
        /// Commercial Invoice
        /// </summary>
        public const string CommercialInvoices = "COMMERC_INVOICES";

        /// <summary>
        /// Domestic Treasury Transfer table
        /// </summary>
        public const string DomesticTreasuryTransfer = "CASH_TRANSFER";

        /// <summary>
        /// International Treasury Transfer table
        /// </summary>
        public const string InternationalTreasuryTransfer = "INTRAGRP_TRANSFER";

        /// <summary>
        /// Payment Remittance table
        /// Nominative Remittance
        /// </summary>
        public const string PaymentRemittance = "DEPOSIT";

        /// <summary>
        /// A table name with no summary of its own. Its text starts with PAYMENT_, as the relation
        /// names below do, but it sits among the table names.
        /// </summary>
        public const string PaymentSetupInfo = "PAYMENT_SEPA_ADDINFO";
    }

    /// <summary>
    /// Each relation name is "PAYMENT_" followed by a child table name. For example,
    /// PaymentDomestic is "PAYMENT_" plus "DOMESTIC_TRANSFER", the text of
    /// PaymentTables.DomesticTransfer.
    /// </summary>
    public class PaymentRelations
    {
        /// <summary>
        /// relation between Payment and DomesticTransfer tables
        /// </summary>
        public const string PaymentDomestic               = "PAYMENT_DOMESTIC_TRANSFER";
		/// <summary>
		/// Follows the same pattern with CASH_TRANSFER, the text of
		/// PaymentTables.DomesticTreasuryTransfer.
		/// </summary>
		public const string PaymentDomesticTreasury       = "PAYMENT_CASH_TRANSFER";
        /// <summary>
        /// Follows the same pattern with COMMERC_TRANSFER, the text of
        /// PaymentTables.CommercialTransfer.
        /// </summary>
        public const string PaymentCommercial             = "PAYMENT_COMMERC_TRANSFER";
        /// <summary>
        /// Follows the same pattern with INTERNAT_TRANSFER, the text of
        /// PaymentTables.InternationalTransfer.
        /// </summary>
        public const string PaymentInternational          = "PAYMENT_INTERNAT_TRANSFER";
        /// <summary>
        /// Follows the same pattern with INTRAGRP_TRANSFER. This full text is also the child-row
        /// key passed by InternationalTreasuryTransferAccessor.
        /// </summary>
        public const string PaymentInternationalTreasury  = "PAYMENT_INTRAGRP_TRANSFER";

        /// <summary>
        /// relation between Payment and Seal tables
        /// </summary>
        public const string PaymentSealing = "PAYMENT_PAYMENT_SEALING";
    }

	/// <summary>
	/// Column names of the PAYMENT table. PaymentOrder's TableBinding attributes use CASH_CMP and
	/// R_CASH_ACCOUNT_ID, the texts of CmpPayeeCode and CmpPayeeAccountID below, and each manager
	/// filters on TransactionCategory.
	/// </summary>
	public class PaymentOrderFields
	{
        /// <summary>
        /// TransactionCode and TransactionNumber are different columns, TRANSACTION_CODE and
        /// PAYMENT_CODE.
        /// </summary>
        public const string TransactionCode         = "TRANSACTION_CODE";
        public const string TransactionNumber       = "PAYMENT_CODE"; // transaction code ( WC-30-1-0000000012)
        public const string Reference               = "REFERENCE";
        public const string LinkNumber              = "LINK_NUMBER";
        public const string Status                  = "STATUS";

	    /// <summary>
	    /// ApplicantCode has the same text as DomesticTransferFields.ApplicantCode, which the
	    /// accessors read from the child row instead.
	    /// </summary>
	    public const string ApplicantCode           = "BENEFICIARY_CMP"; // paying company code ( re-debet )
        public const string PayerCode               = "CMP_CODE";  // debet company code ( to debet )
        public const string DebitAccount            = "ACC_CODE"; // debet account code
        /// <summary>
        /// The debit account is stored twice, as a code and as an ID, the same split used for the
        /// cash account below (CASH_ACC and R_CASH_ACCOUNT_ID).
        /// </summary>
        public const string DebitAccountID          = "R_ACCOUNT_ID"; // debet account id

        /// <summary>
        /// THPBeneficiaryCode and THPPayeeCode are distinct columns, BENEFICIARY_CLIENT and
        /// CLIENT_CODE, even though both carry the same trailing comment.
        /// </summary>
        public const string THPBeneficiaryCode      = "BENEFICIARY_CLIENT"; // thirdparty code
        public const string THPPayeeCode            = "CLIENT_CODE"; // thirdparty code
        public const string THPPayeeCurrencyCode    = "CLIENT_BANK_CUR"; // thirdparty currency code (currency of bank)
        public const string THPPayeeAccountID       = "R_CLIENT_BANK_ID"; // thirdparty bank id

        /// <summary>
        /// InternationalTreasuryTransferAccessor.GetCmpBeneficiaryCodeInt reads this column name
        /// from its child row.
        /// </summary>
        public const string CmpBeneficiaryCode      = "BEN_CASH_CMP"; // cash company code (beneficiary company )
        public const string CmpPayeeCode            = "CASH_CMP"; // cash company code
        public const string CmpPayeeAccount         = "CASH_ACC"; // cash account number
        /// <summary>
        /// PaymentOrder.CmpPayeeAccountID binds to this column through TableBinding and holds it as
        /// a nullable Int32.
        /// </summary>
        public const string CmpPayeeAccountID       = "R_CASH_ACCOUNT_ID"; // cash account id

        public const string CurrencyCode            = "CUR_CODE";
        public const string TransactionAmount       = "AMOUNT";
        public const string TransactionDate         = "BOOK_DATE";
        /// <summary>
        /// SELL_BY_DATE is also the text of DomesticTransferFields.ValueDate.
        /// </summary>
        public const string ValueDate               = "SELL_BY_DATE";
        public const string BudgetCode              = "BUDGET_CODE";
        /// <summary>
        /// AIM is also DomesticTransferFields.Purpose, which the accessors read as an Int16 code
        /// and cast to PurposeType.
        /// </summary>
        public const string Purpose                 = "AIM";
        /// <summary>
        /// The reason is split over four columns, PURPOSE_LINE1 to PURPOSE_LINE4.
        /// </summary>
        public const string Reason1                 = "PURPOSE_LINE1";
        public const string Reason2                 = "PURPOSE_LINE2";
        public const string Reason3                 = "PURPOSE_LINE3";
        public const string Reason4                 = "PURPOSE_LINE4";
        /// <summary>
        /// InternationalTreasuryTransferAccessor reads CHARGE_ACC through this constant from its
        /// child row.
        /// </summary>
        public const string DisbursementAccount     = "CHARGE_ACC";
        /// <summary>
        /// FreeText1 and FreeText2 are defined here, while FreeText3 (VARIOUS_LINE3) sits in
        /// DomesticTransferFields.
        /// </summary>
        public const string FreeText1               = "VARIOUS_LINE1";
        public const string FreeText2               = "VARIOUS_LINE2";


        /// <summary>
        /// Each workflow step is stored as a date column paired with a user ID column: creation,
        /// update, validation, permission, preparation and delivery.
        /// </summary>
        public const string CreationDate            = "CREATION_DATE";
        public const string CreationUserID          = "CREATION_USER_ID";

        public const string UpdateDate              = "UPDATE_DATE";
        public const string UpdateUserID            = "UPDATE_USER_ID";

        public const string ValidationDate          = "VALIDATION_DATE";
        public const string ValidationUserID        = "VALIDATION_USER_ID";

        public const string PermissionDate          = "PERMISSION_DATE";
        public const string PermissionUserID        = "PERMISSION_USER_ID";

        public const string PreparationDate         = "PREPARATION_DATE";
        public const string PreparationUserID       = "PREPARATION_USER_ID";

        public const string DeliveryDate            = "DELIVERY_DATE";
        public const string DeliveryUserID          = "DELIVERY_USER_ID";

        public const string Origin                  = "ORIGIN";
        public const string OriginText              = "ORIGIN_TEXT";
        /// <summary>
        /// TICKET_FLAG has the same text as DomesticTransferFields.TicketFlag.
        /// </summary>
        public const string TicketFlag              = "TICKET_FLAG";

        /// <summary>
        /// The signing, sending and payment dates have no paired user ID column, unlike the steps
        /// above.
        /// </summary>
        public const string SigningDate             = "SIGNING_DATE";
        public const string SendingDate             = "SENDING_DATE";
        public const string PaymentDate             = "PAYMENT_DATE";
        public const string CountryCode             = "COUNTRY_CODE";
        public const string EconomicCode            = "ECO_CODE";

        public const string PaymentID               = "PAYMENT_ID"; // DB
        /// <summary>
        /// SITE_NUMBER is also the text of DomesticTransferFields.SiteNumber.
        /// </summary>
        public const string SiteNumber              = "SITE_NUMBER";
        /// <summary>
        /// The TYPE column holds the transaction category. Each manager's load query compares it
        /// with the integer value of one TransactionCategories member.
        /// </summary>
        public const string TransactionCategory     = "TYPE";


        /// <summary>
        /// These column names begin with DEPOSIT and DEP, and PaymentTables.PaymentRemittance is
        /// the DEPOSIT table.
        /// </summary>
        public const string RemittanceNumber = "DEPOSIT_CODE";
        public const string RemittanceSiteNumber = "DEP_SITE_NUMBER";

        public const string FormatCode              = "FORMAT_CODE";
        public const string RegimeCode              = "REGIME_CODE";
        public const string ProtocolCode            = "PROTOCOL_CODE";
        public const string Correspondence          = "CORRESPONDENCE";

        /// <summary>
        /// Flag columns stored on the PAYMENT row itself, not on a child row.
        /// </summary>
        public const string AdjustFlag              = "ADJUST_FLAG";
        public const string CashFlag                = "CASH_FLAG";
		public const string THPOccasionalFlag       = "THP_EXTRA_FLAG";
        public const string Rank                    = "RANK";
        public const string ExportedFlag            = "EXPORTED";

        /// <summary>
        /// Ten extra text columns whose names equal their constant names. PaymentOrder exposes
        /// ZU_01 to ZU_10 through IPaymentBaseEntity.
        /// </summary>
        public const string ZU_01                   = "ZU_01";
        public const string ZU_02                   = "ZU_02";
        public const string ZU_03                   = "ZU_03";
        public const string ZU_04                   = "ZU_04";
        public const string ZU_05                   = "ZU_05";
        public const string ZU_06                   = "ZU_06";
        public const string ZU_07                   = "ZU_07";
        public const string ZU_08                   = "ZU_08";
        public const string ZU_09                   = "ZU_09";
        public const string ZU_10                   = "ZU_10";

	}

	/// <summary>
	/// Column names read from child rows by both accessors. InternationalTreasuryTransferAccessor
	/// mixes these with literal names of its own.
	/// </summary>
	public class DomesticTransferFields
	{
        /// <summary>
        /// ApplicantCode, ValueDate, Purpose, TicketFlag, SiteNumber and TransactionNumber here
        /// have the same text as the PaymentOrderFields constants of those names.
        /// </summary>
        public const string ApplicantCode               = "BENEFICIARY_CMP"; // paying company code ( re-debet )
        public const string IssuingBranch               = "BRANCH_CODE";
        public const string ApplicantSuffix             = "BENEFICIARY_SUFF";
        public const string CompanySuffix               = "CMP_SUFF";
        public const string Rate                        = "RATE";
        public const string ValueDate                   = "SELL_BY_DATE";  // Date d'exécution demandée par le client
        public const string Purpose                     = "AIM";
   		/// <summary>
   		/// CHARGE_FLAG holds an Int16 code. Depending on the accessor, it is cast to
   		/// DomesticAllocationOfCharges or InternationalAllocationOfCharges.
   		/// </summary>
   		public const string DisbursementFlag            = "CHARGE_FLAG";
		/// <summary>
		/// PAYMENT_MODE is also cast per accessor, to DomesticMethodOfPayment or
		/// InternationalMethodOfPayment.
		/// </summary>
		public const string MethodOfPayment             = "PAYMENT_MODE";
        public const string Purpose2                    = "PURPOSE2";

        /// <summary>
        /// The payee reminder is a triple of flag, mode and code. The intra-group accessor reads
        /// its flag from the literal PAID_WARN instead of PaymentReminderFlag's PAID_WARN_FLAG.
        /// </summary>
        public const string PayeeReminderFlag           = "PAID_WARN_FLAG";
        public const string PayeeReminderMode           = "PAID_WARN_MODE";
        public const string PayeeReminderNumber         = "PAID_WARN_CODE";

        /// <summary>
        /// The payee bank reminder uses the same flag, mode and code triple.
        /// </summary>
        public const string PayeeBankReminderFlag       = "WARN_BANK_FLAG";
        public const string PayeeBankReminderMode       = "WARN_BANK_MODE";
        public const string PayeeBankReminderNumber     = "WARN_BANK_CODE";

        /// <summary>
        /// Four boolean columns, read by the GetContractSettlementFlag family in both accessors.
        /// </summary>
        public const string ContractSettlementFlag      = "CONTRACT_PAY";
        public const string IntercompanyFlag            = "INTRA_GROUP_PAY";
        public const string BeneficiaryIDRequiredFlag   = "IDENT_FLAG";
        /// <summary>
        /// The intra-group accessor does not use this constant and reads the literal PAYM_EXC_FLAG
        /// instead.
        /// </summary>
        public const string ExclusiveSettlementFlag     = "PAY_EXC_FLAG";

        /// <summary>
        /// Seven fixed invoice columns, each read by its own getter.
        /// </summary>
        public const string Invoice1                    = "INVOICE1";
        public const string Invoice2                    = "INVOICE2";
        public const string Invoice3                    = "INVOICE3";
        public const string Invoice4                    = "INVOICE4";
        public const string Invoice5                    = "INVOICE5";
        public const string Invoice6                    = "INVOICE6";
        public const string Invoice7                    = "INVOICE7";

        /// <summary>
        /// Both columns are read as booleans by both accessors.
        /// </summary>
        public const string PriorityFlag                = "PRIORITY";
        public const string RTGSFlag                    = "RTGS_FLAG";

        public const string FreeText3                   = "VARIOUS_LINE3";

        /// <summary>
        /// TICKET_FLAG matches PaymentOrderFields.TicketFlag.
        /// </summary>
        public const string TicketFlag                  = "TICKET_FLAG";
        public const string ConfirmFlag                 = "CONFIRM_FLAG";
        public const string RemittanceFlag              = "DEPOSIT_FLAG";

        /// <summary>
        /// Read as Int32 by GetDomesticTransferID.
        /// </summary>
        public const string DomesticTransferID          = "DOMESTIC_TRANSFER_ID"; // DB
        public const string SiteNumber                  = "SITE_NUMBER";
        /// <summary>
        /// The same text as PaymentOrderFields.TransactionNumber.
        /// </summary>
        public const string TransactionNumber           = "PAYMENT_CODE"; // transaction code ( WC-30-1-0000000032)

        /// <summary>
        /// Read as a DateTime by GetDueDate.
        /// </summary>
        public const string DueDate                     = "DUE_DATE";
        public const string Direct                      = "DIRECT_FLAG";  // Demande d'exécution directe
        public const string BenefRef                    = "BENEF_REFER"; // Référence du client bénéficiaire
        public const string GoodsPurchase               = "FINOPER_FLAG"; // instruction 511, Opération de financement achat de biens
        /// <summary>
        /// Read as a boolean by GetNIF.
        /// </summary>
        public const string NIF                         = "NIF";
        public const string NOF                         = "NOF";          // Instruction 526, Opération de financement
        public const string ISINCode                    = "ISIN_CODE";    // 502, Valeur cotée en euro
	}

}
