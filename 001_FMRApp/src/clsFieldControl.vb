' Wraps a field-controller hardware handle taken from a hardware option and exposes field
' magnitude in Oe and XY/XZ angles in degrees. Initialize must run first, and only some members
' check for a missing handle. Magnitude reads and writes flip sign when
' qst.QSTHardware.FieldPolarity is nonzero, so callers see polarity-corrected values. There are
' two save/restore schemes: SetFieldAndAngle returns a FieldSetting that RestoreFieldAngle
' reapplies once, and StoreParameters/RetoreParameters keep one raw snapshot in instance fields.
Option Explicit On

Public Class clsFieldControl
    ''' <summary>
    ''' Members that use this without checking for Nothing need Initialize to have supplied a handle
    ''' first.
    ''' </summary>
    Dim FC As QPSSplitLib.clsHardware
#Region "FieldSetting"
    ''' <summary>
    ''' Snapshot returned by SetFieldAndAngle; NotNull tells RestoreFieldAngle whether it holds real
    ''' values, so a default-initialized one is ignored.
    ''' </summary>
    Public Structure FieldSetting
        Dim XYAngle As Single
        Dim XZAngle As Single
        Dim Magnitude As Single
        Dim LocalFOUT As Boolean
        Dim NotNull As Boolean
    End Structure
#End Region
#Region "commands and functions"
    Public Sub Initialize(ByRef hopt As Quasi97.clsHardwareOption)
        If (hopt Is Nothing OrElse hopt.GetHandle Is Nothing) Then
            FC = Nothing
        Else
            FC = hopt.GetHandle.Hardware
        End If

    End Sub
    ''' <summary>
    ''' Reads back the field the hardware reports and compares it with the size of the target,
    ''' allowing 1 Oe either way. A target of -500 read as 498.5 differs by 1.5 and shows the
    ''' message, while 499.2 does not; the reading is returned in both cases.
    ''' </summary>
    Private Function CheckField(ByRef targField As Single, ByRef testID As String) As Single
        Dim retVal As Single
        retVal = FC.CheckField
        If Math.Abs(retVal - Math.Abs(targField)) > 1 Then
            Call MyMesgBox("The field of " & targField.ToString("F1") & " in " & testID & " is out of range. (" & retVal.ToString("F1") & "Oe was set)", MsgBoxStyle.Information, "FMRApp")
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Returns maximum field value
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function MaximumFieldMagnitude() As Single
        Return FC.MaximumFieldMagnitude
    End Function
    ''' <summary>
    ''' Set the field to magn(Oe), XY and XZ angles  to Angles(Deg)
    ''' If any of the magn, XY or XZ are 1.0E+06 then don't set them
    ''' </summary>
    ''' <param name="testID"> identifier passed to CheckField</param>
    ''' <param name="FieldMagn">Field magnitude(Oe)</param>
    ''' <param name="XYAngle">XY angle(Deg)</param>
    ''' <param name="XZAngle">XZ angle(Deg)</param>
    ''' <remarks></remarks>
    Public Function SetFieldAndAngle(ByRef testID As String, Optional ByVal FieldMagn As Single = 1000000.0F, Optional ByVal XYAngle As Single = 1000000.0F, Optional ByVal XZAngle As Single = 1000000.0F) As FieldSetting
        Dim fscale As Int16
        Dim SavedFieldSetting As FieldSetting
        Dim savedXY As Single
        Dim savedXZ As Single
        ' With no hardware the function returns a default FieldSetting whose NotNull is False, so
        ' RestoreFieldAngle then does nothing with it.
        If (FC Is Nothing) Then Exit Function
        If (qst.QSTHardware.FieldPolarity = 0) Then fscale = 1 Else fscale = -1
        FC.GetFieldAngle(savedXY, savedXZ)


        SavedFieldSetting.XYAngle = savedXY
        SavedFieldSetting.XZAngle = savedXZ
        ' Stored polarity-corrected; RestoreFieldAngle multiplies by the same fscale to get the
        ' raw hardware value back.
        SavedFieldSetting.Magnitude = fscale * FC.GetField
        SavedFieldSetting.NotNull = True

        ' 1000000 means keep the current value, so SetFieldAndAngle(id, 200) changes only the
        ' magnitude and keeps both angles just read.
        If (FieldMagn = 1000000.0F) Then
            FieldMagn = SavedFieldSetting.Magnitude
        End If
        If (XYAngle = 1000000.0F) Then
            XYAngle = SavedFieldSetting.XYAngle
        End If
        If (XZAngle = 1000000.0F) Then
            XZAngle = SavedFieldSetting.XZAngle
        End If
        ' The old local-output flag goes into the snapshot before it is forced on, so
        ' RestoreFieldAngle can reinstate it.
        SavedFieldSetting.LocalFOUT = FldCntrl.UseLocalFieldOutput
        FldCntrl.UseLocalFieldOutput = True
        FC.SetFieldandAngle(fscale * FieldMagn, XYAngle, XZAngle)
        CheckField(FieldMagn, testID)
        Return SavedFieldSetting
    End Function
    Public Sub RestoreFieldAngle(ByRef savedFS As FieldSetting)
        Dim fscale As Int16
        If (Not savedFS.NotNull) Then Exit Sub
        If (qst.QSTHardware.FieldPolarity = 0) Then fscale = 1 Else fscale = -1
        FldCntrl.UseLocalFieldOutput = savedFS.LocalFOUT
        FC.SetFieldandAngle(fscale * savedFS.Magnitude, savedFS.XYAngle, savedFS.XZAngle)
        ' savedFS is ByRef, so clearing NotNull makes a second restore from the same variable do
        ' nothing.
        savedFS.NotNull = False
    End Sub
#End Region
#Region "PropertyProcedures"
    ReadOnly Property Present() As Boolean
        Get
            If (FC IsNot Nothing) Then
                Return FC.Present
            Else
                Return False
            End If
        End Get
    End Property
    Property UseLocalFieldOutput() As Boolean
        Get
            Return FC.UseLocalFieldOutput
        End Get
        Set(ByVal Value As Boolean)
            FC.UseLocalFieldOutput = Value
        End Set
    End Property
    Property Field() As Single
        Get
            Dim fscale As Int16
            ' With FieldPolarity nonzero, a hardware reading of 300 is returned as -300; the
            ' setter applies the same flip before writing.
            If (qst.QSTHardware.FieldPolarity <> 0) Then fscale = -1 Else fscale = 1
            Field = fscale * FC.GetField
        End Get

        Set(ByVal Value As Single)
            Dim fscale As Int16
            If (qst.QSTHardware.FieldPolarity <> 0) Then fscale = -1 Else fscale = 1
            If (FC Is Nothing) Then Exit Property
            FC.SetField(fscale * Value)
        End Set
    End Property
    Property XZAngle() As Single
        Get
            Dim xy As Single
            Dim xz As Single
            FC.GetFieldAngle(xy, xz)
            XZAngle = xz
        End Get
        Set(ByVal Value As Single)
            FC.SetFieldAngle(Me.XYAngle, Value)
        End Set
    End Property
    Property XYAngle() As Single
        Get
            Dim xy As Single
            Dim xz As Single

            If (FC Is Nothing) Then
                Return 0.0
            End If
            FC.GetFieldAngle(xy, xz)
            XYAngle = xy
        End Get
        Set(ByVal Value As Single)
            FC.SetFieldAngle(Value, Me.XZAngle)
        End Set
    End Property
    ReadOnly Property MinAngle() As Single
        Get
            Return FC.MinAngle
        End Get
    End Property
    ReadOnly Property MaxAngle() As Single
        Get
            Return FC.MaxAngle
        End Get
    End Property
    ''' <summary>
    ''' Moves the hardware to the requested angles, asks for the maximum field there, then puts the
    ''' hardware back at the angles it had. Returns 10000 when no hardware is present.
    ''' </summary>
    Public Function MaxField(ByRef XYAngle As Single, ByRef XZAngle As Single) As Single
        Dim retval As Single
        If (FC Is Nothing) Then Return 10000
        Dim saveXY As Single
        Dim saveXZ As Single
        FC.GetFieldAngle(saveXY, saveXZ)
        FC.SetFieldAngle(XYAngle, XZAngle)
        retval = FC.MaxFieldAngle(XYAngle, XZAngle)
        FC.SetFieldAngle(saveXY, saveXZ)
        Return retval
    End Function
#End Region
#Region "New Code"
    ''' <summary>
    ''' One raw snapshot shared by StoreParameters and RetoreParameters; neither side applies the
    ''' polarity flip.
    ''' </summary>
    Dim SaveXZ As Single
    Dim SaveXY As Single
    Dim SaveField As Single
    Dim SaveFCOutput As Boolean
    Public Sub StoreParameters()
        FC.GetFieldAngle(SaveXY, SaveXZ)
        SaveField = FC.GetField
        SaveFCOutput = FC.UseLocalFieldOutput
    End Sub
    ''' <summary>
    ''' Restores the output flag, then the angles, then the magnitude; without an earlier
    ''' StoreParameters the fields still hold 0 and False.
    ''' </summary>
    Public Sub RetoreParameters()
        FC.UseLocalFieldOutput = SaveFCOutput
        FC.SetFieldAngle(SaveXY, SaveXZ)
        FC.SetField(SaveField)
    End Sub
#End Region
End Class
