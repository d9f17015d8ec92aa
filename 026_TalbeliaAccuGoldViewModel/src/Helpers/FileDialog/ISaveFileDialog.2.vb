Namespace Helpers.FileDialog
  ''' <summary>
  ''' It is important to have a new instance every time you are creating this class
  ''' </summary>
  Public Interface ISaveFileDialog

    ''' <summary>
    ''' This is a Sub, so no dialog result or chosen path comes back from this call.
    ''' </summary>
    Sub ShowDialog()

  End Interface
End Namespace
