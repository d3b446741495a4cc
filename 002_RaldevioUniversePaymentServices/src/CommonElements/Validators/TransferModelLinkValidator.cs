/*
 * Validates a TransferModelLink with two rules, registered in this order in the constructor. The
 * first checks that the transaction type, cast to short, is in a fixed array. The second asks
 * TransferModelLinkManager.Instance.IsSuchLickExist whether an equal link exists for the given
 * change type.
 */
namespace Raldevio.Universe.Payment.Services.CommonElements.Validators
{
    using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;
    using Raldevio.Universe.Payment.Core.Services.Extentions;
    using Raldevio.Universe.Kernel.Entities;

    /// <summary>
    /// Entity validator, checks for account link duplications and transaction type values.
    /// </summary>
    public class TransferModelLinkValidator :
        BaseValidator<TransferModelLink>
    {
        short[] m_TransactionTypeses;

        public TransferModelLinkValidator()
        {
            AddValidationRule(TransactionTypesSetValidation);
            AddValidationRule(LinkUniquenessValidation);

            // The allowed values are hard-coded; allowing another transaction type means adding
            // its short value here.
            m_TransactionTypeses = new short[] { 64, 65 };
        }

        /// <summary>
        /// Returns the array itself, not a copy, so a caller can change its entries.
        /// </summary>
        public short[] TransactionTypes { get { return m_TransactionTypeses; } }

        EntityValidationStatus TransactionTypesSetValidation(EntityChangeType changetype)
        {
            // Runs for every change type, unlike the uniqueness rule, whose result depends on
            // changeType.
            if (!((short)Entity.TransactionType).IsIn(TransactionTypes))
            {
                this.AddError("TransactionType", EntityValidationErrorType.Error, Raldevio.Universe.Payment.Services.SR.ErrDescr_NotCorrectValue);
                 return EntityValidationStatus.Failed;                
            }

            return EntityValidationStatus.Successful;
        }

        EntityValidationStatus LinkUniquenessValidation(EntityChangeType changeType)
        {
            // For AddNew, any match fails; for UpdateExisting, only a match whose ID differs from
            // Entity.ID fails; for any other change type, or when no match is found, the rule
            // passes.
            if (TransferModelLinkManager.Instance.IsSuchLickExist(Entity, changeType))
            {
                this.AddError("ID", EntityValidationErrorType.Error, "Link already exists");
                return EntityValidationStatus.Failed;
            }

            return EntityValidationStatus.Successful;
        }
    }
}
