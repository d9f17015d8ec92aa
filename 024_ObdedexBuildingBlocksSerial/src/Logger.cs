/*
 * Shared trace source named after the library, used for scanner logging.
 */
using System.Diagnostics;

namespace Obdedex.BuildingBlocks.Serial;

public static class Logger
{
    public static TraceSource Default { get; } = new("Obdedex.BuildingBlocks.Serial");
}
