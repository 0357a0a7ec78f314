using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// 通信結果。ErrorMessageId stays Unspecified while every step went well; a failed step sets
    /// the message to show.
    /// </summary>
    [ComVisible(false)]
    public class CommunicationResult
    {
        private bool _IsTimeout;
        public bool IsTimeout
        {
            get { return _IsTimeout; }
        }

        private bool _Success = true;
        public bool Success
        {
            get { return _Success; }
        }

        private byte _ErrorCode;
        public byte ErrorCode
        {
            get { return _ErrorCode; }
        }

        private TextId _ErrorMessageId = TextId.Unspecified;
        public TextId ErrorMessageId
        {
            get { return _ErrorMessageId; }
            set { _ErrorMessageId = value; }
        }

        private Dictionary<string, object> _Parameters = new Dictionary<string, object>();
        /// <summary>Values a step reported (revisions, authentication and processing results).</summary>
        public Dictionary<string, object> Parameters
        {
            get { return _Parameters; }
        }

        /// <param name="isTimeout">no usable reply came</param>
        /// <param name="success">the drive answered the command normally</param>
        /// <param name="errorCode">the drive's error code of an uncomplete reply</param>
        public void SetResult(bool isTimeout, bool success, byte errorCode)
        {
            _IsTimeout = isTimeout;
            _Success = success;
            _ErrorCode = errorCode;
        }

        public void AddParameter(string name, object value)
        {
            _Parameters[name] = value;
        }
    }
}
