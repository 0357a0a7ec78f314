/*
 * Reads a program imported as comma-separated text and shows it in the editor, and also holds the
 * editor's combo box, focus, property-change, message, version-notice and dispose handlers.
 * LoadProgramSource turns the text into an ImportInfo in three stages: optional header lines, then
 * program rows, then data rows. A small state value decides which section each row belongs to. The
 * result goes to ChangeImportProgramString and then to ImportProgrammingCodeCheck. Any error flags
 * from that check let the user stop before DisplayImportProgrammingCode fills the editor.
 * CheckVersionAndDoNecessary compares a version string with a fixed threshold and shows or hides a
 * notice.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Syritia.UIFramework;
using Syritia.ObjectStore;
using Draviria.MotorProgrammingData;
using Draviria.IntegrationUI;
using Draviria.IntegrationViews;
using Draviria.IntegrationViews.Commands;
using Draviria.Integration;
using Draviria.Integration.Data;
using Draviria.Integration.Filters;
using Draviria.Integration.Setup;
using Draviria.Integration.Metadata;
using Draviria.MotorProgrammingCommon;
using Draviria.MotorProgrammingUI.Properties;
using Microsoft.VisualBasic.FileIO;

namespace Draviria.MotorProgrammingUI
{
    /// <summary>
    /// プログラム編集エディタです。
    /// </summary>
    public partial class ProgrammingEditor :
        UserControl,
        IToolboxCategoryProvider,
        IProgramEditorControl,
        IEditorControl,
        ITransactionProvider,
        IEditCommand,
        IEditCutCommand,
        IEditCopyCommand,
        IEditPasteCommand,
        IEditInsertCommand,
        IEditDeleteCommand,
        IEditFindCommand,
        IEditReplaceCommand,
        IFilePrintCommand,
        IProgramCommand,
        IProgramCompileCommand,
        IProgramDownloadCommand,
        IProgramUploadCommand,
        IProgramCompileDownloadCommand,
        IProgramPasswordSetCommand,
        IProgramSaveCommand,
        IProgramLoadCommand,
        IProgramClearCommand,
        IProgramRunCommand,
        IProgramContinueCommand,
        IProgramStopCommand,
        IProgramNewCommand,
        IProgramAddCommand,
        IProgramDelCommand,
        IProgramImportCommand,
        IProgramExportCommand,
        IJumpableUri
    {
        #region プログラムインポート処理
        /// <summary>
        /// ソースコードのプログラムを読み込みます。
        /// </summary>
        /// <param name="source">ソースコード文字列</param>
        /// <returns>結果</returns>
        private bool LoadProgramSource(string source)
        {
            // Holds everything parsed from the source: header values, the list of program tables
            // (impPrg) and the list of data tables (impData). Later steps convert, check and
            // display it.
            ImportInfo importInfo = null; //一時的に保管するためのImportInfo
            string caption = Strings.ProgramEditorCaption; //メッセージ枠のキャプション
            string[] strLine; //解析されたデータの格納場所
            double doubleBuf; //doubleの変換先
            string oldDataName; //直前に読み込んだデータ名
            // Section state for the row loop. 0 means no section has started yet, 1 means program
            // rows are being read, and 2 means data rows are being read. Once the state is 2 it is
            // never set back, so every later row is treated as data.
            short readFunction; //読み込みを行っているファンクションタイプ
            short oldLineNumber; //直前に読み込んだデータの行番号
            short lineNumber; //読み込んだデータの行番号

            //フィールド解析用変数
            TextFieldParser txtFieldPsr = null;
            // Set when a row matches no known layout while data rows are not yet being read.
            // Reading then stops at the next row accepted as a program row, not at once.
            bool exitflg;
            int i;
            ImportProgramTbl importProgramTbl = null;
            ImportProgramInfo importProgramInfo = null;
            ImportDataTbl importDataTbl = null;
            ImportDataInfo importDataInfo = null;

            try
            {
                importInfo = new ImportInfo();
                importProgramTbl = null;
                importDataTbl = null;
                importProgramInfo = null;
                importDataInfo = null;

                // The source string is encoded as UTF-8 into a memory stream, so the same CSV
                // parser can be used as for a file. Fields are split on commas in delimited mode.
                txtFieldPsr = new TextFieldParser(new MemoryStream(Encoding.UTF8.GetBytes(source)));
                exitflg = false;
                txtFieldPsr.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited; //CSVファイルとして読み込み
                txtFieldPsr.SetDelimiters(",");  //区切り文字に、カンマを設定

                //フォーマットにて有効になっているものだけインポートするので、読み込みの有無判定を行う。
                if (prgCommon.programmingTbl.ProgramSettingTbl.prgName.csvFlag == true)
                {
                    // Header lines are read in a fixed order, one line for each field whose
                    // csvFlag is set in the program settings. A field whose flag is off gets an
                    // empty string or zero and uses up no line. The import format must therefore
                    // match the current settings, or every later line is read into the wrong
                    // field.
                    importInfo.PrgName = parserReadLine(txtFieldPsr);
                    // The program name is limited to 16 bytes, as counted by LenB. A longer name
                    // is cut to its first 16 bytes with MidB, starting at position 1.
                    if (16 < this.prgCommon.LenB(importInfo.PrgName)) // プログラム名変更
                    {
                        importInfo.PrgName = this.prgCommon.MidB(importInfo.PrgName, 1, 16);
                    }
                }
                else
                {
                    importInfo.PrgName = "";
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.monitorNo.csvFlag == true)
                {
                    importInfo.PrgNum = parserReadLine(txtFieldPsr);
                }
                else
                {
                    importInfo.PrgNum = "";
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.sftName.csvFlag == true)
                {
                    importInfo.ToolName = parserReadLine(txtFieldPsr);
                }
                else
                {
                    importInfo.ToolName = "";
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.sftVersion.csvFlag == true)
                {
                    importInfo.ToolVer = parserReadLine(txtFieldPsr);
                }
                else
                {
                    importInfo.ToolVer = "";
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.startDate.csvFlag == true)
                {
                    importInfo.EdStartTime = parserReadLine(txtFieldPsr);
                }
                else
                {
                    importInfo.EdStartTime = "";
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.changeDate.csvFlag == true)
                {
                    importInfo.EdRenewTime = parserReadLine(txtFieldPsr);
                }
                else
                {
                    importInfo.EdRenewTime = "";
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.typeName.csvFlag == true)
                {
                    importInfo.DeviceType = parserReadLine(txtFieldPsr);
                }
                else
                {
                    importInfo.DeviceType = "";
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.prgSize.csvFlag == true)
                {
                    importInfo.prgSize = prgCommon.strToInt(parserReadLine(txtFieldPsr));
                }
                else
                {
                    importInfo.prgSize = 0;
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.prgLine.csvFlag == true)
                {
                    importInfo.PrgLine = prgCommon.strToShort(parserReadLine(txtFieldPsr));
                }
                else
                {
                    importInfo.PrgLine = 0;
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.dataSUM.csvFlag == true)
                {
                    // The checksum text gets the &H hexadecimal prefix before conversion. The
                    // converted short is then cast to UInt16, so values with the top bit set keep
                    // their bit pattern.
                    importInfo.DataSum = (UInt16)prgCommon.strToShort("&H" + parserReadLine(txtFieldPsr));
                }
                else
                {
                    importInfo.DataSum = 0;
                }
                if (prgCommon.programmingTbl.ProgramSettingTbl.prgSUM.csvFlag == true)
                {
                    importInfo.CodeSum = (UInt16)prgCommon.strToShort("&H" + parserReadLine(txtFieldPsr));
                }
                else
                {
                    importInfo.CodeSum = 0;
                }
                //保存日付、都合により無視する。
                //また、比較チェックに利用したいのであれば、使ってかまわない。
                if (prgCommon.programmingTbl.ProgramSettingTbl.saveDate.csvFlag == true)
                {
                    // The save-date line is still read when its flag is set, only so that the
                    // following lines stay in step. Its value is not kept.
                    parserReadLine(txtFieldPsr);
                }

                //コマンドコード一覧を読み込む
                oldDataName = "";
                readFunction = 0;
                oldLineNumber = 0;
                lineNumber = 0;

                // ReadFields is called until the end of the data. Each row is sorted by its field
                // count, its first field and the current section state.
                while (txtFieldPsr.EndOfData == false)
                {
                    strLine = txtFieldPsr.ReadFields(); //Lineを読み込み
                    if (strLine != null)
                    {
                        //行番号を更新
                        if ((2 < strLine.Length)
                            && (prgCommon.CheckCDbl(strLine[0], out doubleBuf) == true))
                        {
                            // Any row with more than two fields and a numeric first field moves
                            // the line-number pair forward. This includes rows of three to nine
                            // fields, not only program rows. The pair is used below to find out
                            // whether line numbers are still rising.
                            oldLineNumber = lineNumber;
                            lineNumber = prgCommon.strToShort(strLine[0]);
                        }

                        // A row of ten or more fields counts as a program row only while data rows
                        // have not started. It must also keep the line numbers rising, or be the
                        // very first numbered row, where both numbers are 0.
                        if ((readFunction != 2)
                            && (10 <= strLine.Length))
                        {
                            // Example: rows numbered 1, 2, 3 give the pairs (0,1), (1,2) and
                            // (2,3), and all are accepted. If a row numbered 1 follows 3, it gives
                            // (3,1) and is not accepted here. Such a row falls through to the data
                            // branch, unless a two-field separator row has first reset both
                            // numbers to 0.
                            if (((lineNumber == 0)
                                    && (oldLineNumber == 0))
                                || (oldLineNumber < lineNumber))
                            {
                                readFunction = 1; //プログラムファンクション読み込み状態

                                //次のループを行えるかチェック
                                if (exitflg == true)
                                {
                                    // This is where exitflg takes effect. The loop stops before
                                    // the program row that follows an unrecognized row.
                                    break;
                                }

                                //プログラムタブにて1の場合、次のプログラムが開始されている。
                                //その場合、新規のImportProgramTblを作成する
                                if (prgCommon.CheckCDbl(strLine[0], out doubleBuf) == true)
                                {
                                    if (doubleBuf == 1) //1行目の場合、(strLine[0] == "1")
                                    {
                                        // A line number of 1 starts a new program. A new table is
                                        // created and added to impPrg, and the following rows are
                                        // appended to it until the next row numbered 1.
                                        importProgramTbl = new ImportProgramTbl();
                                        importInfo.impPrg.Add(importProgramTbl);
                                    }
                                    // A program row that is not numbered 1 and comes before any
                                    // program table exists has nowhere to go, so reading stops
                                    // there.
                                    if (importProgramTbl == null)
                                    {
                                        break;
                                    }

                                    // Fields are copied into a new ImportProgramInfo up to the
                                    // length of its prg array. Extra fields are dropped, and slots
                                    // beyond a short row keep their initial values.
                                    importProgramInfo = new ImportProgramInfo();
                                    //各プログラムに対して、1行ごとにプログラム内容を追加する。
                                    for (i = 0; i < (importProgramInfo.prg.Length); i++)
                                    {
                                        if (strLine.Length <= i)
                                        {
                                            break;
                                        }

                                        importProgramInfo.prg[i] = strLine[i];
                                    }

                                    importProgramTbl.impPrgTbl.Add(importProgramInfo);
                                }
                                // Program rows skip the data and separator checks below, even when
                                // the first field is not numeric and nothing was stored.
                                continue;
                            }
                        }

                        // A row with four or more fields starts the data section and switches the
                        // state to 2 for good. From then on, every row comes here whatever its
                        // length.
                        if ((readFunction == 2)
                            || (4 <= strLine.Length))
                        {
                            readFunction = 2;

                            //ここからデータ部分
                            //名前($D10(10)等配列表記)が存在する場合、プログラム名で区切る必要がある?
                            string[] strDataNames = strLine[0].Split(new char[] { '(' });
                            // Data rows are grouped by the text before the first '('. For example,
                            // consecutive rows named A(1), A(2) and A(3) all go into one
                            // ImportDataTbl under the base name A.
                            if ((oldDataName != "")
                                && (oldDataName == strDataNames[0]))
                            {
                                //なにもしない。
                            }
                            else
                            {
                                // A data row whose first field has no '(' starts no table and is
                                // skipped. Since the state is already 2, it is still not checked
                                // as a separator row.
                                if (strDataNames.Length <= 1)
                                {
                                    //何もしない
                                    continue;
                                }

                                //処理をしたので、新しいインスタンスを作成する必要が出てきた。
                                importDataTbl = new ImportDataTbl();
                                // A new base name opens a new ImportDataTbl in impData. The name
                                // is remembered, so only rows directly following with the same
                                // base join this table.
                                importInfo.impData.Add(importDataTbl);
                                oldDataName = strDataNames[0];
                            }

                            //読み込んだ行を書き込むためにInfoが必要
                            if (importDataTbl == null)
                            {
                                // A data row that would join a table before any table was created
                                // stops the loop.
                                break;
                            }

                            //Info初期化
                            importDataInfo = new ImportDataInfo();

                            // The row is copied field by field into the data array, up to that
                            // array's length or the row's length, whichever is smaller.
                            for (i = 0; i < (importDataInfo.data.Length); i++)
                            {
                                if (strLine.Length <= i)
                                {
                                    break; //値がもしない場合処理を抜ける
                                }

                                importDataInfo.data[i] = strLine[i];
                            }

                            importDataTbl.impDataTbl.Add(importDataInfo);
                        }
                        //情報部終了位置
                        else if (strLine.Length == 2)
                        {
                            // A two-field row is a section marker, and only a numeric second field
                            // is acted on. Such a row is only reached while the state is 0, or
                            // while it is 1 and the row was not taken as data.
                            if (prgCommon.CheckCDbl(strLine[1], out doubleBuf) == true)
                            {
                                if (readFunction == 0)
                                {
                                    // The first numeric marker only opens the program section,
                                    // whatever its value.
                                    readFunction = 1;
                                }
                                else if ((readFunction == 1)
                                    && (doubleBuf == 4))
                                {
                                    // In the program section, a marker value of 4 switches to data
                                    // rows.
                                    readFunction = 2;
                                }
                                else if ((readFunction == 1)
                                    && (10 <= doubleBuf))
                                {
                                    // A marker value of 10 or more clears both line numbers, so
                                    // the next program row numbered 1 is accepted again, as (0,1),
                                    // and opens a new program table.
                                    lineNumber = 0;
                                    oldLineNumber = 0;
                                }
                            }
                        }
                        else
                        {
                            //ここで読みとめた場合、以降の行は無視するが、EndOfLIneまでは
                            //処理を回す必要がある。
                            exitflg = true;
                        }
                    }
                }
                //テキストフィールド終了
                txtFieldPsr.Close();
                txtFieldPsr = null;
            }
            catch (Exception)
            {
                if (txtFieldPsr != null)
                {
                    txtFieldPsr.Close();
                }
                // A parse or conversion error anywhere in the reading stage closes the parser, if
                // it is still open, and reports failure. Nothing has been shown in the editor at
                // this point.
                return false;
            }

            //取り込んだ内容に応じて、Srlist形式へと変換を行う処理。
            DialogResult result;
            // Conversion runs before the check, so ImportProgrammingCodeCheck looks at the
            // converted contents.
            ChangeImportProgramString(importInfo);
            //インポートデータのチェック
            int numOfErr = ImportProgrammingCodeCheck(importInfo);
            // The check result is a bit set: 0x01 is the program tab, 0x02 the data tab, 0x04 the
            // tab numbers, and 0x08 the user variable names. Each set bit asks its own Yes/No
            // question in that order, and the first No ends the import with false.
            if (numOfErr != 0)
            {
                // プログラム内の不正があるかどうかを判断する
                if ((numOfErr & 0x01) == 0x01)
                {
                    //「プログラム不正のため編集を続けますか」
                    //はい=編集を続ける、いいえ＝処理を終了する。
                    result = MessageBox.Show(
                        Messages.EMsg_ProgramTab_NG + Messages.ImportCheck, 
                        caption, MessageBoxButtons.YesNo
                        );
                    if (result != DialogResult.Yes)
                    {
                        return false;
                    }
                    //  配置可能プログラム数の超過がある場合、超過分をプログラム表から削除する
                    if(prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax < importInfo.impPrg.Count)
                    {
                        // Programs past the task limit are removed from the end until TaskMax
                        // remain. For example, with TaskMax 4 and 6 programs, indexes 5 and 4 are
                        // removed. This only happens when bit 0x01 is set and the user chose to
                        // continue.
                        for (i = importInfo.impPrg.Count - 1; 
                             prgCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax <= i; i--)
                        {
                            importInfo.impPrg.RemoveAt(i);
                        }
                    }
                }
                // データ表内の不正があるかどうかを判断する
                if ((numOfErr & 0x02) == 0x02)
                {
                    //「データ表に不正があるため編集を続けますか」
                    //はい=編集を続ける、いいえ＝処理を終了する。
                    result = MessageBox.Show(
                        Messages.EMsg_DataTab_NG + Messages.ImportCheck, 
                        caption, MessageBoxButtons.YesNo
                        );
                    if (result != DialogResult.Yes)
                    {
                        return false;
                    }
                }
                // タブ番号表内の不正があるかどうかを判断する
                if ((numOfErr & 0x04) == 0x04)
                {
                    //「タブデータに不正があるため編集を続けますか」
                    //はい=編集を続ける、いいえ＝処理を終了する。
                    result = MessageBox.Show(
                        Messages.EMsg_TabData_NG + Messages.ImportCheck,
                        caption, MessageBoxButtons.YesNo
                        );
                    if (result != DialogResult.Yes)
                    {
                        return false;
                    }
                }
                // ユーザー変数の名称が不正があるかを判断する
                if ((numOfErr & 0x08) == 0x08)
                {
                    //「ユーザ変数の名称が不正なため編集を続けますか」
                    //はい=編集を続ける、いいえ＝処理を終了する。
                    result = MessageBox.Show(
                        Messages.EMsg_Variable_NG + Messages.ImportCheck,
                        caption, MessageBoxButtons.YesNo
                        );
                    if (result != DialogResult.Yes)
                    {
                        return false;
                    }
                }
            }

            // Only after every check has passed, or has been accepted by the user, is the imported
            // content put into the editor. The label and subroutine names are then set again from
            // it.
            DisplayImportProgrammingCode(importInfo);
            this.prgCommon.setLabelName();
            this.prgCommon.setSubName();

            return true;
        }
        #endregion

        #region コンボボックスイベント

        /// <summary>
        /// エンターキーを押すと音が鳴る対策
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void comboBox1_KeyPress(object sender, KeyPressEventArgs e)
        {
            // エンターキーかどうかを判定する
            if (e.KeyChar == '\r')
            {
                // イベントをキャンセルする
                e.Handled = true;
                // Marking the Enter character as handled stops it from being passed on to the
                // combo box.
                return;
            }
        }

        /// <summary>
        /// エンターキーを押すと一番上のコンボボックスが出る対策
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void comboBox1_KeyDown(object sender, KeyEventArgs e)
        {
            short x;
            short y;

            // Enter leaves the combo box: focus goes back to the program grid, and the current
            // cell moves down one row in the same column.
            if (e.KeyCode == Keys.Enter)
            {
                programGridView.Select();

                x = (short)programGridView.CurrentCell.ColumnIndex;
                y = (short)programGridView.CurrentCell.RowIndex;
                // On the last row the current cell stays where it is, so the move never goes past
                // the last row index.
                if (y + 1 < programGridView.RowCount)
                {
                    programGridView.CurrentCell = programGridView[x, y + 1];
                }
            }
        }
        #endregion

        #region エディタ
        /// <summary>
        /// エディタ受領
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void ProgrammingEditor_Enter(object sender, EventArgs e)
        {
            // Focus on the editor makes its domain object the framework's selection. Nothing
            // happens when there is no object or no framework.
            if (mDomainObject == null)
            {
                return;
            }

            IUIFramework fe = UIFramework;
            if (fe != null)
            {
                fe.SelectedObject = mDomainObject;
            }
        }

        /// <summary>
        /// プロパティ変更時のハンドラです。
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private void ProgrammingEditor_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Without a device, the label and caption are left unchanged.
            if (mDevice == null)
            {
                return;
            }

            //デバイス名ラベル設定
            DeviceNameLbl.Text = mDevice.DisplayName;
            //エディタのタイトル
            StringBuilder captionSb = new StringBuilder();
            // The caption is built as the editor caption followed by the device's display name in
            // parentheses.
            captionSb.Append(Strings.ProgramEditorCaption);
            captionSb.Append("(");
            captionSb.Append(mDevice.DisplayName);
            captionSb.Append(")");
            mEditorFrame.Caption = captionSb.ToString();

        }
        #endregion

        #region 共通処理
        /// <summary>
        /// メッセージダイアログを表示します。
        /// </summary>
        /// <param name="message">メッセージ</param>
        /// <param name="caption">キャプション</param>
        /// <param name="icon">アイコン</param>
        private void ShowMessageDialog(string message, string caption, MessageBoxIcon icon)
        {
            // When called from another thread, the method calls itself again on the control's UI
            // thread through Invoke. It returns after that call, so the dialog is shown only once,
            // and only on the UI thread.
            if (this.InvokeRequired)
            {
                this.Invoke(new MethodInvoker(delegate()
                   {
                       ShowMessageDialog(message, caption, icon);
                   }));
                return;
            }

            // The message box is owned by this control and has a single OK button.
            MessageBox.Show(this, message, caption, MessageBoxButtons.OK, icon);
        }
        #endregion

        #region プログラムバージョン毎の処理

        /// <summary>
        /// プログラムバージョンを確認して、バージョン毎に必要な処理を実行します。
        /// </summary>
        private void CheckVersionAndDoNecessary( string progVersion)
        {
            // A null version changes nothing, and any notice already shown stays as it is.
            if( progVersion == null ) return;

            // Threshold that the program version is compared with. Versions below it are shown as
            // old.
            string defaultProgVersion = "2.3.11.1";
            // バージョンの区切り文字は'.'
            string[] nums = progVersion.Split('.');
            // 配列にすべて数値として格納する
            short[] values = { 0x0, 0x0, 0x0, 0x0 };

            // Up to four dot-separated parts are parsed into shorts. Missing parts stay 0, parts
            // beyond the fourth are ignored, and any part TryParse rejects becomes 0. For example,
            // "2.3.9" gives 2, 3, 9, 0.
            for (int j = 0; j < nums.Length && j < 4; j++ )
            {
                short hex;
                short.TryParse(nums[j], out hex);
                values[j] = hex;
            }

            // プログラムヴァージョンが0.0.0.0の場合はバージョン不明として
            // この時点で処理を終了しておく
            if (values[0] == 0 && values[1] == 0 && values[2] == 0 && values[3] == 0)
            {
                // An all-zero result, such as from an empty or fully unparseable string, returns
                // before the comparison, so the notice's visibility is not changed.
                return;
            }

            // プログラムヴァージョンの閾値設定
            string[] nums2 = ( defaultProgVersion).Split('.');
            // 配列にすべて数値として格納する
            short[] values2 = { 0x0, 0x0, 0x0, 0x0 };

            for (int j = 0; j < nums2.Length && j < 4; j++)
            {
                short hex;
                short.TryParse(nums2[j], out hex);
                values2[j] = hex;
            }

            //  プログラムバージョンの比較は各項目を左から順に行い、最初に差が現れた段階で大小を確定させる
            bool isLowVersion = false;
            for (int j = 0; j < values2.Length && j < values.Length; j++)
            {
                if (values[j] > values2[j])
                {
                    break;
                }
                else if (values[j] < values2[j])
                {
                    //  読み込んだプログラムはバージョンが古いと判定
                    isLowVersion = true;
                    break;
                }
            }
            if (isLowVersion)
            {
                //  バージョンが古いと判定した場合、その旨を表示する。
                pictureBoxNotify.Image = SystemIcons.Asterisk.ToBitmap();
                // The notice is an asterisk icon with a dark blue message label, and both are made
                // visible together.
                pictureBoxNotify.Visible = true;
                //一行毎の処理時間などのタイミング処理機能はバージョンによって挙動が異なるので
                //バージョンの違いをオペレータに通知する
                labelNotify.Text = Messages.NotificationVersion2_1_11;
                labelNotify.ForeColor = Color.DarkBlue;
                labelNotify.Visible = true;
            }
            else
            {
                //  バージョンが不明、または新しいと判定した場合、通知を非表示にする
                pictureBoxNotify.Visible = false;
                // A version equal to or above the threshold hides both the icon and the label.
                labelNotify.Visible = false;
            }
        }
        #endregion

        /// <summary>
        /// 使用されているリソースに後処理を実行します。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only on an explicit dispose, and only when it
            // exists. The base class is always called afterwards.
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }
    }
}
