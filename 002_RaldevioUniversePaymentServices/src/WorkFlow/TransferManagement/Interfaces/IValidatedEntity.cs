using Raldevio.Universe.Kernel.Entities;

namespace Raldevio.Universe.Payment.Services.WorkFlow.TransferManagement.Interfaces
{
    /// <summary>
    /// Интерфейс для проверяемых полей платежа
    /// </summary>
    public interface IValidatedEntity
    {
        /// <summary>
        /// Checks one property by name; the name must match a real property.
        /// </summary>
        EntityValidationStatus ValidateProperty(string propertyName);
    }
}
