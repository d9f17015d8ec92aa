/*
 * Holds one toggle instance per concrete type and answers whether a given type is registered and
 * currently enabled. Call Configure for each toggle before querying.
 */
using System;
using System.Collections.Generic;

namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public class FeaturesConfiguration : IFeaturesConfiguration, ICheckForAFeatureToggle, IConfigureFeatureToggles
    {
        private readonly Dictionary<Type, IFeatureToggle> _featureList;

        public FeaturesConfiguration() => _featureList = new Dictionary<Type, IFeatureToggle>();

        /// <summary>
        /// Keys on the runtime type, so registering a second instance of the same class makes
        /// Dictionary.Add throw.
        /// </summary>
        public void Configure(IFeatureToggle toggle) => _featureList.Add(toggle.GetType(), toggle);

        /// <summary>
        /// Matches only the exact registered type, not base types, and reads IsEnabled again on
        /// each call.
        /// </summary>
        public bool IsSet<T>() where T : IFeatureToggle => _featureList.ContainsKey(typeof(T)) && _featureList[typeof(T)].IsEnabled;

        public bool IsSet(Type type) => _featureList.ContainsKey(type) && _featureList[type].IsEnabled;
    }
}
