<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("013_ObdedexBuildingBlocksTracking.Tests")>
