Namespace Trace.Forms
    ''' <summary>
    ''' Base of the pages of the trace SettingForm (mode, data, signal, sampling, trigger, graph):
    ''' SettingForm hands each page the data access and the setting being edited with AttachData;
    ''' each page copies its controls back into the setting in UpdateSetting.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class BaseSettingTab
        Inherits System.Windows.Forms.UserControl

        Protected mDataAccess As DataAccess
        Protected mSetting As Data.Setting
        Protected mTraceInfo As InvTraceInfoClass

        Public Sub AttachData(ByVal dataAccess As DataAccess, ByVal setting As Data.Setting)
            mDataAccess = dataAccess
            mSetting = setting
            mTraceInfo = dataAccess.mInvTraceInfo
        End Sub

        ''' <summary>Copies the page into mSetting; False when a value is not acceptable.</summary>
        Public Overridable Function UpdateSetting() As Boolean
            Return True
        End Function
    End Class
End Namespace
