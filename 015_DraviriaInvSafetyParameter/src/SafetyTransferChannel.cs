/*
 * Sends fixed 64-byte safety command frames through an IInvSafetyTransaction and checks the
 * replies. Each FsCmd method builds a 25-byte payload, has MakeSafetyCommand add the payload's
 * bitwise complement and three CRC fields, exchanges the hex text through SafetyTransaction, and
 * has CheckSafetyResponse decode and verify the reply before reading the command ID at byte 1 and
 * the status from byte 3. An FsCmd method returns true only for the matching answer or a
 * ReplyToUncomplete reply, whose code goes to err. The class keeps no state besides the
 * transaction object.
 */
using System;
using System.Text;

namespace Draviria.InvSafetyParameter
{
    [System.Runtime.InteropServices.ComVisible(false)]
    public class SafetyTransferChannel
    {
        /// <summary>
        /// Count of parameter bytes per packet: the payload after the first of the 25 command
        /// bytes, the slice taken from a reading reply, the exact length a writing packet needs,
        /// and the upper limit for password bytes.
        /// </summary>
        public const int FieldSizeStatus1 = 24;
        
        /// <summary>
        /// 安全に関するコマンドＩＤ
        /// </summary>
        private enum SafetyCommandID : int
        {
            /// <summary>PCアクセス開始</summary>
            PcAccessStart = 0x61,
            /// <summary>パスワード送信</summary>
            SendingPassword = 0x62,
            /// <summary>安全対応マイコン欲求チェック</summary>
            RequiringSafetyOptionCheck = 0x63,
            /// <summary>読込開始要求</summary>
            RequiringToStartReading = 0x64,
            /// <summary>パケット送信</summary>
            SendingReadingPacket = 0x65,
            /// <summary>書込開始</summary>
            RequiringToStartWriting = 0x66,
            /// <summary>パケット送信</summary>
            SendingWritingPacket = 0x67,
            /// <summary>書込み結果要求</summary>
            RequiringWritingResult = 0x68,
            /// <summary>フラッシュへの書込み要求</summary>
            RequiringWritingDataToFlash = 0x69,
            /// <summary>新パスワード書込み要求</summary>            
            RequiringWritingNewPassword = 0x6A,
            /// <summary>フラッシュへの書込み要求</summary>            
            RequiringWritingNewPasswordToFlash = 0x6B,
            /// <summary>PCアクセス状態完了</summary>
            CompletingPcAccessMode = 0x6C,
            /// <summary>設定未完了</summary>
            ReplyToUncomplete = 0x15,
        }  

        /// <summary>転送用インターフェイス</summary>
        Draviria.InvSafetyTransaction.IInvSafetyTransaction m_InvSafetyTransaction = null;

        /// <summary>
        /// SafetyTransferChannelのコンストラクタ
        /// </summary>
        /// <param name="transIf">IInvSafetyTransaction</param>
        public SafetyTransferChannel( Draviria.InvSafetyTransaction.IInvSafetyTransaction transIf )
        {
            // A null object is stored as given; only the connect and disconnect wrappers test for
            // null, and every FsCmd method calls the object directly, so commands need a non-null
            // object.
            m_InvSafetyTransaction = transIf;
        }

        /// <summary>
        /// CH接続関数
        /// </summary>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsChannelConnect()
        {
            // Returns false without trying when no transaction object was given; otherwise it
            // passes on the result of ChannelConnect.
            bool sequenceEnd = false;

            // チャネル接続スルー
            if ( null != m_InvSafetyTransaction ) 
            {
                sequenceEnd = m_InvSafetyTransaction.ChannelConnect();
            }
            
            return sequenceEnd;
        }

        /// <summary>
        /// CH切断関数
        /// </summary>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsChannelDisconnect()
        {
            // Mirrors FsChannelConnect: false without a transaction object, otherwise the result
            // of ChannelDisconnect.
            bool sequenceEnd = false;

            // チャネル切断スルー
            if ( null != m_InvSafetyTransaction ) 
            {
                sequenceEnd = m_InvSafetyTransaction.ChannelDisconnect();
            }
            
            return sequenceEnd;

        }

        /// <summary>
        /// PCアクセス開始関数
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdPcAccessStart(out bool result, out byte err)
        {
            // Becomes true only for the matching answer or a ReplyToUncomplete reply; a transport
            // failure, a bad frame or a foreign command ID leaves it false.
            bool sequenceEnd = false;
            string strCmd;
            string strRcv = null;
            // Receives the 64 decoded reply bytes, written in place by CheckSafetyResponse.
            byte[] rcvData = new byte[64];
            // MakeSafetyCommand copies exactly 25 bytes from this array: a first byte that differs
            // for each command, followed by 24 bytes of 0xFF.
            byte[] cmdData1 =
            {
                0x01,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.PcAccessStart, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
            
            // strRcv receives the reply text by ref; when SafetyTransaction returns false, result
            // is false and the method returns false.
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                // The reply is logged before it is checked, so malformed replies also appear in
                // the debug log.
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    // A reply that is not exactly 128 hex characters, or that fails any of its
                    // three CRC checks, is handled like no reply at all.
                    result = false;
                    err = 0x00;
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        // A ReplyToUncomplete reply still ends the sequence and passes byte 3 out
                        // as err, e.g. reply bytes 1 and 3 of 0x15 and 0x02 give result false, err
                        // 0x02 and a return value of true.
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.PcAccessStart )
                    {
                        // A valid frame that answers another command counts as a failed receive:
                        // result false and return value false.
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        // PcAccessStart carries no status bytes, so a matching command ID alone
                        // counts as success.
                        result = true;
                        err = 0x00;
                        sequenceEnd = true;
                    }
                }
            }
            
            return sequenceEnd;
        }

        /// <summary>
        ///  パスワード送信要求関数
        /// </summary>
        /// <param name="password">パスワード</param>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="authRslt">パスワード認証の結果</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdSendingPassword(string password, out bool result, out byte err, out bool authRslt)
        { 
            // The out flag is set at the start so that it has a value on the early-return path as
            // well.
            bool sequenceEnd = false;
            authRslt = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x02,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };

            //パスワードが入力されている場合
            byte[] passworddata = Encoding.UTF8.GetBytes(password);
            // The copy length is the UTF-8 byte count. More than 24 bytes do not fit cmdData1, so
            // such a password is refused without sending. Bytes that are not overwritten stay 0xFF.
            if ( passworddata.Length > FieldSizeStatus1 )
            {
                // The password is refused here without sending, with result false and return value
                // false; e.g. eight 3-byte UTF-8 characters make 24 bytes and pass, nine make 27
                // and are refused, and a null password makes GetBytes throw ArgumentNullException.
                result = false;
                err = 0x00;
                return sequenceEnd;
            }
            // The UTF-8 bytes go to indexes 1 up to the byte count, e.g. a 6-byte password fills
            // indexes 1 to 6.
            Buffer.BlockCopy(passworddata, 0, cmdData1, 1, passworddata.Length );

            //ビット入れ替え
            const byte transStart = (byte)1;
            cmdData1[9] = transStart;
            byte transTemp;
            
            transTemp = cmdData1[transStart + 1];
            cmdData1[transStart + 1] = cmdData1[transStart + 2];
            cmdData1[transStart + 2] = transTemp;
           
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.SendingPassword, cmdData1);

            // 送受信
            Logger.Debug("strCmd = (masked)");

            // Only a placeholder is logged for the command because the hex frame contains the
            // password bytes; the reply text is still logged.
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.SendingPassword )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        //認証成功
                        if ( rcvData[3] == 0x00 && rcvData[4] == 0x00 )
                        {
                            // Status bytes 3 and 4 decide the outcome: 0x00 0x00 sets authRslt,
                            // 0xFF 0xFF is an answered refusal, and any other pair counts as a
                            // failed receive.
                            result = true;
                            err = 0x00;
                            authRslt = true;
                            sequenceEnd = true;
                        }
                        //認証失敗
                        else if ( rcvData[3] == 0xFF && rcvData[4] == 0xFF )
                        {
                            // result true only means the exchange worked; the refused password
                            // shows as authRslt staying false.
                            result = true;
                            err = 0x00;
                            sequenceEnd = true;
                        }
                        //不正なデータ（受信に失敗したという解釈）
                        else
                        {
                            // This pair passed every CRC check but matches neither status pattern,
                            // so the method returns false.
                            result = false;
                            err = 0x00;                        
                        }
                    }
                }
            } 
            
            return sequenceEnd;

        }

        /// <summary>
        ///  安全対応マイコン欲求チェック要求関数
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="typeCode">通信型式</param>
        /// <param name="revMcu1">安全間欠マイコンリビジョン</param>
        /// <param name="revMcu2">ASIóリビジョン</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdRequiringSafetyOptionCheck(out bool result, out byte err, out byte typeCode, out UInt16 revMcu1, out UInt16 revMcu2)
        {
            bool sequenceEnd = false;
            // The version outputs start at zero and keep that value on every path except full
            // success.
            typeCode = 0x00;
            revMcu1 = 0x0000;
            revMcu2 = 0x0000;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x03,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };

            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.RequiringSafetyOptionCheck, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.RequiringSafetyOptionCheck )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        byte[] cmdData2 = new byte[5];
                        // Reply bytes 3 to 7 are copied out and decoded as UTF-8 so they can be
                        // compared as text.
                        Buffer.BlockCopy(rcvData, 3, cmdData2, 0, 5);
                        string chkData = Encoding.UTF8.GetString(cmdData2);

                        // The five bytes must read exactly p1-FS; any other content, even in a
                        // valid frame, returns false.
                        if ( "p1-FS" != chkData )
                        {
                            result = false;
                            err = 0x00;
                        }
                        else
                        {
                            // typeCode is set to a fixed value that is not read from the reply,
                            // and each revision is a little-endian 16-bit number, bytes 8 and 9
                            // for revMcu1 and bytes 10 and 11 for revMcu2, e.g. 0x34 then 0x12
                            // give 0x1234.
                            result = true;
                            err = 0x00;
                            // 通信形式をパラメータ設定方式にする
                            typeCode = 0x30;
                            // マイコンリビジョンの計算
                            revMcu1 = (UInt16)((rcvData[9] << 8) + rcvData[8]);
                            revMcu2 = (UInt16)((rcvData[11] << 8) + rcvData[10]);
                            sequenceEnd = true;
                        }   
                    }
                }
            } 
            
            return sequenceEnd;
        }

        /// <summary>
        /// 読込開始要求関数
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdRequiringToStartReading(out bool result, out byte err)
        {
            // Same exchange as FsCmdPcAccessStart under its own command ID; it reports only
            // whether the device accepted the request, without status bytes.
            bool sequenceEnd = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x04,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.RequiringToStartReading, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
            
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.RequiringToStartReading )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        result = true;
                        err = 0x00;
                        sequenceEnd = true;
                    }
                }
            }
            
            return sequenceEnd;
        }

        /// <summary>
        /// パケット送信要求関数
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="blockStatus">ブロック番号とstatus10ビット目以降</param>
        /// <param name="blockParam">blockstatusで指定したパラメーター</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdSendingReadingPacket(out bool result, out byte err, byte blockStatus, out byte[] blockParam)
        {
            bool sequenceEnd = false;
            // blockParam is always a new 24-byte array of zeros, so on any failure the caller gets
            // zeros and never null.
            blockParam = new byte[FieldSizeStatus1];
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];

            // blockStatus must fit in four bits because it is shifted into the high half of the
            // first payload byte.
            if ( blockStatus >= 16 )
            {
                // A blockStatus of 16 or more returns false without anything being sent.
                result = false;
                err = 0x00;
            }
            else
            {
                byte[] cmdData1 =
                {
                    0x05,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                    0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                    0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                    0xff,
                };
                // Adds blockStatus times 16 to the first byte, e.g. blockStatus 3 turns 0x05 into
                // 0x35.
                cmdData1[0] = (byte)(cmdData1[0] + (byte)(blockStatus << 4));
                
                //送信文字列作成
                strCmd = MakeSafetyCommand((byte)SafetyCommandID.SendingReadingPacket, cmdData1);

                // 送受信
                Logger.Debug("strCmd = " + strCmd);
                
                if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
                {
                    result = false;
                    err = 0x00;
                }
                else
                {
                    Logger.Debug("strRcv = " + strRcv);
                    // 受信データ整形＆CRCチェック
                    if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                    {
                        result = false;
                        err = 0x00;
                    }
                    else
                    {
                        //未完了
                        if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                        {
                            result = false;
                            err = rcvData[3];
                            sequenceEnd = true;                                    
                        }
                        //コマンドIDミスマッチ（受信に失敗したという解釈）
                        else if ( rcvData[1] != (byte)SafetyCommandID.SendingReadingPacket )
                        {
                            result = false;
                            err = 0x00;
                        }
                        //正常
                        else
                        {
                            result = true;
                            err = 0x00;
                            // Copies reply bytes 3 to 26 into blockParam; the whole reply has
                            // already passed its CRC checks.
                            Buffer.BlockCopy(rcvData, 3, blockParam, 0, FieldSizeStatus1);
                            sequenceEnd = true;
                        }
                    }
                }
            }
            
            return sequenceEnd;
        }

        /// <summary>
        /// 書込開始要求
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdRequiringToStartWriting(out bool result, out byte err)
        {
            // Only the matching answer or an uncomplete reply ends the sequence; no status bytes
            // are examined.
            bool sequenceEnd = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x06,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.RequiringToStartWriting, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
            
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.RequiringToStartWriting )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        result = true;
                        err = 0x00;
                        sequenceEnd = true;
                    }
                }
            }
            
            return sequenceEnd;
        }

        /// <summary>
        /// パケット2送信要求
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="blockStatus">ブロック番号とstatus10ビット目以降</param>
        /// <param name="blockParam">blockstatusで指定したパラメーター</param>
        /// <param name="procRslt">処理の結果</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdSendingWritingPacket(out bool result, out byte err, byte blockStatus, byte[] blockParam, out bool procRslt)
        {
            // procRslt starts false so that every path assigns it, including the rejected-input
            // path that sends nothing.
            bool sequenceEnd = false;
            procRslt = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];

            // Rejects a blockStatus of 16 or more, a null blockParam, or a blockParam that is not
            // exactly 24 bytes, because the payload has room for exactly 24 parameter bytes.
            if ( blockStatus >= 16 || blockParam == null || blockParam.Length != FieldSizeStatus1 )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                // This payload starts as zeros and is fully overwritten: byte 0 holds 0x07 plus
                // blockStatus in the high nibble, e.g. 5 gives 0x57, and bytes 1 to 24 hold
                // blockParam.
                byte[] cmdData1 = new byte[25];
                cmdData1[0] = (byte)(0x07 + (byte)(blockStatus << 4));
                // Exactly 24 bytes are copied; the length check above guarantees the source is
                // that long.
                Buffer.BlockCopy(blockParam, 0, cmdData1, 1, FieldSizeStatus1);

                //送信文字列作成
                strCmd = MakeSafetyCommand((byte)SafetyCommandID.SendingWritingPacket, cmdData1);

                // 送受信
                Logger.Debug("strCmd = " + strCmd);
                
                if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
                {
                    result = false;
                    err = 0x00;
                }
                else
                {
                    Logger.Debug("strRcv = " + strRcv);
                    // 受信データ整形＆CRCチェック
                    if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                    {
                        result = false;
                        err = 0x00;
                    }
                    else
                    {
                        //未完了
                        if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                        {
                            result = false;
                            err = rcvData[3];
                            sequenceEnd = true;                                    
                        }
                        //コマンドIDミスマッチ（受信に失敗したという解釈）
                        else if ( rcvData[1] != (byte)SafetyCommandID.SendingWritingPacket )
                        {
                            result = false;
                            err = 0x00;
                        }
                        //正常
                        else
                        {
                            //処理成功
                            if ( rcvData[3] == 0x00 && rcvData[4] == 0x00 )
                            {
                                // procRslt tells success (0x00 0x00) apart from a failure the
                                // device reported (0xFF 0xFF), since result is true in both cases.
                                result = true;
                                err = 0x00;
                                procRslt = true;
                                sequenceEnd = true;
                            }
                            //処理失敗
                            else if ( rcvData[3] == 0xFF && rcvData[4] == 0xFF )
                            {
                                // The device answered with a failure, so the exchange ends with
                                // result true and procRslt false.
                                result = true;
                                err = 0x00;
                                sequenceEnd = true;
                            }
                            //不正なデータ（受信に失敗したという解釈）
                            else
                            {
                                // Any other status pair returns false, even though the reply
                                // passed every CRC check.
                                result = false;
                                err = 0x00;                        
                            }
                        }
                    }
                }
            }
            
            return sequenceEnd;        
        }
        
        /// <summary>
        /// 書込結果要求関数
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="procRslt">処理の結果</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdRequiringWritingResult(out bool result, out byte err, out bool procRslt)
        {
            // Status bytes 3 and 4 map to result and procRslt in the same way as in
            // FsCmdSendingWritingPacket.
            bool sequenceEnd = false;
            procRslt = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x08,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.RequiringWritingResult, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
            
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                    
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.RequiringWritingResult )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        //書込み成功
                        if ( rcvData[3] == 0x00 && rcvData[4] == 0x00 )
                        {
                            // Only 0x00 0x00 in bytes 3 and 4 sets procRslt.
                            result = true;
                            err = 0x00;
                            procRslt = true;
                            sequenceEnd = true;
                        }
                        //書込み失敗
                        else if ( rcvData[3] == 0xFF && rcvData[4] == 0xFF )
                        {
                            // 0xFF 0xFF still ends the sequence with result true, leaving procRslt
                            // false.
                            result = true;
                            err = 0x00;
                            sequenceEnd = true;
                        }
                        //不正なデータ（受信に失敗したという解釈）
                        else
                        {
                            result = false;
                            err = 0x00;                        
                        }
                    }
                }
            }
            
            return sequenceEnd;        
        }
        
        /// <summary>
        /// フラッシュへの書込要求関数
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="procRslt">処理の結果</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdRequiringWritingDataToFlash(out bool result, out byte err, out bool procRslt)
        {
            // Same status handling as FsCmdRequiringWritingResult, sent under the flash write
            // command ID.
            bool sequenceEnd = false;
            procRslt = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x09,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.RequiringWritingDataToFlash, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
            
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                    
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.RequiringWritingDataToFlash )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        //書込み成功
                        if ( rcvData[3] == 0x00 && rcvData[4] == 0x00 )
                        {
                            // A successful flash write is the only path that sets procRslt.
                            result = true;
                            err = 0x00;
                            procRslt = true;
                            sequenceEnd = true;
                        }
                        //書込み失敗
                        else if ( rcvData[3] == 0xFF && rcvData[4] == 0xFF )
                        {
                            // A reported failure ends the sequence with result true and procRslt
                            // false.
                            result = true;
                            err = 0x00;
                            sequenceEnd = true;
                        }
                        //不正なデータ（受信に失敗したという解釈）
                        else
                        {
                            result = false;
                            err = 0x00;                        
                        }
                    }
                }
            }
            
            return sequenceEnd;        
        }

        /// <summary>
        /// 新パスワード書込要求関数
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="password">新パスワード</param>
        /// <param name="procRslt">処理の結果</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdRequiringWritingNewPassword(out bool result, out byte err, string password, out bool procRslt)
        {
            // Encodes and sends a new password the same way FsCmdSendingPassword sends the login
            // password, with procRslt in place of authRslt.
            bool sequenceEnd = false;
            procRslt = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x0a,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            //パスワードが入力されている場合
            byte[] passworddata = Encoding.UTF8.GetBytes(password);
            // Same byte-count copy as the login password, with the same limit of 24 bytes.
            if ( passworddata.Length > FieldSizeStatus1 )
            {
                // An over-long password returns here without sending: result false, err 0x00,
                // return value false.
                result = false;
                err = 0x00;
                return sequenceEnd;
            }
            // The UTF-8 bytes are copied from index 1; a null password has already made GetBytes
            // throw ArgumentNullException.
            Buffer.BlockCopy(passworddata, 0, cmdData1, 1, passworddata.Length );

            //ビット入れ替え
            const byte transStart = (byte)1;
            cmdData1[9] = transStart;
            byte transTemp;
            
            transTemp = cmdData1[transStart + 1];
            cmdData1[transStart + 1] = cmdData1[transStart + 2];
            cmdData1[transStart + 2] = transTemp;
            
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.RequiringWritingNewPassword, cmdData1);

            // 送受信
            Logger.Debug("strCmd = (masked)");
            
            // As with the login password, only a placeholder is logged for the command, because
            // the frame holds the password bytes.
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                    
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.RequiringWritingNewPassword )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        //成功
                        if ( rcvData[3] == 0x00 && rcvData[4] == 0x00 )
                        {
                            // 0x00 0x00 means the new password was accepted, so procRslt is set.
                            result = true;
                            err = 0x00;
                            procRslt = true;
                            sequenceEnd = true;
                        }
                        //失敗
                        else if ( rcvData[3] == 0xFF && rcvData[4] == 0xFF )
                        {
                            // 0xFF 0xFF is a refusal the device reported: result true, procRslt
                            // false.
                            result = true;
                            err = 0x00;
                            sequenceEnd = true;
                        }
                        //不正なデータ（受信に失敗したという解釈）
                        else
                        {
                            result = false;
                            err = 0x00;                        
                        }
                    }
                }
            }
            
            return sequenceEnd;        
        }
       
        /// <summary>
        /// フラッシュへの書込要求関数(パスワード)
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <param name="procRslt">処理の結果</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdRequiringWritingNewPasswordToFlash(out bool result, out byte err, out bool procRslt)
        {
            // Same status handling as the data flash request, under its own command ID.
            bool sequenceEnd = false;
            procRslt = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x0b,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.RequiringWritingNewPasswordToFlash, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
            
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                    
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.RequiringWritingNewPasswordToFlash )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        //書込み成功
                        if ( rcvData[3] == 0x00 && rcvData[4] == 0x00 )
                        {
                            // Only 0x00 0x00 sets procRslt here.
                            result = true;
                            err = 0x00;
                            procRslt = true;
                            sequenceEnd = true;
                        }
                        //書込み失敗
                        else if ( rcvData[3] == 0xFF && rcvData[4] == 0xFF )
                        {
                            // A reported flash failure still ends the sequence with result true.
                            result = true;
                            err = 0x00;
                            sequenceEnd = true;
                        }
                        //不正なデータ（受信に失敗したという解釈）
                        else
                        {
                            result = false;
                            err = 0x00;                        
                        }
                    }
                }
            }
            
            return sequenceEnd;        
        }

        /// <summary>
        /// PCアクセス状態完了
        /// </summary>
        /// <param name="result">コマンドの結果</param>
        /// <param name="err">エラーコード</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        internal bool FsCmdCompletingPcAccessMode(out bool result, out byte err)
        {
            // This command carries no status bytes: a matching answer counts as success.
            bool sequenceEnd = false;
            string strCmd;
            string strRcv = null;
            byte[] rcvData = new byte[64];
            byte[] cmdData1 =
            {
                0x0c,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,0xff,0xff,0xff,0xff,0xff,0xff,0xff,
                0xff,
            };
            //送信文字列作成
            strCmd = MakeSafetyCommand((byte)SafetyCommandID.CompletingPcAccessMode, cmdData1);

            // 送受信
            Logger.Debug("strCmd = " + strCmd);
           
            if ( !m_InvSafetyTransaction.SafetyTransaction(strCmd, ref strRcv, 6000) )
            {
                result = false;
                err = 0x00;
            }
            else
            {
                Logger.Debug("strRcv = " + strRcv);
                // 受信データ整形＆CRCチェック
                if ( CheckSafetyResponse(strRcv, ref rcvData) == false )
                {
                    result = false;
                    err = 0x00;
                }
                else
                {
                    //未完了
                    if ( rcvData[1] == (byte)SafetyCommandID.ReplyToUncomplete )
                    {
                        // Even the closing command can end with an uncomplete reply, which passes
                        // its byte 3 out as err.
                        result = false;
                        err = rcvData[3];
                        sequenceEnd = true;                                    
                    }
                    //コマンドIDミスマッチ（受信に失敗したという解釈）
                    else if ( rcvData[1] != (byte)SafetyCommandID.CompletingPcAccessMode )
                    {
                        result = false;
                        err = 0x00;
                    }
                    //正常
                    else
                    {
                        result = true;
                        err = 0x00;
                        sequenceEnd = true;
                    }
                }
            }
            
            return sequenceEnd;
        }
        
        /// <summary>
        /// 送信データ作成関数
        /// </summary>
        /// <param name="Command">送信コマンドID</param>
        /// <param name="cmdData1">送信データ1フレーム最大24バイト</param>
        /// <returns>送信するデータ</returns>
        private string MakeSafetyCommand(byte Command, byte[] cmdData1)
        {
        	// Frame layout: byte 0 is a constant 0x03, byte 1 the command ID, bytes 2 to 26 the
        	// payload, 27 to 30 its CRC, 31 to 55 the payload's complement, 56 to 59 the
        	// complement's CRC, and 60 to 63 a CRC over bytes 0 to 59.
        	string strCmd;
        	// 0x40 is 64 bytes, the full frame size.
        	byte[] cmdData = new byte[0x40];
			byte[] CrcData;
			byte[] tmpData;
			byte[] dataArray = new byte[0x3c];
        	
			// フレーム長
			cmdData[0] = 0x03;
        	// データ部
			cmdData[1] = Command;
			// Exactly 25 bytes are copied, so cmdData1 must hold at least 25; a shorter array
			// makes BlockCopy throw ArgumentException.
			Buffer.BlockCopy(cmdData1, 0, cmdData, 2, 25);
			// The CRC covers the whole cmdData1 array, which matches the 25 copied bytes because
			// each caller in this class passes a 25-byte array.
			CrcData = GetCRC(cmdData1);	
            Buffer.BlockCopy(CrcData, 0, cmdData, 27, 4);

            // 反転データ作成・CRC計算
            tmpData = ReverseByteAllay(cmdData1);
            // Each payload byte is stored a second time with its bits inverted, e.g. 0x01 becomes
            // 0xFE and 0xFF becomes 0x00.
            Buffer.BlockCopy(tmpData, 0, cmdData, 31, 25 );
            CrcData = GetCRC(tmpData);	
            // The complement gets its own CRC, just as the plain payload does.
            Buffer.BlockCopy(CrcData, 0, cmdData, 56, 4);

            // 最終CRC計算
            Buffer.BlockCopy(cmdData, 0, dataArray, 0, 60);
			// dataArray is 0x3C, which is 60 bytes, so the final CRC covers every byte before its
			// own four.
			CrcData = GetCRC(dataArray);
            // The final CRC fills the last four bytes, which completes all 64.
            Buffer.BlockCopy(CrcData, 0, cmdData, 60, 4);
            
            // 文字列に変換
            strCmd = BitConverter.ToString(cmdData).Replace("-", "");

            // BitConverter gives uppercase hex pairs separated by dashes; with the dashes removed
            // the text is 128 characters, two per byte, the same length CheckSafetyResponse
            // requires of replies.
            return strCmd;
        }
        
        /// <summary>
        /// 受信データチェック関数
        /// </summary>
        /// <param name="strRcv">受信文字列</param>
        /// <param name="rcvData">受信文字列データ</param>
        /// <returns>成功時：true, 失敗時：false</returns>
        private bool CheckSafetyResponse(string strRcv, ref byte[] rcvData)
        {
            // Stays false unless the text is exactly 128 characters, every pair parses as hex and
            // all three CRC fields match.
            bool result = false;

            // Any exception, such as a null reply or a non-hex pair, is swallowed and gives false.
            try
            {
                // 受信データのチェック
                if ( strRcv.Length != 64 * 2 )
                {
                }
                else
                {
                    // データ変換
                    string  byteString;
                    // rcvData must hold at least 64 bytes; it is filled in place, and when a CRC
                    // check later fails its bytes stay overwritten, though the callers do not read
                    // them on that path.
                    for ( Int32 i = 0; i < 64; i++ )
                    {
                        byteString = strRcv.Substring(i * 2, 2);
                        // Each pair of characters is parsed as one base-16 byte, e.g. "6C" becomes
                        // 0x6C.
                        rcvData[i] = Convert.ToByte(byteString, 16);
                    }

                    // 全体データチェック
                    if ( CheckCRC(rcvData, 0, 60, 60) == false )
                    {
                    }
                    // 正データチェック
                    else if ( CheckCRC(rcvData, 2, 25, 27) == false )
                    {
                    }
                    // 反転データチェック
                    else if ( CheckCRC(rcvData, 31, 25, 56) == false )
                    {
                    }
                    else
                    {
                        // Reached only when every CRC field agrees with the layout
                        // MakeSafetyCommand writes: bytes 0 to 59 against 60 to 63, the payload 2
                        // to 26 against 27 to 30, and the complement 31 to 55 against 56 to 59.
                        result = true;
                    }
                }
            }
            catch
            {
            }

            // The caller reads the command ID and status from rcvData only when this is true.
            return result;
        }

        /// <summary>
        /// バイト配列反転関数
        /// </summary>
        /// <param name="allay">反転するデータ</param>
        /// <returns>各バイトをビット反転したデータ</returns>
        private byte[] ReverseByteAllay(byte[] allay)
        {
            // Returns a new array of the same length with every bit flipped; the input array is
            // left unchanged.
            byte[] reversed = new byte[allay.Length];
            for ( Int32 i = 0; i < allay.Length; i++ )
            {
                reversed[i] = (byte)~allay[i];
            }
            return reversed;
        }

        /// <summary>
        /// CRC取得関数
        /// </summary>
        /// <param name="allay">計算対象データ</param>
        /// <returns>CRC（4バイト）</returns>
        private byte[] GetCRC(byte[] allay)
        {
            // The 32-bit value from Utility.CaclCRC is split by BitConverter into four bytes in
            // the machine's byte order, least significant byte first on little-endian hardware.
            UInt32 crc = Utility.CaclCRC(allay);
            // Both frame building and checking use these same bytes, so the byte order is the same
            // on both paths.
            byte[] crcData = BitConverter.GetBytes(crc);
            return crcData;
        }

        /// <summary>
        /// CRCチェック関数
        /// </summary>
        /// <param name="allay">チェック対象データ</param>
        /// <param name="dataStart">データ開始位置</param>
        /// <param name="dataLength">データ長</param>
        /// <param name="crcStart">CRC開始位置</param>
        /// <returns>一致時：true, 不一致時：false</returns>
        private bool CheckCRC(byte[] allay, Int32 dataStart, Int32 dataLength, Int32 crcStart)
        {
            // Recomputes the CRC of the dataLength bytes that begin at dataStart and compares it
            // with the four bytes at crcStart; both ranges must lie inside allay, or BlockCopy
            // throws.
            bool result = true;
            byte[] data = new byte[dataLength];
            byte[] calcCrc;
            byte[] rcvCrc = new byte[4];

            Buffer.BlockCopy(allay, dataStart, data, 0, dataLength);
            calcCrc = GetCRC(data);
            Buffer.BlockCopy(allay, crcStart, rcvCrc, 0, 4);

            // The comparison is byte by byte and stops at the first difference.
            for ( Int32 i = 0; i < 4; i++ )
            {
                if ( calcCrc[i] != rcvCrc[i] )
                {
                    result = false;
                    break;
                }
            }

            return result;
        }
    }
}
