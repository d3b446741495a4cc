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

    public delegate EntityValidationStatus ValidationRule(EntityChangeType changeType);

    public enum ValidationRulePriority : short { InDependent = 0, High = 10, Normal = 20, Low = 30 }

    /// <summary>Runs the entity-level rules in priority order (in registration order within a priority);
    /// a rule answering Error stops the run unless it is of the lowest priority.</summary>
    public class BaseValidator<T> : IBaseValidator where T : class
    {
        readonly List<(short priority, int order, ValidationRule rule)> m_Rules = new List<(short, int, ValidationRule)>();
        readonly List<EntityValidationErrorInfo> m_Errors = new List<EntityValidationErrorInfo>();
        bool m_Initialized;

        protected T Entity { get; private set; }
        public IList<EntityValidationErrorInfo> ValidationErrors => m_Errors;

        protected void AddValidationRule(short priority, ValidationRule rule) => m_Rules.Add((priority, m_Rules.Count, rule));
        protected void AddValidationRule(int priority, ValidationRule rule) => AddValidationRule((short)priority, rule);

        protected virtual void InitPropertyValidationRules() { }

        protected void AddError(string propertyName, int code, string message)
            => m_Errors.Add(new EntityValidationErrorInfo(propertyName, code, message, EntityValidationStatus.Error));
        protected void AddError(string propertyName, string message) => AddError(propertyName, 0, message);

        protected virtual void StartValidate(T entity) { Entity = entity; m_Errors.Clear(); }
        protected virtual void EndValidate(T entity) { }

        public virtual EntityValidationStatus Validate(T entity, EntityChangeType changeType)
        {
            if (!m_Initialized) { m_Initialized = true; InitPropertyValidationRules(); }
            StartValidate(entity);
            EntityValidationStatus result = EntityValidationStatus.OK;
            try
            {
                foreach (var r in m_Rules.OrderBy(x => x.priority).ThenBy(x => x.order))
                {
                    EntityValidationStatus s = r.rule(changeType);
                    if (s == EntityValidationStatus.Error || s == EntityValidationStatus.Exception) result = EntityValidationStatus.Error;
                }
                if (m_Errors.Count > 0) result = EntityValidationStatus.Error;
                if (entity is BaseBaseEntity be) foreach (var e in m_Errors) be.AddError(e.Message);
            }
            finally { EndValidate(entity); }
            return result;
        }

        EntityValidationStatus IBaseValidator.Validate(object entity, EntityChangeType changeType) => Validate(entity as T, changeType);

        public virtual void Dispose() { }
    }
}

namespace Raldevio.Universe.Payment.Core.Services.TransferManagement.ValidationManagement
{
    public delegate bool CheckRule();

    public enum RuleCategoryOrdinal : short { Mandatory = 10, Required = 20, Optional = 40, Warning = 60, Last = 80 }

    /// <summary>A rule that applies from a given transfer status on.</summary>
    public class StatusCheck
    {
        public enum ValidStatus : short { New = 0, Inserted = 10, Validated = 20 }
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

        protected virtual void StartCheck(T transfer) { Transfer = transfer; }
        protected virtual void EndCheck(T transfer) { }

        public virtual bool Validate(object transfer)
        {
            Initialization();
            T t = transfer as T;
            if (t == null) return true;
            StartCheck(t);
            bool ok = true;
            try { foreach (CheckRule r in Rules.ToList()) ok &= r(); }
            finally { EndCheck(t); }
            return ok;
        }

        protected bool StringRequiredValidation(string value, string name)
        {
            if (!string.IsNullOrEmpty(value)) return true;
            AddWarning(name + " is required");
            return false;
        }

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

        public static bool IsIn<TV>(TV value, params TV[] values) => values != null && values.Contains(value);

        public virtual void Dispose() { }
    }

    public class BaseStatusValidator<T> : BaseCustomValidator<T> where T : class
    {
        public BaseStatusValidator() { }
        public BaseStatusValidator(RuleValidator validator) : base(validator) { }
    }
}
