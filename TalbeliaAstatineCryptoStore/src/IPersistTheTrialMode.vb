''' <summary>
''' Loads the stored trial state and saves a given one.
''' </summary>
Public Interface IPersistTheTrialMode
    Function Load() As IAmATrialMode
    Sub Save(trialMode As IAmATrialMode)
End Interface
