' Declares a COM-visible Windows Forms user control that implements Fdt100.IDtmActiveXControl and
' holds the fields for a trace display: chart cursor, update and state-check timers, channel list,
' data access object, settings, captured bitmap, and zoom and sampling values. The three GUID
' constants feed the ComClass attribute, so the control is exposed to COM under fixed identities.
' The integer state kept in mState starts at STATE_INIT. The constructor only builds the designer
' layout, so the DTM reference, invoke id and events field start as Nothing.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Jigfdt
Imports Draviria.Inverter.Common
Imports Draviria.Inverter.Constants
Imports Draviria.Inverter.Trace.Setting

Namespace Trace.Forms

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    <ComVisible(True)> _
    <ComClass(MainForm.ClassId, MainForm.InterfaceId, MainForm.EventsId)> _
    Partial Public Class MainForm
        Inherits System.Windows.Forms.UserControl
        Implements Fdt100.IDtmActiveXControl

        'UserControl overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The Finally block makes sure the base Dispose runs even if disposing the component
            ' container throws.
            Try
                ' The container is disposed only on explicit disposal, when disposing is True; on
                ' the finalizer path, managed objects are left alone.
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents ComboBoxSelectedY As System.Windows.Forms.ComboBox
        Friend WithEvents FlowLayoutChSignalPanel As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents LabelSamplingCycleValue As System.Windows.Forms.Label
        Friend WithEvents LabelModeValue As System.Windows.Forms.Label
        Friend WithEvents TimerUpdate As System.Windows.Forms.Timer
        Friend WithEvents TriggerPointCursor As NationalInstruments.UI.XYCursor
        Friend WithEvents ButtonStart2nd As System.Windows.Forms.Button
        Friend WithEvents TimerCheckTraceState As System.Windows.Forms.Timer

        ''' <summary>
        ''' The state codes fall into groups: 0–1 for startup and idle, 15 for unusable, 16–17 for
        ''' trace processing, 32–33 for data reading and 48 for the trace state check; mState holds
        ''' one of these values.
        ''' </summary>
        Private Const STATE_INIT As Integer = 0
        Private Const STATE_IDLE As Integer = 1
        Private Const STATE_CANNOTT_USE As Integer = 15
        Private Const STATE_TRACEPROC_WAIT_TRIGGER As Integer = 16
        Private Const STATE_TRACEPROC_GETTNG_DATA As Integer = 17
        Private Const STATE_DATAREAD_WAIT_FIRST As Integer = 32
        Private Const STATE_DATAREAD_GETTING_DATA As Integer = 33
        Private Const STATE_TRACEPROC_CHECK_TRACESTATE As Integer = 48

#Region "ActiveX Registration"

        ''' <summary>
        ''' These strings are passed to the ComClass attribute above, so changing any of them
        ''' changes the COM identity that clients register against.
        ''' </summary>
        Public Const ClassId As String = "ACA4E248-922F-4f40-81CE-8AB546A02488"
        Public Const InterfaceId As String = "6D0CB701-220A-496c-B86E-C6819A4B9CDF"
        Public Const EventsId As String = "66385A7F-5F76-455d-9689-4D6CBDBD9A40"

#End Region

        ''' <summary>
        ''' BitBlt from gdi32 copies a rectangle of pixels from one device context to another, and
        ''' dwRop selects the raster operation.
        ''' </summary>
        <DllImport("gdi32.dll", EntryPoint:="BitBlt")> _
        Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer _
                                       , ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr _
                                       , ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
        End Function

        Private mIDtm As Fdt100.IDtm

        Private mInvokeId As String
        Private mDtmEvents As Fdt100.IDtmEvents

        ''' <summary>
        ''' mState is a UInt16 while the state constants are Integer, so each value is narrowed on
        ''' assignment; the largest, 48, fits.
        ''' </summary>
        Private mState As UInt16 = STATE_INIT

        Private mDataAccess As DataAccess
        Private mChannels As New List(Of Channel)


        Private mSetting As Data.Setting

        Private mCapture As Bitmap

        Private mMaxSampling As Double = 10000
        Private mXZoom As Double = 1
        Private mSamplingInterval As Double = 1
        Private mSelectedIndex As Integer = 0
        Private mIsVCursorDirty As Boolean = False
        Private mIsSetTriggerPoint As Boolean = False
        Private mTriggerPoint As Double = 0

        Private mPlotCountPerTrigger As Double = 0
        Private mIsEndOfTrace As Boolean = False

        Private mAnalogCount As Integer = 0
        Private mDigitalCount As Integer = 0

        ''' <summary>
        ''' mSamplingCount starts at 0 rather than at DEFAULT_SAMPLING_COUNT.
        ''' </summary>
        Private Const DEFAULT_SAMPLING_COUNT As Integer = 512
        Private mSamplingCount As Integer = 0

        ''' <summary>
        ''' These handlers are Shared, so a single delegate of each kind is shared by every MainForm
        ''' instance.
        ''' </summary>
        Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate
        Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate

        Public Sub New()
            InitializeComponent()
        End Sub

    End Class
End Namespace
