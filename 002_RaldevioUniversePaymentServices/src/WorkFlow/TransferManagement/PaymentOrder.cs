/*
 * Models a plain payment order entity. It adds the cash-company payee code and account ID to the
 * base external payment entity. For the sealing-key interface, it picks among the cash payee, the
 * occasional third party and the regular third-party payee. Its validator and import specification
 * are created lazily on first use and released in Dispose. The ZU_01 to ZU_10 members and Warnings
 * are forwarded from the base class to meet the explicit interface members.
 */
using System;
using System.Collections.Generic;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Core.Services.CommonElements;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement.Specifications;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Specifications.Import;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Payment;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.DataSets;
using Raldevio.Universe.Setup.Services.CashFlowModel;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement
{
    public class PaymentOrder : PaymentExternalBaseEntity<IPaymentBaseEntity>, ISealingKey, IPaymentOrder
    {
        #region fields
        private int? m_cmpPayeeAccountID = null;

		/// <summary>
		/// Built on the first read of Validator using CashFlag at that moment. Later changes to
		/// CashFlag do not rebuild it.
		/// </summary>
		protected PaymentOrderValidator m_Validator = null;

        private POImportValidationSpecification m_Specification = null;
        #endregion fields

        #region Dispose
        public override void Dispose()
        {
		    // The validator is disposed and cleared before base.Dispose runs, so reading Validator
		    // after disposal would build a fresh one. The specification is only dropped, not
		    // disposed.
		    if ( m_Validator != null )
		    {
			    m_Validator.Dispose();
			    m_Validator = null;
		    }
            m_Specification = null;
		    base.Dispose();
        }
        #endregion Dispose

        #region Public Properties
        /// <summary>
        /// Id of the holder
        /// </summary>
        [Raldevio.Universe.Payment.Services.CommonElements.PropertyCategory(PropertyCategory.Category10)]
        [TableBinding("PAYMENT", "CASH_CMP")]
        public string CmpPayeeCode
        {
            get { return m_cmpPayeeCode; }
            // Goes through SetToUpperPropertyValue, whereas CmpPayeeAccountID uses the generic
            // SetPropertyValue.
            set { SetToUpperPropertyValue("CmpPayeeCode", ref m_cmpPayeeCode, value); }
        }

        /// <summary>
        /// FK to an account ID in TABLE_VT_ACCONT_REL for cash company payee
        /// </summary>
        /// <value>int</value>
        [Raldevio.Universe.Payment.Services.CommonElements.PropertyCategory(PropertyCategory.Category10)]
        [TableBinding("PAYMENT", "R_CASH_ACCOUNT_ID")]
        public Int32? CmpPayeeAccountID
        {
            get { return m_cmpPayeeAccountID; }
            set { SetPropertyValue<Int32?>("CmpPayeeAccountID", ref m_cmpPayeeAccountID, value); }
        }
        #endregion Public Properties

        #region Override Properties

        public override IBaseValidator Validator
        {
            get
            {
                // The validator is built only when the field is null and is then reused for every
                // later read until Dispose clears it.
                if (m_Validator == null)
                    m_Validator = new PaymentOrderValidator(CashFlag);

                return m_Validator;
            }
        }

        protected override Specification<IPaymentBaseEntity> Specification
        {
            get
            {
                // Created once per entity and reused, until Dispose sets the field back to null.
                if ( m_Specification == null )
                {
                    m_Specification = new POImportValidationSpecification();
                }
                return m_Specification;
            }
        }

        #endregion Override Properties

        /// <summary>
        /// The setter is empty, so assigning through ISealingKey has no effect. CashFlag is tested
        /// before THPOccasionalFlag, so when both are true the result is CmpPayeeCode.
        /// </summary>
        string ISealingKey.PayeeCode
        {
            get
            {
                // In the occasional branch the result is null when OccasionalEntity is null.
                // Otherwise the entity is cast to BeneficiaryOccasionalThirdParty, which throws
                // InvalidCastException for any other type.
                if ( CashFlag )
                {
                    return CmpPayeeCode;
                }
                else if ( THPOccasionalFlag ) // throuthird party occasional
                {
                     // get the description of the occasional
                    return (OccasionalEntity == null ) ? null : ((Raldevio.Universe.Payment.CommonElements.BeneficiaryOccasionalThirdParty)OccasionalEntity).Description;
                }
                   else
                {
                    return THPPayeeCode;
                }
            }
            set { /* not used*/ }

        }


        /// <summary>
        /// Null account IDs become 0. With CashFlag true and CmpPayeeAccountID null the result is
        /// 0; with 42 it is 42. The occasional branch returns OccasionalCreditAccountID unchanged,
        /// and the setter does nothing.
        /// </summary>
        int ISealingKey.CreditAccountID
        {
            get
            {
                if ( CashFlag )
                    return CmpPayeeAccountID == null ? 0 : CmpPayeeAccountID.GetValueOrDefault();
                else if ( THPOccasionalFlag ) // throuthird party occasional
                    return OccasionalCreditAccountID;
                else
                    return THPPayeeAccountID == null ? 0 : THPPayeeAccountID.GetValueOrDefault();
            }
            set { /* not used */ }
        }

        #region class for accessing Payment Order properties as IPaymentOrder through IPaymentBaseEntity
        /// <summary>
        /// Reads and writes the inherited ZU_01 through base. The ten ZU_ members below differ only
        /// in the field number.
        /// </summary>
        string IPaymentBaseEntity.ZU_01
        {
            get { return base.ZU_01; }
            set { base.ZU_01 = value; }
        }

        string IPaymentBaseEntity.ZU_02
        {
            get { return base.ZU_02; }
            set { base.ZU_02 = value; }
        }

        string IPaymentBaseEntity.ZU_03
        {
            get { return base.ZU_03; }
            set { base.ZU_03 = value; }
        }

        string IPaymentBaseEntity.ZU_04
        {
            get { return base.ZU_04; }
            set { base.ZU_04 = value; }
        }

        string IPaymentBaseEntity.ZU_05
        {
            get { return base.ZU_05; }
            set { base.ZU_05 = value; }
        }

        string IPaymentBaseEntity.ZU_06
        {
            get { return base.ZU_06; }
            set { base.ZU_06 = value; }
        }

        string IPaymentBaseEntity.ZU_07
        {
            get { return base.ZU_07; }
            set { base.ZU_07 = value; }
        }

        string IPaymentBaseEntity.ZU_08
        {
            get { return base.ZU_08; }
            set { base.ZU_08 = value; }
        }

        string IPaymentBaseEntity.ZU_09
        {
            get { return base.ZU_09; }
            set { base.ZU_09 = value; }
        }

        string IPaymentBaseEntity.ZU_10
        {
            get { return base.ZU_10; }
            set { base.ZU_10 = value; }
        }

        /// <summary>
        /// A read-only pass-through to the inherited Warnings text.
        /// </summary>
        string IEntityValidation.Warnings
        {
            get { return base.Warnings; }
        }

        #endregion  class for accessing Payment Order properties as IPaymentOrder through IPaymentBaseEntity

    }
}
