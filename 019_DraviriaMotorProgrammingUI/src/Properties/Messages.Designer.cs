namespace Draviria.MotorProgrammingUI.Properties
{
    [System.Diagnostics.DebuggerNonUserCode, System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    internal class Messages
    {
        private static System.Globalization.CultureInfo resourceCulture;
        private static System.Resources.ResourceManager resourceMan;

        internal Messages()
        {
        }

        internal static string ClearBreak
        {
            get
            {
                return ResourceManager.GetString("ClearBreak", resourceCulture);
            }
        }

        internal static string ClearFailed
        {
            get
            {
                return ResourceManager.GetString("ClearFailed", resourceCulture);
            }
        }

        internal static string ClearSuccess
        {
            get
            {
                return ResourceManager.GetString("ClearSuccess", resourceCulture);
            }
        }

        internal static string CompileIsntExecuted
        {
            get
            {
                return ResourceManager.GetString("CompileIsntExecuted", resourceCulture);
            }
        }

        internal static string CompileResultMessage
        {
            get
            {
                return ResourceManager.GetString("CompileResultMessage", resourceCulture);
            }
        }

        internal static string CompileResultParts
        {
            get
            {
                return ResourceManager.GetString("CompileResultParts", resourceCulture);
            }
        }

        internal static string CompileResultTitle
        {
            get
            {
                return ResourceManager.GetString("CompileResultTitle", resourceCulture);
            }
        }

        internal static string CompileSizeError
        {
            get
            {
                return ResourceManager.GetString("CompileSizeError", resourceCulture);
            }
        }

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static string DeCompileCheck
        {
            get
            {
                return ResourceManager.GetString("DeCompileCheck", resourceCulture);
            }
        }

        internal static string DeleteEzSQProgram
        {
            get
            {
                return ResourceManager.GetString("DeleteEzSQProgram", resourceCulture);
            }
        }

        internal static string DownloadFailed
        {
            get
            {
                return ResourceManager.GetString("DownloadFailed", resourceCulture);
            }
        }

        internal static string EMsg_Check_NG
        {
            get
            {
                return ResourceManager.GetString("EMsg_Check_NG", resourceCulture);
            }
        }

        internal static string EMsg_DataTab_NG
        {
            get
            {
                return ResourceManager.GetString("EMsg_DataTab_NG", resourceCulture);
            }
        }

        internal static string EMsg_ProgramTab_NG
        {
            get
            {
                return ResourceManager.GetString("EMsg_ProgramTab_NG", resourceCulture);
            }
        }

        internal static string EMsg_TabData_NG
        {
            get
            {
                return ResourceManager.GetString("EMsg_TabData_NG", resourceCulture);
            }
        }

        internal static string EMsg_Variable_NG
        {
            get
            {
                return ResourceManager.GetString("EMsg_Variable_NG", resourceCulture);
            }
        }

        internal static string ImportCheck
        {
            get
            {
                return ResourceManager.GetString("ImportCheck", resourceCulture);
            }
        }

        internal static string IMsg_FindFinished
        {
            get
            {
                return ResourceManager.GetString("IMsg_FindFinished", resourceCulture);
            }
        }

        internal static string IMsg_NotFondString
        {
            get
            {
                return ResourceManager.GetString("IMsg_NotFondString", resourceCulture);
            }
        }

        internal static string InsertOver
        {
            get
            {
                return ResourceManager.GetString("InsertOver", resourceCulture);
            }
        }

        internal static string InvalidData
        {
            get
            {
                return ResourceManager.GetString("InvalidData", resourceCulture);
            }
        }

        internal static string LoadFailed
        {
            get
            {
                return ResourceManager.GetString("LoadFailed", resourceCulture);
            }
        }

        internal static string LoadSuccess
        {
            get
            {
                return ResourceManager.GetString("LoadSuccess", resourceCulture);
            }
        }

        internal static string NotificationVersion2_1_11
        {
            get
            {
                return ResourceManager.GetString("NotificationVersion2_1_11", resourceCulture);
            }
        }

        internal static string PasswordNG
        {
            get
            {
                return ResourceManager.GetString("PasswordNG", resourceCulture);
            }
        }

        internal static string PasswordNotInput
        {
            get
            {
                return ResourceManager.GetString("PasswordNotInput", resourceCulture);
            }
        }

        internal static string PasswordReleaseFailed
        {
            get
            {
                return ResourceManager.GetString("PasswordReleaseFailed", resourceCulture);
            }
        }

        internal static string PasswordReleaseSuccess
        {
            get
            {
                return ResourceManager.GetString("PasswordReleaseSuccess", resourceCulture);
            }
        }

        internal static string PasswordSetFailed
        {
            get
            {
                return ResourceManager.GetString("PasswordSetFailed", resourceCulture);
            }
        }

        internal static string PasswordSetSuccess
        {
            get
            {
                return ResourceManager.GetString("PasswordSetSuccess", resourceCulture);
            }
        }

        internal static string PasswordSetTitle
        {
            get
            {
                return ResourceManager.GetString("PasswordSetTitle", resourceCulture);
            }
        }

        internal static string PasswordStatusFailed
        {
            get
            {
                return ResourceManager.GetString("PasswordStatusFailed", resourceCulture);
            }
        }

        internal static string ProgramCannotAdd
        {
            get
            {
                return ResourceManager.GetString("ProgramCannotAdd", resourceCulture);
            }
        }

        internal static string ProgramChangeCheck
        {
            get
            {
                return ResourceManager.GetString("ProgramChangeCheck", resourceCulture);
            }
        }

        internal static string ProgramClearing
        {
            get
            {
                return ResourceManager.GetString("ProgramClearing", resourceCulture);
            }
        }

        internal static string ProgramCompiling
        {
            get
            {
                return ResourceManager.GetString("ProgramCompiling", resourceCulture);
            }
        }

        internal static string ProgramDownloading
        {
            get
            {
                return ResourceManager.GetString("ProgramDownloading", resourceCulture);
            }
        }

        internal static string ProgramNewTargetCheck
        {
            get
            {
                return ResourceManager.GetString("ProgramNewTargetCheck", resourceCulture);
            }
        }

        internal static string ProgramUploading
        {
            get
            {
                return ResourceManager.GetString("ProgramUploading", resourceCulture);
            }
        }

        internal static string PuttingAreaDifferent
        {
            get
            {
                return ResourceManager.GetString("PuttingAreaDifferent", resourceCulture);
            }
        }

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if (object.ReferenceEquals(resourceMan, null))
                {
                    System.Resources.ResourceManager manager = new System.Resources.ResourceManager("Draviria.MotorProgrammingUI.Properties.Messages", typeof(Messages).Assembly);
                    resourceMan = manager;
                }
                return resourceMan;
            }
        }

        internal static string SaveFailed
        {
            get
            {
                return ResourceManager.GetString("SaveFailed", resourceCulture);
            }
        }

        internal static string SaveSuccess
        {
            get
            {
                return ResourceManager.GetString("SaveSuccess", resourceCulture);
            }
        }

        internal static string UploadDataInvarid
        {
            get
            {
                return ResourceManager.GetString("UploadDataInvarid", resourceCulture);
            }
        }

        internal static string UploadDifferentSource
        {
            get
            {
                return ResourceManager.GetString("UploadDifferentSource", resourceCulture);
            }
        }

        internal static string UploadFailed
        {
            get
            {
                return ResourceManager.GetString("UploadFailed", resourceCulture);
            }
        }

        internal static string UploadOverwriteSource
        {
            get
            {
                return ResourceManager.GetString("UploadOverwriteSource", resourceCulture);
            }
        }

        internal static string UploadSameSource
        {
            get
            {
                return ResourceManager.GetString("UploadSameSource", resourceCulture);
            }
        }

        internal static string UploadSuccess
        {
            get
            {
                return ResourceManager.GetString("UploadSuccess", resourceCulture);
            }
        }
    }
}
