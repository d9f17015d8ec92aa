' The tests reach the Friend post-processing results (SensorIntegrationResults, PulseResults).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Talbelia.Devices.Tests")>
