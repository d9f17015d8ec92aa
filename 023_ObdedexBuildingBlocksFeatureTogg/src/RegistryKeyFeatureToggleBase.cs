/*
 * Toggle whose state comes from asking an IRegistryWrapper about a fixed key address and value
 * name.
 */
namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public abstract class RegistryKeyFeatureToggleBase : IFeatureToggle
    {
        private readonly string _registryKeyAddress;
        private readonly string _registryKeyValueName;
        private readonly IRegistryWrapper _registryWrapper;

        /// <summary>
        /// No caching: each read calls the wrapper again, so the result follows the current value.
        /// </summary>
        public bool IsEnabled => _registryWrapper.IsRegistryKeySet(_registryKeyAddress, _registryKeyValueName);

        /// <summary>
        /// Arguments are stored unchanged, with no null or empty checks.
        /// </summary>
        public RegistryKeyFeatureToggleBase(string registryKeyAddress, string registryKeyValueName,
          IRegistryWrapper registryWrapper)
        {
            _registryKeyAddress = registryKeyAddress;
            _registryKeyValueName = registryKeyValueName;
            _registryWrapper = registryWrapper;
        }
    }
}
