' Stand-in, not the real QPSSplitLib: the magnet (field controller), a plain device on the simulated bench.
' clsHOption (ProgID "QPSSplitLib.clsHOption") -> Hardware (clsHardware). Setting the field sets
' SimulatedBench.Bench.Field (Oe), clamped to +-MaxFieldAngle; reading returns it. Angles (degrees) and the
' local field output flag are kept by the object.
' Limits: field magnitude 5000 Oe at every angle, angles -180..180 degrees (not enforced on set).
Imports SimulatedBench

Public Class clsHOption
    Private ReadOnly mHardware As New clsHardware

    Public ReadOnly Property Hardware As clsHardware
        Get
            Return mHardware
        End Get
    End Property
End Class

Public Class clsHardware
    Private Const FieldLimit As Single = 5000
    Private mXY As Single, mXZ As Single

    Public Property UseLocalFieldOutput As Boolean

    Public ReadOnly Property Present As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property MinAngle As Single
        Get
            Return -180
        End Get
    End Property

    Public ReadOnly Property MaxAngle As Single
        Get
            Return 180
        End Get
    End Property

    Public Function MaximumFieldMagnitude() As Single
        Return FieldLimit
    End Function

    Public Function MaxFieldAngle(ByVal XYAngle As Single, ByVal XZAngle As Single) As Single
        Return FieldLimit
    End Function

    ''' <summary>Magnitude of the field now applied (Oe).</summary>
    Public Function CheckField() As Single
        Return CSng(Math.Abs(Bench.Field))
    End Function

    Public Function GetField() As Single
        Return CSng(Bench.Field)
    End Function

    Public Sub SetField(ByVal Field As Single)
        Dim lim = MaxFieldAngle(mXY, mXZ)
        Bench.Field = Math.Max(-lim, Math.Min(lim, Field))
    End Sub

    Public Sub GetFieldAngle(ByRef XYAngle As Single, ByRef XZAngle As Single)
        XYAngle = mXY
        XZAngle = mXZ
    End Sub

    Public Sub SetFieldAngle(ByVal XYAngle As Single, ByVal XZAngle As Single)
        mXY = XYAngle
        mXZ = XZAngle
    End Sub

    Public Sub SetFieldandAngle(ByVal Field As Single, ByVal XYAngle As Single, ByVal XZAngle As Single)
        SetFieldAngle(XYAngle, XZAngle)
        SetField(Field)
    End Sub
End Class
