namespace Talbelia.Klondike.KlondikeClient.Contracts
{
    /// <summary>
    /// Should be used to skip the zero stabilizing wait period.
    /// </summary>
    public interface ICanSkipZeroStabilizing
    {
        /// <summary>
        /// Carries no state check; a call outside zero stabilizing is for the implementer to
        /// handle.
        /// </summary>
        void SkipZeroStabilizing();
    }
}
