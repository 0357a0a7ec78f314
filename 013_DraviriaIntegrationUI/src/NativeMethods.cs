using System;
using System.Runtime.InteropServices;
using System.Drawing;

namespace Draviria.IntegrationUI
{
    /// <summary>
    /// ネイティブAPIの宣言を集約したクラス
    /// </summary>
    internal static class NativeMethods
    {
        /// <summary>
        /// ウィンドウコンテキストを取得する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <returns>対象ウィンドウの描画コンテキスト</returns>
        [DllImport("user32.dll")]
        internal extern static IntPtr GetWindowDC(IntPtr hWnd);

        /// <summary>
        /// 指定したコンテキストを解放する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <param name="hDC">解放する描画コンテキスト</param>
        /// <returns>解放できたか</returns>
        [DllImport("user32.dll")]
        internal extern static int ReleaseDC(IntPtr hWnd, IntPtr hDC);

        /// <summary>
        /// スクロールバーの位置を取得する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <param name="nBar">スクロールバーの方向</param>
        /// <returns>スクロールバーの位置</returns>
        [DllImport("user32.dll")]
        internal extern static int GetScrollPos(IntPtr hWnd, int nBar);

        /// <summary>
        /// スクロールバーの位置を変更する
        /// </summary>
        /// <param name="hWnd">対象ウィンドウのハンドル</param>
        /// <param name="nBar">スクロールバーの方向</param>
        /// <param name="nPos">変更後の位置</param>
        /// <param name="bRedraw">描画するか</param>
        /// <returns>成否</returns>
        [DllImport("user32.dll")]
        internal extern static int SetScrollPos(IntPtr hWnd, int nBar, int nPos, bool bRedraw);

        /// <summary>
        /// コモンコントロールを初期化する
        /// </summary>
        /// <returns>成否</returns>
        [DllImport("comctl32.dll")]
        internal extern static bool InitCommonControls();

        /// <summary>
        /// ドラッグ操作を開始する。
        /// </summary>
        /// <param name="himlTrack">ドラッグ操作に使用するイメージのハンドル。</param>
        /// <param name="iTrack">ドラッグ中のカーソル位置にドラッグするイメージのインデックス。</param>
        /// <param name="dxHotspot">イメージの左上頂点に対するカーソルの相対x座標</param>
        /// <param name="dyHotspot">イメージの左上頂点に対するカーソルの相対y座標</param>
        /// <returns>成功したらTrue、失敗したらFalse。</returns>
        [DllImport("comctl32.dll", CharSet = CharSet.Auto)]
        internal extern static bool ImageList_BeginDrag(IntPtr himlTrack, int iTrack, int dxHotspot, int dyHotspot);

        /// <summary>
        /// ドラッグ中のイメージを移動する。
        /// </summary>
        /// <param name="x">指定した座標系でのドラッグ位置。</param>
        /// <param name="y">指定した座標系でのドラッグ位置。</param>
        /// <returns>成功したらTrue、失敗したらFalse。</returns>
        [DllImport("comctl32.dll", CharSet = CharSet.Auto)]
        internal extern static bool ImageList_DragMove(int x, int y);

        /// <summary>
        /// ドラッグ操作を終了する。
        /// </summary>
        [DllImport("comctl32.dll", CharSet = CharSet.Auto)]
        internal extern static void ImageList_EndDrag();

        /// <summary>
        /// プロトタイプが指定する場所にドラッグ中のイメージをを表示したり、全画面でドラッグ操作を行えるようにする。
        /// </summary>
        /// <param name="hwndLock">ドラッグ中のイメージを描画するウィンドウのハンドル。</param>
        /// <param name="x">漠たるイメージを描画するウィンドウのクライアント座標系でのカーソルの初期位置。</param>
        /// <param name="y">漠たるイメージを描画するウィンドウのクライアント座標系でのカーソルの初期位置。</param>
        /// <returns>成功したらTrue、失敗したらFalse。</returns>
        [DllImport("comctl32.dll", CharSet = CharSet.Auto)]
        internal extern static bool ImageList_DragEnter(IntPtr hwndLock, int x, int y);

        /// <summary>
        /// ドラッグ中のイメージを隠し、画面全体でドラッグ操作を行えるようにする。
        /// </summary>
        /// <param name="hwndLock">ドラッグ中のイメージを描画するウィンドウのハンドル。ImageList_DragEnter関数に渡されたものと同じ値を指定する。</param>
        /// <returns>成功したらTrue、失敗したらFalse</returns>
        [DllImport("comctl32.dll", CharSet = CharSet.Auto)]
        internal extern static bool ImageList_DragLeave(IntPtr hwndLock);

        /// <summary>
        /// イメージリストを削除する
        /// </summary>
        /// <param name="imgaeList">削除するイメージリスト</param>
        /// <returns>削除できたか</returns>
        [DllImport("comctl32.dll")]
        internal extern static bool ImageList_Destroy(IntPtr imgaeList);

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
        [DllImport("comctl32.dll")]
        internal extern static IntPtr ImageList_Merge(IntPtr imgaeList1, int index1, IntPtr imageList2, int index2, int x, int y);

        /// <summary>
        /// Win32APIを直接呼び出してテキストボックスのキャレット位置を取得する
        /// </summary>
        /// <param name="hWnd">テキストボックスのウィンドウハンドル</param>
        /// <param name="message">デバイスキャップ。ここでは EM_POSFROMCHAR</param>
        /// <param name="index">カーソルから取得するインデックス</param>
        /// <param name="p">位置が返る Point</param>
        /// <returns>次の文字へのカーソルの位置</returns>
        [DllImport("User32.dll")]
        internal extern static int SendMessage(IntPtr hWnd, uint message, int index, ref Point p);

        /// <summary>
        /// Win32APIを直接呼び出してテキストボックスのキャレットを目的の位置までスクロールさせる
        /// </summary>
        /// <param name="hWnd">テキストボックスのウィンドウハンドル</param>
        /// <param name="message">デバイスキャップ。ここでは EM_POSFROMCHAR</param>
        /// <param name="siftx">横方向のオフセット</param>
        /// <param name="sifty">縦方向のオフセット</param>
        /// <returns>次の文字へのカーソルの位置</returns>
        [DllImport("User32.dll")]
        internal extern static int SendMessage(IntPtr hWnd, uint message, int siftx, int sifty);
    }
}
