/*
 * Abstraction for checking whether a key value is set.
 */
namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public interface IRegistryWrapper
    {
        bool IsRegistryKeySet(string registryKeyAddress, string registryKeyValueName);
    }
}
