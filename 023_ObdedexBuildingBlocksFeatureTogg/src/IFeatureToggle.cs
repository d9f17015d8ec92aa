/*
 * Contracts for a toggle's enabled state and for registering toggles and then checking them by
 * type.
 */
using System;

namespace Obdedex.BuildingBlocks.FeatureToggle
{
    public interface IFeatureToggle
    {
        bool IsEnabled { get; }
    }

    public interface IConfigureFeatureToggles
    {
        void Configure(IFeatureToggle toggle);
    }

    public interface ICheckForAFeatureToggle
    {
        bool IsSet<T>() where T : IFeatureToggle;
        /// <summary>
        /// Non-generic form for callers holding only a runtime Type.
        /// </summary>
        bool IsSet(Type type);
    }
}
