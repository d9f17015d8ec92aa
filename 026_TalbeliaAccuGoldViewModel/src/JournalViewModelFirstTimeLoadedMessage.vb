Imports GalaSoft.MvvmLight.Messaging

''' <summary>
''' Declared in Talbelia.AccuGold.ViewModel, not the Messages namespace; the type alone is the signal.
''' </summary>
Public Class JournalViewModelFirstTimeLoadedMessage : Inherits MessageBase

End Class
