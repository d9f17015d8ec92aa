Imports System.Globalization

Public Interface ILocalizationSettings
    ''' <summary>
    ''' The culture the user interface is shown in.
    ''' </summary>
    ReadOnly Property CurrentCulture As CultureInfo

    ''' <summary>
    ''' Switches the user interface culture, so resources resolve in it from now on.
    ''' </summary>
    Sub SetUICulture(cultureName As String)
End Interface
