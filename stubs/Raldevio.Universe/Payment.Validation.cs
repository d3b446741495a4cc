// Stand-in for the Raldevio Universe payment validation framework
// (Raldevio.Universe.Payment.Core.Services.EntityValidationManagement / .TransferManagement.ValidationManagement):
// validators that run the rules registered with AddValidationRule / AddCheckRule in priority order and
// collect their messages and status on the entity.
using System;
using System.Collections.Generic;
using System.Linq;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;

namespace Raldevio.Universe.Payment.Core.Services.EntityValidationManagement
{
    public interface IBaseValidator : IDisposable
    {
        EntityValidationStatus Validate(object entity, EntityChangeType changeType);
    }

    internal interface IErrorSink { void Add(EntityValidationErrorInfo e); }

    public delegate EntityValidationStatus Validate(EntityChangeType changeType);
    public delegate EntityValidationStatus ValidateProperty(EntityChangeType changeType);

    public enum ValidationRulePriority : short { InDependent = 0, Normal = 20 }

    public enum ValidationCode
    {
        PropertyNotFilled = 1, BranchInvalid, CalendarDateIsHoliday, PaymentDateInvalidCurrency, TlxRejectInvalidCompany,
        TlxRejectMustBeEmptyIfCorrespondentOccasionalFlagSetTrue, TlxRejectMustBeNoneIfPayeeBankReminderModeNone,
        TlxRejectMustBeNoneIfPayeeReminderModeNone, TlxRejectMustIfPayeeBankReminderModeNone, TlxRejectMustIfPayeeReminderModeNone,
        TrxRejectInvalidCurrenyAndIB, ZeroAmount = 32
    }

    /// <summary>Runs the entity-level rules in priority order (registration order within a priority),
    /// with the rules of the validators added through AddValidatorRules; errors are collected and the
    /// status is Error when any rule answers Error.</summary>
    public class BaseValidator<T> : IBaseValidator, IErrorSink where T : class
    {
        readonly List<(short priority, int order, Validate rule, object owner)> m_Rules = new List<(short, int, Validate, object)>();
        readonly List<EntityValidationErrorInfo> m_Errors = new List<EntityValidationErrorInfo>();
        protected Dictionary<int, ValidateProperty> m_propValidationRules;

        protected T Entity { get; private set; }
        public bool ForGUIonly { get; set; }

        protected Dictionary<int, ValidateProperty> PropValidationRules => m_propValidationRules ?? (m_propValidationRules = new Dictionary<int, ValidateProperty>());
        protected virtual void InitPropertyValidationRules() { var r = PropValidationRules; }

        protected void AddValidationRule(short priority, Validate rule) => m_Rules.Add((priority, m_Rules.Count, rule, this));
        protected void AddValidationRule(int priority, Validate rule) => AddValidationRule((short)priority, rule);
        protected void AddValidationRule(Validate rule) => AddValidationRule((short)ValidationRulePriority.Normal, rule);

        /// <summary>Takes the rules of another validator into this one's run.</summary>
        protected void AddValidatorRules<TV>(BaseValidator<TV> other) where TV : class
        {
            foreach (var r in other.m_Rules) m_Rules.Add((r.priority, m_Rules.Count, r.rule, other));
            foreach (var e in other.m_Errors) m_Errors.Add(e);
            other.m_Sink = this;
        }
        protected void RemoveRules<TV>(BaseValidator<TV> other) where TV : class
        {
            m_Rules.RemoveAll(r => ReferenceEquals(r.owner, other));
            other.m_Sink = null;
        }
        internal IErrorSink m_Sink;

        protected void AddError(string propertyName, int code, string message)
        {
            var e = new EntityValidationErrorInfo(propertyName, code, message, EntityValidationStatus.Error);
            m_Errors.Add(e);
            m_Sink?.Add(e);
        }
        protected void AddError(string propertyName, EntityValidationErrorType type, string message) => AddError(propertyName, (int)type, message);

        void IErrorSink.Add(EntityValidationErrorInfo e) { m_Errors.Add(e); m_Sink?.Add(e); }

        public virtual void StartValidate(object entity) { Entity = entity as T; m_Errors.Clear(); }
        public virtual void EndValidate() { }

        /// <summary>A zero amount is an error.</summary>
        protected EntityValidationStatus ZeroAmountValidation(EntityChangeType changeType)
        {
            var p = Entity?.GetType().GetProperty("Amount");
            if (p != null && Convert.ToDecimal(p.GetValue(Entity)) == 0m)
            {
                AddError("Amount", (int)ValidationCode.ZeroAmount, "The amount must not be zero");
                return EntityValidationStatus.Error;
            }
            return EntityValidationStatus.InProcess;
        }

        public virtual EntityValidationStatus Validate(T entity, EntityChangeType changeType)
        {
            if (m_propValidationRules == null) InitPropertyValidationRules();
            StartValidate(entity);
            var errors = new List<EntityValidationErrorInfo>();
            try
            {
                EntityValidationStatus result = RunRules(changeType);
                foreach (var rule in m_propValidationRules.Values)
                    if (rule(changeType) == EntityValidationStatus.Error) result = EntityValidationStatus.Error;
                if (m_Errors.Count > 0) result = EntityValidationStatus.Error;
                errors.AddRange(m_Errors);
                return result;
            }
            finally
            {
                EndValidate();
                if (entity is BaseBaseEntity be) foreach (var e in errors) be.AddError(e.PropertyName + ": " + e.Message);
            }
        }

        protected virtual EntityValidationStatus RunRules(EntityChangeType changeType)
        {
            EntityValidationStatus result = EntityValidationStatus.OK;
            foreach (var r in m_Rules.OrderBy(x => x.priority).ThenBy(x => x.order).ToList())
            {
                EntityValidationStatus s = r.rule(changeType);
                if (s == EntityValidationStatus.Error || s == EntityValidationStatus.Exception) result = EntityValidationStatus.Error;
            }
            return result;
        }

        EntityValidationStatus IBaseValidator.Validate(object entity, EntityChangeType changeType) => Validate(entity as T, changeType);

        public virtual void Dispose() { }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement;

    public interface IBaseCustomValidator : IDisposable
    {
        bool Validate(object transfer);
        bool ForGUIonly { get; set; }
    }

    /// <summary>Runs the rules registered with AddCheckRule in priority order (registration order within a
    /// priority); every rule runs and the result is false when any rule fails. Rules write their
    /// messages on the transfer.</summary>
    public class BaseCustomValidator<T> : IBaseCustomValidator where T : class
    {
        readonly List<(short priority, int order, CheckRule rule)> m_Rules = new List<(short, int, CheckRule)>();
        protected RuleValidator ruleValidator;
        protected ValidationMessages ValidationMessages { get; } = new ValidationMessages();
        protected bool forGUIonly;
        protected bool doInitialize = true;

        public BaseCustomValidator() : this(new RuleValidator()) { }
        public BaseCustomValidator(RuleValidator validator) { ruleValidator = validator ?? new RuleValidator(); }

        public T Transfer { get; protected set; }
        public bool ForGUIonly { get => forGUIonly; set => SetForGUIonly(value); }
        protected virtual void SetForGUIonly(bool value) => forGUIonly = value;

        protected virtual void InitializeFields() { }
        protected virtual void InitializeRules() { }

        protected void Initialization()
        {
            if (!doInitialize) return;
            doInitialize = false;
            m_Rules.Clear();
            InitializeFields();
            InitializeRules();
        }

        public void AddCheckRule(short priority, CheckRule rule) => m_Rules.Add((priority, m_Rules.Count, rule));
        public void AddCheckRule(StatusCheck.ValidStatus status, StatusCheck check) => AddCheckRule((short)status, check.Rule);

        public IEnumerable<CheckRule> Rules => m_Rules.OrderBy(r => r.priority).ThenBy(r => r.order).Select(r => r.rule);

        public virtual void StartCheck(T transfer) { Transfer = transfer; }
        public virtual void EndCheck() { }

        public virtual bool Validate(object transfer)
        {
            Initialization();
            T t = transfer as T;
            if (t == null) return true;
            StartCheck(t);
            bool ok = true;
            try { foreach (CheckRule r in Rules.ToList()) ok &= r(); }
            finally { EndCheck(); }
            return ok;
        }

        protected bool StringRequiredValidation(string value, string name)
        {
            if (!string.IsNullOrEmpty(value)) return true;
            AddWarning(name + " is required");
            return false;
        }

        /// <summary>A failed condition writes its message.</summary>
        protected bool ConditionValidation(bool failed, string message)
        {
            if (!failed) return true;
            AddWarning(message);
            return false;
        }

        /// <summary>A flag the format does not allow must not be set.</summary>
        public bool FlagValidation(bool flag, string name) => ConditionValidation(flag, name + " is not allowed for this format");

        /// <summary>A set flag needs its text.</summary>
        public bool FlagAndTextValidation(bool flag, string text, string name) => !flag || StringRequiredValidation(text, name);

        protected bool EmptyStringRequiredValidation(string value, string name)
        {
            if (string.IsNullOrEmpty(value)) return true;
            AddWarning(name + " should be empty");
            return false;
        }

        protected void AddWarning(string message)
        {
            if (Transfer is Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces.IEntityValidation v) v.AddWarning(message);
            else if (Transfer is BaseBaseEntity b) b.AddWarning(message);
        }

        public bool IsIn<TV>(TV value, params TV[] values) => values != null && values.Contains(value);

        public virtual void Dispose() { }
    }

    public class BaseTransferRules<T> : BaseCustomValidator<T> where T : class
    {
        public BaseTransferRules() { }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;

    public delegate bool CheckRule();

    public enum RuleCategoryOrdinal : short { Mandatory = 10, Required = 20, Optional = 40, Warning = 60, Last = 80 }

    /// <summary>A rule that applies from a given transfer status on.</summary>
    public class StatusCheck
    {
        public enum ValidStatus : short { All = 0, New = 0, Inserted = 10, Update = 15, Validated = 20 }
        public StatusCheck(CheckRule rule) { Rule = rule; }
        public CheckRule Rule { get; }
    }

    /// <summary>Helpers shared by the rules: allowed values of a format as values of the domain enum.</summary>
    public class RuleValidator
    {
        /// <summary>The values of the format enum, as the domain enum values of the same number.</summary>
        public TDomain[] ConvertArray<TFormat, TDomain>(Type formatEnum)
        {
            return Enum.GetValues(formatEnum).Cast<object>().Select(v => (TDomain)Enum.ToObject(typeof(TDomain), Convert.ToInt64(v))).Distinct().ToArray();
        }
    }

    public class BaseStatusValidator<T> : BaseCustomValidator<T> where T : class
    {
        public BaseStatusValidator() { }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.EntityValidationManagement
{
    using Raldevio.Universe.Payment.Core.Services.TransferManagement;

    /// <summary>Validator of a transfer: the entity rules, then the status validator and the format
    /// validator that the transfer's category and format call for.</summary>
    public class BaseTransferValidator<T> : BaseValidator<T> where T : class
    {
        protected IBaseCustomValidator statusValidator;
        protected IBaseCustomValidator formatValidator;

        public virtual IBaseCustomValidator GetStatusValidator(object transfer) => statusValidator;

        /// <summary>The transfer needs a currency known to the currency setup.</summary>
        protected EntityValidationStatus CurrencyValidation(EntityChangeType changeType)
        {
            var code = Entity?.GetType().GetProperty("CurrencyCode")?.GetValue(Entity) as string;
            if (!string.IsNullOrEmpty(code) && Raldevio.Universe.Setup.Services.CurrencyManagement.CurrencyManager.Instance.IsExist(code))
                return EntityValidationStatus.InProcess;
            AddError("CurrencyCode", (int)ValidationCode.PropertyNotFilled, "The currency is not known");
            return EntityValidationStatus.Error;
        }

        /// <summary>The transaction code must exist and be of the transfer's category.</summary>
        protected EntityValidationStatus TrxCodeValidate(string transactionCode, Raldevio.Universe.Setup.Services.CashFlowModel.TransactionCategories category, string propertyName)
        {
            var code = string.IsNullOrEmpty(transactionCode) ? null : Raldevio.Universe.Setup.Services.CashFlowModel.TransactionCodeManager.Instance.GetInstance(transactionCode);
            if (code != null && code.TransactionType == category) return EntityValidationStatus.InProcess;
            AddError(propertyName, (int)ValidationCode.PropertyNotFilled, "The transaction code does not exist for this category");
            return EntityValidationStatus.Error;
        }
        public virtual IBaseCustomValidator GetFormatValidator(object transfer) => formatValidator;

        protected override EntityValidationStatus RunRules(EntityChangeType changeType)
        {
            EntityValidationStatus result = base.RunRules(changeType);
            IBaseCustomValidator status = GetStatusValidator(Entity), format = GetFormatValidator(Entity);
            if (status != null && !status.Validate(Entity)) result = EntityValidationStatus.Error;
            bool formatOk = format == null || format.Validate(Entity);
            if (Entity is BaseTransferEntity<T> te) te.SetFormatValidFlag(formatOk);
            if (!formatOk) result = EntityValidationStatus.Error;
            (Entity as BaseTransferEntity<T>)?.SetValidationStatus(Entity as IBaseTransferEntity);
            return result;
        }
    }
}
