' Holds identification data for a digitizer and its attached sensors, and decides whether the
' attached kV sensor may be used with the digitizer. The nested Digitizer, Sensor and SimpleSensor
' classes use sequential layout with fixed-length ByValTStr fields, so they can be marshaled as
' native structures laid out in declaration order. A sensor property is Nothing when the converter
' found that sensor's calibration page inactive. The combination check applies only to digitizers
' whose type and serial start with "45". It compares the first character of the digitizer's
' calibration report with whether the kV sensor's type number is below 42.
Imports System.Runtime.InteropServices

Public Class SensorIdentification

    ''' <summary>
    ''' This must be set before IsDigitizerSensorCombinationAllowed is called, because that method
    ''' reads it without a null check.
    ''' </summary>
    Public Property DigitizerInfo() As Digitizer
        Get
            Return Me._digitizer
        End Get
        Set(ByVal value As Digitizer)
            Me._digitizer = value
        End Set
    End Property
    Private _digitizer As Digitizer

    ''' <summary>
    ''' SensorIdentificationConverter sets this to Nothing when the dose diode page is inactive.
    ''' </summary>
    Public Property DoseDiode() As Sensor
        Get
            Return Me._doseDiode
        End Get
        Set(ByVal value As Sensor)
            Me._doseDiode = value
        End Set
    End Property
    Private _doseDiode As Sensor

    Public Property IonChamber() As Sensor
        Get
            Return Me._ionChamber
        End Get
        Set(ByVal value As Sensor)
            Me._ionChamber = value
        End Set
    End Property
    Private _ionChamber As Sensor

    ''' <summary>
    ''' The converter fills either Aux or LightSensor from the same calibration page, depending on
    ''' the subtype byte, never both.
    ''' </summary>
    Public Property Aux() As SimpleSensor
        Get
            Return Me._aux
        End Get
        Set(ByVal value As SimpleSensor)
            Me._aux = value
        End Set
    End Property
    Private _aux As SimpleSensor

    Public Property KV() As SimpleSensor
        Get
            Return Me._kV
        End Get
        Set(ByVal value As SimpleSensor)
            Me._kV = value
        End Set
    End Property
    Private _kV As SimpleSensor

    Public Property LightSensor() As SimpleSensor
        Get
            Return Me._lightSensor
        End Get
        Set(ByVal value As SimpleSensor)
            Me._lightSensor = value
        End Set
    End Property
    Private _lightSensor As SimpleSensor

    ''' <summary>
    ''' The converter assigns this only for an active clamp page, so otherwise it keeps its default
    ''' of Nothing.
    ''' </summary>
    Public Property Clamp() As SimpleSensor
        Get
            Return Me._clamp
        End Get
        Set(ByVal value As SimpleSensor)
            Me._clamp = value
        End Set
    End Property
            Private _clamp As SimpleSensor

    ''' <summary>
    ''' Digitizers other than the "45" family are always allowed; only that family goes through the
    ''' calibration report rule.
    ''' </summary>
    Public Function IsDigitizerSensorCombinationAllowed() As Boolean
        If Not IsRapidGold() Then
            Return True
        End If
        Return IsDigitizerSensorCombinationAllowedForRapidGold()
    End Function
    Private Function IsRapidGold() As Boolean
        ' Substring throws if TypeAndSerial is shorter than two characters.
        Return DigitizerInfo.TypeAndSerial.Substring(0, 2) = "45"
    End Function
               Private Function IsDigitizerSensorCombinationAllowedForRapidGold() As Boolean
        Dim firstCalCode As Char = DigitizerInfo.CalReport.ToUpper.First
        ' With no kV sensor, the combination is allowed only when the report starts with "B".
        If KV Is Nothing Then Return firstCalCode = "B"c
        ' This is evaluated before the Select, so a missing KV is handled above. An empty CalReport
        ' throws at First.
        Dim isAgmsDiagnosticSensor As Boolean = Me.IsAgmsDiagnosticSensor()
        ' D requires a diagnostic kV sensor, M requires a non-diagnostic one, B accepts either,
        ' and any other letter is refused. For example, kV type "40-0012" counts as diagnostic, so
        ' it passes with D and fails with M.
        Select Case firstCalCode
            Case "D"c
                Return isAgmsDiagnosticSensor
            Case "M"c
                Return Not isAgmsDiagnosticSensor
            Case "B"c
                Return True
            Case Else
                Return False
        End Select
    End Function
               Private Function IsAgmsDiagnosticSensor() As Boolean
        ' The converter builds Type as a two-digit subtype, a dash and a serial, so this compares
        ' the subtype with 42. Non-numeric leading characters make Integer.Parse throw a
        ' FormatException.
        Return Integer.Parse(KV.Type.Substring(0, 2)) < 42
    End Function
    
    ''' <summary>
    ''' Sequential layout keeps the fields in declaration order when marshaled. Each SizeConst sets
    ''' the fixed character width of a string field in the native structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class Digitizer
        
        Public Property TypeAndSerial() As String
            Get
                Return Me._typeAndSerial
            End Get
            Set(ByVal value As String)
                Me._typeAndSerial = value
            End Set
        End Property
               ''' <summary>
               ''' The width of 7 matches the 7 bytes the converter reads for type and serial.
               ''' </summary>
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=7)> _
        Private _typeAndSerial As String

        Public Property FirmwareVersion() As String
            Get
                Return Me._firmwareVersion
            End Get
            Set(ByVal value As String)
                Me._firmwareVersion = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=5)> _
        Private _firmwareVersion As String

        Public Property CalDate() As String
            Get
                Return Me._calDate
            End Get
            Set(ByVal value As String)
                Me._calDate = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> _
        Private _calDate As String

        Public Property CalLab() As String
            Get
                Return Me._calLab
            End Get
            Set(ByVal value As String)
                Me._calLab = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=6)> _
        Private _calLab As String

        Public Property CalReport() As String
            Get
                Return Me._calReport
            End Get
            Set(ByVal value As String)
                Me._calReport = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst := 7)> _
        Private _calReport As String
    End Class


    ''' <summary>
    ''' The setters are Friend, so only code in this assembly can fill a Sensor; other callers can
    ''' only read it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class Sensor
        
        Public Property Serial() As String
            Get
                Return Me._serial
            End Get
            Friend Set(ByVal value As String)
                Me._serial = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst := 7)> _
        Private _serial As String

        Public Property Id() As String
            Get
                Return Me._ID
            End Get
            Friend Set(ByVal value As String)
                Me._ID = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst := 16)> _
        Private _ID As String

        Public Property CalDate() As String
            Get
                Return Me._calDate
            End Get
            Friend Set(ByVal value As String)
                Me._calDate = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> _
        Private _calDate As String

        Public Property CalLab() As String
            Get
                Return Me._calLab
            End Get
            Friend Set(ByVal value As String)
                Me._calLab = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=6)> _
        Private _calLab As String

        Public Property CalReport() As String
            Get
                Return Me._calReport
            End Get
            Friend Set(ByVal value As String)
                Me._calReport = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst := 7)> _
        Private _calReport As String
    End Class


    ''' <summary>
    ''' Year and Day hold the decoded parts of a packed date code, and CalDate holds the date text
    ''' built from them. Only CalDate has a public setter.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class SimpleSensor
        Public Property Type() As String
            Get
                Return Me._type
            End Get
            Friend Set(ByVal value As String)
                Me._type = value
            End Set
        End Property
        Private _type As String

        Public Property Descriptions() As String
            Get
                Return Me._description
            End Get
            Friend Set(ByVal value As String)
                Me._description = value
            End Set
        End Property
               <MarshalAs(UnmanagedType.ByValTStr, SizeConst := 5)> _
        Private _description As String

        Public Property Year() As Long
            Get
                Return Me._year
            End Get
            Friend Set(ByVal value As Long)
                Me._year = value
            End Set
        End Property
        Private _year As Long

        Public Property Day() As Long
            Get
                Return Me._day
            End Get
            Friend Set(ByVal value As Long)
                Me._day = value
            End Set
        End Property
        Private _day As Long

         ''' <summary>
         ''' It starts as an empty string, not Nothing, so it has a value even before the converter
         ''' sets it.
         ''' </summary>
         Public Property CalDate () As String            
            Get
                Return Me._CalDate
            End Get
            Set(ByVal value As String)
                Me._CalDate = value
            End Set
        End Property
               Private _CalDate  As String = String.Empty
    End Class

End Class
