<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("015_ObdedexMeasurementFrameworkConve.Tests")>
