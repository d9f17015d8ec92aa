Imports Obdedex.Base
Imports Talbelia.Devices.Digitizer.Exceptions
Imports Talbelia.Devices.AccuGold.Definitions.Exceptions

Namespace Digitizer

End Namespace
