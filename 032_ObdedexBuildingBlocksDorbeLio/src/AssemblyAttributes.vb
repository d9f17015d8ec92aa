' Lets the tests hand VersionCheck a connector to the stand-in update server.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("032_ObdedexBuildingBlocksDorbeLio.Tests")>
