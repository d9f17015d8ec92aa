''' <summary>
''' Represents an interface to a component that can be canceled.
''' </summary>
Public Interface ICanBeCanceled

   ''' <summary>
   ''' Sets a flag to stop the running long term operation.
   ''' </summary>
   Sub Cancel()
End Interface
