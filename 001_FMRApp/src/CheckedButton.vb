''' <summary>
''' A Button that keeps a Boolean checked state and shows the checked or unchecked resource image to
''' match it, starting unchecked.
''' </summary>
Public Class CheckedButton
    Inherits Button

    Private _checked As Boolean = False

    Public Property Checked() As Boolean
        Get
            Return _checked
        End Get
        Set(ByVal Value As Boolean)
            _checked = Value
            If (_checked) Then
                Me.Image = My.Resources.checked
            Else
                Me.Image = My.Resources.unchecked
            End If
        End Set
    End Property

    Public Sub New()
        ' The Checked setter never runs during construction, so the initial image is set here to
        ' match the False default.
        Me.Image = My.Resources.unchecked
    End Sub
End Class
