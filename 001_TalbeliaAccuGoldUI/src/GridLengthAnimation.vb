' Animates a GridLength, such as a row or column size, by straight-line interpolation from the
' origin value to Value, and always produces star units.
Imports System.Windows
Imports System.Windows.Media.Animation

Public Class GridLengthAnimation
    Inherits AnimationTimeline

    Public Shared ReadOnly ValueProperty As DependencyProperty = DependencyProperty.Register("Value", GetType(GridLength), GetType(GridLengthAnimation))

    Public Overrides ReadOnly Property TargetPropertyType() As Type
        Get
            Return GetType(GridLength)
        End Get
    End Property

    Public Property Value() As GridLength
        Get
            Dim val = GetValue(ValueProperty)

            If val Is Nothing Then
                Return New GridLength()
            End If

            Return CType(val, GridLength)
        End Get
        Set(value As GridLength)
            SetValue(ValueProperty, value)
        End Set
    End Property

    Public Overrides Function GetCurrentValue(defaultOriginValue As Object, defaultDestinationValue As Object, animationClock As AnimationClock) As Object
        Dim originValue As GridLength = defaultOriginValue
        Dim progress = animationClock.CurrentProgress.Value
        ' Only the numbers are blended and units are ignored: with origin 1*, Value 3* and
        ' progress 0.25, the result is 0.75 × 1 + 0.25 × 3 = 1.5*.
        Dim val = (1.0 - progress) * originValue.Value + progress * Value.Value
        Return New GridLength(val, GridUnitType.Star)
    End Function

    ''' <summary>
    ''' Freezable cloning needs a fresh instance of this exact type.
    ''' </summary>
    Protected Overrides Function CreateInstanceCore() As Freezable
        Return New GridLengthAnimation()
    End Function
End Class
