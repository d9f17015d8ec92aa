namespace Obdedex.BuildingBlocks.FeatureToggle
{
    /// <summary>
    /// Both sides of the feature configuration in one: register toggles and query them.
    /// </summary>
    public interface IFeaturesConfiguration : ICheckForAFeatureToggle, IConfigureFeatureToggles
    {
    }
}
