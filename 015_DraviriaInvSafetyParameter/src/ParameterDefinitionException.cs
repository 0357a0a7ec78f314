using System;
using System.Runtime.InteropServices;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// パラメータ定義ファイルの書式エラー
    /// </summary>
    [ComVisible(false)]
    public class ParameterDefinitionException : ApplicationException
    {
        public ParameterDefinitionException(string text)
            : base(text)
        {
        }

        public ParameterDefinitionException(string text, Exception ex)
            : base(text, ex)
        {
        }
    }
}
