' Holds one kV stack calibration as a single 71-by-7 array of doubles. Each named property reads
' or writes one fixed cell, and each indexed property adds a fixed row offset to a row counted
' from the start of its block. Names, serials, materials, dates and a few PPV values are ordinary
' properties that sit outside the array. The array can be pinned through a GCHandle so that its
' address stays fixed. While it is pinned the array reference can't be replaced, so Clear,
' CopyFrom and the Set helpers all write cells in place.
Imports Talbelia.Devices.AccuGold.Definitions
Imports Talbelia.Devices.Digitizer.Exceptions

Namespace Digitizer.MultiSensorCalibration

Public Class KVStackCalibration
    Implements IPinnable
    Implements IKVStackCalibration

    ''' <summary>
    ''' Upper bounds are inclusive, so the array is 71 rows by 7 columns, and Clear and CopyFrom
    ''' loop to these same bounds.
    ''' </summary>
    Const MaxRowIndex As Integer = 70
    Const MaxColIndex As Integer = 6

    ''' <summary>
    ''' Row layout used by the accessors below: rows 0-6 are R1LowkV, 7-13 R1HighkV, 14-20 R2LowkV,
    ''' 21-27 R2Lowxf and 28-34 R2Highxf. Row 35 is R2Norm, rows 36 to 38 hold scalar settings, rows
    ''' 39 to 41 hold PPV values, 42-48 are DoseScaling and 49-55 are HVL. Rows 56 to 70 have no
    ''' named accessor but are still cleared and copied.
    ''' </summary>
    Private _baseArray(MaxRowIndex, MaxColIndex) As Double
    Private _isPinned As Boolean = False
    ''' <summary>
    ''' Holds a handle only while _isPinned is True, and UnPinInMemory checks IsAllocated before
    ''' freeing it.
    ''' </summary>
    Private _baseArrayHandle As Runtime.InteropServices.GCHandle

    Public Sub New()
        ' Each new instance gets its own Guid, and the array starts as all zeros.
        Guid = System.Guid.NewGuid()
    End Sub

    Public Property BaseArray As Double(,) Implements IKVStackCalibration.BaseArray
        Get
            Return _baseArray
        End Get
        Set(value As Double(,))
            ' Replacing the array while it is pinned would leave the handle pinning the old array
            ' and the new one unpinned, so the swap is refused. The getter returns the live array
            ' itself, so a write through BaseArray(r, c) = x bypasses this check.
            If IsPinned Then Throw New DigitizerPinnedMemoryException()
            _baseArray = value
        End Set
    End Property

    Public Property AnodeMaterial As AnodeFilterMaterial Implements IKVStackCalibration.AnodeMaterial
    Public Property FilterMaterial As AnodeFilterMaterial Implements IKVStackCalibration.FilterMaterial
    Public Property Name As String Implements IKVStackCalibration.Name
    Public Property GroupName As String Implements IKVStackCalibration.GroupName
    Public Property DigitizerSerial As String Implements IKVStackCalibration.DigitizerSerial
    Public Property EnableShowCalibration As Boolean Implements IKVStackCalibration.EnableShowCalibration
    Public Property Guid As Guid Implements IKVStackCalibration.Guid
    Public Property IssueDate As Date Implements IKVStackCalibration.IssueDate
    Public Property Modality As Modality Implements IKVStackCalibration.Modality
    Public Property SensorSerial As String Implements IKVStackCalibration.SensorSerial
    Public Property IsDefault As Boolean Implements IKVStackCalibration.IsDefault
    Public Property IsHidden As Boolean Implements IKVStackCalibration.IsHidden
    Public Property SensorGeneration As SensorGeneration Implements IKVStackCalibration.SensorGeneration

    Public ReadOnly Property Fingerprint As String Implements IKVStackCalibration.Fingerprint
        Get
            ' Builds an identity string from names, modality and materials: GroupName "G" and Name
            ' "N" give "G-N-" followed by the modality and the two materials. Serials, dates and
            ' the array play no part, so two calibrations holding different data can share a
            ' fingerprint.
            Return $"{GroupName}-{Name}-{Modality}-{AnodeMaterial}-{FilterMaterial}"
        End Get
    End Property

    Public Property Iterations As Double Implements IKVStackCalibration.Iterations
        Get
            ' Row 36 holds Iterations, kVConverge and FilterConverge in columns 0 to 2, and the
            ' four NoiseThresholdSample values in columns 3 to 6.
            Return Me._baseArray(36, 0)
        End Get
        Set(value As Double)
            Me._baseArray(36, 0) = value
        End Set
    End Property
    Public Property kVConverge As Double Implements IKVStackCalibration.kVConverge
        Get
            Return Me._baseArray(36, 1)
        End Get
        Set(value As Double)
            Me._baseArray(36, 1) = value
        End Set
    End Property
    Public Property FilterConverge As Double Implements IKVStackCalibration.FilterConverge
        Get
            Return Me._baseArray(36, 2)
        End Get
        Set(value As Double)
            Me._baseArray(36, 2) = value
        End Set
    End Property
    Public Property StartmmAl As Double Implements IKVStackCalibration.StartmmAl
        Get
            ' Row 37 holds the start, reset, max and min mmAl values in columns 0 to 3, and
            ' SwitchFastkV, SwitchSlowkV and ThickSwitch in columns 4 to 6.
            Return Me._baseArray(37, 0)
        End Get
        Set(value As Double)
            Me._baseArray(37, 0) = value
        End Set
    End Property
    Public Property ResetmmAl As Double Implements IKVStackCalibration.ResetmmAl
        Get
            Return Me._baseArray(37, 1)
        End Get
        Set(value As Double)
            Me._baseArray(37, 1) = value
        End Set
    End Property
    Public Property MaxmmAl As Double Implements IKVStackCalibration.MaxmmAl
        Get
            Return Me._baseArray(37, 2)
        End Get
        Set(value As Double)
            Me._baseArray(37, 2) = value
        End Set
    End Property
    Public Property MinmmAl As Double Implements IKVStackCalibration.MinmmAl
        Get
            Return Me._baseArray(37, 3)
        End Get
        Set(value As Double)
            Me._baseArray(37, 3) = value
        End Set
    End Property
    Public Property SwitchFastkV As Double Implements IKVStackCalibration.SwitchFastkV
        Get
            Return Me._baseArray(37, 4)
        End Get
        Set(value As Double)
            Me._baseArray(37, 4) = value
        End Set
    End Property
    Public Property SwitchSlowkV As Double Implements IKVStackCalibration.SwitchSlowkV
        Get
            Return Me._baseArray(37, 5)
        End Get
        Set(value As Double)
            Me._baseArray(37, 5) = value
        End Set
    End Property
    Public Property ThickSwitch As Double Implements IKVStackCalibration.ThickSwitch
        Get
            Return Me._baseArray(37, 6)
        End Get
        Set(value As Double)
            Me._baseArray(37, 6) = value
        End Set
    End Property
    Public Property StartkV As Double Implements IKVStackCalibration.StartkV
        Get
            ' Row 38 holds StartkV, MinkV and MaxkV in columns 0 to 2, and the four
            ' NoiseThresholdAverage values in columns 3 to 6.
            Return Me._baseArray(38, 0)
        End Get
        Set(value As Double)
            Me._baseArray(38, 0) = value
        End Set
    End Property
    Public Property MinkV As Double Implements IKVStackCalibration.MinkV
        Get
            Return Me._baseArray(38, 1)
        End Get
        Set(value As Double)
            Me._baseArray(38, 1) = value
        End Set
    End Property
    Public Property MaxkV As Double Implements IKVStackCalibration.MaxkV
        Get
            Return Me._baseArray(38, 2)
        End Get
        Set(value As Double)
            Me._baseArray(38, 2) = value
        End Set
    End Property
    Public Property NoiseThresholdSampleD1 As Double Implements IKVStackCalibration.NoiseThresholdSampleD1
        Get
            Return Me._baseArray(36, 3)
        End Get
        Set(value As Double)
            Me._baseArray(36, 3) = value
        End Set
    End Property
    Public Property NoiseThresholdAverageD1 As Double Implements IKVStackCalibration.NoiseThresholdAverageD1
        Get
            Return Me._baseArray(38, 3)
        End Get
        Set(value As Double)
            Me._baseArray(38, 3) = value
        End Set
    End Property
    Public Property NoiseThresholdSampleD2 As Double Implements IKVStackCalibration.NoiseThresholdSampleD2
        Get
            Return Me._baseArray(36, 4)
        End Get
        Set(value As Double)
            Me._baseArray(36, 4) = value
        End Set
    End Property
    Public Property NoiseThresholdAverageD2 As Double Implements IKVStackCalibration.NoiseThresholdAverageD2
        Get
            Return Me._baseArray(38, 4)
        End Get
        Set(value As Double)
            Me._baseArray(38, 4) = value
        End Set
    End Property
    Public Property NoiseThresholdSampleD3 As Double Implements IKVStackCalibration.NoiseThresholdSampleD3
        Get
            Return Me._baseArray(36, 5)
        End Get
        Set(value As Double)
            Me._baseArray(36, 5) = value
        End Set
    End Property
    Public Property NoiseThresholdAverageD3 As Double Implements IKVStackCalibration.NoiseThresholdAverageD3
        Get
            Return Me._baseArray(38, 5)
        End Get
        Set(value As Double)
            Me._baseArray(38, 5) = value
        End Set
    End Property
    Public Property NoiseThresholdSampleD4 As Double Implements IKVStackCalibration.NoiseThresholdSampleD4
        Get
            Return Me._baseArray(36, 6)
        End Get
        Set(value As Double)
            Me._baseArray(36, 6) = value
        End Set
    End Property
    Public Property NoiseThresholdAverageD4 As Double Implements IKVStackCalibration.NoiseThresholdAverageD4
        Get
            Return Me._baseArray(38, 6)
        End Get
        Set(value As Double)
            Me._baseArray(38, 6) = value
        End Set
    End Property
    Public Property PPVMinkV1 As Double Implements IKVStackCalibration.PPVMinkV1
        Get
            ' Column 0 of rows 39, 40 and 41 holds the three PPV minimum kV values. Columns 1 to 5
            ' of the same rows take the coefficients written by SetStandardPpvCoefficients.
            Return Me._baseArray(39, 0)
        End Get
        Set(value As Double)
            Me._baseArray(39, 0) = value
        End Set
    End Property
    Public Property PPVMinkV2 As Double Implements IKVStackCalibration.PPVMinkV2
        Get
            Return Me._baseArray(40, 0)
        End Get
        Set(value As Double)
            Me._baseArray(40, 0) = value
        End Set
    End Property
    Public Property PPVMinkV3 As Double Implements IKVStackCalibration.PPVMinkV3
        Get
            Return Me._baseArray(41, 0)
        End Get
        Set(value As Double)
            Me._baseArray(41, 0) = value
        End Set
    End Property
    Public Property ScaledMinR1Output As Double Implements IKVStackCalibration.ScaledMinR1Output
        Get
            ' Uses the last column of row 39, next to that row's coefficients.
            Return Me._baseArray(39, 6)
        End Get
        Set(value As Double)
            Me._baseArray(39, 6) = value
        End Set
    End Property
    ''' <summary>
    ''' These five are plain properties outside the array, so Clear, CopyFrom and pinning don't
    ''' touch them.
    ''' </summary>
    Public Property PPVExp1 As Double Implements IKVStackCalibration.PPVExp1
    Public Property PPVExp2 As Double Implements IKVStackCalibration.PPVExp2
    Public Property PPVExp3 As Double Implements IKVStackCalibration.PPVExp3
    Public Property OverrideSwitchFastkV As Double Implements IKVStackCalibration.OverrideSwitchFastkV
    Public Property OverrideMinR1Output As Double Implements IKVStackCalibration.OverrideMinR1Output

    ''' <summary>
    ''' Each indexed block takes a row relative to its start, and the row isn't checked against the
    ''' block size, so DoseScaling(7, c) reaches row 49, the first HVL row. Only an absolute row
    ''' above 70 or a column above 6 raises IndexOutOfRangeException.
    ''' </summary>
    Public Property DoseScaling(row As Integer, col As Integer) As Double Implements IKVStackCalibration.DoseScaling
        Get
            Dim offset As Integer = 42
            Return Me._baseArray(offset + row, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 42
            Me._baseArray(offset + row, col) = value
        End Set
    End Property
    Public Property HVL(row As Integer, col As Integer) As Double Implements IKVStackCalibration.HVL
        Get
            Dim offset As Integer = 49
            Return Me._baseArray(offset + row, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 49
            Me._baseArray(offset + row, col) = value
        End Set
    End Property
    Public Property R1HighkV(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R1HighkV
        Get
            Dim offset As Integer = 7
            Return Me._baseArray(offset + row, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 7
            Me._baseArray(offset + row, col) = value
        End Set
    End Property
    Public Property R1LowkV(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R1LowkV
        Get
            Dim offset As Integer = 0
            Return Me._baseArray(offset + row, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 0
            Me._baseArray(offset + row, col) = value
        End Set
    End Property
    Public Property R2Highxf(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R2Highxf
        Get
            Dim offset As Integer = 28
            Return Me._baseArray(offset + row, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 28
            Me._baseArray(offset + row, col) = value
        End Set
    End Property
    Public Property R2LowkV(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R2LowkV
        Get
            Dim offset As Integer = 14
            Return Me._baseArray(offset + row, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 14
            Me._baseArray(offset + row, col) = value
        End Set
    End Property
    Public Property R2Lowxf(row As Integer, col As Integer) As Double Implements IKVStackCalibration.R2Lowxf
        Get
            Dim offset As Integer = 21
            Return Me._baseArray(offset + row, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 21
            Me._baseArray(offset + row, col) = value
        End Set
    End Property
    ''' <summary>
    ''' Uses a single row, so only the column is taken.
    ''' </summary>
    Public Property R2Norm(col As Integer) As Double Implements IKVStackCalibration.R2Norm
        Get
            Dim offset As Integer = 35
            Return Me._baseArray(offset, col)
        End Get
        Set(value As Double)
            Dim offset As Integer = 35
            Me._baseArray(offset, col) = value
        End Set
    End Property


    Public ReadOnly Property IsPinned As Boolean
        Get
            Return _isPinned
        End Get
    End Property

    Public Sub PinInMemory() Implements IPinnable.PinInMemory
        ' Pinning twice would allocate a second handle and lose the first, so a repeat call
        ' throws.
        If _isPinned Then Throw New DigitizerPinnedMemoryException()
        ' From here on the BaseArray setter refuses a swap, which keeps this handle tied to the
        ' array in use.
        _baseArrayHandle = Runtime.InteropServices.GCHandle.Alloc(_baseArray, Runtime.InteropServices.GCHandleType.Pinned)
        _isPinned = True
    End Sub

    Public Sub UnPinInMemory() Implements IPinnable.UnPinInMemory
        ' Frees the handle only if one is held, so a call made while nothing is pinned just leaves
        ' _isPinned False.
        If _baseArrayHandle.IsAllocated Then _baseArrayHandle.Free()
        _isPinned = False
    End Sub

    Public Sub Clear()
        ' Zeroes cells in place rather than allocating a new array, so a pinned handle stays
        ' valid, and properties outside the array keep their values.
        For r As Integer = 0 To MaxRowIndex
            For c As Integer = 0 To MaxColIndex
                _baseArray(r, c) = 0.0
            Next
        Next
    End Sub

    Public Sub CopyFrom(source As KVStackCalibration)
        ' Copies element by element into this instance's own array, which keeps any pin intact and
        ' leaves the two instances independent afterwards. Names, serials, the Guid and the five
        ' non-array PPV properties are not copied. A source array smaller than 71 by 7 raises
        ' IndexOutOfRangeException partway through.
        For r As Integer = 0 To MaxRowIndex
            For c As Integer = 0 To MaxColIndex
                _baseArray(r, c) = source.BaseArray(r, c)
            Next
        Next
    End Sub

    Public Sub SetUnscaledNoiseFactors()
        ' Fills columns 3 to 6 of rows 36 and 38 with fixed sample and average thresholds.
        Me.NoiseThresholdSampleD1 = 92.0
        Me.NoiseThresholdAverageD1 = 2.0
        Me.NoiseThresholdSampleD2 = 103.0
        Me.NoiseThresholdAverageD2 = 2.3
        Me.NoiseThresholdSampleD3 = 148.0
        Me.NoiseThresholdAverageD3 = 3.3
        Me.NoiseThresholdSampleD4 = -1000.0
        Me.NoiseThresholdAverageD4 = -10.0
    End Sub

    Public Sub SetStandardPpvCoefficients()
        ' Writes through the BaseArray getter straight into the live array, so no pin check
        ' applies. Rows 40 and 41 receive the same five values, and column 0 of each row and
        ' column 6 of row 39 are left alone.
        BaseArray(39, 1) = -18.645203 ' [39,1]	-18.645203
        BaseArray(39, 2) = 0.8506836
        BaseArray(39, 3) = -0.01968138
        BaseArray(39, 4) = 0.0002566291
        BaseArray(39, 5) = -0.000002142352
        BaseArray(40, 1) = -0.01747153
        BaseArray(40, 2) = 0.0000103082
        BaseArray(40, 3) = 0.0000230819
        BaseArray(40, 4) = -0.0000001662009
        BaseArray(40, 5) = 0.0000000004310644
        BaseArray(41, 1) = -0.01747153
        BaseArray(41, 2) = 0.0000103082
        BaseArray(41, 3) = 0.0000230819
        BaseArray(41, 4) = -0.0000001662009
        BaseArray(41, 5) = 0.0000000004310644
    End Sub

    Public Sub SetStandardPpvThresholds()
        ' Only the three PPVMinkV values land in the array, in column 0 of rows 39 to 41; the
        ' other five assignments set plain properties.
        Me.PPVMinkV1 = 20.0
        Me.PPVMinkV2 = 36.0
        Me.PPVMinkV3 = 150.0
        Me.PPVExp1 = 1.0
        Me.PPVExp2 = 0.0
        Me.PPVExp3 = 0.0
        Me.OverrideSwitchFastkV = 60.0
        Me.OverrideMinR1Output = 2500.0
    End Sub
End Class
End Namespace
