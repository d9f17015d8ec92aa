Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class LabelsMatrix
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Talbelia.Devices.AccuGold.Definitions.LabelsMatrix", GetType(LabelsMatrix).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProduct() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProduct", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAs() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAsRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAsRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPermAsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPermAsRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulseRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulseRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulseRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulseRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductPerPulseRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductPerPulseRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRateRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRatioDapChamberByDapCheck() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRatioDapChamberByDapCheck", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRatioDapCheckByDapChamber() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRatioDapCheckByDapChamber", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseAreaProductRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseAreaProductRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProduct() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProduct", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProduct1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProduct1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAs() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAs", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAsRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAsRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPermAsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPermAsRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulse() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulse", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulseRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulseRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulseRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulseRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductPerPulseRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductPerPulseRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRate() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRate", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRateRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRateRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRateRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRateRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRateRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRateRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseLengthProductRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseLengthProductRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioAgmsByDD() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioAgmsByDD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioAgmsByIC() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioAgmsByIC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgms() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgms", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgmsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgmsRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgmsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgmsRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByAgmsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByAgmsRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByIC() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByIC", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByICRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByICRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByICRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByICRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioDDByICRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioDDByICRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgms() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgms", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgmsRoi1() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgmsRoi1", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgmsRoi2() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgmsRoi2", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioICByAgmsRoi3() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByAgmsRoi3", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property ItemTypeDoseRatioICByDD() As String
            Get
                Return ResourceManager.GetString("ItemTypeDoseRatioICByDD", resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property SensorTypeDAPCheckPlus() As String
            Get
                Return ResourceManager.GetString("SensorTypeDAPCheckPlus", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
