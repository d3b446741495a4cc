/*
 * Holds one payment matrix record as a BaseMatrix entity. Each property maps to a column of the
 * table named by PaymentMatrixDBFields.TableName, either through a TableBinding attribute or
 * through a ConvertableTableBinding attribute with a converter. The setters for fields held here
 * all pass through SetPropertyValue with a name string; that name equals the property name except
 * for ApplicantCode, PayerCode and Purpose, which use the values held in PaymentMatrixAttributes.
 * Code-like string setters upper-case non-empty input first. Reason, invoice and free-text lines
 * and the creation and update audit pairs are lazily created helper objects owned by this entity,
 * with one bound column per group slot.
 */
using System;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.MatrixManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement.DataSets;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.MatrixManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.MatrixManagement
{
    public class PaymentMatrix : BaseMatrix
    {
        /// <summary>
        /// Backing fields. They are written only through SetPropertyValue in the setters below, so
        /// a change always goes through the base entity's named-property path.
        /// </summary>
        private string m_MatrixCode;
        private string m_linkNumber;
        private string m_Description;
        private string m_TransactionCode;
        private string m_Reference;
        private string m_ApplicantCode;
        private string m_PayerCode;
        private string m_DebitAccount;
        /// <summary>
        /// Nullable so the R_ACCOUNT_ID column can hold no value. The decimal amount and rate
        /// fields, by contrast, start at zero.
        /// </summary>
        private int? m_debitAccountID;
        private string m_IssuingBranch;
        private string m_THPPayeeCode;
        private int? m_thpPayeeAccountID;
        private string m_CurrencyCode;
        private decimal m_TransactionAmount;
        private decimal m_Rate;
        private string m_BudgetCode;
        private PurposeType m_Purpose;
        /// <summary>
        /// Stays null until Reasons is first read. The same lazy pattern applies to m_invoices,
        /// m_freeText, m_creation and m_update.
        /// </summary>
        private StringLines4 m_reasons;
        private DomesticAllocationOfCharges m_disbursementFlag;
        private DomesticMethodOfPayment m_MethodOfPayment;
        private bool m_payeeReminderFlag;
        private ReminderMode m_payeeReminderMode;
        private string m_payeeReminderNumber;
        private bool m_payeeBankReminderFlag;
        private ReminderMode m_payeeBankReminderMode;
        private string m_payeeBankReminderNumber;
        private bool m_contractSettlementFlag;
        private bool m_intercompanyFlag;
        private bool m_beneficiaryIDRequiredFlag;
        private bool m_exclusiveSettlementFlag;
        private StringLines7 m_invoices;
        private StringLines3 m_freeText;
        private bool m_priorityFlag;
        private FrequencyType m_Frequency;
        private short m_Gap;
        /// <summary>
        /// The only nullable date here. StartDate and NextExpiry are plain DateTime fields that
        /// start at Database.DATETIME_DEF_VALUE_FOR_DBNULL.
        /// </summary>
        private DateTime? m_DeadLine;
        private short m_CreateBefore;
        private short m_Rank;
        private string m_thpPayeeCurrencyCode;
        private Setup.Services.BackOfficeManagement.BackOfficeEntity m_creation;
        private Setup.Services.BackOfficeManagement.BackOfficeEntity m_update;
        private string m_countryCode;
        private string m_economicCode;

        
        /// <summary>
        /// Gets or sets the unique Matrix identifier
        /// </summary>
        /// <remarks>
        /// <para>Matrix codes are automatically converted to uppercase characters</para>
        /// </remarks>
        [TableBinding(PaymentMatrixDBFields.TableName, "MOULD_CODE")]
        public override String MatrixCode
        {
            get
            {
                return m_MatrixCode;
            }
            set
            {
                // Null and empty input skip ToUpper and are stored as given. Any other input is
                // upper-cased, e.g. "m01" is stored as "M01". Matrix codes therefore reach the
                // database in one letter case.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                // The field is passed by reference, so the base entity performs the assignment
                // itself under the given name. That name must stay equal to
                // PaymentMatrixAttributes.MatrixCode.
                SetPropertyValue<string>("MatrixCode", ref m_MatrixCode, value);
            }
        }

        /// <summary>
        /// Gets or sets the link number
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "LINK_NUMBER")]
        public String LinkNumber
        {
            get
            {
                return m_linkNumber;
            }
            set
            {
                // Stored exactly as given. Unlike the code properties, no case conversion is
                // applied.
                SetPropertyValue<string>("LinkNumber", ref m_linkNumber, value);
            }
        }
        
        /// <summary>
        /// Gets or sets a descriptive text relative to this Matrix 
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "DESCRIPTION")]
        public String Description
        {
            get
            {
                return m_Description;
            }
            set
            {
                // Free text, so there is no upper-casing. Mixed case is kept.
                SetPropertyValue<string>("Description", ref m_Description, value);
            }
        }

        /// <summary>
        /// Gets or sets a transaction code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "TRANSACTION_CODE")]
        public String TransactionCode
        {
            get
            {
                return m_TransactionCode; 
            }
            set
            {
                // Same upper-casing rule as MatrixCode: "tr1" is stored as "TR1", while null and
                // "" pass through unchanged.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                SetPropertyValue<string>("TransactionCode", ref m_TransactionCode, value);
            }
        }
        
        /// <summary>
        /// Gets or sets the transaction's reference 
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "REFERENCE")]
        public String Reference
        {
            get
            {
                return m_Reference; 
            }
            set
            { 
                // Stored verbatim, with no case conversion.
                SetPropertyValue<string>("Reference", ref m_Reference, value);
            }
        }
        
        /// <summary>
        /// Gets or sets the applicant code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "BENEFICIARY_CMP")]
        public String ApplicantCode
        {
            get
            {
                return m_ApplicantCode;
            }
            set
            {
                // Non-empty applicant codes are upper-cased before storage.
                if (!String.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                // The change is raised under "ApplicantCodeDom", not "ApplicantCode". This string
                // equals PaymentMatrixAttributes.ApplicantCode, so both must change together or
                // code keyed on that constant stops matching this property.
                SetPropertyValue<string>("ApplicantCodeDom", ref m_ApplicantCode, value);
            }
        }

        /// <summary>
        /// Gets or sets the payer/debit code.
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "CMP_CODE")]
        public String PayerCode
        {
            get
            {
                return m_PayerCode;
            }
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                // Raised under "CompanyCode", the value of PaymentMatrixAttributes.PayerCode,
                // rather than under the property's own name. Keep the two strings identical.
                SetPropertyValue<string>("CompanyCode", ref m_PayerCode, value);
            }
        }

        /// <summary>
        /// Gets or sets the debit account name
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ACC_CODE")]
        public String DebitAccount
        {
            get
            {
                return m_DebitAccount;
            }
            set
            {
                // Account codes are upper-cased when non-empty, e.g. "acc01" becomes "ACC01".
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                // DebitAccount and DebitAccountID are independent properties bound to separate
                // columns. Setting one does not update the other here.
                SetPropertyValue<string>("DebitAccount", ref m_DebitAccount, value);
            }
        }

        /// <summary>
        /// Gets or sets the debit account identity
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "R_ACCOUNT_ID")]
        public int? DebitAccountID
        {
            get
            {
                return m_debitAccountID;
            }
            set
            {
                // The explicit Nullable<int> type argument lets null be assigned, which leaves
                // R_ACCOUNT_ID empty.
                SetPropertyValue<Nullable<int>>("DebitAccountID", ref m_debitAccountID, value);
            }
        }

        /// <summary>
        /// Gets or sets a branch for the Matrix issuing bank
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "BRANCH_CODE")]
        public String IssuingBranch
        {
            get
            {
                return m_IssuingBranch;
            }
            set
            {
                // Branch codes follow the same upper-casing rule as the other code properties.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                SetPropertyValue<string>("IssuingBranch", ref m_IssuingBranch, value);
            }
        }

        /// <summary>
        /// Gets or sets the third party code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "CLIENT_CODE")]
        public String THPPayeeCode
        {
            get 
            {
                return m_THPPayeeCode;
            }
            set
            {
                // Third-party codes are upper-cased when non-empty.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                // The code is stored in CLIENT_CODE, while THPPayeeAccountID and
                // THPPayeeCurrencyCode keep their own columns and are set separately.
                SetPropertyValue<string>("THPPayeeCode", ref m_THPPayeeCode, value);
            }
        }

        /// <summary>
        /// Gets or sets the third party account identity
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "R_CLIENT_BANK_ID")]
        public int? THPPayeeAccountID
        {
            get
            {
                return m_thpPayeeAccountID;
            }
            set
            {
                // Nullable, so null leaves R_CLIENT_BANK_ID empty.
                SetPropertyValue<Nullable<int>>("THPPayeeAccountID", ref m_thpPayeeAccountID, value);
            }
        }

        /// <summary>
        /// Gets or sets the transaction's currency code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "CUR_CODE")]
        public String CurrencyCode
        {
            get
            {
                return m_CurrencyCode; 
            }
            set
            {
                // Currency codes are normalised to upper case, e.g. "usd" becomes "USD". Null and
                // "" are stored unchanged.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                SetPropertyValue<string>("CurrencyCode", ref m_CurrencyCode, value);
            }
        }

        /// <summary>
        /// Gets or sets the transaction's amount
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "AMOUNT")]
        public Decimal TransactionAmount
        {
            get
            {
                return m_TransactionAmount;
            }
            set
            {
                // Stored as given. No sign, range or scale check is made here, so zero and
                // negative amounts are accepted by this setter.
                SetPropertyValue<Decimal>("TransactionAmount", ref m_TransactionAmount, value);
            }
        }

        /// <summary>
        /// Gets or sets the foreign exchange rate
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "RATE")]
        public Decimal Rate
        {
            get
            {
                return m_Rate;
            }
            set
            {
                // No check is made here either. A rate of zero is stored like any other value.
                SetPropertyValue<Decimal>("Rate", ref m_Rate, value);
            }
        }

        /// <summary>
        /// Gets or sets the budget code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "BUDGET_CODE")]
        public String BudgetCode
        {
            get
            {
                return m_BudgetCode;
            }
            set
            {
                // Budget codes are upper-cased when non-empty.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                SetPropertyValue<string>("BudgetCode", ref m_BudgetCode, value);
            }
        }

        /// <summary>
        /// Gets or sets the balance of payments transaction type
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "AIM", typeof(PurposeTypePropertyConverter))]
        public PurposeType Purpose
        {
            get
            {
                return m_Purpose;
            }
            set
            {
                // Raised under "PurposeDom", equal to PaymentMatrixAttributes.Purpose. The AIM
                // column is read and written through PurposeTypePropertyConverter rather than
                // bound directly.
                SetPropertyValue<PurposeType>("PurposeDom", ref m_Purpose, value);
            }
        }
        
        /// <summary>
        /// Gets the free None regulatory lines 
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "PURPOSE_LINE1", GroupName.Line1)]
        [TableBinding(PaymentMatrixDBFields.TableName, "PURPOSE_LINE2", GroupName.Line2)]
        [TableBinding(PaymentMatrixDBFields.TableName, "PURPOSE_LINE3", GroupName.Line3)]
        [TableBinding(PaymentMatrixDBFields.TableName, "PURPOSE_LINE4", GroupName.Line4)]
        public StringLines4 Reasons
        {
            get
            {
                // Built on first read and reused afterwards, so every caller sees the same
                // StringLines4. It is given this entity as owner, and the four TableBinding
                // attributes tie its Line1 to Line4 slots to PURPOSE_LINE1 to PURPOSE_LINE4. With
                // no setter, lines are changed through the returned object, not by replacing it.
                if (m_reasons == null)
                {
                    m_reasons = new StringLines4(this);
                }

                return m_reasons;
            }
        }

        /// <summary>
        /// Gets or sets the allocation of charges code
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "CHARGE_FLAG", typeof(DomesticAllocationOfChargesPropertyConverter))]
        public DomesticAllocationOfCharges DisbursementFlag
        {
            get
            {
                return m_disbursementFlag;
            }
            set
            {
                // CHARGE_FLAG is stored in database form and converted to and from the enum by
                // DomesticAllocationOfChargesPropertyConverter.
                SetPropertyValue<DomesticAllocationOfCharges>("DisbursementFlag", ref m_disbursementFlag, value);
            }
        }

        /// <summary>
        /// Gets or sets the method of payment
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "PAYMENT_MODE", typeof(DomesticMethodOfPaymentPropertyConverter))]
        public DomesticMethodOfPayment MethodOfPayment
        {
            get
            {
                return m_MethodOfPayment;
            }
            set
            {
                // PAYMENT_MODE is converted to and from DomesticMethodOfPayment by its own
                // property converter.
                SetPropertyValue<DomesticMethodOfPayment>("MethodOfPayment", ref m_MethodOfPayment, value);
            } 
        }

        /// <summary>
        /// Gets or sets the payee notification flag
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "PAID_WARN_FLAG", typeof(BoolPropertyConverter))]
        public bool PayeeReminderFlag
        {
            get 
            {
                return m_payeeReminderFlag;
            }
            set
            {
                // The bool is written to PAID_WARN_FLAG through BoolPropertyConverter. Flag, mode
                // and number are three separate properties, and setting the flag does not clear or
                // set the other two here.
                SetPropertyValue<bool>("PayeeReminderFlag", ref m_payeeReminderFlag, value);
            }
        }

        /// <summary>
        /// Gets or sets the payee notification mode
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "PAID_WARN_MODE", typeof(ReminderModePropertyConverter))]
        public ReminderMode PayeeReminderMode
        {
            get
            {
                return m_payeeReminderMode;
            }
            set
            {
                // PAID_WARN_MODE is converted through ReminderModePropertyConverter.
                SetPropertyValue<ReminderMode>("PayeeReminderMode", ref m_payeeReminderMode, value);
            }
        }

        /// <summary>
        /// Gets or sets the payee notification communication reference
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "PAID_WARN_CODE")]
        public String PayeeReminderNumber
        {
            get
            {
                return m_payeeReminderNumber; 
            }
            set
            {
                // A plain string column, not upper-cased.
                SetPropertyValue<string>("PayeeReminderNumber", ref m_payeeReminderNumber, value);
            }
        }

        /// <summary>
        /// Gets or sets the payee bank notification flag
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "WARN_BANK_FLAG", typeof(BoolPropertyConverter))]
        public bool PayeeBankReminderFlag
        {
            get 
            {
                return m_payeeBankReminderFlag; 
            }
            set
            {
                // The bank reminder trio mirrors the payee trio but binds to the WARN_BANK_*
                // columns.
                SetPropertyValue<bool>("PayeeBankReminderFlag", ref m_payeeBankReminderFlag, value);
            }
        }

        /// <summary>
        /// Gets or sets the payee bank notification mode
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "WARN_BANK_MODE", typeof(ReminderModePropertyConverter))]
        public ReminderMode PayeeBankReminderMode
        {
            get
            {
                return m_payeeBankReminderMode;
            }
            set
            {
                // WARN_BANK_MODE is converted through ReminderModePropertyConverter.
                SetPropertyValue<ReminderMode>("PayeeBankReminderMode", ref m_payeeBankReminderMode, value);
            }
        }

        /// <summary>
        /// Gets or sets the payee bank notification communication reference
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "WARN_BANK_CODE")]
        public String PayeeBankReminderNumber
        {
            get 
            {
                return m_payeeBankReminderNumber; 
            }
            set
            {
                // Stored verbatim in WARN_BANK_CODE.
                SetPropertyValue<string>("PayeeBankReminderNumber", ref m_payeeBankReminderNumber, value);
            }
        }

        /// <summary>
        /// Gets or sets the contract settlement flag
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "CONTRACT_PAY", typeof(BoolPropertyConverter))]
        public bool ContractSettlementFlag
        {
            get 
            {
                return m_contractSettlementFlag; 
            }
            set
            {
                // Like the other flags, stored through BoolPropertyConverter rather than as a raw
                // bool column.
                SetPropertyValue<bool>("ContractSettlementFlag", ref m_contractSettlementFlag, value);
            }
        }

        /// <summary>
        /// Gets or sets the intercompany flag
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "INTRA_GROUP_PAY", typeof(BoolPropertyConverter))]
        public bool IntercompanyFlag
        {
            get 
            {
                return m_intercompanyFlag; 
            }
            set
            {
                // Bound to INTRA_GROUP_PAY through BoolPropertyConverter.
                SetPropertyValue<bool>("IntercompanyFlag", ref m_intercompanyFlag, value);
            }
        }

        /// <summary>
        /// Gets or sets the beneficiary identification flag
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "IDENT_FLAG", typeof(BoolPropertyConverter))]
        public bool BeneficiaryIDRequiredFlag
        {
            get 
            {
                return m_beneficiaryIDRequiredFlag; 
            }
            set
            {
                // Bound to IDENT_FLAG through BoolPropertyConverter.
                SetPropertyValue<bool>("BeneficiaryIDRequiredFlag", ref m_beneficiaryIDRequiredFlag, value);
            }
        }

        /// <summary>
        /// Gets or sets the exclusive settlement flag
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "PAY_EXC_FLAG", typeof(BoolPropertyConverter))]
        public bool ExclusiveSettlementFlag
        {
            get 
            {
                return m_exclusiveSettlementFlag; 
            }
            set
            {
                // Bound to PAY_EXC_FLAG through BoolPropertyConverter.
                SetPropertyValue<bool>("ExclusiveSettlementFlag", ref m_exclusiveSettlementFlag, value);
            }
        }

        /// <summary>
        /// Gets the invoice lines
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "INVOICE1", GroupName.Line1)]
        [TableBinding(PaymentMatrixDBFields.TableName, "INVOICE2", GroupName.Line2)]
        [TableBinding(PaymentMatrixDBFields.TableName, "INVOICE3", GroupName.Line3)]
        [TableBinding(PaymentMatrixDBFields.TableName, "INVOICE4", GroupName.Line4)]
        [TableBinding(PaymentMatrixDBFields.TableName, "INVOICE5", GroupName.Line5)]
        [TableBinding(PaymentMatrixDBFields.TableName, "INVOICE6", GroupName.Line6)]
        [TableBinding(PaymentMatrixDBFields.TableName, "INVOICE7", GroupName.Line7)]
        public StringLines7 Invoices
        {
            get
            {
                // Lazy and owner-bound like Reasons, but with seven slots mapped to INVOICE1 to
                // INVOICE7 by GroupName.Line1 to Line7.
                if (m_invoices == null)
                {
                    m_invoices = new StringLines7(this);
                }

                return m_invoices;
            }
        }

        /// <summary>
        /// Gets the free text lines
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "VARIOUS_LINE1", GroupName.Line1)]
        [TableBinding(PaymentMatrixDBFields.TableName, "VARIOUS_LINE2", GroupName.Line2)]
        [TableBinding(PaymentMatrixDBFields.TableName, "VARIOUS_LINE3", GroupName.Line3)]
        public StringLines3 FreeText
        {
            get
            {
                // Three slots, mapped to VARIOUS_LINE1 to VARIOUS_LINE3.
                if (m_freeText == null)
                {
                    m_freeText = new StringLines3(this);
                }

                return m_freeText;
            }
        }

        /// <summary>
        /// Gets or sets Priority flag
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "PRIORITY", typeof(BoolPropertyConverter))]
        public bool PriorityFlag
        {
            get 
            {
                return m_priorityFlag; 
            }
            set
            {
                // Bound to PRIORITY through BoolPropertyConverter.
                SetPropertyValue<bool>("PriorityFlag", ref m_priorityFlag, value);
            }
        }

        /// <summary>
        /// Gets or sets start date
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "BEGINNING_DATE")]
        public override DateTime StartDate
        {
            get
            {
                // Overrides BaseMatrix, so base-class code working on the matrix reads this value.
                // The backing field is declared further down with a DB-null default.
                return m_StartDate; 
            }
            set
            {
                SetPropertyValue<DateTime>("StartDate", ref m_StartDate, value);
            }
        }

        /// <summary>
        /// Gets or sets Frequency
        /// </summary>
        [ConvertableTableBinding(PaymentMatrixDBFields.TableName, "PERIODICITY", typeof(FrequencyTypeConverter))]
        public override FrequencyType Frequency
        {
            get
            {
                return m_Frequency; 
            }
            set
            {
                // PERIODICITY is converted to and from FrequencyType by FrequencyTypeConverter.
                SetPropertyValue<FrequencyType>("Frequency", ref m_Frequency, value);
            }
        }

        /// <summary>
        /// Gets or sets Gap
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "GAP")]
        public override Int16 Gap
        {
            get
            {
                return m_Gap; 
            }
            set
            {
                // Int16 column GAP. No range check is made, so negative values are stored as
                // given.
                SetPropertyValue<Int16>("Gap", ref m_Gap, value);
            }
        }

        /// <summary>
        /// Gets or sets DeadLine
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "DEADLINE")]
        public override DateTime? DeadLine
        {
            get
            {
                return m_DeadLine; 
            }
            set
            {
                // Null is a valid value and leaves DEADLINE empty.
                SetPropertyValue<DateTime?>("DeadLine", ref m_DeadLine, value);
            }
        }

        /// <summary>
        /// A field initializer, so it runs before any constructor body even though it is declared
        /// after the properties. A new matrix reports this default until a value is loaded or
        /// assigned.
        /// </summary>
        private DateTime m_StartDate = Database.DATETIME_DEF_VALUE_FOR_DBNULL;

        /// <summary>
        /// Same default rule as m_StartDate, so NextExpiry is never null and an unset value is
        /// recognised by comparing with Database.DATETIME_DEF_VALUE_FOR_DBNULL.
        /// </summary>
        private DateTime m_NextExpiry = Database.DATETIME_DEF_VALUE_FOR_DBNULL;

        /// <summary>
        /// Gets or sets Next Expiry
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "NEXT_EXPIRY")]
        public override DateTime NextExpiry
        {
            get
            {
                return m_NextExpiry; 
            }
            set
            {
                // Overrides BaseMatrix and is bound to NEXT_EXPIRY.
                SetPropertyValue<DateTime>("NextExpiry", ref m_NextExpiry, value);
            }
        }

        /// <summary>
        /// Gets or sets Create Before
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "EXPIRY_ANTICIP")]
        public override Int16 CreateBefore
        {
            get
            {
                return m_CreateBefore; 
            }
            set
            {
                // Int16 value bound to EXPIRY_ANTICIP. It is not range-checked here.
                SetPropertyValue<Int16>("CreateBefore", ref m_CreateBefore, value);
            }
        }
        
        /// <summary>
        /// Gets or sets rank
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "RANK")]
        public override Int16 Rank
        {
            get 
            { 
                return m_Rank; 
            }
            set
            {
                // Overrides BaseMatrix. It is stored as given in RANK.
                SetPropertyValue<Int16>("Rank", ref m_Rank, value);
            }
        }

        /// <summary>
        /// Gets or sets THP payee currency code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "CLIENT_BANK_CUR")]
        public String THPPayeeCurrencyCode
        {
            get
            {
                return m_thpPayeeCurrencyCode;
            }
            set
            {
                // Upper-cased when non-empty, like CurrencyCode.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                // It is held separately from CurrencyCode, and the two are not compared or
                // synchronised here.
                SetPropertyValue<string>("THPPayeeCurrencyCode", ref m_thpPayeeCurrencyCode, value);
            }
        }
        
        /// <summary>
        /// Gets the creation backoffice values
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "CREATION_DATE", GroupName.Date)]
        [TableBinding(PaymentMatrixDBFields.TableName, "CREATION_USER_ID", GroupName.UserID)]
        public Setup.Services.BackOfficeManagement.BackOfficeEntity Creation
        {
            get
            {
                // Created once with this entity as owner. Its Date and UserID group slots map to
                // CREATION_DATE and CREATION_USER_ID, and it is a separate instance from Update.
                if (m_creation == null)
                {
                    m_creation = new Setup.Services.BackOfficeManagement.BackOfficeEntity(this);
                }

                return m_creation;
            }
        }

        /// <summary>
        /// Gets the update backoffice values
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "UPDATE_USER_ID", GroupName.UserID)]
        [TableBinding(PaymentMatrixDBFields.TableName, "UPDATE_DATE", GroupName.Date)]
        public Setup.Services.BackOfficeManagement.BackOfficeEntity Update
        {
            get
            {
                // Same lazy pattern as Creation, but its group slots map to UPDATE_DATE and
                // UPDATE_USER_ID.
                if (m_update == null)
                {
                    m_update = new Setup.Services.BackOfficeManagement.BackOfficeEntity(this);
                }

                return m_update;
            }
        }

        /// <summary>
        /// Gets or sets country code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "COUNTRY_CODE")]
        public String CountryCode
        {
            get
            {
                return m_countryCode;
            }
            set
            {
                // Country codes are upper-cased when non-empty.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                SetPropertyValue<string>("CountryCode", ref m_countryCode, value);
            }
        }

        /// <summary>
        /// Gets or sets the economic code
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ECO_CODE")]
        public String EconomicCode
        {
            get
            {
                return m_economicCode;
            }
            set
            {
                // Economic codes are upper-cased when non-empty.
                if (!string.IsNullOrEmpty(value))
                {
                    value = value.ToUpper();
                }

                SetPropertyValue<string>("EconomicCode", ref m_economicCode, value);
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 01
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_01")]
        public new String ZU_01
        {
            get
            {
                // The new modifier hides the inherited member only to attach this table's ZU_01
                // binding. Both accessors forward to base, so a read through a base-typed
                // reference returns the same value.
                return base.ZU_01;
            }
            set
            {
                base.ZU_01 = value;
            }
        }
        
        /// <summary>
        /// Gets or sets whatever optional field 02
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_02")]
        public new String ZU_02
        {
            get
            {
                // Same forwarding as ZU_01. The storage stays in the base class.
                return base.ZU_02;
            }
            set
            {
                base.ZU_02 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 03
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_03")]
        public new String ZU_03
        {
            get
            {
                // Forwards to the base member. Only the column binding is added here.
                return base.ZU_03;
            }
            set
            {
                base.ZU_03 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 04
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_04")]
        public new String ZU_04
        {
            get
            {
                return base.ZU_04;
            }
            set
            {
                base.ZU_04 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 05
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_05")]
        public new String ZU_05
        {
            get
            {
                // Forwards to the base member with no extra logic.
                return base.ZU_05;
            }
            set
            {
                base.ZU_05 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 06
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_06")]
        public new String ZU_06
        {
            get
            {
                return base.ZU_06;
            }
            set
            {
                base.ZU_06 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 07
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_07")]
        public new String ZU_07
        {
            get
            {
                // Forwards to the base member with no extra logic.
                return base.ZU_07;
            }
            set
            {
                base.ZU_07 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 08
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_08")]
        public new String ZU_08
        {
            get
            {
                return base.ZU_08;
            }
            set
            {
                base.ZU_08 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 09
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_09")]
        public new String ZU_09
        {
            get
            {
                // Forwards to the base member with no extra logic.
                return base.ZU_09;
            }
            set
            {
                base.ZU_09 = value;
            }
        }

        /// <summary>
        /// Gets or sets whatever optional field 10
        /// </summary>
        [TableBinding(PaymentMatrixDBFields.TableName, "ZU_10")]
        public new String ZU_10
        {
            get
            {
                return base.ZU_10;
            }
            set
            {
                // Like ZU_01 to ZU_09, no case conversion or change name is applied here. The
                // assignment is left entirely to the base setter.
                base.ZU_10 = value;
            }
        }
    }
}
