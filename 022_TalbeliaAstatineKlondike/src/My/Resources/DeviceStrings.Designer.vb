Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class DeviceStrings
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.Astatine.Klondike.DeviceStrings", GetType(DeviceStrings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Public Shared ReadOnly Property ErrorIdToExceptionTranslator_ThrowExceptionOnError_UnknownError() As String
            Get
                Return ResourceManager.GetString("ErrorIdToExceptionTranslator_ThrowExceptionOnError_UnknownError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorAgmsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAgmsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorAveragekVIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorAveragekVIsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorDoseDiodeOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorDoseDiodeOutOfRange", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorFiltrationIsOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorFiltrationIsOutOfRange", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorMaOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorMaOutOfRange", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorOutOfRange() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorOutOfRange", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorPartialMeasurement() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorPartialMeasurement", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorSignalIsTooLow() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorSignalIsTooLow", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorTooNoisyForPulseDetection() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorTooNoisyForPulseDetection", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorTooShort() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorTooShort", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorUnknown() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorUnknown", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorWasLowDoseModeUsed() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorWasLowDoseModeUsed", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementErrorWaveMetaDataMissing() As String
            Get
                Return ResourceManager.GetString("MeasurementErrorWaveMetaDataMissing", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MeasurementWaveErrorIsLongerThanWaveBuffer() As String
            Get
                Return ResourceManager.GetString("MeasurementWaveErrorIsLongerThanWaveBuffer", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NuggetPreviewWaveDescription() As String
            Get
                Return ResourceManager.GetString("NuggetPreviewWaveDescription", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Protocol_FaultyAnswer_UnknownCommandError() As String
            Get
                Return ResourceManager.GetString("Protocol_FaultyAnswer_UnknownCommandError", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TcpTransporter_NetworkConnectionNotOpened() As String
            Get
                Return ResourceManager.GetString("TcpTransporter_NetworkConnectionNotOpened", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ToDo_Duplicate_entries_with_DeviceStringsRresex_in_Project_Definitions() As String
            Get
                Return ResourceManager.GetString("ToDo_Duplicate_entries_with_DeviceStringsRresex_in_Project_Definitions", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
