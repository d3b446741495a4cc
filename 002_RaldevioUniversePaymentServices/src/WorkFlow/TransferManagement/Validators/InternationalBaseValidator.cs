/*
 * Holds checks shared by international transfer types: correspondent bank fields, the currency
 * purchase date, and the payee and payee-bank reminder settings. Each check is a rule registered
 * in the constructor with a priority. A rule reads the entity, records any error against a named
 * property, and returns Error or InProcess. The two reminder rules stop at once when ForGUIonly is
 * set. The currency purchase date check is the only one that calls out, to the calendar service.
 */
using System;
using Raldevio.Universe.Kernel.Entities;
using Raldevio.Universe.Payment.Core.Services.CommonElements.Interfaces;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.Core.Services.TransferManagement;
using Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;
using Raldevio.Universe.Setup.Services.CurrencyManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    /// <summary>
    /// Generic over any class implementing IInternationalBaseEntity, so concrete international
    /// validators can reuse these rules for their own entity type.
    /// </summary>
    public class InternationalBaseValidator<T> : BaseValidator<T>
        where T : class, IInternationalBaseEntity

    {
        public InternationalBaseValidator()
        {
            AddValidationRule((Int16) ValidationRulePriority.Normal, CorrespondentValuesValidation);
            AddValidationRule((Int16) ValidationRulePriority.InDependent, CurrencyBuyDateValidation);
            // Both reminder rules are registered at priority 40 instead of a named
            // ValidationRulePriority value.
            AddValidationRule((Int16) 40, PayeeReminderValidation);
            AddValidationRule((Int16) 40, PayeeBankReminderValidation);
        }

        [ValidatedProperty("PayeeReminderNumber"), ValidatedProperty("PayeeReminderMode"),
        ValidatedProperty("PayeeReminderFlag"),
        ValidatedProperty("MethodOfPayment")]
        protected EntityValidationStatus PayeeReminderValidation(EntityChangeType changeType)
        {
            EntityValidationStatus result = EntityValidationStatus.InProcess;
            // When set, the rule records nothing and reports InProcess.
            if (ForGUIonly)
            {
                return result;
            }
            // With the flag set, any non-phone mode combined with a filled number is an error,
            // while phone mode accepts any number. With the flag clear, the mode must be None, and
            // that error is also attached to PayeeReminderNumber.
            if (Entity.PayeeReminderFlag)
            {
                if (Entity.PayeeReminderMode != ReminderMode.RmdMode_Phone)
                {
                    if (!string.IsNullOrEmpty(Entity.PayeeReminderNumber))
                    {
                        AddError("PayeeReminderNumber", (int) ValidationCode.TlxRejectMustIfPayeeReminderModeNone, string.Empty);
                        result = EntityValidationStatus.Error;
                    }
                }
            }
            else
            {
                if (Entity.PayeeReminderMode != ReminderMode.RmdMode_None)
                {
                    AddError("PayeeReminderNumber", (int) ValidationCode.TlxRejectMustBeNoneIfPayeeReminderModeNone,
                             string.Empty);
                    result = EntityValidationStatus.Error;
                }
            }
            return result;
        }

        [ValidatedProperty("PayeeBankReminderNumber"), ValidatedProperty("PayeeBankReminderFlag"),
        ValidatedProperty("MethodOfPayment"), ValidatedProperty("PayeeBankReminderMode")]
        protected EntityValidationStatus PayeeBankReminderValidation(EntityChangeType changeType)
        {
            EntityValidationStatus result = EntityValidationStatus.InProcess;
            if (ForGUIonly)
            {
                return result;
            }
            // Same rules as the payee reminder check. Here the flag-clear error is recorded on
            // PayeeBankReminderMode rather than on the number.
            if (Entity.PayeeBankReminderFlag)
            {
                if (Entity.PayeeBankReminderMode != ReminderMode.RmdMode_Phone)
                {
                    if (!string.IsNullOrEmpty(Entity.PayeeBankReminderNumber))
                    {
                        AddError("PayeeBankReminderNumber", (int) ValidationCode.TlxRejectMustIfPayeeBankReminderModeNone,
                                string.Empty);
                        result = EntityValidationStatus.Error;
                    }
                }
            }
            else
            {
                if (Entity.PayeeBankReminderMode != ReminderMode.RmdMode_None)
                {
                    AddError("PayeeBankReminderMode", (int) ValidationCode.TlxRejectMustBeNoneIfPayeeBankReminderModeNone,
                             string.Empty);
                    result = EntityValidationStatus.Error;
                }
            }
            return result;
        }

        [ValidatedProperty("CurrencyCode"), ValidatedProperty("DebitAccount"), ValidatedProperty("CurrencyBuyDate"),
        ValidatedProperty("CurrencyBuyFlag")]
        protected EntityValidationStatus CurrencyBuyDateValidation(EntityChangeType changeType)
        {
            DateTime tmpDate;
            // The date is checked only when a currency purchase is flagged, a date is present, and
            // both the transfer currency and the debit account currency are known. Otherwise the
            // rule passes.
            if (!Entity.CurrencyBuyFlag)
                return EntityValidationStatus.InProcess;
            if (!Entity.CurrencyBuyDate.HasValue || String.IsNullOrEmpty(Entity.CurrencyCode) ||
                String.IsNullOrEmpty(Entity.DebitAccountCurrencyCode))
                return EntityValidationStatus.InProcess;
            // Only a purchase between two different currencies is checked, compared ordinally and
            // so case-sensitively.
            if (String.CompareOrdinal(Entity.DebitAccountCurrencyCode, Entity.CurrencyCode) != 0)
            {
                tmpDate = Entity.CurrencyBuyDate.HasValue   ? Entity.CurrencyBuyDate.Value : DateTime.Now;
                DateTime resultDate = CalendarManager.Instance.GetNearestOpenDay(tmpDate, Entity.CurrencyCalendarCode);
                // Example: if the buy date is a closed day in the currency's calendar and the
                // nearest open day is the next one, the dates differ and CalendarDateIsHoliday is
                // recorded on CurrencyBuyDate. A date the calendar returns unchanged passes.
                if (tmpDate != resultDate)
                {
                    AddError("CurrencyBuyDate", (Int32) ValidationCode.CalendarDateIsHoliday, String.Empty);
                    return EntityValidationStatus.Error;
                }
            }
            return EntityValidationStatus.InProcess;
        }

        [ValidatedProperty("CorrespondentOccasionalFlag"), ValidatedProperty("CorrespondentBranchCode"),
        ValidatedProperty("CorrespondentBICCode")]
        protected EntityValidationStatus CorrespondentValuesValidation(EntityChangeType changeType)
        {
            // An occasional correspondent must leave the branch code empty, and a regular one must
            // leave the BIC code empty. Either violation returns Error at once.
            if (Entity.CorrespondentOccasionalFlag)
            {
                if (!string.IsNullOrEmpty(Entity.CorrespondentBranchCode))
                {
                    AddError("CorrespondentBranchCode",
                             (int) ValidationCode.TlxRejectMustBeEmptyIfCorrespondentOccasionalFlagSetTrue,
                             string.Empty);
                    return EntityValidationStatus.Error;
                }
            }
            else
            {
                if (!string.IsNullOrEmpty(Entity.CorrespondentBICCode))
                {
                    AddError("CorrespondentBICCode",
                             (int) ValidationCode.TlxRejectMustBeEmptyIfCorrespondentOccasionalFlagSetTrue,
                             string.Empty);
                    return EntityValidationStatus.Error;
                }
            }
            return EntityValidationStatus.InProcess;
        }
    }
}
