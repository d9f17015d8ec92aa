''' <summary>
''' Interface of executing canceling stabilizing the ion chamber before triggering (warmup).
''' </summary>
Public Interface ICancelIonChamberStabilizing
   Inherits IExecuteACommand

   ''' <summary>
   ''' Executes canceling ion chamber stabilizing.
   ''' </summary>
   Sub Execute()
End Interface
