Option Strict On
Option Explicit On
Option Compare Binary

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Jigfdt.Fdt100
Imports Draviria.DtmCustomInterface
Imports Draviria.DeviceSchema

Partial Public Class FdtInterfaceImpl

#Region "DoubleRegist"
    ''' <summary>
    ''' It is a flag which defends it with the multiple starts of Inverter. 
    ''' </summary>
    ''' <remarks></remarks>
    Private mProtocolIdFixed As Boolean = False
#End Region

#Region "Attribute and Property"

    ''' <summary>
    ''' StartForm adds entries, and each entry is removed when its form's message loop exits.
    ''' </summary>


    Friend Structure ParamInfoTbl
        Dim name As String
    End Structure

    Friend mInvClass As String = ""

    ''' <summary>
    ''' INV情報の保持変数　編集、計算用　ReadInvInfoを使用すること！
    ''' </summary>
    ''' <remarks></remarks>

    '* DTM INVTypeユーティリティ実装時_INVリセット送信処理移植

    ''' <summary>
    ''' Invert機種変更が現機種と同じ場合エラーメッセージ
    ''' </summary>
    ''' <remarks></remarks>
    Private mInvModeChangeSetSameMessage As String = Nothing

    ''' <summary>
    ''' StatusInfo
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Friend Structure StatusInfo
        Dim alarmStatus As Boolean               '最新のアラームステータス 
        ''' <summary>
        ''' d001 backs FrequencyMonitorValue and SFTData backs SoftLock. The Int64 fields match the
        ''' Long properties exactly.
        ''' </summary>
        Dim d001 As Double                       '周波数モニタ値（出力周波数設定値）o1
        Dim runStatus As Int64                   '運転中ステータス 
        Dim inputStatus As Int64                 '入力端子ステータス 
        Dim outputStatus As Int64                '出力端子ステータス 
        Dim SFTData As Int64                     '軟体
        Dim tripPoint As Int64                   'トリップ位置
    End Structure

#End Region

#Region "Connection Variables"

    ''' <summary>
    ''' "INV" is used as the file prefix unless it is changed.
    ''' </summary>
    ''' <summary>
    ''' Stays empty until a protocol is fixed.
    ''' </summary>

#End Region

#Region "Making list of node"
    ''' <summary>
    ''' Connection List
    ''' </summary>
    ''' <remarks></remarks>



    ''' <summary>
    ''' Online Channel List
    ''' </summary>
    ''' <remarks></remarks>

#End Region

#Region "Parameter Manager"
    Private mParameter As DtmParameter
    Private mOnlineParameter As DtmOnlineParameter

    Private mFunction As DtmFunction

    Friend mProgramStatus As String

    'DTMインスタンス取得・解放時に使用します。(DtmOnline)
    Friend CheckCommandFlag As Boolean = False
    Friend CheckDelayFlag As Boolean = False

#End Region

#Region "Resource"

    '****************************************************************************************************************
    '* DTM INVTypeユーティリティ実装時_Initialize Phase 機種変更対応
    '**************************************************************************************************************** START

    '****************************************************************************************************************
    '* DTM INVTypeユーティリティ実装時_Initialize Phase 機種変更対応
    '**************************************************************************************************************** End

#End Region

#Region "INV Status Hold Dim"
    ''' <summary>
    ''' PC Coulture(Current Th) Hex -> String When using it. 
    ''' </summary>
    ''' <remarks></remarks>
    Friend mTmpINVSFTVerStr As String

    ''' <summary>
    ''' INV Language Version
    ''' </summary>
    ''' <remarks></remarks>
    Friend mTmpINVLang As Byte

    ''' <summary>
    ''' INV Status
    ''' </summary>
    ''' <remarks></remarks>
    Friend mTmpIDInfo As UInt32         'Add Ver.1.2.0.2
    

#End Region

#Region "Protected Connection"
    ''' <summary>
    ''' 1: It is the structure which holds the information of the device connected to now. 
    ''' </summary>
    ''' <remarks></remarks>
    Friend Structure ProtectedConnectionInfo
        Dim targetProtocol As String        '1: Equipment connection protocol which it connects to. 
        Dim connected As Boolean            '2: The connection state of the equipment which it connects to. 
        Dim connectlist As String           '3: Channel ID which opened dialogue. 
    End Structure

#End Region


    ''' <summary>
    ''' Cancel Request
    ''' </summary>
    ''' <remarks></remarks>
    Friend mCancelRequest As Boolean = False

    ''' <summary>
    ''' Field initializers run before the constructor body, so UserTemplate receives this instance
    ''' while mThreadManager, Culture and the language fields are still unset.
    ''' </summary>
    Private mUserTemplate As UserTemplate = New UserTemplate(Me)

End Class
