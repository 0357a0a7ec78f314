/*
 * Writes trace events through one static TraceSource with a fixed source name that is enabled for
 * all levels. Each public method adds a suffix found by walking the call stack: information events
 * get the caller's type name, and error events get the caller's type and method name. Both helpers
 * read frame 2, because frame 0 is the helper and frame 1 is the public trace method. They must
 * therefore be called directly from those methods to name the right caller.
 */
using System;

namespace Draviria.MotorProgrammingUI
{
    ///<summary>
    /// トレースログ出力機能
    /// </summary>
    ///<remarks>
    /// 【補足】アセンブリの名称を依存させている部分(TraceSourceのインスタンスで指定している)があるため、異なるアセンブリに移動する場合は気を付けて下さい。
    /// </remarks>
    internal static class Tracing
    {
        /// <summary>
        /// Informationレベルのトレースログを出力する。
        /// </summary>
        /// <param name="id">Trace ID</param>
        /// <param name="message">Trace情報</param>
        public static void TraceEventInformation(int id, string message)
        {
            String infomation = GetObjectDescription();
            mTraceSource.TraceEvent(System.Diagnostics.TraceEventType.Information, id, message + infomation);
        }

        /// <summary>
        /// Errorレベルのトレースログを出力する。
        /// </summary>
        /// <param name="id">Trace ID</param>
        /// <param name="message">Trace情報</param>
        public static void TraceEventError(int id, String message)
        {
            String infomation = GetMethodDescription();
            mTraceSource.TraceEvent(System.Diagnostics.TraceEventType.Error, id, message + infomation);
        }

        /// <summary>
        ///  トレースしているオブジェクト名を返却する。
        /// </summary>
        /// <returns>トレースしているオブジェクト名</returns>
        private static string GetObjectDescription()
        {
            System.Diagnostics.StackTrace st = new System.Diagnostics.StackTrace();
            string description = string.Empty;
            // With two frames or fewer there is no frame beyond the public trace method, so the
            // suffix stays " (on )".
            int lastNo = st.FrameCount;
            // 1　は、最後ずー自分自身なので次を使用する。
            if (lastNo > 2)
            {
                System.Diagnostics.StackFrame sf = st.GetFrame(2);
                System.Reflection.MethodBase mb = sf.GetMethod();
                // DeclaringType is null for global methods; the description then stays empty.
                Type type = mb.DeclaringType;
                if (type != null)
                {
                    description = type.FullName;
                }
            }
            // オブジェクト名の後ろに「(」と「」」セットする。
            return " (on " + description + ")";
        }
        /// <summary>
        /// メソッド名を返却する。
        /// </summary>
        /// <returns>メソッド名</returns>
        private static string GetMethodDescription()
        {
            System.Diagnostics.StackTrace st = new System.Diagnostics.StackTrace();
            string description = string.Empty;
            int lastNo = st.FrameCount;
            // 1　は、最後ずー自分自身なので次を使用する。
            if (lastNo > 2)
            {
                System.Diagnostics.StackFrame sf = st.GetFrame(2);
                System.Reflection.MethodBase mb = sf.GetMethod();
                Type type = mb.DeclaringType;
                if (type != null)
                {
                    description = type.FullName + ".";
                }
                // The method name is added even when there is no declaring type, so a call from
                // Ns.Type.Run ends with " (at Ns.Type.Run method)".
                description += mb.Name;
            }
            // オブジェクト名の後ろに「(」と「」」セットする。
            return " (at " + description + " method)";
        }

        /// <summary>
        /// TraceSourceクラスのインスタンス
        /// </summary>
        private static System.Diagnostics.TraceSource mTraceSource =
          new System.Diagnostics.TraceSource("Draviria.MotorProgrammingUI",
          System.Diagnostics.SourceLevels.All);
    }
}
