/*
 * Writes information and error events to one TraceSource named after the library, with all levels
 * enabled. Each message gets the calling type or method appended. Both description helpers take
 * frame 2 of a new stack trace: frame 0 is the helper, frame 1 the public method, frame 2 that
 * method's caller.
 */
using System;
using System.Diagnostics;
using System.Reflection;

namespace Draviria.MotorProgrammingCommon
{
    // トレースに関するクラス

    static class Tracing
    {
        /// <summary>
        /// Created once, when the class is first used; where events end up depends on the listeners
        /// set up for this source name.
        /// </summary>
        static TraceSource mTraceSource = new TraceSource("Draviria.MotorProgrammingCommon", SourceLevels.All);

        public static void TraceEventInformation(int id, string message)
        {
            string sObject = GetObjectDescription();
            mTraceSource.TraceEvent(TraceEventType.Information, id, message + sObject);
        }

        public static void TraceEventError(int id, string message)
        {
            string sMethod = GetMethodDescription();
            mTraceSource.TraceEvent(TraceEventType.Error, id, message + sMethod);
        }

        // 自分を呼び出しているオブジェクトについて文字列で info を作成する
        private static string GetObjectDescription()
        {
            // スタックトレースの作成
            StackTrace objStackTrace = new StackTrace();

            // 自分を呼び出しているオブジェクトを取得
            String objectName = String.Empty;
            // With fewer than three frames the name stays empty and the suffix is " (on )".
            // Otherwise it reads like " (on Draviria.MotorProgrammingCommon.ProgrammingCommon)".
            if (objStackTrace.FrameCount > 2)
            {
                StackFrame objStackFrame = objStackTrace.GetFrame(2);
                MethodBase methodBase = objStackFrame.GetMethod();
                Type type = methodBase.DeclaringType;
                if (type != null)
                {
                    objectName = type.FullName;
                }
            }

            // ログメッセージのアペンド
            string info = " (on " + objectName + ")";

            return info;
        }

        // 自分を呼び出しているメソッドについて文字列で info を作成する
        private static string GetMethodDescription()
        {
            // スタックトレースの作成
            StackTrace objStackTrace = new StackTrace();

            // 自分を呼び出しているメソッドを取得
            String methodName = String.Empty;
            if (objStackTrace.FrameCount > 2)
            {
                StackFrame objStackFrame = objStackTrace.GetFrame(2);
                MethodBase methodBase = objStackFrame.GetMethod();
                Type type = methodBase.DeclaringType;
                if (type != null)
                {
                    methodName = type.FullName + ".";
                }
                // The result reads like " (at Namespace.Type.Method method)"; a method without a
                // declaring type shows only its name.
                methodName += methodBase.Name;
            }

            // ログメッセージのアペンド
            string info = " (at " + methodName + " method)";

            return info;
        }
    }
}
