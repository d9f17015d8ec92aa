' Hides the player type behind CreateNew, which the generic subclass implements by constructing a
' new T on each call.
Namespace Helpers.Audio
Public MustInherit Class SoundPlayerFactory
  Public MustOverride Function CreateNew() As IPlayASound
End Class

Public Class SoundPlayerFactory(Of T As {IPlayASound, New})
  Inherits SoundPlayerFactory

  Public Overrides Function CreateNew() As IPlayASound
    Return New T()
  End Function
End Class
End Namespace
