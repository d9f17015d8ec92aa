/*
 * Base for toggles whose state is fixed as enabled at construction.
 */
namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public abstract class AlwaysOnFeatureToggleBase : SimpleFeatureToggleBase
    {
        public AlwaysOnFeatureToggleBase()
          : base(true)
        {
        }
    }
}
