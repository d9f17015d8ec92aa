<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("005_ObdedexBuildingBlocksTelemetrySe.Tests")>
