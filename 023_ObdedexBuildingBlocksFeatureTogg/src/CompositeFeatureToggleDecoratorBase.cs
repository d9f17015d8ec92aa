/*
 * Derives a toggle's state from two other toggle types looked up in the shared configuration,
 * enabled only when both are enabled.
 */
namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public abstract class CompositeFeatureToggleDecoratorBase<X, Y> : IFeatureToggle
      where X : IFeatureToggle
      where Y : IFeatureToggle
    {
        private readonly IFeaturesConfiguration _featuresConfiguration;

        /// <summary>
        /// Recomputed on every read. Either type is false if it was never configured, and both
        /// lookups always run because of the non-short-circuit operator.
        /// </summary>
        public bool IsEnabled => _featuresConfiguration.IsSet<X>() & _featuresConfiguration.IsSet<Y>();

        public CompositeFeatureToggleDecoratorBase(IFeaturesConfiguration featuresConfiguration)
        {
            _featuresConfiguration = featuresConfiguration;
        }
    }
}
