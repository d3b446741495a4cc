namespace Raldevio.Universe.Payment.CommonElements
{
    /// <summary>
    /// Представляет состояние импорта On-Us платежа.
    /// </summary>
    public enum ImportLevelFlag : short
    {
        /// <summary>
        /// Неподтвержден.
        /// </summary>
        Standart = 0,
        /// <summary>
        /// Подтвержден.
        /// </summary>
        Validated = 1
    }

    /// <summary>
    /// Представляет состояние импорта 3-го уровня.
    /// </summary>
    public enum ImportTHPFlag : short
    {
        /// <summary>
        /// Неподтвержден.
        /// </summary>
        None = 0,
        /// <summary>
        /// Подтвержден.
        /// </summary>
        Automatic = 1
    }
}
