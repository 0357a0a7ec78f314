' Displays one wizard step as a label whose colours show whether that step is active. The step
' text is stored only in the inner label lblExStep. Setting IsActive records the state, recolours
' that label and repaints it. The constructor makes the control unfocusable and starts it in the
' inactive state.
Option Strict On

Namespace Wizard.Forms
Public Class StepItem

#Region " Field "

    Private mbActive As Boolean

#End Region ' Field

#Region " Constructor "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.TabStop = False
        ' Together with TabStop = False, this keeps the step indicator out of keyboard and focus
        ' navigation.
        Me.SetStyle(ControlStyles.Selectable, False)

        ' Assigning through the property rather than mbActive applies the inactive colours at
        ' construction.
        Me.IsActive = False
    End Sub

#End Region ' Constructor

#Region " Properties "

    ''' <summary>
    ''' Localizable lets the designer store a separate step text per culture.
    ''' </summary>
    <System.ComponentModel.Localizable(True)> _
    Public Property TextStep() As String
        Get
            Return lblExStep.Text
        End Get
        Set(ByVal value As String)
            lblExStep.Text = value
        End Set
    End Property

    Public Property IsActive() As Boolean
        Get
            Return mbActive
        End Get
        Set(ByVal Value As Boolean)
            mbActive = Value
            If mbActive Then
                lblExStep.BackColor = Color.NavajoWhite
                lblExStep.BorderColor = Color.Orange
            Else
                lblExStep.BackColor = Color.Lavender
                lblExStep.BorderColor = Color.RoyalBlue
            End If
            ' Forces a repaint so the new background and border colours show at once.
            lblExStep.Invalidate()
        End Set
    End Property

#End Region ' Properties

End Class
End Namespace
