''' <summary>
''' Alle Commands.
''' </summary>
Public Class Commands




#Region "GUI Commands"
    ''' <summary>
    ''' Wechselt auf den Messreiter.
    ''' </summary>
    Public Property MeasureTabClick As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Wechselt auf den Kurvenreiter.
    ''' </summary>
    Public Property WaveTabClick As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Wechselt auf den Messlistenreiter.
    ''' </summary>
    Public Property ListTabClick As GalaSoft.MvvmLight.Command.RelayCommand

#End Region


#Region "Datei-Commands"

    ''' <summary>
    ''' Commando um neue Mess-Session (Datei) zu erstellen.
    ''' </summary>
    Public Property NewSession As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Commando um neue Mess-Session (Datei) zu öffnen.
    ''' </summary>
    Public Property OpenSession As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Commando um die aktuelle Session zu speicherns (Datei).
    ''' </summary>
    Public Property SaveSession As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Commando um die aktuelle Session als Datei zu speichern. 
    ''' Es wird ein Dialog angezeigt um den Speicherort anzugeben.
    ''' </summary>
    Public Property SaveSessionAs As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Commando um aktuelle Session aus einer Datei zu übernehmen.
    ''' </summary>
    Public Property ImportSession As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Commando um die aktuelle Session in die Zwischenablage zu kopieren.
    ''' </summary>
    Public Property ExportSessionToClipboard As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Commando um Sessiondaten in Excel zu exportieren. 
    ''' Es wird der Speicherort in Excel abgefragt und
    ''' die Sessiondaten als neue Excel Arbeitsmappe gespeichert.
    ''' </summary>
    Public Property ExportSessionToExcel As GalaSoft.MvvmLight.Command.RelayCommand

#End Region


#Region "App-Commands"
    ''' <summary>
    ''' Each command is an auto-property that this class never assigns, so it stays Nothing until
    ''' the owner sets it.
    ''' </summary>
    Public Property Close As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property Shutdown As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property About As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property ShowLicenseInformation As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property Settings As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Views are switched by three separate commands, not by one command with a parameter.
    ''' </summary>
    Public Property SimpleView As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property ExpertView As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property MatrixView As GalaSoft.MvvmLight.Command.RelayCommand

    Public Property ImportLicense As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Each dose unit has its own parameterless command, so a new unit needs a new property here.
    ''' </summary>
    Public Property DoseUnitGray As GalaSoft.MvvmLight.Command.RelayCommand
    ''' <summary>
    ''' The identifier contains the umlaut ö, so bindings and code must use exactly this spelling.
    ''' </summary>
    Public Property DoseUnitRöntgen As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' As with the dose units, there is one command per time unit.
    ''' </summary>
    Public Property TimeUnitSecond As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property TimeUnitMinute As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property TimeUnitHour As GalaSoft.MvvmLight.Command.RelayCommand

    ''' <summary>
    ''' Sliding in and out are separate commands, so each can be bound and enabled on its own.
    ''' </summary>
    Public Property SlideCommentsIntoView As GalaSoft.MvvmLight.Command.RelayCommand
    Public Property SlideCommentsOutOfView As GalaSoft.MvvmLight.Command.RelayCommand

    Public Property CheckForUnsavedBackups As GalaSoft.MvvmLight.Command.RelayCommand

    Public Property ViewLoaded As GalaSoft.MvvmLight.Command.RelayCommand

    Public Property OpenUpgradeLink As GalaSoft.MvvmLight.Command.RelayCommand

#End Region

End Class
