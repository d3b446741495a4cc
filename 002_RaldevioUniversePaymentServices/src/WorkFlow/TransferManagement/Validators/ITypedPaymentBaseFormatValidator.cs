/*
 * Declares the limits a format validator gives for typed payments: reference length, maximum
 * amount, and the permitted purpose types and reminder modes.
 */
using System;
using Raldevio.Universe.Payment.Core.Services.EntityValidationManagement;
using Raldevio.Universe.Payment.WorkFlow.TransferManagement;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Validators
{
    /// <summary>
    /// Интерфейс валидатора форматов полей базового типизированного платежа
    /// </summary>
    public interface ITypedPaymentBaseFormatValidator :
        IBaseValidator
    {
        /// <summary>
        /// ReferenceLength is an Int16, while MaxAmount is a decimal, so amount limits keep exact
        /// decimal values.
        /// </summary>
        Int16 ReferenceLength { get; }
        
        decimal MaxAmount { get; }

        PurposeType[] PurposeTypes { get; }

        ReminderMode[] ReminderModes { get; }

        ReminderMode[] BankReminderModes { get; }
    }
}
