' Wraps a SessionMetaInfo record and exposes read-only, bindable values derived from it for
' journal session display. Each property reads the wrapped record on every get, converting stored
' timestamps to local time and turning the record's sensor collection into one flag per sensor
' kind. The record is set by the constructor and replaced only by Update, which rebuilds it from a
' JournalSession and a file system and then raises one change notification so bindings re-read
' everything.
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight
Imports Obdedex.MeasurementFramework.Session
Imports Obdedex.MeasurementFramework.Types
Imports Talbelia.AccuGold.Journal
Imports Talbelia.Devices.AccuGold.Definitions

Namespace ViewModels.Journal
    Public Class SessionMetaInfoModel
        Inherits ObservableObject

        ''' <summary>
        ''' The only state; every getter dereferences it, so a Nothing source makes them throw.
        ''' </summary>
        Private _source As SessionMetaInfo

        Public ReadOnly Property Source As SessionMetaInfo
            Get
                Return _source
            End Get
        End Property

        Public ReadOnly Property SessionId As Guid
            Get
                Return _source.Id
            End Get
        End Property

        Public ReadOnly Property DisplayTitle As String
            Get
                ' Null and empty titles are treated alike. With no title and, say, 3 measurements,
                ' the result is "3 " followed by the localized measurements label; with 0
                ' measurements it falls back to the localized new-session title.
                If String.IsNullOrEmpty(_source.Title) Then
                    If MeasurementCount > 0 Then
                        Return $"{MeasurementCount} {My.Resources.ViewModelResources.AppMenu_Journal_SessionMetaData_MeasurementsLabel_Text}"
                    End If

                    Return My.Resources.ViewModelResources.AppMenu_Journal_SessionMetaData_NewTitle
                End If

                Return _source.Title
            End Get
        End Property

        Public ReadOnly Property CreatedAt As String
            Get
                ' Converts the offset value to the machine's local zone, then formats the
                ' offset-free DateTime with the current culture's default format, so the text
                ' varies with culture.
                Dim clientDateTime = _source.CreatedAt.ToLocalTime()
                Return clientDateTime.DateTime.ToString()
            End Get
        End Property

        Public ReadOnly Property UpdatedAt As Date
            Get
                ' Returns the local wall-clock time without its offset; DateTimeOffset.DateTime
                ' yields a Date of unspecified kind.
                Dim clientDateTime = _source.UpdatedAt.ToLocalTime()
                Return clientDateTime.DateTime
            End Get
        End Property

        Public ReadOnly Property LastMeasurementAddedAt As Date
            Get
                Dim clientDateTime = _source.LastMeasurementAddedAt.ToLocalTime()
                Return clientDateTime.DateTime
            End Get
        End Property

        Public ReadOnly Property Filename As String
            Get
                Return _source.Filename
            End Get
        End Property

        Public ReadOnly Property MeasurementCount As Integer
            Get
                Return _source.MeasurementCount
            End Get
        End Property

        Public ReadOnly Property IsMeasurementCountVisible As Boolean
            Get
                ' Shown only when a real title exists, because otherwise DisplayTitle already
                ' carries the count.
                Return Not String.IsNullOrEmpty(_source.Title)
            End Get
        End Property

        Public ReadOnly Property IsIcSensorAvailable As Boolean
            Get
                ' Each sensor flag is a membership test on the record's sensor collection,
                ' evaluated afresh on every read.
                Return _source.Sensors.Contains(Sensors.IonChamber)
            End Get
        End Property

        Public ReadOnly Property IsDapSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.DAPChamber)
            End Get
        End Property

        Public ReadOnly Property IsDlpSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.DLPChamber)
            End Get
        End Property

        Public ReadOnly Property IsDdSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.DoseDiode)
            End Get
        End Property

        Public ReadOnly Property IsAgmsSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.Multi)
            End Get
        End Property

        Public ReadOnly Property IsMaSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.mA)
            End Get
        End Property

        Public ReadOnly Property IsLightSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.Light)
            End Get
        End Property

        Public ReadOnly Property IsDapPlusSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.DAPCheckPlus)
            End Get
        End Property

        Public ReadOnly Property IsIlluminanceSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.Illuminance)
            End Get
        End Property

        Public ReadOnly Property IsDynalizerSensorAvailable As Boolean
            Get
                Return _source.Sensors.Contains(Sensors.Dynalyzer)
            End Get
        End Property

        Public Sub New(ByVal source As SessionMetaInfo)
            _source = source
        End Sub

        Public Sub Update(session As JournalSession, fileSystem As IFileSystem)
            ' Replaces the whole record rather than patching fields, so every derived property
            ' reflects the new session.
            Me._source = session.ToSessionMetaInfo(fileSystem)

            ' An empty property name tells listeners that all properties changed, which is needed
            ' because every getter depends on the replaced record.
            Me.RaisePropertyChanged("")
        End Sub
    End Class

End Namespace
