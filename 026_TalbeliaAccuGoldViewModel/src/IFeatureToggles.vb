''' ---------------------------------------------------------------------------------------------------------------
''' <summary>
''' Contract for toggling feature availablility
''' </summary>
''' ---------------------------------------------------------------------------------------------------------------
Public Interface IFeatureToggles
    ''' -----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Provide UI representation for the theme blue and activation of TD.
    ''' </summary>
    ''' <value>False is default</value>
    ''' -----------------------------------------------------------------------------------------------------------
    ReadOnly Property IsBlueThemeFeatureEnabled As Boolean
    ''' -----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Provide developer mode UI, eg. display Yukon-protcol on Console level.
    ''' </summary>
    ''' <value>False is default</value>
    ''' -----------------------------------------------------------------------------------------------------------
    ReadOnly Property IsDevModeFeatureEnabled As Boolean
    ''' -----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CONSIDER USING THIS PROPERTY ONLY FOR BUSINESSLOGIC DECISION, NOT FOR UI PURPOSSES.
    ''' Adds usage overview of USB Klondike port
    ''' </summary>
    ''' <value>False is default</value>
    ''' -----------------------------------------------------------------------------------------------------------
    ReadOnly Property IsUsbKlondikeConnectionFeatureEnabled As Boolean
    ''' -----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CONSIDER USING THIS PROPERTY ONLY FOR BUSINESSLOGIC DECISION, NOT FOR UI PURPOSSES.
    ''' Provides usage of local Klondike port scanning.
    ''' </summary>
    ''' <value>False is default</value>
    ''' -----------------------------------------------------------------------------------------------------------
    ReadOnly Property IsLocalKlondikeConnectionFeatureEnabled As Boolean
    ''' -----------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' CONSIDER USING THIS PROPERTY ONLY FOR BUSINESSLOGIC DECISION, NOT FOR UI PURPOSSES.
    ''' </summary>
    ''' <value>False is default</value>
    ''' -----------------------------------------------------------------------------------------------------------
    ReadOnly Property IsUsbSimulatorConnectionFeatureEnabled As Boolean
End Interface
