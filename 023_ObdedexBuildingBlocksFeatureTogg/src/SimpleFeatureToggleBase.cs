/*
 * Toggle whose state is fixed by a constructor argument.
 */
namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public abstract class SimpleFeatureToggleBase : IFeatureToggle
    {
        /// <summary>
        /// Get-only and virtual, so subclasses may override it to compute the state instead.
        /// </summary>
        public virtual bool IsEnabled { get; }

        protected SimpleFeatureToggleBase(bool isEnabled)
        {
            IsEnabled = isEnabled;
        }
    }
}
