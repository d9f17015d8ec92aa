/*
 * Base for toggles whose state is fixed as disabled at construction.
 */
namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public abstract class AlwaysOffFeatureToggleBase : SimpleFeatureToggleBase
    {
        public AlwaysOffFeatureToggleBase()
          : base(false)
        {
        }
    }
}
