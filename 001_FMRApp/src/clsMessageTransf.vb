' Relays string-named events to typed .NET events: DoEvent maps "SuspendFlag" to the SuspendFlag
' event, passing its first extra argument as a Boolean, and ignores other names.
Imports System.Windows.Forms.Application
Imports Quasi97

Public Class clsMessageTransf
#Region "Declarations"
    Public Event SuspendFlag(ByRef srcobj As Object, ByVal v As Boolean)
    Public Property Message() As String = ""
    Public Property Progress As Single
#End Region
    Public Sub DoEvent(ByRef srcobj As Object, ByRef eventtype As String, ByVal ParamArray p() As Object)
        Select Case eventtype
            Case "SuspendFlag"
                RaiseEvent SuspendFlag(srcobj, CBool(p(0)))
        End Select
    End Sub

End Class
