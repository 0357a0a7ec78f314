' Shared helpers for the wizard forms. They fill combo boxes and numeric up-down controls from a
' parameter table entry, and open the basic, PID and auto tuning wizards and the result list as
' modal dialogs. Each Start or Show function disposes its form on close and returns True only when
' the dialog ended with OK. Any exception is shown in a message box built from the
' WizardExceptionMessage resource, and the function then returns False. Event argument classes at
' the end report validity and parameter changes.
Imports System.Runtime.InteropServices
Imports Draviria.Inverter.Wizard.Forms

Namespace Wizard
    <ComVisible(False)> _
    Public Class Manager

        ''' <summary>
        ''' Gold is given to every up-down control set up here as its error color, so all of them
        ''' mark errors the same way.
        ''' </summary>
        Public Shared ReadOnly Property ErrorColor()
            Get
                Return Color.Gold
            End Get
        End Property

        ''' <summary>
        ''' Replaces the items with the parameter's value strings, then selects the entry for the
        ''' chosen value. CInt rounds, so a value of 2.6 looks up the index for 3. Any other kind,
        ''' including the combined UserRead, matches no case and sets no selection.
        ''' </summary>
        Public Shared Sub SetComboBox(ByVal oControl As System.Windows.Forms.ComboBox, _
                                      ByVal oParam As INVInfoClass.ParamInfoTbl, _
                                      Optional ByVal eSetValue As EnumValueKind = EnumValueKind.UserValue)

            oControl.Items.Clear()
            oControl.Items.AddRange(oParam.ValueStrings)

            Select Case eSetValue
                Case EnumValueKind.UserValue
                    oControl.SelectedIndex = oParam.GetValueIndex(CInt(oParam.UserValue))
                Case EnumValueKind.ReadValue
                    oControl.SelectedIndex = oParam.GetValueIndex(CInt(oParam.ReadValue))
            End Select
        End Sub

        ''' <summary>
        ''' Decimal places and range are set before the value, so SetValue already sees this
        ''' parameter's limits. The permission values are copied into a new list, and passing
        ''' bPermission False or having no permission values clears the list. As in SetComboBox,
        ''' only UserValue and ReadValue set a value.
        ''' </summary>
        Public Shared Sub SetUpDownControl(ByVal oControl As Controls.NumericUpDownEx, _
                                           ByVal oParam As INVInfoClass.ParamInfoTbl, _
                                           Optional ByVal eSetValue As EnumValueKind = EnumValueKind.UserValue, _
                                           Optional ByVal bPermission As Boolean = True)
            oControl.DecimalPlaces = oParam.DecimalPlaces
            oControl.SetRange(oParam.MinValue, oParam.MaxValue)

            If bPermission = False Or oParam.PermissionValue Is Nothing Then
                oControl.PermissionValues = Nothing
            Else
                oControl.PermissionValues = New Generic.List(Of Double)(oParam.PermissionValue)
            End If
            oControl.ErrorColor = Manager.ErrorColor

            Select Case eSetValue
                Case EnumValueKind.UserValue
                    oControl.SetValue(oParam.UserValue)
                Case EnumValueKind.ReadValue
                    oControl.SetValue(oParam.ReadValue)
            End Select

        End Sub

        ''' <summary>
        ''' Result stays False when the constructor or ShowDialog throws, so a failed wizard returns
        ''' the same as a cancelled one.
        ''' </summary>
        Public Shared Function StartBasicWizard(ByVal oInterface As FdtInterfaceImpl) As Boolean
            Dim Result As Boolean

            Try
                Using oForm As New BasicWizard(oInterface)
                    Result = oForm.ShowDialog() = Windows.Forms.DialogResult.OK
                End Using
            Catch ex As Exception
                ' Literal \n marks in the resource become line breaks, then the text is split on
                ' ';': part 0 is the caption and part 1 is a format where {0} takes the exception
                ' message.
                Dim message() As String = My.Resources.Strings.WizardExceptionMessage.Replace("\n", Environment.NewLine).Split(";"c)
                MessageBox.Show(String.Format(message(1), ex.Message), message(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Same pattern as StartBasicWizard, using the PID wizard form.
        ''' </summary>
        Public Shared Function StartPidWizard(ByVal oInterface As FdtInterfaceImpl) As Boolean
            Dim Result As Boolean

            Try
                Using oForm As New Forms.PID.PidWizard(oInterface)
                    Result = oForm.ShowDialog() = Windows.Forms.DialogResult.OK
                End Using
            Catch ex As Exception
                Dim message() As String = My.Resources.Strings.WizardExceptionMessage.Replace("\n", Environment.NewLine).Split(";"c)
                MessageBox.Show(String.Format(message(1), ex.Message), message(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Same pattern again, using the auto tuning wizard form.
        ''' </summary>
        Public Shared Function StartAutoTuning(ByVal oInterface As FdtInterfaceImpl) As Boolean
            Dim Result As Boolean

            Try
                Using oForm As New Forms.AutoTuning.AutoTuningWizard(oInterface)
                    Result = oForm.ShowDialog() = Windows.Forms.DialogResult.OK
                End Using
            Catch ex As Exception
                Dim message() As String = My.Resources.Strings.WizardExceptionMessage.Replace("\n", Environment.NewLine).Split(";"c)
                MessageBox.Show(String.Format(message(1), ex.Message), message(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Shows the parameters named in sTargetIds with their user values and ranges; returns True
        ''' only when the dialog is closed with OK.
        ''' </summary>
        Public Shared Function ShowResult(ByVal oInfo As INVInfoClass, ByVal sTargetIds() As String) As Boolean
            Dim Result As Boolean

            Try
                Using oForm As New WizardResult(oInfo, sTargetIds)
                    Result = oForm.ShowDialog() = Windows.Forms.DialogResult.OK
                End Using
            Catch ex As Exception
                Dim message() As String = My.Resources.Strings.WizardExceptionMessage.Replace("\n", Environment.NewLine).Split(";"c)
                MessageBox.Show(String.Format(message(1), ex.Message), message(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Return Result

        End Function

    End Class

    ''' <summary>
    ''' Carries whether a page's input is currently valid.
    ''' </summary>
    Public Class ValidChangedEventArgs
        Inherits EventArgs

        Private mbValid As Boolean

        Public Sub New(ByVal bValid As Boolean)
            mbValid = bValid
        End Sub

        Public ReadOnly Property Valid() As Boolean
            Get
                Return mbValid

            End Get
        End Property
    End Class

    ''' <summary>
    ''' Names a changed parameter and the ids tied to it, so a listener can use Contains to test
    ''' whether an id it shows is affected.
    ''' </summary>
    Public Class ParamChangedEventArgs
        Inherits EventArgs

        Private msTargetId As String
        Private msRelationIds As Generic.List(Of String)

        Public Sub New(ByVal sTargetId As String, ByVal sRelationIds() As String)
            msTargetId = sTargetId
            ' The ids are copied into a new list, so later changes to the caller's array do not
            ' reach it; the array must not be Nothing.
            msRelationIds = New Generic.List(Of String)(sRelationIds)
        End Sub

        Public ReadOnly Property TargetId() As String
            Get
                Return msTargetId

            End Get
        End Property

        Public ReadOnly Property RelationIds() As Generic.List(Of String)
            Get
                Return msRelationIds
            End Get
        End Property

        ''' <summary>
        ''' True when sId is the target itself or any of the related ids.
        ''' </summary>
        Public Function Contains(ByVal sId As String) As Boolean
            If msTargetId = sId Then
                Return True

            Else
                Return msRelationIds.Contains(sId)

            End If
        End Function

    End Class
End Namespace
