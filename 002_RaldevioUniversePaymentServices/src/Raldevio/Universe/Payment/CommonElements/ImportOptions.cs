/*
 * Maps rows of TRANSACTION_IMPORT_OPTIONS, identified by transaction type and transaction code,
 * onto ImportOption entities and builds the query conditions used to find them. ImportOption
 * carries one row: the type and code, a structure flag, a level flag and three THP flags, with the
 * bool and enum columns passing through converter types. ImportOptionsFilter builds typed
 * conditions over the ID, type and code columns. It lists the type and code conditions in the
 * order that ImportOptionsManager relaxes them when a lookup finds nothing.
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
    /// <summary>
    /// Column names of TRANSACTION_IMPORT_OPTIONS, used by the bindings on ImportOption and by
    /// ImportOptionsFilter.
    /// </summary>
    internal class ImportOptionsFields
    {
        internal const string TableName = "TRANSACTION_IMPORT_OPTIONS";
        internal const string OptionsID = "TRANSACTION_IMPORT_OPTIONS_ID";
        internal const string TransactionType = "TRANSACTION_TYPE";
        internal const string TransactionCode = "TRANSACTION_CODE";
        internal const string StructureFlag = "STRUCTURE_FLAG";
        internal const string LevelFlag = "LEVEL_FLAG";
        internal const string THPCreateFlag = "THP_CREATE_FLAG";
        internal const string THPUpdateFlag = "THP_UPDATE_FLAG";
        internal const string THPAccUpdateFlag = "THP_ACC_UPDATE_FLAG";
        internal const string RowVersion = "ROWVERSION";
    }

    /// <summary>
    /// Change names passed to SetPropertyValue, one for each ImportOption property and equal to its
    /// property name.
    /// </summary>
    internal class ImportOptionsAttributes
    {
        internal const string TransactionType   = "TransactionType";
        internal const string TransactionCode = "TransactionCode";
        internal const string StructureFlag     = "StructureFlag";
        internal const string LevelFlag         = "LevelFlag";
        internal const string THPCreateFlag     = "THPCreateFlag";
        internal const string THPUpdateFlag     = "THPUpdateFlag";
        internal const string THPAccUpdateFlag  = "THPAccUpdateFlag";
    }

    /// <summary>
    /// Stores ImportLevelFlag as Int16; all conversion logic comes from EnumNumBaseConverter.
    /// </summary>
    public class ImportLevelFlagPropertyConverter : EnumNumBaseConverter<ImportLevelFlag, Int16>
    {
    }

    /// <summary>
    /// Shared by all three THP flag properties, so THP_CREATE_FLAG, THP_UPDATE_FLAG and
    /// THP_ACC_UPDATE_FLAG use the same Int16 mapping.
    /// </summary>
    public class ImportTHPFlagPropertyConverter : EnumNumBaseConverter<ImportTHPFlag, Int16>
    {
    }

    public class ImportOption : BaseEntity
    {
        /// <summary>
        /// The type is a plain int here, while ImportOptionsManager compares this column with a
        /// value converted to Int16.
        /// </summary>
        private int m_transactionType;
        /// <summary>
        /// Starts as an empty string, so a newly constructed ImportOption, such as the fallback
        /// returned by FindImportOptions, has a non-null code.
        /// </summary>
        private string m_transactionCode = String.Empty;
        private bool m_structureFlag;
        private ImportLevelFlag m_levelFlag;
        private ImportTHPFlag m_thpCreateFlag;
        private ImportTHPFlag m_thpUpdateFlag;
        private ImportTHPFlag m_thpAccUpdateFlag;

        [TableBinding(ImportOptionsFields.TableName, ImportOptionsFields.TransactionType)]
        public int TransactionType
        {
            get { return m_transactionType; }
            set
            {
                SetPropertyValue(ImportOptionsAttributes.TransactionType, ref m_transactionType, value);
            }
        }

        [TableBinding(ImportOptionsFields.TableName, ImportOptionsFields.TransactionCode)]
        public string TransactionCode
        {
            get { return m_transactionCode; }
            set
            {
                SetPropertyValue(ImportOptionsAttributes.TransactionCode, ref m_transactionCode, value);
            }
        }

        /// <summary>
        /// Stored through BoolPropertyConverter rather than as a raw column value.
        /// </summary>
        [ConvertableTableBinding(ImportOptionsFields.TableName, ImportOptionsFields.StructureFlag, typeof(BoolPropertyConverter))]
        public bool StructureFlag
        {
            get { return m_structureFlag; }
            set
            {
                SetPropertyValue(ImportOptionsAttributes.StructureFlag, ref m_structureFlag, value);
            }
        }

        [ConvertableTableBinding(ImportOptionsFields.TableName, ImportOptionsFields.LevelFlag, typeof(ImportLevelFlagPropertyConverter))]
        public ImportLevelFlag LevelFlag
        {
            get { return m_levelFlag; }
            set
            {
                SetPropertyValue(ImportOptionsAttributes.LevelFlag, ref m_levelFlag, value);
            }
        }

        [ConvertableTableBinding(ImportOptionsFields.TableName, ImportOptionsFields.THPCreateFlag, typeof(ImportTHPFlagPropertyConverter))]
        public ImportTHPFlag THPCreateFlag
        {
            get { return m_thpCreateFlag; }
            set
            {
                SetPropertyValue(ImportOptionsAttributes.THPCreateFlag, ref m_thpCreateFlag, value);
            }
        }

        [ConvertableTableBinding(ImportOptionsFields.TableName, ImportOptionsFields.THPUpdateFlag, typeof(ImportTHPFlagPropertyConverter))]
        public ImportTHPFlag THPUpdateFlag
        {
            get { return m_thpUpdateFlag; }
            set
            {
                SetPropertyValue(ImportOptionsAttributes.THPUpdateFlag, ref m_thpUpdateFlag, value);
            }
        }

        [ConvertableTableBinding(ImportOptionsFields.TableName, ImportOptionsFields.THPAccUpdateFlag, typeof(ImportTHPFlagPropertyConverter))]
        public ImportTHPFlag THPAccUpdateFlag
        {
            get { return m_thpAccUpdateFlag; }
            set
            {
                SetPropertyValue(ImportOptionsAttributes.THPAccUpdateFlag, ref m_thpAccUpdateFlag, value);
            }
        }

    }

    /// <summary>
    /// Adds nothing to EntityNotFoundException; its only role is to let callers catch a missing
    /// import-options row by its type.
    /// </summary>
    public class ImportOptionsNotFoundException : EntityNotFoundException
    {
    }

    /// <summary>
    /// The three expressions are created once per filter instance; FindImportOptions sets
    /// NullMasked on these same objects between searches with one filter.
    /// </summary>
    public class ImportOptionsFilter : BaseFilter
    {
        public readonly FieldExpression OptionsIDFilter;
        public readonly FieldExpression TransactionTypeFilter;
        public readonly FieldExpression TransactionCodeFilter;

        public ImportOptionsFilter()
        {
            OptionsIDFilter = NewOptionsIDFilter("OptionsIDFilter");
            TransactionTypeFilter = NewTransactionTypeFilter("TransactionTypeFilter");
            TransactionCodeFilter = NewTransactionCodeFilter("TransactionCodeFilter");
        }

        /// <summary>
        /// Key lookups use OptionsIDFilter, which is built on TRANSACTION_IMPORT_OPTIONS_ID.
        /// </summary>
        public override Expression PK_Filter
        {
            get { return OptionsIDFilter; }
        }

        /// <summary>
        /// Returns a new list on each call, but it holds the filter's own expression objects, type
        /// first and code second; FindImportOptions walks this order, so swapping the two adds
        /// would change which condition is relaxed first.
        /// </summary>
        public List<FieldExpression> GetSearchConditionsList()
        {
            List<FieldExpression> filters = new List<FieldExpression>();
            filters.Add(TransactionTypeFilter);
            filters.Add(TransactionCodeFilter);
            return filters;
        }

        #region Field created methods

        /// <summary>
        /// Integer condition on the key column, carrying the given expression name.
        /// </summary>
        public FieldExpression NewOptionsIDFilter(string exprName)
        {
            return CreateFieldExpression
            (
                                    TypeDescriptor.Integer,
                                    ImportOptionsFields.TableName,
                                    ImportOptionsFields.OptionsID,
                                    exprName);
        }

        /// <summary>
        /// Unnamed variant; the constructor uses the named overload for OptionsIDFilter.
        /// </summary>
        public FieldExpression NewOptionsIDFilter()
        {
            return NewOptionsIDFilter(string.Empty);
        }

        public FieldExpression NewTransactionTypeFilter(string exprName)
        {
            return CreateFieldExpression(
                                  TypeDescriptor.Integer,
                                  ImportOptionsFields.TableName,
                                  ImportOptionsFields.TransactionType,
                                  exprName);
        }

        public FieldExpression NewTransactionTypeFilter()
        {
            return NewTransactionTypeFilter(string.Empty);
        }

        /// <summary>
        /// The code column is typed NVarChar, unlike the two Integer conditions, so it is compared
        /// as text.
        /// </summary>
        public FieldExpression NewTransactionCodeFilter(string exprName)
        {
            return CreateFieldExpression(
                                  TypeDescriptor.NVarChar,
                                  ImportOptionsFields.TableName,
                                  ImportOptionsFields.TransactionCode,
                                  exprName);
        }

        public FieldExpression NewTransactionCodeFilter()
        {
            return NewTransactionCodeFilter(string.Empty);
        }

        #endregion
    }

}
