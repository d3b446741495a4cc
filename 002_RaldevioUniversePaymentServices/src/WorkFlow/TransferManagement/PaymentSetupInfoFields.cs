namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// BIC codes and descriptions for the parties to a payment.
    /// </summary>
    public class PaymentSetupInfoFields
    {
        /// <summary>
        /// Code BIC du compte client à débiter
        /// </summary>
        public const string DebitAccountBICcode = "DEB_ACC_BIC_CODE";
        /// <summary>
        /// Code BIC du compte client à créditer
        /// </summary>
        public const string CreditAccountBICcode = "CRE_ACC_BIC_CODE";
        /// <summary>
        /// Code BIC de l'agence du client à créditer
        /// </summary>
        public const string BranchAccountBICcode = "BRANCH_ACC_BIC_CODE";

        /// <summary>
        /// These three are descriptions for the applicant, payor and payee.
        /// </summary>
        public const string ApplicantDescription = "APPLICANT_DESCR";
        public const string PayorDescription = "PAYOR_DESCR";
        public const string PayeeDescription = "PAYEE_DESCR";
    }
}
