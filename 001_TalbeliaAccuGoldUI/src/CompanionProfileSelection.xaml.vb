' Empty code-behind class for a companion profile selection view.
Imports System.Windows.Controls

Public Class CompanionProfileSelection
End Class
