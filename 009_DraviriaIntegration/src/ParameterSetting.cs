/*
 * Structs that pair a parameter with a pending value, unit or comment, each reporting whether it
 * differs from the parameter's current state.
 */
namespace Draviria.Integration
{
    /// <summary>
    /// パラメータ設定値構造体
    /// </summary>
    public struct ParameterSettingValue
    {
        public IParameter Parameter;
        public string Value;

        public bool IsModified
        {
            // A plain string comparison; on a default struct, Parameter is null and reading this
            // throws.
            get { return Parameter.ValueString != Value; }
        }
    }

    /// <summary>
    /// 拡張パラメータ設定値構造体
    /// </summary>
    public struct ParameterSettingValueEx
    {
        public IParameter Parameter;
        public string Value;
        public string Unit;

        public bool IsModified
        {
            // Unit plays no part here; only the value string is compared.
            get { return Parameter.ValueString != Value; }
        }
    }

    /// <summary>
    /// パラメータコメント構造体
    /// </summary>
    public struct ParameterComment
    {
        public IParameter Parameter;
        public string Value;

        public bool IsModified
        {
            // Checks the comment, not the value.
            get { return Parameter.Comment != Value; }
        }
    }
}
