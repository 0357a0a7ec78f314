Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

''' <summary>
''' These are ole32 and kernel32 calls for moving data between a global memory handle and an
''' IStream. The ole32 functions return HRESULTs as Integer, and nothing here throws, so callers
''' must check them. The pointer from GlobalLock is valid only until GlobalUnlock is called on the
''' same handle.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class UnsafeNativeMethods
  ''' <summary>
  ''' ActiveXオーナーから渡されたProgID文字列から、ActiveXコントロールのCLSIDを取得します。
  ''' </summary>
  ''' <param name="lpszProgID">ActiveXコントロールのProgID文字列を指定します。</param>
  ''' <param name="pclsid">取得できたCLSIDを値として返します。：Out/Guid</param>
  ''' <returns>戻り値は、S_OK 又は、REGDB_E_CLASSNOTREG の何れかの値となります。</returns>
  <DllImport("ole32.dll")> _
  Friend Shared Function CLSIDFromProgID( _
         <MarshalAs(UnmanagedType.LPWStr)> ByVal lpszProgID As String, _
         <Out()> ByRef pclsid As Guid) As Integer
  End Function

  ''' <summary>
  ''' メモリから、IStreamを生成します。
  ''' </summary>
  ''' <param name="hGlobal">新規IStream上にコピーされる現在のデータへのグローバルメモリ ハンドルを指定します。：IntPtr/IntPtr</param>
  ''' <param name="fDeleteOnRelease">IStream が解放された時に、hGlobal パラメータに指定されたグローバル メモリを開放する場合は、True 、解放しない場合は False を指定します。：ByVal/Boolean</param>
  ''' <param name="ppstm">作成された IStreamを値として返します。：Out/IStream</param>
  ''' <returns>戻り値は、S_OK 又は、STG_E_MEDIUMFULL の何れかの値となります。</returns>
  <DllImport("ole32.dll")> _
  Friend Shared Function CreateStreamOnHGlobal( _
      ByVal hGlobal As IntPtr, _
      ByVal fDeleteOnRelease As Boolean, _
      <Out()> ByRef ppstm As IStream) As Integer
  End Function

  ''' <summary>
  ''' IStreamから、グローバルメモリハンドルを取得します。
  ''' </summary>
  ''' <param name="pstm">グローバルメモリハンドルを取得する IStream を指定します。：ByVal/IStream</param>
  ''' <param name="phglobal">取得したグローバル メモリ ハンドルを値として返す場所を指定します。：Out/IntPtr</param>
  ''' <returns>戻り値は、S_OK 又は、E_INVALIDARG の何れかの値となります。</returns>
  <DllImport("ole32.dll")> _
  Friend Shared Function GetHGlobalFromStream( _
      ByVal pstm As IStream, _
      <Out()> ByRef phglobal As IntPtr) As Integer
  End Function

  ''' <summary>
  ''' 指定されたグローバル メモリ オブジェクトをロックします。
  ''' </summary>
  ''' <param name="handle">ロックするメモリ オブジェクトを指定します。：IntPtr/IntPtr</param>
  ''' <returns>成功した場合、戻り値は、メモリのブロックを指すポインタです。失敗した場合、戻り値は NULL です。</returns>
  <DllImport("kernel32.dll")> _
  Friend Shared Function GlobalLock( _
      ByVal handle As IntPtr) As IntPtr
  End Function

  ''' <summary>
  ''' handle パラメータに指定されたメモリ オブジェクトのロックを解除します。
  ''' </summary>
  ''' <param name="handle">ロックを解除するメモリ オブジェクトのハンドルを指定します。：IntPtr/IntPtr</param>
  ''' <returns>メモリ オブジェクトがまだロックされている場合は 0 以外、ロックが解除された場合は 0 となります。</returns>
  <DllImport("kernel32.dll")> _
  Friend Shared Function GlobalUnlock( _
      ByVal handle As IntPtr) As IntPtr
  End Function
End Class
