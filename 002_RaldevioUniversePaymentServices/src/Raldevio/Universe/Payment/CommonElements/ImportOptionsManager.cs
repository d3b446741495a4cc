/*
 * Holds one lazily created ImportOptionsManager and finds the import options for a transaction
 * code. FindImportOptions searches the loaded rows by code and type, then again with the type
 * condition masked, and returns a default ImportOption when neither search matches.
 */
using System;
using System.Collections.Generic;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Setup.Services.CashFlowModel;
using Raldevio.Universe.Kernel.Data;
using Raldevio.Universe.Payment.Services.CommonElements.DataSets;
using SR = Raldevio.Universe.Payment.Services.SR;
using Raldevio.Universe.Payment.Services.CommonElements;
using Raldevio.Universe.Core.DbInteraction.Filters;

namespace Raldevio.Universe.Payment.CommonElements
{
    public class ImportOptionsManager : BaseEntityManagerWithDefAccessor<ImportOption,dsImportOptions,int,ImportOptionsFilter>
    {
        protected ImportOptionsManager()
        {}

        /// <summary>
        /// The empty static constructor keeps the type initializer lazy, so the manager is created
        /// on the first read of Instance; no Load is called here.
        /// </summary>
        private class Nested
        {
            static Nested()
            {}

            internal static readonly ImportOptionsManager m_Inst = new ImportOptionsManager();
        }

        public static ImportOptionsManager Instance
        {
            get
            {
                return Nested.m_Inst;
            }
        }

        // ищем опции
        public ImportOption FindImportOptions(TransactionCode code)
        {
            // пробуем 'код + тип'
            #region set filter
            ImportOptionsFilter filter = new ImportOptionsFilter();

            filter.AddExpression(filter.TransactionCodeFilter == code.Code);

            // TransactionType is formatted as its decimal number and parsed to Int16; for example
            // a value of 3 becomes "3" and then 3, and a value outside the Int16 range makes
            // Convert.ToInt16 throw.
            filter.AddExpression(filter.TransactionTypeFilter == Convert.ToInt16(code.TransactionType.ToString("D"))
                );
            #endregion

            List<FieldExpression> fields = filter.GetSearchConditionsList();
            AnAccessor accessor;
            ImportOption result;
            // The first pass searches with both conditions; if nothing matches, the type condition
            // gets NullMasked and the second pass searches again, so at most two searches run
            // before the default is returned.
            foreach (FieldExpression fieldExpr in fields)
            {
                accessor = SearchLoaded(filter);
                if (accessor.Count != 0)
                {
                    result = accessor.Current;
                    return result;
                }
                fieldExpr.NullMasked = true;
            }

            return new ImportOption();
        }
    }
}
