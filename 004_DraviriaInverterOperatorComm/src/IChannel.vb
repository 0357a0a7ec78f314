Imports Jigfdt
Imports Jigfdt.fdt100
Imports Draviria.DeviceSchema

''' <summary>
''' チャネルコンポーネント定義
''' - IChannel
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Interface IChannel
  ''' <summary>
  ''' デバイスの pin80
  ''' </summary>
  ReadOnly Property LinkedDtmInfo() As System.Object
  ''' <summary>
  ''' Every member reports its outcome as a Boolean. Connect, Disconnect and Command also return
  ''' data through ByRef arguments, which reach the caller only when a variable, not an expression,
  ''' is passed.
  ''' </summary>
  Function Init() As Boolean
  Function Open() As Boolean
  ''' <summary>
  ''' チャネルのクローズ
  ''' </summary>
  Function Close() As Boolean
  ''' <summary>
  ''' コネクション：コンポーネント間の通信パス（クラス）
  ''' </summary>
  ''' <param name="connection">コンポーネント間の通信パス</param>
  Function Connect(ByVal connection As DeviceConnection, ByRef response As String) As Boolean
  ''' <param name="connection">コンポーネント間の通信パス</param>
  Function Disconnect(ByVal connection As DeviceConnection, ByRef response As String) As Boolean
  ''' <summary>
  ''' インバータへの通信
  ''' </summary>
  ''' <param name="hedData">参照アドレス</param>
  ''' <param name="txtData">ドキュメント</param>
  ''' <param name="ohedData">格納先参照アドレス</param>
  ''' <param name="otxtData">格納先ドキュメント</param>
  ''' <param name="errstatus">エラーステータス</param>
  Function Command(ByVal hedData() As Byte, ByVal txtData() As Byte, _
    ByRef ohedData() As Byte, ByRef otxtData() As Byte, ByRef errstatus As Short) As Boolean
End Interface
