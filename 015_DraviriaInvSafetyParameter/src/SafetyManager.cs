using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Draviria.InvSafetyTransaction;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// 安全機能の入口 (the drive DTM's "Safety" function): reads the parameter definitions, signs the
    /// user in (or registers an account) and opens the parameter window.
    /// </summary>
    [ComVisible(false)]
    public static class SafetyManager
    {
        public static void ProcessSafety(IInvSafetyTransaction transaction, string deviceName)
        {
            Logger.Info("Start safety function:" + deviceName);
            ParameterDefinitions definitions;
            try
            {
                definitions = new FileHelper().LoadParameterDefinitions();
            }
            catch (Exception ex)
            {
                Logger.Error(ex, "Parameter definitions not read");
                UIHelper.MessageBox(TextId.M0036E);
                return;
            }

            // Retry from the login window means: register a new account, then sign in again.
            while (true)
            {
                DialogResult login;
                using (AuthenticationWindow authentication = new AuthenticationWindow(transaction))
                {
                    login = authentication.ShowDialog();
                }
                if (login == DialogResult.OK) break;
                if (login != DialogResult.Retry) return;
                RegisterAccount();
            }

            UIHelper.IsModified = false;
            using (ParameterWindow window = new ParameterWindow(transaction, deviceName, definitions))
            {
                window.ShowDialog();
            }
            Logger.Info("End safety function");
        }

        private static void RegisterAccount()
        {
            using (PasswordWindow window = new PasswordWindow("Register user account",
                new string[] { "User name", "Password", "Password (again)" }, true,
                delegate (string[] v)
                {
                    if (v[0].Trim().Length == 0) return TextId.M002W;
                    TextId id = PasswordWindow.CheckPassword(v[1]);
                    if (id != TextId.Unspecified) return id;
                    return v[1] == v[2] ? TextId.Unspecified : TextId.M008W;
                }))
            {
                if (window.ShowDialog() != DialogResult.OK) return;
                UIHelper.MessageBox(new FileHelper().SaveAccountFile(window.Values[0], window.Values[1]) ? TextId.M009I : TextId.M0038E);
            }
        }
    }
}
