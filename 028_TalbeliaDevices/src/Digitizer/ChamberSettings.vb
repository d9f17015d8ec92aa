' Holds two chamber acquisition settings. They start at shared default constants and can be copied
' wholesale from any other IChamberSettings implementation. Whether wave mode is on is worked out
' from the peak-averaging count, not stored.
Imports Talbelia.Devices.AccuGold.Definitions

Namespace Digitizer

    Public Class ChamberSettings
        Implements IChamberSettings
        Public Sub New()
            AveragesInPeaks = Talbelia.Devices.AccuGold.Definitions.Constants.DefaultChamberAveragesInPeaks
            RiseTimeMicroseconds = Talbelia.Devices.AccuGold.Definitions.Constants.DefaultProtocolRiseTimeMicroseconds
        End Sub

        Public Property AveragesInPeaks As Integer Implements IChamberSettings.AveragesInPeaks

        Private _RiseTimeMicroSeconds As Integer

        Public Property RiseTimeMicroseconds As Integer Implements IChamberSettings.RiseTimeMicroseconds
            Get
                Return _RiseTimeMicroSeconds
            End Get
            Set(ByVal Value As Integer)
                _RiseTimeMicroSeconds = Value
            End Set
        End Property

        ''' <summary>
        ''' Both values are overwritten whatever they hold, so after the call this object matches
        ''' the source exactly.
        ''' </summary>
        Public Sub MergeFrom(ByVal chamberSettings As IChamberSettings) Implements IChamberSettings.MergeFrom
            AveragesInPeaks = chamberSettings.AveragesInPeaks
            RiseTimeMicroseconds = chamberSettings.RiseTimeMicroseconds
        End Sub


        ''' <summary>
        ''' Any count of one or more turns wave mode on, and a count of zero or less turns it off.
        ''' </summary>
        Public ReadOnly Property IsWaveModeEnabled As Boolean Implements IChamberSettings.IsWaveModeEnabled
            Get
                Return AveragesInPeaks > 0
            End Get
        End Property


    End Class

End Namespace
