/*
 * Maps one commercial transfer onto two tables. Some properties bind to PAYMENT columns and others
 * to COMMERC_TRANSFER columns, and several pairs share one backing field, so a value loaded from
 * either column is the same value. Setters go through the base SetPropertyValue,
 * SetToUpperPropertyValue or SetRateValue helpers. The validator, the specification and the
 * invoice enumerator are each created on first access, cached in a field, and released by Dispose,
 * so the next access after disposal builds them again. Invoices are fetched by this transfer's
 * transaction and site numbers and summed with a sign by GetInvoicesTotal, while the profile
 * overrides add issuing branch and THP beneficiary to the base profile comparison.
 */
using System;
using System.Collections.Generic;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Core.Udf.Services.Entities;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    /// <summary>
    /// Besides the per-property table bindings, the class as a whole carries a binding to
    /// COMMERC_TRANSFER through UdfTableBinding.
    /// </summary>
    [UdfTableBinding("COMMERC_TRANSFER")]
    public class CommercialTransfer : PaymentExternalBaseEntity<ICommercialTransfer>, ICommercialTransfer
    {
        /// <summary>
        /// Read from and written to the CHARGE_FLAG column through
        /// InternationalAllocationOfChargesPropertyConverter.
        /// </summary>
        private InternationalAllocationOfCharges m_disbursementFlag;

        /// <summary>
        /// Shared by DisbursementAccount (PAYMENT.CHARGE_ACC) and DisbursementAccountCom
        /// (COMMERC_TRANSFER.CHARGE_ACC), so a write through either property changes what both
        /// return.
        /// </summary>
        protected string m_disbursementAccount;

        /// <summary>
        /// Nullable, so R_CHARGE_ACC_ID can hold no value rather than a default zero.
        /// </summary>
        private int? m_disbursementAccountID;

        private CommercialMethodOfPayment m_methodOfPayment;

        private string m_methodOfPaymentComment;

        private string m_commercialFunction;
        private FinancingMode m_financingFlag;
        private string m_interestRate;
        private decimal m_interestMargin;
        /// <summary>
        /// Both flags are stored through BoolPropertyConverter on CONFIRM_FLAG and DEPOSIT_FLAG.
        /// </summary>
        private bool m_confirmFlag,
                     m_remittanceFlag;
        private int m_commercialTransferID;

        /// <summary>
        /// Cached invoice cursor, null until Invoices is first read; every reader shares its
        /// position.
        /// </summary>
        private IEnumerator<CommecialInvoice> invoices;

        #region .Ctor
 
        /// <summary>
        /// Disposes and clears the invoice cursor and validator, and drops the specification
        /// without disposing it, before the base cleanup runs. Because each field is set to null,
        /// the lazy getters rebuild these objects if they are used again.
        /// </summary>
        public override void Dispose()
        {
            if (invoices != null)
            {
                invoices.Dispose();
                invoices = null;
            }
            if (m_Validator != null)
            {
                
                m_Validator.Dispose();
                m_Validator = null;
            }
            m_Specification = null;
            base.Dispose();
        }
 
 
        #endregion
        #region Properties
 
        [PropertyCategory(PropertyCategory.GeneralInformations)]
        [TableBinding("PAYMENT", "BENEFICIARY_CMP")]
        public string ApplicantCode
        {
            get { return m_applicantCode; }

            set
            {
                SetToUpperPropertyValue("ApplicantCode", ref m_applicantCode, value);
            }
        }

        /// <summary>
        /// Shares m_applicantCode with ApplicantCode but binds it to COMMERC_TRANSFER, so loading
        /// either BENEFICIARY_CMP column fills the same value. The only difference is the property
        /// name passed to the setter.
        /// </summary>
        [TableBinding("COMMERC_TRANSFER", "BENEFICIARY_CMP")]
        protected string ApplicantCodeCom
        {
            get { return m_applicantCode; }

            set
            {
                SetToUpperPropertyValue("ApplicantCodeCom", ref m_applicantCode, value);
            }
        }
 

        [PropertyCategory(PropertyCategory.GeneralInformations)]
        [PropertyValidation(true, 1)]
        [TableBinding("COMMERC_TRANSFER", "BRANCH_CODE")]
        public string IssuingBranch
        {
            get
            {
                return m_issuingBranch;
            }
            set
            {
                // A null or empty branch falls back to DebitAccountBranchCode. For example,
                // setting "" while the debit account branch is "BR1" stores "BR1" through the same
                // setter as a supplied value.
                if (string.IsNullOrEmpty(value))
                {
                    value = DebitAccountBranchCode;
                }
                SetToUpperPropertyValue("IssuingBranch", ref m_issuingBranch, value);
            }
        }


 
        /// <summary>
        /// Shares m_thpBeneficiaryCode, so a loaded BENEFICIARY_CLIENT value is the one that
        /// IsProfileParamsChanged and GetProfileParams read through THPBeneficiaryCode.
        /// </summary>
        [TableBinding("COMMERC_TRANSFER", "BENEFICIARY_CLIENT")]
        protected string THPBeneficiaryCodeCom
        {
            get { return m_thpBeneficiaryCode; }
            set
            {
                SetToUpperPropertyValue("THPBeneficiaryCodeCom", ref m_thpBeneficiaryCode, value);
            }
        }


        /// <summary>
        /// Public despite its Com suffix. It shares m_thpPayeeCode with the payee code held by the
        /// base.
        /// </summary>
        [TableBinding("COMMERC_TRANSFER", "CLIENT_CODE")]
        public string THPPayeeCodeCom
        {
            get { return m_thpPayeeCode; }
            set
            {
                SetToUpperPropertyValue("THPPayeeCodeCom", ref m_thpPayeeCode, value);
            }
        }


        [PropertyCategory(PropertyCategory.TransferAmount)]
        [TableBinding("COMMERC_TRANSFER", "RATE")]
        public override decimal Rate
        {
            get { return m_rate; }
            set
            {
                // Unlike the other setters, the rate goes through SetRateValue rather than
                // SetPropertyValue.
                SetRateValue(value);
            }
        }



        /// <summary>
        /// Exposes the base value date under COMMERC_TRANSFER.SELL_BY_DATE.
        /// </summary>
        [TableBinding("COMMERC_TRANSFER", "SELL_BY_DATE")]
        public DateTime ValueDateCom
        {
            get { return m_valueDate; }
            set
            {
                SetPropertyValue("ValueDateCom", ref m_valueDate, value);
            }
        }
 
        [PropertyCategory(PropertyCategory.TransferAmount)]
        [ConvertableTableBinding("COMMERC_TRANSFER", "CHARGE_FLAG", typeof(InternationalAllocationOfChargesPropertyConverter))]
        public InternationalAllocationOfCharges DisbursementFlag
        {
            get { return m_disbursementFlag; }

            set
            {
                SetPropertyValue("DisbursementFlag", ref m_disbursementFlag, value);
            }
        }



        [PropertyCategory(PropertyCategory.TransferAmount)]
        [TableBinding("PAYMENT", "CHARGE_ACC")]
        public string DisbursementAccount
        {
            get { return m_disbursementAccount; }
            set
            {
                // Upper-case setter for the PAYMENT binding.
                SetToUpperPropertyValue("DisbursementAccount", ref m_disbursementAccount, value);
            }
        }
 

        [TableBinding("COMMERC_TRANSFER", "CHARGE_ACC")]
        protected string DisbursementAccountCom
        {
            get { return m_disbursementAccount; }
            set
            {
                // The COMMERC_TRANSFER twin uses plain SetPropertyValue, so a value written here
                // keeps the case it was given.
                SetPropertyValue("DisbursementAccountCom", ref m_disbursementAccount, value);
            }
        }
    

        [PropertyCategory(PropertyCategory.TransferAmount)]
        [TableBinding("COMMERC_TRANSFER", "R_CHARGE_ACC_ID")]
        public int? DisbursementAccountID
        {
            get { return m_disbursementAccountID; }
            set
            {
                SetPropertyValue("DisbursementAccountID", ref m_disbursementAccountID, value);
            }
        }


        [PropertyCategory(PropertyCategory.TransferAmount)]
        [ConvertableTableBinding("COMMERC_TRANSFER", "PAYMENT_MODE", typeof(CommercialMethodOfPaymentPropertyConverter))]
        public CommercialMethodOfPayment MethodOfPayment
        {
            get { return m_methodOfPayment; }

            set
            {
                SetPropertyValue("MethodOfPayment", ref m_methodOfPayment, value);
            }
        }


        [TableBinding("COMMERC_TRANSFER", "PAYMENT_MODE_BEN")]
        [PropertyCategory(PropertyCategory.TransferAmount)]
        public string MethodOfPaymentComment
        {
            get { return m_methodOfPaymentComment; }

            set
            {
                SetPropertyValue("MethodOfPaymentComment", ref m_methodOfPaymentComment, value);
            }
        }


 
        [PropertyCategory(PropertyCategory.TransferAmount)]
        [TableBinding("COMMERC_TRANSFER", "TRADING_CODE")]
        public string CommercialFunction
        {
            get { return m_commercialFunction; }

            set
            {
 
                SetToUpperPropertyValue("CommercialFunction", ref m_commercialFunction, value);
            }
        }


 
        [ConvertableTableBinding("COMMERC_TRANSFER", "FIN_TRANSFER_FLAG", typeof(FinancingModePropertyConverter))]
        [PropertyCategory(PropertyCategory.Critera)]
        public FinancingMode FinancingFlag
        {
            get
            {
                return m_financingFlag;
            }

            set
            {
                SetPropertyValue("FinancingFlag", ref m_financingFlag, value);
            }
        }


 
        [TableBinding("COMMERC_TRANSFER", "RATE_CODE")]
        [PropertyCategory(PropertyCategory.Critera)]
        public string InterestRate
        {
            get { return m_interestRate; }

            set
            {
 
                SetToUpperPropertyValue("InterestRate", ref m_interestRate, value);
            }
        }


        [PropertyCategory(PropertyCategory.Critera)]
        [TableBinding("COMMERC_TRANSFER", "MARGIN")]
        public decimal InterestMargin
        {
            get { return m_interestMargin; }

            set
            {
                SetPropertyValue("InterestMargin", ref m_interestMargin, value);
            }
        }



        /// <summary>
        /// Stores the base ticket flag in TICKET_FLAG as a converted boolean.
        /// </summary>
        [ConvertableTableBinding("COMMERC_TRANSFER", "TICKET_FLAG", typeof(BoolPropertyConverter))]
        protected bool TicketFlagCom
        {
            get
            {
                return m_ticketFlag;
            }
            set
            {
                SetPropertyValue("TicketFlagCom", ref m_ticketFlag, value);
            }
        }
    

        [ConvertableTableBinding("COMMERC_TRANSFER", "CONFIRM_FLAG", typeof(BoolPropertyConverter))]
        [PropertyCategory(PropertyCategory.Options)]
        public bool ConfirmFlag
        {
            get { return m_confirmFlag; }

            set
            {
                SetPropertyValue("ConfirmFlag", ref m_confirmFlag, value);
            }
        }


        
        [PropertyCategory(PropertyCategory.Options)]
        [ConvertableTableBinding("COMMERC_TRANSFER", "DEPOSIT_FLAG", typeof(BoolPropertyConverter))]
        public bool RemittanceFlag
        {
            get { return m_remittanceFlag; }

            set
            {
                SetPropertyValue("RemittanceFlag", ref m_remittanceFlag, value);
            }
        }
 

        [TableBinding("COMMERC_TRANSFER", "COMMERC_TRANSFER_ID")]
        protected int CommercialTransferID
        {
            get { return m_commercialTransferID; }
            set
            {
                SetPropertyValue("CommercialTransferID", ref m_commercialTransferID, value);
            }
        }


        /// <summary>
        /// Shares m_siteNumber, which is one of the keys Invoices filters on.
        /// </summary>
        [TableBinding("COMMERC_TRANSFER", "SITE_NUMBER")]
        protected short SiteNumberCom
        {
            get
            {
                return m_siteNumber;
            }
            set
            {
                SetPropertyValue("SiteNumberCom", ref m_siteNumber,  value);
            }
        }


        /// <summary>
        /// Shares m_transactionNumber, stored in COMMERC_TRANSFER.PAYMENT_CODE; it is the other
        /// invoice lookup key.
        /// </summary>
        [TableBinding("COMMERC_TRANSFER", "PAYMENT_CODE")]
        protected string TransactionNumberCom
        {
            get
            {
                return m_transactionNumber;
            }
            set
            {
                SetPropertyValue("TransactionNumberCom", ref m_transactionNumber, value);
            }
        }

        [PropertyCategory(PropertyCategory.GeneralInformations)]
        [ConvertableTableBinding("COMMERC_TRANSFER", "BEN_THP_EXTRA_FLAG", typeof(BoolPropertyConverter))]
        protected bool BeneficiaryTHPOccasionalFlagCom
        {
            get
            {
                return m_beneficiaryTHPOccasionalFlag;
            }
            set
            {
                // Assigns the field directly and skips SetPropertyValue, unlike every other setter
                // in this class.
                m_beneficiaryTHPOccasionalFlag = value;
            }
        }


        public IEnumerator<CommecialInvoice> Invoices
        {
            get
            {
                // Loads the invoices only on the first read, matching both TransactionNumber and
                // SiteNumber. Later reads return the same cursor even if those numbers have
                // changed, until Dispose clears it.
                if (null == invoices)
                {
                    CommecialInvoicesManager manager = new CommecialInvoicesManager();
                    CommecialInvoicesFilter filter = new CommecialInvoicesFilter();
                    filter.AddExpression(filter.TransactionNumberFilter == TransactionNumber);
                    filter.AddExpression(filter.SiteNumberFilter == SiteNumber);
                    manager.Load(filter);
                    CommecialInvoicesManager.CommecialInvoiceAccessor accessor = manager.GetAccessorForAllInstances();
                    // Places the cursor before the first invoice before it is cached, so the first
                    // MoveNext yields the first row.
                    accessor.Reset();
                    invoices = accessor;
                }
                return invoices;
            }
        }
 
        #endregion

        /// <summary>
        /// ZU_01 to ZU_10 pass through to the base values but rebind them to the matching
        /// COMMERC_TRANSFER columns.
        /// </summary>
        [TableBinding("COMMERC_TRANSFER", "ZU_01")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_01 { get { return base.ZU_01; } set { base.ZU_01 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_02")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_02 { get { return base.ZU_02; } set { base.ZU_02 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_03")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_03 { get { return base.ZU_03; } set { base.ZU_03 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_04")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_04 { get { return base.ZU_04; } set { base.ZU_04 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_05")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_05 { get { return base.ZU_05; } set { base.ZU_05 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_06")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_06 { get { return base.ZU_06; } set { base.ZU_06 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_07")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_07 { get { return base.ZU_07; } set { base.ZU_07 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_08")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_08 { get { return base.ZU_08; } set { base.ZU_08 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_09")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_09 { get { return base.ZU_09; } set { base.ZU_09 = value; } }
        [TableBinding("COMMERC_TRANSFER", "ZU_10")]
        [PropertyCategory(PropertyCategory.Fields)]
        public string ZU_10 { get { return base.ZU_10; } set { base.ZU_10 = value; } }

        
        /// <summary>
        /// Created on first read as a CommercialValidator and cached in m_Validator. Dispose
        /// disposes the validator and clears the field.
        /// </summary>
        public override Raldevio.Universe.Payment.Core.Services.EntityValidationManagement.IBaseValidator Validator
        {
            get
            {
                if (m_Validator == null)
                {
                    m_Validator = new CommercialValidator();
                }
                return m_Validator;
            }
        }

        protected CommercialValidator m_Validator;

        protected CommercialImportValidationSpecification m_Specification;


        /// <summary>
        /// Built once as CommercialImportValidationSpecification and reused until Dispose clears
        /// m_Specification.
        /// </summary>
        protected override  Payment.Core.Services.TransferManagement.Specifications.Specification<ICommercialTransfer> Specification
        {
            get
            {
                if (m_Specification == null)
                {
                    m_Specification = new CommercialImportValidationSpecification();
                }
                return m_Specification;
            }
        }

        /// <summary>
        /// Returns false when no profile parameters are cached yet, and true if the base already
        /// sees a change. Otherwise it compares branch and beneficiary ordinally, so the comparison
        /// is case-sensitive. For example, a cached BranchCode "BR1" against an IssuingBranch of
        /// "BR2" returns true.
        /// </summary>
        protected override bool IsProfileParamsChanged()
        {
            if (m_profileFilterParams == null) return false;
            if (base.IsProfileParamsChanged()) return true;
            return (String.CompareOrdinal(m_profileFilterParams.BranchCode, IssuingBranch) != 0 ||
                    String.CompareOrdinal(m_profileFilterParams.ThpBeneficiaryCode, THPBeneficiaryCode) != 0);
        }

        protected override ThpProfileParams GetProfileParams()
        {
            // Extends the base parameters with the two fields that IsProfileParamsChanged
            // compares, keeping the two overrides in step.
            ThpProfileParams profileParams = base.GetProfileParams();
            profileParams.BranchCode = IssuingBranch;
            profileParams.ThpBeneficiaryCode = THPBeneficiaryCode;
            return profileParams;
        }

        

        /// <summary>
        /// Sums the invoice payment amounts with a sign and skips null entries. With no invoices
        /// the result is 0.
        /// </summary>
        public decimal GetInvoicesTotal()
        {
            decimal resultAmount = 0M;
            // This walks the cached enumerator after resetting it, so every call starts from the
            // first invoice.
            Invoices.Reset();
            while (Invoices.MoveNext())
            {
                CommecialInvoice commecialInvoice = Invoices.Current;
                if (commecialInvoice != null)
                {
                    // Receipts subtract and every other direction adds. For example, a 100 invoice
                    // plus a 30 receipt gives 70.
                    resultAmount += (commecialInvoice.Direction == InvoiceDirection.Receipts ? -1 : 1) 
                        * commecialInvoice.PaymentAmount;
                }
            }
            return resultAmount;
        }
    }
}
