'*********************************************************************************************************************
' Menu PID
'   Control       SelPIDType
'
Namespace Wizard.Forms.PID

    ''' <summary>
    ''' Wizard page that picks the PID direction, stored in parameter A071 as 1.0 for normal and 2.0
    ''' for reverse.
    ''' </summary>
    Public Class SelPIDType
        Inherits BaseEditControl

#Region " Class variable "



#End Region

#Region " Constructor "

        ' constructor
        Public Sub New(ByVal oDataAccess As DataAccess)
            MyBase.New(oDataAccess)

            ' This call is required by the Windows Form designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.

        End Sub

#End Region

#Region " Method "

        '------------------------------------------------------------------------------------------------------------------
        ' Add value to update list of declared parameters
        '   return value: true - update
        '                 false - not update
        '------------------------------------------------------------------------------------------------------------------
        Public Overrides Function UpdateParam() As Boolean

            ' If neither radio button is checked, nothing is written and False is returned. Load
            ' always checks one of them, so this only happens if the state is changed elsewhere.
            If rdbNormal.Checked = True Then
                Me.SetValue("A071", 1.0)
                Return True
            ElseIf rdbReverse.Checked = True Then
                Me.SetValue("A071", 2.0)
                Return True
            End If

            Return False
        End Function

        Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
            Dim oParam As INVInfoClass.ParamInfoTbl

            ' Registers this page as the current edit control of the shared data access before
            ' A071 is read.
            moDataAccess.EditControl = Me

            oParam = Me.GetParam("A071")
            ' Any stored value other than 1.0 or 2.0 falls back to normal. For example, 0 selects
            ' rdbNormal, so a later UpdateParam writes 1.0.
            Select Case oParam.UserValue
                Case 1.0
                    rdbNormal.Checked = True
                Case 2.0
                    rdbReverse.Checked = True
                Case Else
                    rdbNormal.Checked = True
            End Select

        End Sub

#End Region

        Private Sub rdbNormal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbNormal.CheckedChanged
            ' Each label's Enabled state follows its own radio button, which dims the description
            ' of the option that is not chosen.
            Me.lblNormal.Enabled = rdbNormal.Checked
        End Sub

        Private Sub rdbReverse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbReverse.CheckedChanged
            Me.lblReverse.Enabled = rdbReverse.Checked
        End Sub

        Private Sub chkPid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPid.CheckedChanged
            ' Forces the box back to checked whenever it changes, so the user cannot clear it.
            ' Setting the same value again raises no further event.
            chkPid.Checked = True
        End Sub
    End Class

End Namespace
