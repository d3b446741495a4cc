namespace Raldevio.Universe.Payment.Services.CommonElements
{
    using Raldevio.Universe.Kernel.Entities;
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;
    using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
    using Raldevio.Universe.Setup.Services.VersionManagement;
    using Raldevio.Universe.Setup.Services.CashFlowModel;
    using Raldevio.Universe.Core.DbInteraction.Filters;

    /// <summary>
    /// Class, encapsulates Transaction&Model codes links management.
    /// </summary>
    public class TransferModelLinkManager :
        BaseEntityManagerWithDefAccessor<
            TransferModelLink,
            dsTransferModelLink,
            int,
            TransferModelLinkFilter>, 
            IVersionChangeNotification
    {
        #region Singletone

        /// <summary>
        /// The nested static constructor delays creating the instance and its first Load until
        /// Instance is first read.
        /// </summary>
        private static class Nested
        {
            private static TransferModelLinkManager instance;
            static Nested()
            {
                instance = new TransferModelLinkManager();
                instance.Load();
                // After registration, a version change calls OnVersionChaged, which sets
                // doRefresh.
                VersionManager.Instance.RegisterForVersionChangeNotification(SupportedVersions.ModLEDsHUB, instance);
            }

            public static TransferModelLinkManager Instance
            {
                get
                {
                    // The reload is done here on the next read rather than inside the
                    // notification, so a change costs nothing until someone asks for the instance.
                    if (doRefresh)
                    {
                        instance.Load();
                        doRefresh = false;
                    }

                    return instance;
                }
            }
        }

        public static TransferModelLinkManager Instance { get { return Nested.Instance; } }

        #endregion

        /// <summary>
        /// Searches for links record, containing codes, defined in a specified model template.
        /// </summary>
        /// <param name="transfer">An instance, properties of which will be checked in search expression.</param>
        /// <returns>Accessor of matches, or null, if transfer is null, or doesn't contains any 
        /// desired values in code properties.
        /// </returns>
        AnAccessor GetLinksBy(TransferModelLink transfer)
        {
            // Without both codes no lookup is made, and callers treat null as "no duplicate".
            if (transfer == null || (string.IsNullOrEmpty(transfer.TransactionCode) || string.IsNullOrEmpty(transfer.TemplateCode)))
            {
                return null;
            }

            TransferModelLinkFilter filter = new TransferModelLinkFilter();
            filter.AddExpression(filter.TransactionTypeFilter == (int)transfer.TransactionType);
            filter.AddExpression(filter.TransactionCodeFilter == transfer.TransactionCode);

            // Each optional code gets masked when it is empty, so a link with only a transaction
            // code can match broader records.
            filter.AddExpression(filter.CompanyCodeFilter.Equal(transfer.CompanyCode));
            filter.CompanyCodeFilter.NullMasked = string.IsNullOrEmpty(transfer.CompanyCode);
            filter.AddExpression(filter.BranchCodeFilter == transfer.BranchCode);
            filter.BranchCodeFilter.NullMasked = string.IsNullOrEmpty(transfer.BranchCode);
            filter.AddExpression(filter.AccountCodeFilter == transfer.AccountCode);
            filter.AccountCodeFilter.NullMasked = string.IsNullOrEmpty(transfer.AccountCode);

            // Searches the data held in memory, so results reflect the last Load and not rows
            // saved since.
            return SearchLoaded(filter);
        }

        /// <summary>
        /// Checks, whether such model link, as in the defined instance, is already exist in database.
        /// </summary>
        /// <param name="transfer">Instance to find matches for.</param>
        /// <param name="changeType">Enum, indicating the type of object transaction.</param>
        /// <returns>True, if same model link is already exists, or will exist after transaction
        /// of this instance.</returns>
        public bool IsSuchLickExist(TransferModelLink transfer, EntityChangeType changeType)
        {
            AnAccessor acc = GetLinksBy(transfer);

            if (acc == null || acc.Count == 0)
            {
                return false;
            }

            // For a new record, any match is a duplicate.
            if (changeType == EntityChangeType.AddNew)
            {
                if (acc.Count > 0)
                {
                    return true;
                }
            }
            else if (changeType == EntityChangeType.UpdateExisting)
            {
                // For an update, a match with the same ID is the record itself. Any other ID is a
                // duplicate. Other change types never report a duplicate.
                foreach (TransferModelLink link in acc)
                {
                    if (link.ID != transfer.ID)
                    {
                        return true;
                    }
                }
            }


            return false;
        }


        /// <summary>
        /// Searches for specified link in the model link´s table by a list of parameters.
        /// </summary>
        /// <param name="trnType">Type of the transaction.</param>
        /// <param name="trnCode">Code of the transaction link.</param>
        /// <param name="companyCode">Code of the company.</param>
        /// <param name="branchCode">Code of the branch.</param>
        /// <param name="accCode">Code of the account.</param>
        /// <param name="templateCode">Output argument. Gets a value of code of the template, if any suitable record found.</param>
        /// <returns>True, if suitable record found, and template code gets proper value.</returns>
        bool TryGetTemplateCodeByParams(TransactionCategories trnType
            , string trnCode
            , string companyCode
            , string branchCode
            , string accCode
            , out string templateCode)
        {
            // Reset first so that every failed path leaves templateCode null.
            templateCode = null;

            TransferModelLinkFilter filter = new TransferModelLinkFilter();
            filter.AddExpression(filter.TransactionTypeFilter == (int)trnType);
            filter.AddExpression(filter.TransactionCodeFilter.Equal(trnCode));

            filter.CompanyCodeFilter.NullMasked = string.IsNullOrEmpty(trnCode);
            filter.AddExpression(filter.CompanyCodeFilter.Equal(companyCode));

            filter.CompanyCodeFilter.NullMasked = string.IsNullOrEmpty(companyCode);
            filter.AddExpression(filter.BranchCodeFilter == branchCode);

            filter.BranchCodeFilter.NullMasked = string.IsNullOrEmpty(branchCode);
            filter.AddExpression(filter.AccountCodeFilter == accCode);

            filter.AccountCodeFilter.NullMasked = string.IsNullOrEmpty(accCode);

            AnAccessor acc = SearchLoaded(filter);

            if (acc == null || acc.Count == 0)
            {
                return false;
            }

            // When several rows match, only the current one is used.
            templateCode = acc.Current != null ? acc.Current.TemplateCode : null;

            return !string.IsNullOrEmpty(templateCode);
        }

        /// <summary>
        /// Searches for a code of model template, linked with parameter properties,
        /// </summary>
        /// <param name="trnType">The type of the transaction.</param>
        /// <param name="trnCode">The code of the transaction.</param>
        /// <param name="companyCode">Code of company.</param>
        /// <param name="branchCode">Value of branch.</param>
        /// <param name="accCode">Code of account.</param>
        /// <param name="templateCode">An output parameter. Gets a value of model template code, linked to a set of parameters.</param>
        /// <returns>True, if such link is found.</returns>
        public bool TryGetTemplateCode(TransactionCategories trnType
            , string trnCode
            , string companyCode
            , string branchCode
            , string accCode
            , out string templateCode)
        {
            // Tries from most to least specific and stops at the first hit: all codes; no branch;
            // no account; branch only; company only; then transaction alone. For example, a link
            // stored with only company C matches company C, branch B and account A at the fifth
            // step.
            if (
                !TryGetTemplateCodeByParams(trnType, trnCode, companyCode, branchCode, accCode, out templateCode)
                && !TryGetTemplateCodeByParams(trnType, trnCode, companyCode, null, accCode, out templateCode)
                && !TryGetTemplateCodeByParams(trnType, trnCode, companyCode, branchCode, null, out templateCode)
                && !TryGetTemplateCodeByParams(trnType, trnCode, null, branchCode, null, out templateCode)
                && !TryGetTemplateCodeByParams(trnType, trnCode, companyCode, null, null, out templateCode)
                && !TryGetTemplateCodeByParams(trnType, trnCode, null, null, null, out templateCode)
                )
            {
                return false;
            }

            return !string.IsNullOrEmpty(templateCode);
        }

        /// <summary>
        /// Static, so one flag serves the single instance. It is cleared after the reload in
        /// Instance.
        /// </summary>
        static bool doRefresh = false;

        public void OnVersionChaged()
        {
            doRefresh = true;
        }
    }    
}
