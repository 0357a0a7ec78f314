' Holds the graph name used by the main form. It either defaults to an empty name that counts as
' valid, or is copied together with its flag from another instance.
Imports Draviria.Inverter.Parameter

Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class MainFormSetting
        Public GraphName As String

        Private mIsValid As Boolean = False
        Public Property isValid() As Boolean
            Get
                Return mIsValid
            End Get
            Set(ByVal value As Boolean)
                mIsValid = value
            End Set
        End Property

        Public Sub New()
            Call InitializeMember()
        End Sub
        Public Sub New(ByVal newValue As MainFormSetting)
            If (newValue Is Nothing) Then
                Call InitializeMember()
            Else
                With newValue
                    GraphName = .GraphName
                    mIsValid = .isValid
                End With
            End If
        End Sub

        ''' <summary>
        ''' An empty name is still treated as valid, since no inverter data is needed.
        ''' </summary>
        Private Sub InitializeMember()
            GraphName = ""
            mIsValid = True
        End Sub
    End Class
End Namespace
