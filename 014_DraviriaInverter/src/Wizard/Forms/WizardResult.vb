' A result dialog that lists parameters in the given id order, one grid row each, showing the
' identifier, name, user value as text and range text.
Imports System


Namespace Wizard.Forms

    Partial Public Class WizardResult

        ''' <summary>
        ''' oParams is indexed by the position that InvInfoCls reports for each id, so it must
        ''' follow the same order as that table; the shown values come from oParams, not from
        ''' InvInfoCls.
        ''' </summary>
        Public Sub New(ByVal oInterface As FdtInterfaceImpl, ByVal sTargetIds() As String, ByVal oParams As INVInfoClass.ParamInfoTbl())
            ' This call is required by the Windows Form Designer.
            Me.InitializeComponent()

            Dim iIndex As Integer
            Dim oParam As INVInfoClass.ParamInfoTbl

            For Each Id As String In sTargetIds
                iIndex = oInterface.InvInfoCls.GetParamInfoIndex(Id)
                oParam = oParams(iIndex)
                Me.dgvParams.Rows.Add(oParam.Identifier, oParam.Name, CType(oParam.UserValue, String), oParam.GetRangeString())
            Next

        End Sub

        ''' <summary>
        ''' Looks up each id and reads the entry directly from oInfo's own parameter table.
        ''' </summary>
        Public Sub New(ByVal oInfo As INVInfoClass, ByVal sTargetIds() As String)
            Me.InitializeComponent()

            Dim iIndex As Integer
            Dim oParam As INVInfoClass.ParamInfoTbl

            For Each Id As String In sTargetIds
                iIndex = oInfo.GetParamInfoIndex(Id)
                oParam = oInfo.INVInfo.ParamInfo(iIndex)
                Me.dgvParams.Rows.Add(oParam.Identifier, oParam.Name, CType(oParam.UserValue, String), oParam.GetRangeString())
            Next
        End Sub

    End Class

End Namespace
