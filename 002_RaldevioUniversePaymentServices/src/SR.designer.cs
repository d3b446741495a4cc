namespace Raldevio.Universe.Payment.Services {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    // Questa classe è stata generata automaticamente dalla classe StronglyTypedResourceBuilder
    // tramite uno strumento quale ResGen o Visual Studio.
    // Per aggiungere o rimuovere un membro, modificare il file con estensione ResX e quindi rieseguire ResGen
    // con l'opzione /str oppure ricostruire il progetto VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class SR {
        
        public static string Reject_Desc_AccountNotCorrespodentToCompany {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_AccountNotCorrespodentToCompany);
            }
        }
        
        public static string Reject_Desc_InconsistantIssuingBranchAndTrxCurr {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InconsistantIssuingBranchAndTrxCurr);
            }
        }
        
        public static string AccountCode {
            get {
                return Keys_SR.GetString(Keys_SR.AccountCode);
            }
        }
        
        public static string BranchCode {
            get {
                return Keys_SR.GetString(Keys_SR.BranchCode);
            }
        }
        
        public static string ChbCashPooling {
            get {
                return Keys_SR.GetString(Keys_SR.ChbCashPooling);
            }
        }
        
        public static string ChbCommercialTransfer {
            get {
                return Keys_SR.GetString(Keys_SR.ChbCommercialTransfer);
            }
        }
        
        public static string ChbCompany {
            get {
                return Keys_SR.GetString(Keys_SR.ChbCompany);
            }
        }
        
        public static string ChbIncludeOccasionalPayees {
            get {
                return Keys_SR.GetString(Keys_SR.ChbIncludeOccasionalPayees);
            }
        }
        
        public static string ChbIntergated {
            get {
                return Keys_SR.GetString(Keys_SR.ChbIntergated);
            }
        }
        
        public static string ChbInternationalTransfer {
            get {
                return Keys_SR.GetString(Keys_SR.ChbInternationalTransfer);
            }
        }
        
        public static string ChbInternationalTreasuryTransfer {
            get {
                return Keys_SR.GetString(Keys_SR.ChbInternationalTreasuryTransfer);
            }
        }
        
        public static string ChbList {
            get {
                return Keys_SR.GetString(Keys_SR.ChbList);
            }
        }
        
        public static string ChbNetting {
            get {
                return Keys_SR.GetString(Keys_SR.ChbNetting);
            }
        }
        
        public static string ChbPaymentRequest {
            get {
                return Keys_SR.GetString(Keys_SR.ChbPaymentRequest);
            }
        }
        
        public static string ChbTreasuryTransfer {
            get {
                return Keys_SR.GetString(Keys_SR.ChbTreasuryTransfer);
            }
        }
        
        public static string Company {
            get {
                return Keys_SR.GetString(Keys_SR.Company);
            }
        }
        
        public static string CompanyCode {
            get {
                return Keys_SR.GetString(Keys_SR.CompanyCode);
            }
        }
        
        public static string CompanySuffixIsNotUnique {
            get {
                return Keys_SR.GetString(Keys_SR.CompanySuffixIsNotUnique);
            }
        }
        
        public static string Description {
            get {
                return Keys_SR.GetString(Keys_SR.Description);
            }
        }
        
        public static string ErrDescr_NotCorrectValue {
            get {
                return Keys_SR.GetString(Keys_SR.ErrDescr_NotCorrectValue);
            }
        }
        
        public static string ErrorMsg_CodeNotAuthorized {
            get {
                return Keys_SR.GetString(Keys_SR.ErrorMsg_CodeNotAuthorized);
            }
        }
        
        public static string ErrorMsg_CodeNotFound {
            get {
                return Keys_SR.GetString(Keys_SR.ErrorMsg_CodeNotFound);
            }
        }
        
        public static string ErrorMsg_EmptyMandatory {
            get {
                return Keys_SR.GetString(Keys_SR.ErrorMsg_EmptyMandatory);
            }
        }
        
        public static string Global {
            get {
                return Keys_SR.GetString(Keys_SR.Global);
            }
        }
        
        public static string GrpbConversionCurrency {
            get {
                return Keys_SR.GetString(Keys_SR.GrpbConversionCurrency);
            }
        }
        
        public static string GrpbGrouping {
            get {
                return Keys_SR.GetString(Keys_SR.GrpbGrouping);
            }
        }
        
        public static string GrpbPeriod {
            get {
                return Keys_SR.GetString(Keys_SR.GrpbPeriod);
            }
        }
        
        public static string GrpbSelect {
            get {
                return Keys_SR.GetString(Keys_SR.GrpbSelect);
            }
        }
        
        public static string GrpbTotal {
            get {
                return Keys_SR.GetString(Keys_SR.GrpbTotal);
            }
        }
        
        public static string ImpExp_AllocationOfCharges {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_AllocationOfCharges);
            }
        }
        
        public static string ImpExp_AmountInTransactionCurrencyFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_AmountInTransactionCurrencyFlag);
            }
        }
        
        public static string ImpExp_ApplicantSuffix {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ApplicantSuffix);
            }
        }
        
        public static string ImpExp_BeneficiairyLetterOrder {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiairyLetterOrder);
            }
        }
        
        public static string ImpExp_BeneficiaryAddress1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryAddress1);
            }
        }
        
        public static string ImpExp_BeneficiaryAddress2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryAddress2);
            }
        }
        
        public static string ImpExp_BeneficiaryAddress3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryAddress3);
            }
        }
        
        public static string ImpExp_BeneficiaryCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryCode);
            }
        }
        
        public static string ImpExp_BeneficiaryContactDepartment {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryContactDepartment);
            }
        }
        
        public static string ImpExp_BeneficiaryContactEmail {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryContactEmail);
            }
        }
        
        public static string ImpExp_BeneficiaryContactFax {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryContactFax);
            }
        }
        
        public static string ImpExp_BeneficiaryContactName {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryContactName);
            }
        }
        
        public static string ImpExp_BeneficiaryContactPhone {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryContactPhone);
            }
        }
        
        public static string ImpExp_BeneficiaryCorpIdCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryCorpIdCode);
            }
        }
        
        public static string ImpExp_BeneficiaryCountryCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryCountryCode);
            }
        }
        
        public static string ImpExp_BeneficiaryDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryDescription);
            }
        }
        
        public static string ImpExp_BeneficiaryIdentifier {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryIdentifier);
            }
        }
        
        public static string ImpExp_BeneficiaryIdentifierType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryIdentifierType);
            }
        }
        
        public static string ImpExp_BeneficiaryIDRequiredFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryIDRequiredFlag);
            }
        }
        
        public static string ImpExp_BeneficiaryProvince {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BeneficiaryProvince);
            }
        }
        
        public static string ImpExp_BenefRef {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BenefRef);
            }
        }
        
        public static string ImpExp_BilateralInstructionFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BilateralInstructionFlag);
            }
        }
        
        public static string ImpExp_BilateralInstructionText {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_BilateralInstructionText);
            }
        }
        
        public static string ImpExp_CommercialFunctionCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialFunctionCode);
            }
        }
        
        public static string ImpExp_CommercialInvoiceAmountPaid {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceAmountPaid);
            }
        }
        
        public static string ImpExp_CommercialInvoiceBeneficiaryReference {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceBeneficiaryReference);
            }
        }
        
        public static string ImpExp_CommercialInvoiceDirection {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceDirection);
            }
        }
        
        public static string ImpExp_CommercialInvoiceDiscrepancyJustification {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceDiscrepancyJustification);
            }
        }
        
        public static string ImpExp_CommercialInvoiceInternalReference {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceInternalReference);
            }
        }
        
        public static string ImpExp_CommercialInvoiceInvoicedAmount {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceInvoicedAmount);
            }
        }
        
        public static string ImpExp_CommercialInvoiceIssueDate {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceIssueDate);
            }
        }
        
        public static string ImpExp_CommercialInvoiceMethodOfCommunication {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceMethodOfCommunication);
            }
        }
        
        public static string ImpExp_CommercialInvoices {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoices);
            }
        }
        
        public static string ImpExp_CommercialInvoiceStatus {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceStatus);
            }
        }
        
        public static string ImpExp_CommercialInvoiceType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceType);
            }
        }
        
        public static string ImpExp_CommercialInvoiceTypeDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CommercialInvoiceTypeDescription);
            }
        }
        
        public static string ImpExp_ContractSettlementFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ContractSettlementFlag);
            }
        }
        
        public static string ImpExp_CorrespondentBICCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBICCode);
            }
        }
        
        public static string ImpExp_CorrespondentBranchAddress1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchAddress1);
            }
        }
        
        public static string ImpExp_CorrespondentBranchAddress2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchAddress2);
            }
        }
        
        public static string ImpExp_CorrespondentBranchAddress3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchAddress3);
            }
        }
        
        public static string ImpExp_CorrespondentBranchCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchCode);
            }
        }
        
        public static string ImpExp_CorrespondentBranchCountryCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchCountryCode);
            }
        }
        
        public static string ImpExp_CorrespondentBranchDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchDescription);
            }
        }
        
        public static string ImpExp_CorrespondentBranchIdentifier {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchIdentifier);
            }
        }
        
        public static string ImpExp_CorrespondentBranchIdentifierType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentBranchIdentifierType);
            }
        }
        
        public static string ImpExp_CorrespondentOccasionalFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CorrespondentOccasionalFlag);
            }
        }
        
        public static string ImpExp_CreditAccountCode_Company {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CreditAccountCode_Company);
            }
        }
        
        public static string ImpExp_CreditAccountCurrencyCode_ThirdParty {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CreditAccountCurrencyCode_ThirdParty);
            }
        }
        
        public static string ImpExp_CreditAccountIDCode_Company {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CreditAccountIDCode_Company);
            }
        }
        
        public static string ImpExp_CreditAccountIDCode_ThirdParty {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CreditAccountIDCode_ThirdParty);
            }
        }
        
        public static string ImpExp_CurrencyBuyDate {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CurrencyBuyDate);
            }
        }
        
        public static string ImpExp_CurrencyBuyFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CurrencyBuyFlag);
            }
        }
        
        public static string ImpExp_CurrencyBuyReference {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_CurrencyBuyReference);
            }
        }
        
        public static string ImpExp_DebitAccountCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_DebitAccountCode);
            }
        }
        
        public static string ImpExp_Direct {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Direct);
            }
        }
        
        public static string ImpExp_DueDate {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_DueDate);
            }
        }
        
        public static string ImpExp_ExclusiveSettlementFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ExclusiveSettlementFlag);
            }
        }
        
        public static string ImpExp_FinancingFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_FinancingFlag);
            }
        }
        
        public static string ImpExp_FreeText1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_FreeText1);
            }
        }
        
        public static string ImpExp_FreeText2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_FreeText2);
            }
        }
        
        public static string ImpExp_FreeText3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_FreeText3);
            }
        }
        
        public static string ImpExp_GoodsPurchase {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_GoodsPurchase);
            }
        }
        
        public static string ImpExp_IntercompanyFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_IntercompanyFlag);
            }
        }
        
        public static string ImpExp_InterestMargin {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_InterestMargin);
            }
        }
        
        public static string ImpExp_InterestRate {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_InterestRate);
            }
        }
        
        public static string ImpExp_InterestRateDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_InterestRateDescription);
            }
        }
        
        public static string ImpExp_Invoice1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Invoice1);
            }
        }
        
        public static string ImpExp_Invoice2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Invoice2);
            }
        }
        
        public static string ImpExp_Invoice3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Invoice3);
            }
        }
        
        public static string ImpExp_Invoice4 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Invoice4);
            }
        }
        
        public static string ImpExp_Invoice5 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Invoice5);
            }
        }
        
        public static string ImpExp_Invoice6 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Invoice6);
            }
        }
        
        public static string ImpExp_Invoice7 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Invoice7);
            }
        }
        
        public static string ImpExp_InvoiceInfo {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_InvoiceInfo);
            }
        }
        
        public static string ImpExp_InvoiceSign {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_InvoiceSign);
            }
        }
        
        public static string ImpExp_ISINCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ISINCode);
            }
        }
        
        public static string ImpExp_IssuingBranchCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_IssuingBranchCode);
            }
        }
        
        public static string ImpExp_MethodOfPayment {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_MethodOfPayment);
            }
        }
        
        public static string ImpExp_MethodOfPaymentComment {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_MethodOfPaymentComment);
            }
        }
        
        public static string ImpExp_MethodOfPaymentDueDate {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_MethodOfPaymentDueDate);
            }
        }
        
        public static string ImpExp_NettingFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_NettingFlag);
            }
        }
        
        public static string ImpExp_NIF {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_NIF);
            }
        }
        
        public static string ImpExp_NOF {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_NOF);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryAddress1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryAddress1);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryAddress2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryAddress2);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryAddress3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryAddress3);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryCorpIDCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryCorpIDCode);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryCountryCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryCountryCode);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryDescription);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryFlag);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryIdentifier {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryIdentifier);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryIdentifierType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryIdentifierType);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryProvince {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryProvince);
            }
        }
        
        public static string ImpExp_OccasionalBeneficiaryResidentFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalBeneficiaryResidentFlag);
            }
        }
        
        public static string ImpExp_OccasionalPayeeAccountCurrencyCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeAccountCurrencyCode);
            }
        }
        
        public static string ImpExp_OccasionalPayeeAccountDomiciliation {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeAccountDomiciliation);
            }
        }
        
        public static string ImpExp_OccasionalPayeeAccountIDCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeAccountIDCode);
            }
        }
        
        public static string ImpExp_OccasionalPayeeAccountIDFormatType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeAccountIDFormatType);
            }
        }
        
        public static string ImpExp_OccasionalPayeeAddress1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeAddress1);
            }
        }
        
        public static string ImpExp_OccasionalPayeeAddress2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeAddress2);
            }
        }
        
        public static string ImpExp_OccasionalPayeeAddress3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeAddress3);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankAddress1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankAddress1);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankAddress2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankAddress2);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankAddress3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankAddress3);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankBICCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankBICCode);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankCountryCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankCountryCode);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankDescription);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankIdentifier {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankIdentifier);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankIdentifierType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankIdentifierType);
            }
        }
        
        public static string ImpExp_OccasionalPayeeBankProvince {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeBankProvince);
            }
        }
        
        public static string ImpExp_OccasionalPayeeCorpIDCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeCorpIDCode);
            }
        }
        
        public static string ImpExp_OccasionalPayeeCountryCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeCountryCode);
            }
        }
        
        public static string ImpExp_OccasionalPayeeDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeDescription);
            }
        }
        
        public static string ImpExp_OccasionalPayeeIdentifier {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeIdentifier);
            }
        }
        
        public static string ImpExp_OccasionalPayeeIdentifierType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeIdentifierType);
            }
        }
        
        public static string ImpExp_OccasionalPayeeProvince {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeProvince);
            }
        }
        
        public static string ImpExp_OccasionalPayeeResidentFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_OccasionalPayeeResidentFlag);
            }
        }
        
        public static string ImpExp_PayeeCode_Company {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayeeCode_Company);
            }
        }
        
        public static string ImpExp_PayorBranchAddress1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchAddress1);
            }
        }
        
        public static string ImpExp_PayorBranchAddress2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchAddress2);
            }
        }
        
        public static string ImpExp_PayorBranchAddress3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchAddress3);
            }
        }
        
        public static string ImpExp_PayorBranchBankID {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchBankID);
            }
        }
        
        public static string ImpExp_PayorBranchBICCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchBICCode);
            }
        }
        
        public static string ImpExp_PayorBranchContactFax {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchContactFax);
            }
        }
        
        public static string ImpExp_PayorBranchContactName {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchContactName);
            }
        }
        
        public static string ImpExp_PayorBranchContactPhone {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchContactPhone);
            }
        }
        
        public static string ImpExp_PayorBranchCorpIDCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchCorpIDCode);
            }
        }
        
        public static string ImpExp_PayorBranchCountryCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchCountryCode);
            }
        }
        
        public static string ImpExp_PayorBranchCountryDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchCountryDescription);
            }
        }
        
        public static string ImpExp_PayorBranchDescription {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchDescription);
            }
        }
        
        public static string ImpExp_PayorBranchDomiciliation {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchDomiciliation);
            }
        }
        
        public static string ImpExp_PayorBranchID {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchID);
            }
        }
        
        public static string ImpExp_PayorBranchIdentifier {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchIdentifier);
            }
        }
        
        public static string ImpExp_PayorBranchIdentifierType {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorBranchIdentifierType);
            }
        }
        
        public static string ImpExp_PayorCode {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorCode);
            }
        }
        
        public static string ImpExp_PayorSuffix {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PayorSuffix);
            }
        }
        
        public static string ImpExp_PriorityFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_PriorityFlag);
            }
        }
        
        public static string ImpExp_Purpose2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Purpose2);
            }
        }
        
        public static string ImpExp_ReservedZones1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ReservedZones1);
            }
        }
        
        public static string ImpExp_ReservedZones2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ReservedZones2);
            }
        }
        
        public static string ImpExp_ReservedZones3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ReservedZones3);
            }
        }
        
        public static string ImpExp_ReservedZones4 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ReservedZones4);
            }
        }
        
        public static string ImpExp_ReservedZones5 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_ReservedZones5);
            }
        }
        
        public static string ImpExp_RTGSFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_RTGSFlag);
            }
        }
        
        public static string ImpExp_Source_XU2PAYM {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_Source_XU2PAYM);
            }
        }
        
        public static string ImpExp_TransactionDate {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_TransactionDate);
            }
        }
        
        public static string ImpExp_TreasuryFlag {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_TreasuryFlag);
            }
        }
        
        public static string ImpExp_UserField1 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField1);
            }
        }
        
        public static string ImpExp_UserField10 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField10);
            }
        }
        
        public static string ImpExp_UserField2 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField2);
            }
        }
        
        public static string ImpExp_UserField3 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField3);
            }
        }
        
        public static string ImpExp_UserField4 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField4);
            }
        }
        
        public static string ImpExp_UserField5 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField5);
            }
        }
        
        public static string ImpExp_UserField6 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField6);
            }
        }
        
        public static string ImpExp_UserField7 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField7);
            }
        }
        
        public static string ImpExp_UserField8 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField8);
            }
        }
        
        public static string ImpExp_UserField9 {
            get {
                return Keys_SR.GetString(Keys_SR.ImpExp_UserField9);
            }
        }
        
        public static string LCode {
            get {
                return Keys_SR.GetString(Keys_SR.LCode);
            }
        }
        
        public static string LCountry {
            get {
                return Keys_SR.GetString(Keys_SR.LCountry);
            }
        }
        
        public static string LDebitAccount {
            get {
                return Keys_SR.GetString(Keys_SR.LDebitAccount);
            }
        }
        
        public static string LinkNumber {
            get {
                return Keys_SR.GetString(Keys_SR.LinkNumber);
            }
        }
        
        public static string LPageBreak {
            get {
                return Keys_SR.GetString(Keys_SR.LPageBreak);
            }
        }
        
        public static string LPayee {
            get {
                return Keys_SR.GetString(Keys_SR.LPayee);
            }
        }
        
        public static string LPayer {
            get {
                return Keys_SR.GetString(Keys_SR.LPayer);
            }
        }
        
        public static string LSubTotal {
            get {
                return Keys_SR.GetString(Keys_SR.LSubTotal);
            }
        }
        
        public static string MrbAll {
            get {
                return Keys_SR.GetString(Keys_SR.MrbAll);
            }
        }
        
        public static string MrbMultiple {
            get {
                return Keys_SR.GetString(Keys_SR.MrbMultiple);
            }
        }
        
        public static string MrbSingle {
            get {
                return Keys_SR.GetString(Keys_SR.MrbSingle);
            }
        }
        
        public static string OrdByCurrency {
            get {
                return Keys_SR.GetString(Keys_SR.OrdByCurrency);
            }
        }
        
        public static string OrdByPaymentDate {
            get {
                return Keys_SR.GetString(Keys_SR.OrdByPaymentDate);
            }
        }
        
        public static string OrdByStatus {
            get {
                return Keys_SR.GetString(Keys_SR.OrdByStatus);
            }
        }
        
        public static string OrdByTrxType {
            get {
                return Keys_SR.GetString(Keys_SR.OrdByTrxType);
            }
        }
        
        public static string OriginCashPooling {
            get {
                return Keys_SR.GetString(Keys_SR.OriginCashPooling);
            }
        }
        
        public static string OriginImported {
            get {
                return Keys_SR.GetString(Keys_SR.OriginImported);
            }
        }
        
        public static string OriginList {
            get {
                return Keys_SR.GetString(Keys_SR.OriginList);
            }
        }
        
        public static string OriginLocal {
            get {
                return Keys_SR.GetString(Keys_SR.OriginLocal);
            }
        }
        
        public static string OriginNetting {
            get {
                return Keys_SR.GetString(Keys_SR.OriginNetting);
            }
        }
        
        public static string OriginRemote {
            get {
                return Keys_SR.GetString(Keys_SR.OriginRemote);
            }
        }
        
        public static string OriginRepetitive {
            get {
                return Keys_SR.GetString(Keys_SR.OriginRepetitive);
            }
        }
        
        public static string PaymentReceiptReport_CommercialTRF {
            get {
                return Keys_SR.GetString(Keys_SR.PaymentReceiptReport_CommercialTRF);
            }
        }
        
        public static string PaymentReceiptReport_DomesticTRF {
            get {
                return Keys_SR.GetString(Keys_SR.PaymentReceiptReport_DomesticTRF);
            }
        }
        
        public static string PaymentReceiptReport_IntercoTRF {
            get {
                return Keys_SR.GetString(Keys_SR.PaymentReceiptReport_IntercoTRF);
            }
        }
        
        public static string PaymentReceiptReport_InternationalTRF {
            get {
                return Keys_SR.GetString(Keys_SR.PaymentReceiptReport_InternationalTRF);
            }
        }
        
        public static string PaymentReceiptReport_Payment {
            get {
                return Keys_SR.GetString(Keys_SR.PaymentReceiptReport_Payment);
            }
        }
        
        public static string PaymentReceiptReport_TransferDateSubtotal {
            get {
                return Keys_SR.GetString(Keys_SR.PaymentReceiptReport_TransferDateSubtotal);
            }
        }
        
        public static string PaymentReceiptReport_TreasuryTRF {
            get {
                return Keys_SR.GetString(Keys_SR.PaymentReceiptReport_TreasuryTRF);
            }
        }
        
        public static string PurposeTypeCashManagementTransfer {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeCashManagementTransfer);
            }
        }
        
        public static string PurposeTypeDividend {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeDividend);
            }
        }
        
        public static string PurposeTypeElectricityPayment {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeElectricityPayment);
            }
        }
        
        public static string PurposeTypeExpenseAccount {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeExpenseAccount);
            }
        }
        
        public static string PurposeTypeFamilyAllowances {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeFamilyAllowances);
            }
        }
        
        public static string PurposeTypeHedging {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeHedging);
            }
        }
        
        public static string PurposeTypeHouseRevenue {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeHouseRevenue);
            }
        }
        
        public static string PurposeTypeHousingBenefit {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeHousingBenefit);
            }
        }
        
        public static string PurposeTypeIncomeSubstitutionBenefit {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeIncomeSubstitutionBenefit);
            }
        }
        
        public static string PurposeTypeInterest {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeInterest);
            }
        }
        
        public static string PurposeTypeIntFXMarketTransaction {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeIntFXMarketTransaction);
            }
        }
        
        public static string PurposeTypeIntraCompanyPayment {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeIntraCompanyPayment);
            }
        }
        
        public static string PurposeTypeLoan {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeLoan);
            }
        }
        
        public static string PurposeTypeNone {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeNone);
            }
        }
        
        public static string PurposeTypeOther {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeOther);
            }
        }
        
        public static string PurposeTypeProcedureSecretarialOffice {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeProcedureSecretarialOffice);
            }
        }
        
        public static string PurposeTypePublicAuthorityPayments {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypePublicAuthorityPayments);
            }
        }
        
        public static string PurposeTypeRetirement {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeRetirement);
            }
        }
        
        public static string PurposeTypeSalary {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeSalary);
            }
        }
        
        public static string PurposeTypeSecretarialOffice {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeSecretarialOffice);
            }
        }
        
        public static string PurposeTypeSecurities {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeSecurities);
            }
        }
        
        public static string PurposeTypeSocialSecurityBenefit {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeSocialSecurityBenefit);
            }
        }
        
        public static string PurposeTypeStandard {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeStandard);
            }
        }
        
        public static string PurposeTypeSupplier {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeSupplier);
            }
        }
        
        public static string PurposeTypeTaxPayment {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeTaxPayment);
            }
        }
        
        public static string PurposeTypeTrade {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeTrade);
            }
        }
        
        public static string PurposeTypeTradeSettlementPayment {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeTradeSettlementPayment);
            }
        }
        
        public static string PurposeTypeValueAddedTaxPayment {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeValueAddedTaxPayment);
            }
        }
        
        public static string PurposeTypeVATPayment {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeVATPayment);
            }
        }
        
        public static string PurposeTypeWithHolding {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeWithHolding);
            }
        }
        
        public static string PurposeTypeTreasury {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeTreasury);
            }
        }
        
        public static string PurposeTypeSettledViaNetSettlementSystem {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypeSettledViaNetSettlementSystem);
            }
        }
        
        public static string PurposeTypePayEquivalentInCurrency {
            get {
                return Keys_SR.GetString(Keys_SR.PurposeTypePayEquivalentInCurrency);
            }
        }
        
        public static string Reference {
            get {
                return Keys_SR.GetString(Keys_SR.Reference);
            }
        }
        
        public static string ReFromLabelCaption {
            get {
                return Keys_SR.GetString(Keys_SR.ReFromLabelCaption);
            }
        }
        
        public static string Reject_Desc_CreditAccountIsRestricted {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_CreditAccountIsRestricted);
            }
        }
        
        public static string Reject_Desc_DebitAccountIsRestricted {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_DebitAccountIsRestricted);
            }
        }
        
        public static string Reject_Desc_EURnotAllowedForDate {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_EURnotAllowedForDate);
            }
        }
        
        public static string Reject_Desc_InconsistantDebitCreditAccTrxCurr {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InconsistantDebitCreditAccTrxCurr);
            }
        }
        
        public static string Reject_Desc_InconsistentCreditAccountBranchTrxCurrency {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InconsistentCreditAccountBranchTrxCurrency);
            }
        }
        
        public static string Reject_Desc_IncorrectBankReminderMode {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_IncorrectBankReminderMode);
            }
        }
        
        public static string Reject_Desc_IncorrectBankReminderNumber {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_IncorrectBankReminderNumber);
            }
        }
        
        public static string Reject_Desc_IncorrectMOP {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_IncorrectMOP);
            }
        }
        
        public static string Reject_Desc_IncorrectReminderMode {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_IncorrectReminderMode);
            }
        }
        
        public static string Reject_Desc_IncorrectReminderNumber {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_IncorrectReminderNumber);
            }
        }
        
        public static string Reject_Desc_InvalidCurrencyBuyDate {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvalidCurrencyBuyDate);
            }
        }
        
        public static string Reject_Desc_InvalidDisbursementAccount {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvalidDisbursementAccount);
            }
        }
        
        public static string Reject_Desc_InvoiceAmountPaidEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceAmountPaidEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceAmountPaidIncorrect {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceAmountPaidIncorrect);
            }
        }
        
        public static string Reject_Desc_InvoiceBeneficiaryRefEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceBeneficiaryRefEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceCodeNotFound {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceCodeNotFound);
            }
        }
        
        public static string Reject_Desc_InvoicedPayedAmountDifferent {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoicedPayedAmountDifferent);
            }
        }
        
        public static string Reject_Desc_InvoiceEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceFldFormatIncorrect {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceFldFormatIncorrect);
            }
        }
        
        public static string Reject_Desc_InvoiceInternalRefEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceInternalRefEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceInvoicedAmountEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceInvoicedAmountEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceInvoicedAmountIncorrect {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceInvoicedAmountIncorrect);
            }
        }
        
        public static string Reject_Desc_InvoiceIsEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceIsEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceIssueDateEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceIssueDateEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceIssueDateIncorrect {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceIssueDateIncorrect);
            }
        }
        
        public static string Reject_Desc_InvoiceJustificationTypeEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceJustificationTypeEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceJustificationTypeIncorrect {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceJustificationTypeIncorrect);
            }
        }
        
        public static string Reject_Desc_InvoiceMethodOfCommunicationEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceMethodOfCommunicationEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceMethodOfCommunicationIncorrect {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceMethodOfCommunicationIncorrect);
            }
        }
        
        public static string Reject_Desc_InvoiceStatusEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceStatusEmpty);
            }
        }
        
        public static string Reject_Desc_InvoiceStatusIncorrect {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceStatusIncorrect);
            }
        }
        
        public static string Reject_Desc_InvoiceTypeCodeNotFound {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceTypeCodeNotFound);
            }
        }
        
        public static string Reject_Desc_InvoiceTypeEmpty {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_InvoiceTypeEmpty);
            }
        }
        
        public static string Reject_Desc_IssuingAndDAbranchDifferent {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_IssuingAndDAbranchDifferent);
            }
        }
        
        public static string Reject_Desc_NotSupportedTrxType {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_NotSupportedTrxType);
            }
        }
        
        public static string Reject_Desc_OccIsNotCreatedForBalancingTrx {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_OccIsNotCreatedForBalancingTrx);
            }
        }
        
        public static string Reject_Desc_PayorPayeeAccountAreEqual {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_PayorPayeeAccountAreEqual);
            }
        }
        
        public static string Reject_Desc_PayorPayeeAccountsAreEqual {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Desc_PayorPayeeAccountsAreEqual);
            }
        }
        
        public static string Reject_Solusion_ChangeInvoiceInFile {
            get {
                return Keys_SR.GetString(Keys_SR.Reject_Solusion_ChangeInvoiceInFile);
            }
        }
        
        public static string RePeriodDescription {
            get {
                return Keys_SR.GetString(Keys_SR.RePeriodDescription);
            }
        }
        
        public static string RePeriodFromLabelCaption {
            get {
                return Keys_SR.GetString(Keys_SR.RePeriodFromLabelCaption);
            }
        }
        
        public static string RePeriodToLabelCaption {
            get {
                return Keys_SR.GetString(Keys_SR.RePeriodToLabelCaption);
            }
        }
        
        public static string ReToLabelCaption {
            get {
                return Keys_SR.GetString(Keys_SR.ReToLabelCaption);
            }
        }
        
        public static string ReTransactionDate {
            get {
                return Keys_SR.GetString(Keys_SR.ReTransactionDate);
            }
        }
        
        public static string Suffix {
            get {
                return Keys_SR.GetString(Keys_SR.Suffix);
            }
        }
        
        public static string TabPageAdditionalInfo {
            get {
                return Keys_SR.GetString(Keys_SR.TabPageAdditionalInfo);
            }
        }
        
        public static string TabPageCharacteristics {
            get {
                return Keys_SR.GetString(Keys_SR.TabPageCharacteristics);
            }
        }
        
        public static string TabPageFormat {
            get {
                return Keys_SR.GetString(Keys_SR.TabPageFormat);
            }
        }
        
        public static string TabPageParties {
            get {
                return Keys_SR.GetString(Keys_SR.TabPageParties);
            }
        }
        
        public static string TabPageTransactions {
            get {
                return Keys_SR.GetString(Keys_SR.TabPageTransactions);
            }
        }
        
        public static string TemplateCode {
            get {
                return Keys_SR.GetString(Keys_SR.TemplateCode);
            }
        }
        
        public static string TotalAnnual {
            get {
                return Keys_SR.GetString(Keys_SR.TotalAnnual);
            }
        }
        
        public static string TotalBiannual {
            get {
                return Keys_SR.GetString(Keys_SR.TotalBiannual);
            }
        }
        
        public static string TotalDaily {
            get {
                return Keys_SR.GetString(Keys_SR.TotalDaily);
            }
        }
        
        public static string TotalGeneral {
            get {
                return Keys_SR.GetString(Keys_SR.TotalGeneral);
            }
        }
        
        public static string TotalMonthly {
            get {
                return Keys_SR.GetString(Keys_SR.TotalMonthly);
            }
        }
        
        public static string TotalQuarterly {
            get {
                return Keys_SR.GetString(Keys_SR.TotalQuarterly);
            }
        }
        
        public static string Transaction_Code {
            get {
                return Keys_SR.GetString(Keys_SR.Transaction_Code);
            }
        }
        
        public static string TransactionCode {
            get {
                return Keys_SR.GetString(Keys_SR.TransactionCode);
            }
        }
        
        public static string TransactionNumber {
            get {
                return Keys_SR.GetString(Keys_SR.TransactionNumber);
            }
        }
        
        public static string TransactionType {
            get {
                return Keys_SR.GetString(Keys_SR.TransactionType);
            }
        }
        
        public static string TransferStatusAuthorized {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusAuthorized);
            }
        }
        
        public static string TransferStatusPaid {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusPaid);
            }
        }
        
        public static string TransferStatusPrepared {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusPrepared);
            }
        }
        
        public static string TransferStatusRemitted {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusRemitted);
            }
        }
        
        public static string TransferStatusSent {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusSent);
            }
        }
        
        public static string TransferStatusSigned {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusSigned);
            }
        }
        
        public static string TransferStatusToComplete {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusToComplete);
            }
        }
        
        public static string TransferStatusToDelete {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusToDelete);
            }
        }
        
        public static string TransferStatusToModify {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusToModify);
            }
        }
        
        public static string TransferStatusToValidate {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusToValidate);
            }
        }
        
        public static string TransferStatusValidated {
            get {
                return Keys_SR.GetString(Keys_SR.TransferStatusValidated);
            }
        }
        
        public static string Vcom_ext {
            get {
                return Keys_SR.GetString(Keys_SR.Vcom_ext);
            }
        }
        
        public class Keys_SR {
            
            public const string Reject_Desc_AccountNotCorrespodentToCompany = "Reject_Desc_AccountNotCorrespodentToCompany";
            
            public const string Reject_Desc_InconsistantIssuingBranchAndTrxCurr = "Reject_Desc_InconsistantIssuingBranchAndTrxCurr";
            
            public const string AccountCode = "AccountCode";
            
            public const string BranchCode = "BranchCode";
            
            public const string ChbCashPooling = "chbCashPooling";
            
            public const string ChbCommercialTransfer = "ChbCommercialTransfer";
            
            public const string ChbCompany = "chbCompany";
            
            public const string ChbIncludeOccasionalPayees = "chbIncludeOccasionalPayees";
            
            public const string ChbIntergated = "chbIntergated";
            
            public const string ChbInternationalTransfer = "ChbInternationalTransfer";
            
            public const string ChbInternationalTreasuryTransfer = "ChbInternationalTreasuryTransfer";
            
            public const string ChbList = "chbList";
            
            public const string ChbNetting = "chbNetting";
            
            public const string ChbPaymentRequest = "ChbPaymentRequest";
            
            public const string ChbTreasuryTransfer = "ChbTreasuryTransfer";
            
            public const string Company = "Company";
            
            public const string CompanyCode = "CompanyCode";
            
            public const string CompanySuffixIsNotUnique = "CompanySuffixIsNotUnique";
            
            public const string Description = "Description";
            
            public const string ErrDescr_NotCorrectValue = "ErrDescr_NotCorrectValue";
            
            public const string ErrorMsg_CodeNotAuthorized = "ErrorMsg_CodeNotAuthorized";
            
            public const string ErrorMsg_CodeNotFound = "ErrorMsg_CodeNotFound";
            
            public const string ErrorMsg_EmptyMandatory = "ErrorMsg_EmptyMandatory";
            
            public const string Global = "Global";
            
            public const string GrpbConversionCurrency = "grpbConversionCurrency";
            
            public const string GrpbGrouping = "grpbGrouping";
            
            public const string GrpbPeriod = "grpbPeriod";
            
            public const string GrpbSelect = "grpbSelect";
            
            public const string GrpbTotal = "grpbTotal";
            
            public const string ImpExp_AllocationOfCharges = "ImpExp_AllocationOfCharges";
            
            public const string ImpExp_AmountInTransactionCurrencyFlag = "ImpExp_AmountInTransactionCurrencyFlag";
            
            public const string ImpExp_ApplicantSuffix = "ImpExp_ApplicantSuffix";
            
            public const string ImpExp_BeneficiairyLetterOrder = "ImpExp_BeneficiairyLetterOrder";
            
            public const string ImpExp_BeneficiaryAddress1 = "ImpExp_BeneficiaryAddress1";
            
            public const string ImpExp_BeneficiaryAddress2 = "ImpExp_BeneficiaryAddress2";
            
            public const string ImpExp_BeneficiaryAddress3 = "ImpExp_BeneficiaryAddress3";
            
            public const string ImpExp_BeneficiaryCode = "ImpExp_BeneficiaryCode";
            
            public const string ImpExp_BeneficiaryContactDepartment = "ImpExp_BeneficiaryContactDepartment";
            
            public const string ImpExp_BeneficiaryContactEmail = "ImpExp_BeneficiaryContactEmail";
            
            public const string ImpExp_BeneficiaryContactFax = "ImpExp_BeneficiaryContactFax";
            
            public const string ImpExp_BeneficiaryContactName = "ImpExp_BeneficiaryContactName";
            
            public const string ImpExp_BeneficiaryContactPhone = "ImpExp_BeneficiaryContactPhone";
            
            public const string ImpExp_BeneficiaryCorpIdCode = "ImpExp_BeneficiaryCorpIdCode";
            
            public const string ImpExp_BeneficiaryCountryCode = "ImpExp_BeneficiaryCountryCode";
            
            public const string ImpExp_BeneficiaryDescription = "ImpExp_BeneficiaryDescription";
            
            public const string ImpExp_BeneficiaryIdentifier = "ImpExp_BeneficiaryIdentifier";
            
            public const string ImpExp_BeneficiaryIdentifierType = "ImpExp_BeneficiaryIdentifierType";
            
            public const string ImpExp_BeneficiaryIDRequiredFlag = "ImpExp_BeneficiaryIDRequiredFlag";
            
            public const string ImpExp_BeneficiaryProvince = "ImpExp_BeneficiaryProvince";
            
            public const string ImpExp_BenefRef = "ImpExp_BenefRef";
            
            public const string ImpExp_BilateralInstructionFlag = "ImpExp_BilateralInstructionFlag";
            
            public const string ImpExp_BilateralInstructionText = "ImpExp_BilateralInstructionText";
            
            public const string ImpExp_CommercialFunctionCode = "ImpExp_CommercialFunctionCode";
            
            public const string ImpExp_CommercialInvoiceAmountPaid = "ImpExp_CommercialInvoiceAmountPaid";
            
            public const string ImpExp_CommercialInvoiceBeneficiaryReference = "ImpExp_CommercialInvoiceBeneficiaryReference";
            
            public const string ImpExp_CommercialInvoiceDirection = "ImpExp_CommercialInvoiceDirection";
            
            public const string ImpExp_CommercialInvoiceDiscrepancyJustification = "ImpExp_CommercialInvoiceDiscrepancyJustification";
            
            public const string ImpExp_CommercialInvoiceInternalReference = "ImpExp_CommercialInvoiceInternalReference";
            
            public const string ImpExp_CommercialInvoiceInvoicedAmount = "ImpExp_CommercialInvoiceInvoicedAmount";
            
            public const string ImpExp_CommercialInvoiceIssueDate = "ImpExp_CommercialInvoiceIssueDate";
            
            public const string ImpExp_CommercialInvoiceMethodOfCommunication = "ImpExp_CommercialInvoiceMethodOfCommunication";
            
            public const string ImpExp_CommercialInvoices = "ImpExp_CommercialInvoices";
            
            public const string ImpExp_CommercialInvoiceStatus = "ImpExp_CommercialInvoiceStatus";
            
            public const string ImpExp_CommercialInvoiceType = "ImpExp_CommercialInvoiceType";
            
            public const string ImpExp_CommercialInvoiceTypeDescription = "ImpExp_CommercialInvoiceTypeDescription";
            
            public const string ImpExp_ContractSettlementFlag = "ImpExp_ContractSettlementFlag";
            
            public const string ImpExp_CorrespondentBICCode = "ImpExp_CorrespondentBICCode";
            
            public const string ImpExp_CorrespondentBranchAddress1 = "ImpExp_CorrespondentBranchAddress1";
            
            public const string ImpExp_CorrespondentBranchAddress2 = "ImpExp_CorrespondentBranchAddress2";
            
            public const string ImpExp_CorrespondentBranchAddress3 = "ImpExp_CorrespondentBranchAddress3";
            
            public const string ImpExp_CorrespondentBranchCode = "ImpExp_CorrespondentBranchCode";
            
            public const string ImpExp_CorrespondentBranchCountryCode = "ImpExp_CorrespondentBranchCountryCode";
            
            public const string ImpExp_CorrespondentBranchDescription = "ImpExp_CorrespondentBranchDescription";
            
            public const string ImpExp_CorrespondentBranchIdentifier = "ImpExp_CorrespondentBranchIdentifier";
            
            public const string ImpExp_CorrespondentBranchIdentifierType = "ImpExp_CorrespondentBranchIdentifierType";
            
            public const string ImpExp_CorrespondentOccasionalFlag = "ImpExp_CorrespondentOccasionalFlag";
            
            public const string ImpExp_CreditAccountCode_Company = "ImpExp_CreditAccountCode_Company";
            
            public const string ImpExp_CreditAccountCurrencyCode_ThirdParty = "ImpExp_CreditAccountCurrencyCode_ThirdParty";
            
            public const string ImpExp_CreditAccountIDCode_Company = "ImpExp_CreditAccountIDCode_Company";
            
            public const string ImpExp_CreditAccountIDCode_ThirdParty = "ImpExp_CreditAccountIDCode_ThirdParty";
            
            public const string ImpExp_CurrencyBuyDate = "ImpExp_CurrencyBuyDate";
            
            public const string ImpExp_CurrencyBuyFlag = "ImpExp_CurrencyBuyFlag";
            
            public const string ImpExp_CurrencyBuyReference = "ImpExp_CurrencyBuyReference";
            
            public const string ImpExp_DebitAccountCode = "ImpExp_DebitAccountCode";
            
            public const string ImpExp_Direct = "ImpExp_Direct";
            
            public const string ImpExp_DueDate = "ImpExp_DueDate";
            
            public const string ImpExp_ExclusiveSettlementFlag = "ImpExp_ExclusiveSettlementFlag";
            
            public const string ImpExp_FinancingFlag = "ImpExp_FinancingFlag";
            
            public const string ImpExp_FreeText1 = "ImpExp_FreeText1";
            
            public const string ImpExp_FreeText2 = "ImpExp_FreeText2";
            
            public const string ImpExp_FreeText3 = "ImpExp_FreeText3";
            
            public const string ImpExp_GoodsPurchase = "ImpExp_GoodsPurchase";
            
            public const string ImpExp_IntercompanyFlag = "ImpExp_IntercompanyFlag";
            
            public const string ImpExp_InterestMargin = "ImpExp_InterestMargin";
            
            public const string ImpExp_InterestRate = "ImpExp_InterestRate";
            
            public const string ImpExp_InterestRateDescription = "ImpExp_InterestRateDescription";
            
            public const string ImpExp_Invoice1 = "ImpExp_Invoice1";
            
            public const string ImpExp_Invoice2 = "ImpExp_Invoice2";
            
            public const string ImpExp_Invoice3 = "ImpExp_Invoice3";
            
            public const string ImpExp_Invoice4 = "ImpExp_Invoice4";
            
            public const string ImpExp_Invoice5 = "ImpExp_Invoice5";
            
            public const string ImpExp_Invoice6 = "ImpExp_Invoice6";
            
            public const string ImpExp_Invoice7 = "ImpExp_Invoice7";
            
            public const string ImpExp_InvoiceInfo = "ImpExp_InvoiceInfo";
            
            public const string ImpExp_InvoiceSign = "ImpExp_InvoiceSign";
            
            public const string ImpExp_ISINCode = "ImpExp_ISINCode";
            
            public const string ImpExp_IssuingBranchCode = "ImpExp_IssuingBranchCode";
            
            public const string ImpExp_MethodOfPayment = "ImpExp_MethodOfPayment";
            
            public const string ImpExp_MethodOfPaymentComment = "ImpExp_MethodOfPaymentComment";
            
            public const string ImpExp_MethodOfPaymentDueDate = "ImpExp_MethodOfPaymentDueDate";
            
            public const string ImpExp_NettingFlag = "ImpExp_NettingFlag";
            
            public const string ImpExp_NIF = "ImpExp_NIF";
            
            public const string ImpExp_NOF = "ImpExp_NOF";
            
            public const string ImpExp_OccasionalBeneficiaryAddress1 = "ImpExp_OccasionalBeneficiaryAddress1";
            
            public const string ImpExp_OccasionalBeneficiaryAddress2 = "ImpExp_OccasionalBeneficiaryAddress2";
            
            public const string ImpExp_OccasionalBeneficiaryAddress3 = "ImpExp_OccasionalBeneficiaryAddress3";
            
            public const string ImpExp_OccasionalBeneficiaryCorpIDCode = "ImpExp_OccasionalBeneficiaryCorpIDCode";
            
            public const string ImpExp_OccasionalBeneficiaryCountryCode = "ImpExp_OccasionalBeneficiaryCountryCode";
            
            public const string ImpExp_OccasionalBeneficiaryDescription = "ImpExp_OccasionalBeneficiaryDescription";
            
            public const string ImpExp_OccasionalBeneficiaryFlag = "ImpExp_OccasionalBeneficiaryFlag";
            
            public const string ImpExp_OccasionalBeneficiaryIdentifier = "ImpExp_OccasionalBeneficiaryIdentifier";
            
            public const string ImpExp_OccasionalBeneficiaryIdentifierType = "ImpExp_OccasionalBeneficiaryIdentifierType";
            
            public const string ImpExp_OccasionalBeneficiaryProvince = "ImpExp_OccasionalBeneficiaryProvince";
            
            public const string ImpExp_OccasionalBeneficiaryResidentFlag = "ImpExp_OccasionalBeneficiaryResidentFlag";
            
            public const string ImpExp_OccasionalPayeeAccountCurrencyCode = "ImpExp_OccasionalPayeeAccountCurrencyCode";
            
            public const string ImpExp_OccasionalPayeeAccountDomiciliation = "ImpExp_OccasionalPayeeAccountDomiciliation";
            
            public const string ImpExp_OccasionalPayeeAccountIDCode = "ImpExp_OccasionalPayeeAccountIDCode";
            
            public const string ImpExp_OccasionalPayeeAccountIDFormatType = "ImpExp_OccasionalPayeeAccountIDFormatType";
            
            public const string ImpExp_OccasionalPayeeAddress1 = "ImpExp_OccasionalPayeeAddress1";
            
            public const string ImpExp_OccasionalPayeeAddress2 = "ImpExp_OccasionalPayeeAddress2";
            
            public const string ImpExp_OccasionalPayeeAddress3 = "ImpExp_OccasionalPayeeAddress3";
            
            public const string ImpExp_OccasionalPayeeBankAddress1 = "ImpExp_OccasionalPayeeBankAddress1";
            
            public const string ImpExp_OccasionalPayeeBankAddress2 = "ImpExp_OccasionalPayeeBankAddress2";
            
            public const string ImpExp_OccasionalPayeeBankAddress3 = "ImpExp_OccasionalPayeeBankAddress3";
            
            public const string ImpExp_OccasionalPayeeBankBICCode = "ImpExp_OccasionalPayeeBankBICCode";
            
            public const string ImpExp_OccasionalPayeeBankCountryCode = "ImpExp_OccasionalPayeeBankCountryCode";
            
            public const string ImpExp_OccasionalPayeeBankDescription = "ImpExp_OccasionalPayeeBankDescription";
            
            public const string ImpExp_OccasionalPayeeBankIdentifier = "ImpExp_OccasionalPayeeBankIdentifier";
            
            public const string ImpExp_OccasionalPayeeBankIdentifierType = "ImpExp_OccasionalPayeeBankIdentifierType";
            
            public const string ImpExp_OccasionalPayeeBankProvince = "ImpExp_OccasionalPayeeBankProvince";
            
            public const string ImpExp_OccasionalPayeeCorpIDCode = "ImpExp_OccasionalPayeeCorpIDCode";
            
            public const string ImpExp_OccasionalPayeeCountryCode = "ImpExp_OccasionalPayeeCountryCode";
            
            public const string ImpExp_OccasionalPayeeDescription = "ImpExp_OccasionalPayeeDescription";
            
            public const string ImpExp_OccasionalPayeeIdentifier = "ImpExp_OccasionalPayeeIdentifier";
            
            public const string ImpExp_OccasionalPayeeIdentifierType = "ImpExp_OccasionalPayeeIdentifierType";
            
            public const string ImpExp_OccasionalPayeeProvince = "ImpExp_OccasionalPayeeProvince";
            
            public const string ImpExp_OccasionalPayeeResidentFlag = "ImpExp_OccasionalPayeeResidentFlag";
            
            public const string ImpExp_PayeeCode_Company = "ImpExp_PayeeCode_Company";
            
            public const string ImpExp_PayorBranchAddress1 = "ImpExp_PayorBranchAddress1";
            
            public const string ImpExp_PayorBranchAddress2 = "ImpExp_PayorBranchAddress2";
            
            public const string ImpExp_PayorBranchAddress3 = "ImpExp_PayorBranchAddress3";
            
            public const string ImpExp_PayorBranchBankID = "ImpExp_PayorBranchBankID";
            
            public const string ImpExp_PayorBranchBICCode = "ImpExp_PayorBranchBICCode";
            
            public const string ImpExp_PayorBranchContactFax = "ImpExp_PayorBranchContactFax";
            
            public const string ImpExp_PayorBranchContactName = "ImpExp_PayorBranchContactName";
            
            public const string ImpExp_PayorBranchContactPhone = "ImpExp_PayorBranchContactPhone";
            
            public const string ImpExp_PayorBranchCorpIDCode = "ImpExp_PayorBranchCorpIDCode";
            
            public const string ImpExp_PayorBranchCountryCode = "ImpExp_PayorBranchCountryCode";
            
            public const string ImpExp_PayorBranchCountryDescription = "ImpExp_PayorBranchCountryDescription";
            
            public const string ImpExp_PayorBranchDescription = "ImpExp_PayorBranchDescription";
            
            public const string ImpExp_PayorBranchDomiciliation = "ImpExp_PayorBranchDomiciliation";
            
            public const string ImpExp_PayorBranchID = "ImpExp_PayorBranchID";
            
            public const string ImpExp_PayorBranchIdentifier = "ImpExp_PayorBranchIdentifier";
            
            public const string ImpExp_PayorBranchIdentifierType = "ImpExp_PayorBranchIdentifierType";
            
            public const string ImpExp_PayorCode = "ImpExp_PayorCode";
            
            public const string ImpExp_PayorSuffix = "ImpExp_PayorSuffix";
            
            public const string ImpExp_PriorityFlag = "ImpExp_PriorityFlag";
            
            public const string ImpExp_Purpose2 = "ImpExp_Purpose2";
            
            public const string ImpExp_ReservedZones1 = "ImpExp_ReservedZones1";
            
            public const string ImpExp_ReservedZones2 = "ImpExp_ReservedZones2";
            
            public const string ImpExp_ReservedZones3 = "ImpExp_ReservedZones3";
            
            public const string ImpExp_ReservedZones4 = "ImpExp_ReservedZones4";
            
            public const string ImpExp_ReservedZones5 = "ImpExp_ReservedZones5";
            
            public const string ImpExp_RTGSFlag = "ImpExp_RTGSFlag";
            
            public const string ImpExp_Source_XU2PAYM = "ImpExp_Source_XU2PAYM";
            
            public const string ImpExp_TransactionDate = "ImpExp_TransactionDate";
            
            public const string ImpExp_TreasuryFlag = "ImpExp_TreasuryFlag";
            
            public const string ImpExp_UserField1 = "ImpExp_UserField1";
            
            public const string ImpExp_UserField10 = "ImpExp_UserField10";
            
            public const string ImpExp_UserField2 = "ImpExp_UserField2";
            
            public const string ImpExp_UserField3 = "ImpExp_UserField3";
            
            public const string ImpExp_UserField4 = "ImpExp_UserField4";
            
            public const string ImpExp_UserField5 = "ImpExp_UserField5";
            
            public const string ImpExp_UserField6 = "ImpExp_UserField6";
            
            public const string ImpExp_UserField7 = "ImpExp_UserField7";
            
            public const string ImpExp_UserField8 = "ImpExp_UserField8";
            
            public const string ImpExp_UserField9 = "ImpExp_UserField9";
            
            public const string LCode = "lCode";
            
            public const string LCountry = "lCountry";
            
            public const string LDebitAccount = "lDebitAccount";
            
            public const string LinkNumber = "LinkNumber";
            
            public const string LPageBreak = "lPageBreak";
            
            public const string LPayee = "lPayee";
            
            public const string LPayer = "lPayer";
            
            public const string LSubTotal = "lSubTotal";
            
            public const string MrbAll = "mrbAll";
            
            public const string MrbMultiple = "mrbMultiple";
            
            public const string MrbSingle = "mrbSingle";
            
            public const string OrdByCurrency = "OrdByCurrency";
            
            public const string OrdByPaymentDate = "OrdByPaymentDate";
            
            public const string OrdByStatus = "OrdByStatus";
            
            public const string OrdByTrxType = "OrdByTrxType";
            
            public const string OriginCashPooling = "OriginCashPooling";
            
            public const string OriginImported = "OriginImported";
            
            public const string OriginList = "OriginList";
            
            public const string OriginLocal = "OriginLocal";
            
            public const string OriginNetting = "OriginNetting";
            
            public const string OriginRemote = "OriginRemote";
            
            public const string OriginRepetitive = "OriginRepetitive";
            
            public const string PaymentReceiptReport_CommercialTRF = "PaymentReceiptReport_CommercialTRF";
            
            public const string PaymentReceiptReport_DomesticTRF = "PaymentReceiptReport_DomesticTRF";
            
            public const string PaymentReceiptReport_IntercoTRF = "PaymentReceiptReport_IntercoTRF";
            
            public const string PaymentReceiptReport_InternationalTRF = "PaymentReceiptReport_InternationalTRF";
            
            public const string PaymentReceiptReport_Payment = "PaymentReceiptReport_Payment";
            
            public const string PaymentReceiptReport_TransferDateSubtotal = "PaymentReceiptReport_TransferDateSubtotal";
            
            public const string PaymentReceiptReport_TreasuryTRF = "PaymentReceiptReport_TreasuryTRF";
            
            public const string PurposeTypeCashManagementTransfer = "PurposeTypeCashManagementTransfer";
            
            public const string PurposeTypeDividend = "PurposeTypeDividend";
            
            public const string PurposeTypeElectricityPayment = "PurposeTypeElectricityPayment";
            
            public const string PurposeTypeExpenseAccount = "PurposeTypeExpenseAccount";
            
            public const string PurposeTypeFamilyAllowances = "PurposeTypeFamilyAllowances";
            
            public const string PurposeTypeHedging = "PurposeTypeHedging";
            
            public const string PurposeTypeHouseRevenue = "PurposeTypeHouseRevenue";
            
            public const string PurposeTypeHousingBenefit = "PurposeTypeHousingBenefit";
            
            public const string PurposeTypeIncomeSubstitutionBenefit = "PurposeTypeIncomeSubstitutionBenefit";
            
            public const string PurposeTypeInterest = "PurposeTypeInterest";
            
            public const string PurposeTypeIntFXMarketTransaction = "PurposeTypeIntFXMarketTransaction";
            
            public const string PurposeTypeIntraCompanyPayment = "PurposeTypeIntraCompanyPayment";
            
            public const string PurposeTypeLoan = "PurposeTypeLoan";
            
            public const string PurposeTypeNone = "PurposeTypeNone";
            
            public const string PurposeTypeOther = "PurposeTypeOther";
            
            public const string PurposeTypeProcedureSecretarialOffice = "PurposeTypeProcedureSecretarialOffice";
            
            public const string PurposeTypePublicAuthorityPayments = "PurposeTypePublicAuthorityPayments";
            
            public const string PurposeTypeRetirement = "PurposeTypeRetirement";
            
            public const string PurposeTypeSalary = "PurposeTypeSalary";
            
            public const string PurposeTypeSecretarialOffice = "PurposeTypeSecretarialOffice";
            
            public const string PurposeTypeSecurities = "PurposeTypeSecurities";
            
            public const string PurposeTypeSocialSecurityBenefit = "PurposeTypeSocialSecurityBenefit";
            
            public const string PurposeTypeStandard = "PurposeTypeStandard";
            
            public const string PurposeTypeSupplier = "PurposeTypeSupplier";
            
            public const string PurposeTypeTaxPayment = "PurposeTypeTaxPayment";
            
            public const string PurposeTypeTrade = "PurposeTypeTrade";
            
            public const string PurposeTypeTradeSettlementPayment = "PurposeTypeTradeSettlementPayment";
            
            public const string PurposeTypeValueAddedTaxPayment = "PurposeTypeValueAddedTaxPayment";
            
            public const string PurposeTypeVATPayment = "PurposeTypeVATPayment";
            
            public const string PurposeTypeWithHolding = "PurposeTypeWithHolding";
            
            public const string PurposeTypeTreasury = "PurposeTypeTreasury";
            
            public const string PurposeTypeSettledViaNetSettlementSystem = "PurposeTypeSettledViaNetSettlementSystem";
            
            public const string PurposeTypePayEquivalentInCurrency = "PurposeTypePayEquivalentInCurrency";
            
            public const string Reference = "Reference";
            
            public const string ReFromLabelCaption = "reFromLabelCaption";
            
            public const string Reject_Desc_CreditAccountIsRestricted = "Reject_Desc_CreditAccountIsRestricted";
            
            public const string Reject_Desc_DebitAccountIsRestricted = "Reject_Desc_DebitAccountIsRestricted";
            
            public const string Reject_Desc_EURnotAllowedForDate = "Reject_Desc_EURnotAllowedForDate";
            
            public const string Reject_Desc_InconsistantDebitCreditAccTrxCurr = "Reject_Desc_InconsistantDebitCreditAccTrxCurr";
            
            public const string Reject_Desc_InconsistentCreditAccountBranchTrxCurrency = "Reject_Desc_InconsistentCreditAccountBranchTrxCurrency";
            
            public const string Reject_Desc_IncorrectBankReminderMode = "Reject_Desc_IncorrectBankReminderMode";
            
            public const string Reject_Desc_IncorrectBankReminderNumber = "Reject_Desc_IncorrectBankReminderNumber";
            
            public const string Reject_Desc_IncorrectMOP = "Reject_Desc_IncorrectMOP";
            
            public const string Reject_Desc_IncorrectReminderMode = "Reject_Desc_IncorrectReminderMode";
            
            public const string Reject_Desc_IncorrectReminderNumber = "Reject_Desc_IncorrectReminderNumber";
            
            public const string Reject_Desc_InvalidCurrencyBuyDate = "Reject_Desc_InvalidCurrencyBuyDate";
            
            public const string Reject_Desc_InvalidDisbursementAccount = "Reject_Desc_InvalidDisbursementAccount";
            
            public const string Reject_Desc_InvoiceAmountPaidEmpty = "Reject_Desc_InvoiceAmountPaidEmpty";
            
            public const string Reject_Desc_InvoiceAmountPaidIncorrect = "Reject_Desc_InvoiceAmountPaidIncorrect";
            
            public const string Reject_Desc_InvoiceBeneficiaryRefEmpty = "Reject_Desc_InvoiceBeneficiaryRefEmpty";
            
            public const string Reject_Desc_InvoiceCodeNotFound = "Reject_Desc_InvoiceCodeNotFound";
            
            public const string Reject_Desc_InvoicedPayedAmountDifferent = "Reject_Desc_InvoicedPayedAmountDifferent";
            
            public const string Reject_Desc_InvoiceEmpty = "Reject_Desc_InvoiceEmpty";
            
            public const string Reject_Desc_InvoiceFldFormatIncorrect = "Reject_Desc_InvoiceFldFormatIncorrect";
            
            public const string Reject_Desc_InvoiceInternalRefEmpty = "Reject_Desc_InvoiceInternalRefEmpty";
            
            public const string Reject_Desc_InvoiceInvoicedAmountEmpty = "Reject_Desc_InvoiceInvoicedAmountEmpty";
            
            public const string Reject_Desc_InvoiceInvoicedAmountIncorrect = "Reject_Desc_InvoiceInvoicedAmountIncorrect";
            
            public const string Reject_Desc_InvoiceIsEmpty = "Reject_Desc_InvoiceIsEmpty";
            
            public const string Reject_Desc_InvoiceIssueDateEmpty = "Reject_Desc_InvoiceIssueDateEmpty";
            
            public const string Reject_Desc_InvoiceIssueDateIncorrect = "Reject_Desc_InvoiceIssueDateIncorrect";
            
            public const string Reject_Desc_InvoiceJustificationTypeEmpty = "Reject_Desc_InvoiceJustificationTypeEmpty";
            
            public const string Reject_Desc_InvoiceJustificationTypeIncorrect = "Reject_Desc_InvoiceJustificationTypeIncorrect";
            
            public const string Reject_Desc_InvoiceMethodOfCommunicationEmpty = "Reject_Desc_InvoiceMethodOfCommunicationEmpty";
            
            public const string Reject_Desc_InvoiceMethodOfCommunicationIncorrect = "Reject_Desc_InvoiceMethodOfCommunicationIncorrect";
            
            public const string Reject_Desc_InvoiceStatusEmpty = "Reject_Desc_InvoiceStatusEmpty";
            
            public const string Reject_Desc_InvoiceStatusIncorrect = "Reject_Desc_InvoiceStatusIncorrect";
            
            public const string Reject_Desc_InvoiceTypeCodeNotFound = "Reject_Desc_InvoiceTypeCodeNotFound";
            
            public const string Reject_Desc_InvoiceTypeEmpty = "Reject_Desc_InvoiceTypeEmpty";
            
            public const string Reject_Desc_IssuingAndDAbranchDifferent = "Reject_Desc_IssuingAndDAbranchDifferent";
            
            public const string Reject_Desc_NotSupportedTrxType = "Reject_Desc_NotSupportedTrxType";
            
            public const string Reject_Desc_OccIsNotCreatedForBalancingTrx = "Reject_Desc_OccIsNotCreatedForBalancingTrx";
            
            public const string Reject_Desc_PayorPayeeAccountAreEqual = "Reject_Desc_PayorPayeeAccountAreEqual";
            
            public const string Reject_Desc_PayorPayeeAccountsAreEqual = "Reject_Desc_PayorPayeeAccountsAreEqual";
            
            public const string Reject_Solusion_ChangeInvoiceInFile = "Reject_Solusion_ChangeInvoiceInFile";
            
            public const string RePeriodDescription = "rePeriodDescription";
            
            public const string RePeriodFromLabelCaption = "rePeriodFromLabelCaption";
            
            public const string RePeriodToLabelCaption = "rePeriodToLabelCaption";
            
            public const string ReToLabelCaption = "reToLabelCaption";
            
            public const string ReTransactionDate = "ReTransactionDate";
            
            public const string Suffix = "Suffix";
            
            public const string TabPageAdditionalInfo = "TabPageAdditionalInfo";
            
            public const string TabPageCharacteristics = "TabPageCharacteristics";
            
            public const string TabPageFormat = "TabPageFormat";
            
            public const string TabPageParties = "TabPageParties";
            
            public const string TabPageTransactions = "TabPageTransactions";
            
            public const string TemplateCode = "TemplateCode";
            
            public const string TotalAnnual = "TotalAnnual";
            
            public const string TotalBiannual = "TotalBiannual";
            
            public const string TotalDaily = "TotalDaily";
            
            public const string TotalGeneral = "TotalGeneral";
            
            public const string TotalMonthly = "TotalMonthly";
            
            public const string TotalQuarterly = "TotalQuarterly";
            
            public const string Transaction_Code = "Transaction_Code";
            
            public const string TransactionCode = "TransactionCode";
            
            public const string TransactionNumber = "TransactionNumber";
            
            public const string TransactionType = "TransactionType";
            
            public const string TransferStatusAuthorized = "TransferStatusAuthorized";
            
            public const string TransferStatusPaid = "TransferStatusPaid";
            
            public const string TransferStatusPrepared = "TransferStatusPrepared";
            
            public const string TransferStatusRemitted = "TransferStatusRemitted";
            
            public const string TransferStatusSent = "TransferStatusSent";
            
            public const string TransferStatusSigned = "TransferStatusSigned";
            
            public const string TransferStatusToComplete = "TransferStatusToComplete";
            
            public const string TransferStatusToDelete = "TransferStatusToDelete";
            
            public const string TransferStatusToModify = "TransferStatusToModify";
            
            public const string TransferStatusToValidate = "TransferStatusToValidate";
            
            public const string TransferStatusValidated = "TransferStatusValidated";
            
            public const string Vcom_ext = "Vcom_ext";
            
            public static string GetString(string key) {
                if (Raldevio.Universe.Core.Technical.ConfigurationManagment.ConfigurationManager.Instance.UseLocalizationConstNameInsteadOfValue == BoolEnum002.True) {
                    return "l:" + key;
                }
                else {
                    return resourceManager.GetString(key, Raldevio.Universe.Core.Technical.LocalizationManagement.LocalizationManager.CultureInfo);
                }
            }
            
            public static string GetString(string key, object[] args) {
                String resource = resourceManager.GetString(key, Raldevio.Universe.Core.Technical.LocalizationManagement.LocalizationManager.CultureInfo);
                if (Raldevio.Universe.Core.Technical.ConfigurationManagment.ConfigurationManager.Instance.UseLocalizationConstNameInsteadOfValue == BoolEnum002.True) {
                    return "l:" + key;
                }
                else {
                    resource = String.Format(resource, args);
                    return resource;
                }
            }
            
            public static global::System.Resources.ResourceManager resourceManager = new global::System.Resources.ResourceManager("Raldevio.Universe.Payment.Services.SR.srt", typeof(SR).Assembly);
        }
    }
}
