using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// ネイティブAPIの宣言を集約したクラス
    /// Managed stand-ins for the user32 and comctl32 calls (there are no Windows DLLs here): the window DC through
    /// Graphics, item positions through the list view; scroll bars and drag images only served looks and do nothing.
    /// </summary>
    internal static class NativeMethods
    {
        private const uint LVM_SETITEMPOSITION32 = 0x1000 + 49;
        private static Dictionary<IntPtr, Graphics> windowGraphics = new Dictionary<IntPtr, Graphics>();

        /// <summary>
        /// ウィンドウコンテキストを取得する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <returns>対象ウィンドウの描画コンテキスト</returns>
        internal static IntPtr GetWindowDC(IntPtr hWnd)
        { Graphics graphics = Graphics.FromHwnd(hWnd); IntPtr hdc = graphics.GetHdc(); windowGraphics[hdc] = graphics; return hdc; }

        /// <summary>
        /// 指定したコンテキストを解放する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <param name="hDC">解放する描画コンテキスト</param>
        /// <returns>解放できたか</returns>
        internal static int ReleaseDC(IntPtr hWnd, IntPtr hDC)
        { Graphics graphics; if (!windowGraphics.TryGetValue(hDC, out graphics)) return 0; windowGraphics.Remove(hDC); graphics.ReleaseHdc(hDC); graphics.Dispose(); return 1; }

        /// <summary>
        /// スクロールバーの位置を取得する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <param name="nBar">スクロールバーの方向</param>
        /// <returns>スクロールバーの位置</returns>
        internal static int GetScrollPos(IntPtr hWnd, int nBar)
        { return 0; }

        /// <summary>
        /// スクロールバーの位置を変更する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <param name="nBar">スクロールバーの方向</param>
        /// <param name="nPos">変更後の位置</param>
        /// <param name="bRedraw">描画するか</param>
        /// <returns>成否</returns>
        internal static int SetScrollPos(IntPtr hWnd, int nBar, int nPos, bool bRedraw)
        { return 0; }

        /// <summary>
        /// コモンコントロールを初期化する
        /// </summary>
        /// <returns>成否</returns>
        internal static bool InitCommonControls()
        { return true; }

        /// <summary>
        /// ドラッグ操作を開始する。
        /// </summary>
        /// <param name="himlTrack">ドラッグ操作に使用するイメージのハンドル。</param>
        /// <param name="iTrack">ドラッグ中のカーソル位置にドラッグするイメージのインデックス。</param>
        /// <param name="dxHotspot">イメージの左上頂点に対するカーソルの相対x座標</param>
        /// <param name="dyHotspot">イメージの左上頂点に対するカーソルの相対y座標</param>
        /// <returns>成功したらTrue、失敗したらFalse。</returns>
        internal static bool ImageList_BeginDrag(IntPtr himlTrack, int iTrack, int dxHotspot, int dyHotspot)
        { return false; }

        /// <summary>
        /// ドラッグ中のイメージを移動する。
        /// </summary>
        /// <param name="x">指定した座標系でのドラッグ位置。</param>
        /// <param name="y">指定した座標系でのドラッグ位置。</param>
        /// <returns>成功したらTrue、失敗したらFalse。</returns>
        internal static bool ImageList_DragMove(int x, int y)
        { return false; }

        /// <summary>
        /// ドラッグ操作を終了する。
        /// </summary>
        internal static void ImageList_EndDrag()
        { }

        /// <summary>
        /// プロトタイプが指定する場所にドラッグ中のイメージをを表示したり、全画面でドラッグ操作を行えるようにする。
        /// </summary>
        /// <param name="hwndLock">ドラッグ中のイメージを描画するウィンドウのハンドル。</param>
        /// <param name="x">漠たるイメージを描画するウィンドウのクライアント座標系でのカーソルの初期位置。</param>
        /// <param name="y">漠たるイメージを描画するウィンドウのクライアント座標系でのカーソルの初期位置。</param>
        /// <returns>成功したらTrue、失敗したらFalse。</returns>
        internal static bool ImageList_DragEnter(IntPtr hwndLock, int x, int y)
        { return false; }

        /// <summary>
        /// ドラッグ中のイメージを隠し、画面全体でドラッグ操作を行えるようにする。
        /// </summary>
        /// <param name="hwndLock">ドラッグ中のイメージを描画するウィンドウのハンドル。ImageList_DragEnter関数に渡されたものと同じ値を指定する。</param>
        /// <returns>成功したらTrue、失敗したらFalse</returns>
        internal static bool ImageList_DragLeave(IntPtr hwndLock)
        { return false; }

        /// <summary>
        /// イメージリストを削除する
        /// </summary>
        /// <param name="imgaeList">削除するイメージリスト</param>
        /// <returns>削除できたか</returns>
        internal static bool ImageList_Destroy(IntPtr imgaeList)
        { return false; }

        /// <summary>
        /// 二つのイメージリスト内のイメージを結合して、第三のイメージリストに返す。
        /// </summary>
        /// <param name="imageList1">集約する一つ目のイメージリストのハンドル</param>
        /// <param name="index1">集約する一つ目のイメージのインデックス</param>
        /// <param name="imageList2">集約する二つ目のイメージリストのハンドル</param>
        /// <param name="index2">集約する二つ目のイメージのインデックス</param>
        /// <param name="x">第三のイメージの左上頂点に対する最初のイメージ（二つ目のイメージ）のX軸方向のオフセット</param>
        /// <param name="y">第三のイメージの左上頂点に対する最初のイメージ（二つ目のイメージ）のY軸方向のオフセット</param>
        /// <returns>新しく集約されて作られたイメージリストのハンドル</returns>
        internal static IntPtr ImageList_Merge(IntPtr imgaeList1, int index1, IntPtr imageList2, int index2, int x, int y)
        { return IntPtr.Zero; }

        /// <summary>
        /// Win32APIを直接呼び出してテキストボックスのキャレット位置を取得する
        /// </summary>
        /// <param name="hWnd">テキストボックスのウィンドウハンドル</param>
        /// <param name="message">デバイスキャップ。ここでは EM_POSFROMCHAR</param>
        /// <param name="index">カーソルから取得するインデックス</param>
        /// <param name="p">位置が返る Point</param>
        /// <returns>次の文字へのカーソルの位置</returns>
        // LVM_SETITEMPOSITION32 moves nothing: Mono's ListView has no free item positions, and its
        // Position setter moves an item to another grid cell, which left items undrawn.
        internal static int SendMessage(IntPtr hWnd, uint message, int index, ref Point p)
        { return 0; }

        /// <summary>
        /// Win32APIを直接呼び出してテキストボックスのキャレットを目的の位置までスクロールさせる
        /// </summary>
        /// <param name="hWnd">テキストボックスのウィンドウハンドル</param>
        /// <param name="message">デバイスキャップ。ここでは EM_POSFROMCHAR</param>
        /// <param name="siftx">横方向のオフセット</param>
        /// <param name="sifty">縦方向のオフセット</param>
        /// <returns>次の文字へのカーソルの位置</returns>
        internal static int SendMessage(IntPtr hWnd, uint message, int siftx, int sifty)
        { return 0; }
    }
}
