' Holds per-device inverter information. The constructor binds the object to its FDT interface and
' sets empty parameter address ranges. SetPath and SetUpPath record the inverter type list and
' pointer file names. The FDT interface can be swapped later through the write-only property, and
' Parameters exposes the parameter name-to-index map to the assembly.
Option Explicit On 
Imports Draviria.DeviceSchema
Imports System.Collections.Generic

<Serializable()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class INVInfoClass
    Private Const IsfDelimiter As Char = ","c

    ' debug用 パラメータ
    Public Shared INV_DEBUG_PARAMETER As String = "C091"
    Public Shared INV_DEBUG_PARAMETER_SJP1 As String = "UC-01"
    ''' <summary>デバイスシンボル名</summary>
    Friend Property DeviceName() As String
        Get
            Return mDeviceName
        End Get
        Set(ByVal value As String)
            mDeviceName = value
        End Set
    End Property

    'インバータ情報構造体の定義
    Public INVInfo As INVInfoTbl

    'プライベート変数
    Private fpath As String
    Private upfpath As String
#Region "デバイス情報をfdtに伝えるためのDictionary"
    ''' <summary>
    ''' These four maps and the device name are marked NonSerialized, so serializing the object does
    ''' not carry them.
    ''' </summary>
    <NonSerialized()> Private mInvTypeNameOnPxV As IDictionary(Of Integer, String)
    <NonSerialized()> Private mPowerNameOnValue As IDictionary(Of Integer, String)
    <NonSerialized()> Private mInvTypeNameOnConv As IDictionary(Of Integer, String)
    <NonSerialized()> Private mParameterIndex As IDictionary(Of String, Integer)
#End Region


    ''' <summary>
    ''' A formatter that honours NonSerialized does not run field initializers, so after
    ''' deserialization this field is Nothing rather than String.Empty, and DeviceName returns
    ''' Nothing until it is set.
    ''' </summary>
    <NonSerialized()> Private mDeviceName As String = String.Empty

    '定数サイズ定義
    Private D_InvTypeListSize As Integer = 128
    Private D_PrmInfoSize As Integer = 1024
    Private D_ValueStringSize As Integer = 32
    Private D_RelationSize As Integer = 32
    Private D_ConditionSize As Integer = 16
    Private D_PermissionValueSize As Integer = 4
    Private D_LockSize As Integer = 10


    Private relations As IDictionary(Of String, RelationalProperty)
    Private tracePath As Stack(Of RelationalProperty)
    Private topPriorityLevel As Integer


    Public Sub New(ByVal parent As FdtInterfaceImpl)
        MyBase.New()
        mFdtInterfaceImpl = parent
        ' Setting each minimum to 1 and each maximum to 0 makes every min-to-max loop run zero
        ' times, so no parameters are read until real bounds are assigned.
        INVInfo.ParamAddrMin1 = 1             'パラメータアドレスの最初の初期化
        INVInfo.ParamAddrMax1 = 0             'ex) parammin1=1, parammax1=0 の場合，
        INVInfo.ParamAddrMin2 = 1             '   1(muitp_pmin)から0(multi_pmax)まで読み込み処理を行わない
        INVInfo.ParamAddrMax2 = 0
        INVInfo.ResetAddress = 0              'リセットコマンドのアドレス初期化
    End Sub

    ''' <summary>
    ''' インバータ情報クラスへのインバータタイプリストファイル名を渡す
    ''' </summary>
    ''' <param name="path">インバータタイプリストファイル名</param>
    ''' <remarks></remarks>
    Public Sub SetPath(ByVal path As String)
        fpath = path
    End Sub


    ''' <summary>
    ''' インバータ情報クラスへのポインターファイル名を渡す
    ''' </summary>
    ''' <param name="path">ポインターファイル名</param>
    ''' <remarks></remarks>
    Public Sub SetUpPath(ByVal path As String)
        upfpath = path
    End Sub

    ''' <summary>
    ''' FDT Interface
    ''' </summary>
    ''' <value>A FDT InterfaceImpl object</value>
    ''' <remarks></remarks>
    Public WriteOnly Property FdtInterface As FdtInterfaceImpl
        Set(ByVal value As FdtInterfaceImpl)
            ' Replaces the interface given to the constructor. Being write-only, outside code
            ' cannot read it back.
            mFdtInterfaceImpl = value
        End Set
    End Property

#Region "Properties used to exchange parameter list for devices"

    ''' <summary>
    ''' Returns the dictionary instance itself, so any caller in the assembly sees and can change
    ''' the live map.
    ''' </summary>
    Friend ReadOnly Property Parameters() As IDictionary(Of String, Integer)
        Get
            Return mParameterIndex
        End Get
    End Property

#End Region

End Class
