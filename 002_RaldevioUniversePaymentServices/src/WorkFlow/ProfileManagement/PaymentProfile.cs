/*
 * Maps rows of the TRANSFER_PROFILE table onto a PaymentProfile entity. PaymentProfileFields holds
 * the column names and PaymentProfileAttributes holds the names given to SetPropertyValue, and
 * each bound property pairs one constant from each. For example, PayerCode binds column CMP_CODE
 * and reports "CompanyCode". Scalar columns live in PaymentProfile's own backing fields. The
 * adjust flag, format, regime, protocol, correspondence and description columns are instead bound,
 * through attributes on the ProfileInfo property, to names defined by PaymentProfileInfo, whose
 * object is created on first read and tied to its owning profile.
 */
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.WorkFlow;
using Raldevio.Universe.Payment.Core.Services.WorkFlow.ProfileManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.ProfileManagement
{
    /// <summary>
    /// Column names in TRANSFER_PROFILE, read by the TableBinding attributes below. Changing a
    /// value here changes which column a property is bound to, and the matching
    /// PaymentProfileAttributes member is a separate constant that must be kept in step by hand.
    /// </summary>
    internal class PaymentProfileFields
    {
        internal const string TableName = "TRANSFER_PROFILE";
        internal const string ProfileID = "TRANSFER_PROFILE_ID";
        internal const string TransactionCode = "TRANSACTION_CODE";
        internal const string CountryCode = "COUNTRY_CODE";
        internal const string BranchCode = "BRANCH_CODE";
        internal const string PayerCode = "CMP_CODE";
        internal const string PayerAccCode = "ACC_CODE";
        internal const string PayerAccIDMain = "ACC_BAN_ID";
        /// <summary>
        /// Cmp* properties map to columns with a CASH prefix rather than to their own names:
        /// CmpPayeeCode is CASH_CMP and CmpBeneficiaryCode is BEN_CASH_CMP. When tracing a
        /// property, search by the constant rather than the column text.
        /// </summary>
        internal const string CmpBeneficiaryCode = "BEN_CASH_CMP";
        internal const string CmpPayeeCode = "CASH_CMP";
        internal const string CmpPayeeAccCode = "CASH_ACC";
        internal const string CmpPayeeAccIDMain = "CASH_ACC_BAN_ID";
        /// <summary>
        /// Thp* properties map to client and beneficiary columns, for example ThpPayeeCode to
        /// CLIENT_CODE and ThpPayeeAccIDMain to THP_BAN_ID.
        /// </summary>
        internal const string ThpBeneficiaryCode = "BENEFICIARY_CLIENT";
        internal const string ThpPayeeCode = "CLIENT_CODE";
        internal const string ThpPayeeCurrencyCode = "CLIENT_BANK_CUR";
        internal const string ThpPayeeAccIDMain = "THP_BAN_ID";
        /// <summary>
        /// This and the next six columns are bound not to PaymentProfile fields but to
        /// PaymentProfileInfo attribute names, through the attributes on the ProfileInfo property.
        /// </summary>
        internal const string AdjustFlag = "ADJUST_FLAG";
        internal const string FormatType = "FORMAT_TYPE";
        /// <summary>
        /// RegimeType is stored in the ADDITIONAL_FORMAT column; the constant's name and the column
        /// name differ.
        /// </summary>
        internal const string RegimeType = "ADDITIONAL_FORMAT";
        internal const string ProtocolType = "PROTOCOL_TYPE";
        internal const string Correspondence = "CORRESPONDENCE";
        internal const string Description = "DESCRIPTION";
        internal const string Description2 = "DESCRIPTION2";
        internal const string RowVersion = "ROWVERSION";
    }
    /// <summary>
    /// Names passed to SetPropertyValue by each setter below. They cover only the properties kept
    /// directly on PaymentProfile; the columns bound through ProfileInfo use
    /// PaymentProfileInfo.AttributeNames instead.
    /// </summary>
    internal class PaymentProfileAttributes
    {
        internal const string ProfileID = "ProfileID";
        internal const string TransactionCode = "TransactionCode";
        internal const string CountryCode = "CountryCode";
        internal const string BranchCode = "BranchCode";
        /// <summary>
        /// PayerCode is reported under "CompanyCode" rather than its property name, so anything
        /// keyed on the attribute name sees CompanyCode.
        /// </summary>
        internal const string PayerCode = "CompanyCode";
        internal const string PayerAccCode = "PayerAccCode";
        internal const string PayerAccIDMain = "PayerAccIDMain";
        internal const string CmpBeneficiaryCode = "CmpBeneficiaryCode";
        internal const string CmpPayeeCode = "CmpPayeeCode";
        internal const string CmpPayeeAccCode = "CmpPayeeAccCode";
        internal const string CmpPayeeAccIDMain = "CmpPayeeAccIDMain";
        internal const string ThpBeneficiaryCode = "ThpBeneficiaryCode";
        internal const string ThpPayeeCode = "ThpPayeeCode";
        internal const string ThpPayeeCurrencyCode = "ThpPayeeCurrencyCode";
        internal const string ThpPayeeAccIDMain = "ThpPayeeAccIDMain";
    }

    /// <summary>
    /// Entity for one TRANSFER_PROFILE row. Every setter goes through BaseEntity.SetPropertyValue,
    /// passing the backing field by reference together with an attribute name, instead of assigning
    /// the field directly.
    /// </summary>
    public class PaymentProfile: BaseEntity
    {
        #region ID ====================================================================
        /// <summary>
        /// Bound to TRANSFER_PROFILE_ID and left at 0 until it is set.
        /// </summary>
        private int m_profileID;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.ProfileID)]
        public int ProfileID
        {
            get { return m_profileID; }
            // Unlike the other properties, this setter is internal, so the ID cannot be assigned
            // from outside the assembly's internal scope.
            internal set { SetPropertyValue(PaymentProfileAttributes.ProfileID, ref m_profileID, value); }
        }
        #endregion ID =================================================================

        #region TransactionCode =======================================================
        /// <summary>
        /// String fields start as string.Empty, so a new profile reads empty strings rather than
        /// null until a value is set.
        /// </summary>
        private string m_transactionCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.TransactionCode)]
        public string TransactionCode
        {
            get { return m_transactionCode; }
            set { SetPropertyValue(PaymentProfileAttributes.TransactionCode, ref m_transactionCode, value); }
        }
        #endregion TransactionCode ====================================================

        #region CountryCode ===========================================================
        private string m_countryCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.CountryCode)]
        public string CountryCode
        {
            get { return m_countryCode; }
            set { SetPropertyValue(PaymentProfileAttributes.CountryCode, ref m_countryCode, value); }
        }
        #endregion CountryCode ========================================================

        #region BranchCode ============================================================
        private string m_branchCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.BranchCode)]
        public string BranchCode
        {
            get { return m_branchCode; }
            set { SetPropertyValue(PaymentProfileAttributes.BranchCode, ref m_branchCode, value); }
        }
        #endregion BranchCode =========================================================

        #region PayerCode =============================================================
        private string m_payerCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.PayerCode)]
        public string PayerCode
        {
            get { return m_payerCode; }
            set { SetPropertyValue(PaymentProfileAttributes.PayerCode, ref m_payerCode, value); }
        }
        #endregion PayerCode ==========================================================

        #region PayerAccCode ==========================================================
        private string m_payerAccCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.PayerAccCode)]
        public string PayerAccCode
        {
            get { return m_payerAccCode; }
            set { SetPropertyValue(PaymentProfileAttributes.PayerAccCode, ref m_payerAccCode, value); }
        }
        #endregion PayerAccCode =======================================================

        #region PayerAccIDMain ========================================================
        /// <summary>
        /// The account ID properties are long rather than string; PayerAccIDMain, CmpPayeeAccIDMain
        /// and ThpPayeeAccIDMain each start at 0.
        /// </summary>
        private long m_payerAccIDMain;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.PayerAccIDMain)]
        public long PayerAccIDMain
        {
            get { return m_payerAccIDMain; }
            set { SetPropertyValue(PaymentProfileAttributes.PayerAccIDMain, ref m_payerAccIDMain, value); }
        }
        #endregion PayerAccIDMain =====================================================

        #region CmpBeneficiaryCode ====================================================
        private string m_cmpBeneficiaryCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.CmpBeneficiaryCode)]
        public string CmpBeneficiaryCode
        {
            get { return m_cmpBeneficiaryCode; }
            set { SetPropertyValue(PaymentProfileAttributes.CmpBeneficiaryCode, ref m_cmpBeneficiaryCode, value); }
        }
        #endregion CmpBeneficiaryCode =================================================

        #region CmpPayeeCode ==========================================================
        private string m_cmpPayeeCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.CmpPayeeCode)]
        public string CmpPayeeCode
        {
            get { return m_cmpPayeeCode; }
            set { SetPropertyValue(PaymentProfileAttributes.CmpPayeeCode, ref m_cmpPayeeCode, value); }
        }
        #endregion CmpPayeeCode =======================================================

        #region CmpPayeeAccCode =======================================================
        private string m_cmpPayeeAccCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.CmpPayeeAccCode)]
        public string CmpPayeeAccCode
        {
            get { return m_cmpPayeeAccCode; }
            set { SetPropertyValue(PaymentProfileAttributes.CmpPayeeAccCode, ref m_cmpPayeeAccCode, value); }
        }
        #endregion CmpPayeeAccCode ====================================================

        #region CmpPayeeAccIDMain =====================================================
        private long m_cmpPayeeAccIDMain;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.CmpPayeeAccIDMain)]
        public long CmpPayeeAccIDMain
        {
            get { return m_cmpPayeeAccIDMain; }
            set { SetPropertyValue(PaymentProfileAttributes.CmpPayeeAccIDMain, ref m_cmpPayeeAccIDMain, value); }
        }
        #endregion CmpPayeeAccIDMain ==================================================

        #region ThpBeneficiaryCode ====================================================
        private string m_thpBeneficiaryCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.ThpBeneficiaryCode)]
        public string ThpBeneficiaryCode
        {
            get { return m_thpBeneficiaryCode; }
            set { SetPropertyValue(PaymentProfileAttributes.ThpBeneficiaryCode, ref m_thpBeneficiaryCode, value); }
        }
        #endregion ThpBeneficiaryCode =================================================

        #region ThpPayeeCode ==========================================================
        private string m_thpPayeeCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.ThpPayeeCode)]
        public string ThpPayeeCode
        {
            get { return m_thpPayeeCode; }
            set { SetPropertyValue(PaymentProfileAttributes.ThpPayeeCode, ref m_thpPayeeCode, value); }
        }
        #endregion ThpPayeeCode =======================================================

        #region ThpPayeeCurrencyCode ==================================================
        private string m_thpPayeeCurrencyCode = string.Empty;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.ThpPayeeCurrencyCode)]
        public string ThpPayeeCurrencyCode
        {
            get { return m_thpPayeeCurrencyCode; }
            set { SetPropertyValue(PaymentProfileAttributes.ThpPayeeCurrencyCode, ref m_thpPayeeCurrencyCode, value); }
        }
        #endregion ThpPayeeCurrencyCode ===============================================

        #region ThpPayeeAccIDMain =====================================================
        private long m_thpPayeeAccIDMain;
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.ThpPayeeAccIDMain)]
        public long ThpPayeeAccIDMain
        {
            get { return m_thpPayeeAccIDMain; }
            set { SetPropertyValue(PaymentProfileAttributes.ThpPayeeAccIDMain, ref m_thpPayeeAccIDMain, value); }
        }
        #endregion ThpPayeeAccIDMain ==================================================

        #region ProfileInfo ===========================================================
        /// <summary>
        /// Stays null until ProfileInfo is first read, and is assigned only by that getter.
        /// </summary>
        private PaymentProfileInfo m_profileInfo;
        /// <summary>
        /// AdjustFlag is the only column bound with ConvertableTableBinding, which passes
        /// BoolPropertyConverter as the converter between ADJUST_FLAG and its PaymentProfileInfo
        /// attribute. The other six bindings name a PaymentProfileInfo attribute as their third
        /// argument and use no converter.
        /// </summary>
        [ConvertableTableBinding(PaymentProfileFields.TableName, PaymentProfileFields.AdjustFlag, typeof(BoolPropertyConverter), PaymentProfileInfo.AttributeNames.AdjustFlag)]
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.FormatType, PaymentProfileInfo.AttributeNames.FormatType)]
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.RegimeType, PaymentProfileInfo.AttributeNames.RegimeType)]
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.Correspondence, PaymentProfileInfo.AttributeNames.Correspondence)]
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.Description, PaymentProfileInfo.AttributeNames.Description)]
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.Description2, PaymentProfileInfo.AttributeNames.Description2)]
        [TableBinding(PaymentProfileFields.TableName, PaymentProfileFields.ProtocolType, PaymentProfileInfo.AttributeNames.ProtocolType)]
        public PaymentProfileInfo ProfileInfo
        {
            // There is no setter, so the object behind ProfileInfo cannot be replaced through this
            // property.
            get
            {
                if (m_profileInfo == null)
                {
                    // Passing this ties the info object to its owning profile. Because the field
                    // is private and set only here, every later read returns the same instance.
                    m_profileInfo = new PaymentProfileInfo(this);
                }
                return m_profileInfo;
            }
        }
        #endregion ProfileInfo ========================================================
    }

    /// <summary>
    /// Empty subclass of EntityNotFoundException, so a catch block can single out a missing payment
    /// profile while handlers of the base type still catch it.
    /// </summary>
    public class PaymentProfileNotFoundException : EntityNotFoundException
    {
    }
}
