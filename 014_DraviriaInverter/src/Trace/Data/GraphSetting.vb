' Holds the trace graph's display options: whether the title and measurement are shown, plus the
' colors of the background, two horizontal cursors, two vertical cursors and the trigger point. An
' instance either gets fixed defaults, which count as valid, or is copied field by field from
' another instance.
Imports System.Drawing
Imports Draviria.Inverter.Parameter

Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class GraphSetting
        Public GraphTitleVisible As Boolean
        Public MeasureVisible As Boolean
        Public GraphBackColor As Color
        Public HCur1Color As Color
        Public HCur2Color As Color
        Public VCur1Color As Color
        Public VCur2Color As Color
        Public TriggerPointColor As Color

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
        ''' <summary>
        ''' Copies newValue including its validity flag; Nothing gives the default settings, which
        ''' are valid.
        ''' </summary>
        Public Sub New(ByVal newValue As GraphSetting)
            If (newValue Is Nothing) Then
                Call InitializeMember()
            Else
                With newValue
                    GraphTitleVisible = .GraphTitleVisible
                    MeasureVisible = .MeasureVisible
                    GraphBackColor = .GraphBackColor
                    HCur1Color = .HCur1Color
                    HCur2Color = .HCur2Color
                    VCur1Color = .VCur1Color
                    VCur2Color = .VCur2Color
                    TriggerPointColor = .TriggerPointColor
                    mIsValid = .isValid
                End With
            End If
        End Sub

        ''' <summary>
        ''' The defaults need no inverter data, so they are marked valid at once.
        ''' </summary>
        Private Sub InitializeMember()
            GraphTitleVisible = True
            MeasureVisible = True
            GraphBackColor = Color.White
            HCur1Color = Color.Black
            HCur2Color = Color.Blue
            VCur1Color = Color.Green
            VCur2Color = Color.Red
            TriggerPointColor = Color.Cyan
            mIsValid = True
        End Sub
    End Class
End Namespace
