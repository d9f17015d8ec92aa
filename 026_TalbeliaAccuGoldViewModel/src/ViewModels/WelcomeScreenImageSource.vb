' Which welcome screen image to show: none, the first or the second.
Namespace ViewModels
  Public Enum WelcomeScreenImageSource
    None
    First
    Second
  End Enum
End Namespace
