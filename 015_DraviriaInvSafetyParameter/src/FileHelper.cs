using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// The files of the tool, in the program's folder: the user account file and the parameter
    /// definitions file (plus an optional file of the UI language that renames parameters, e.g.
    /// InvSafetyParameter.ja.def).
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(false)]
    public class FileHelper
    {
        public const string AccountFileName = "InvSafetyParameter.account";
        public const string DefinitionsFileName = "InvSafetyParameter.def";

        private static string Folder
        {
            get { return AppDomain.CurrentDomain.BaseDirectory; }
        }

        public static string AccountFilePath
        {
            get { return Path.Combine(Folder, AccountFileName); }
        }

        public static string DefinitionsFilePath
        {
            get { return Path.Combine(Folder, DefinitionsFileName); }
        }

        /// <summary>
        /// Reads the account file: line 1 the user name, line 2 the password in the form of
        /// Utility.ToAES128Base64. False when the file is missing or short.
        /// </summary>
        public bool LoadAccountFile(out string userName, out string password)
        {
            userName = null;
            password = null;
            try
            {
                string[] lines = File.ReadAllLines(AccountFilePath);
                if (lines.Length < 2) return false;
                userName = lines[0];
                password = lines[1];
                return true;
            }
            catch (Exception ex)
            {
                Logger.Error(ex, "Account file not read");
                return false;
            }
        }

        /// <summary>Writes the account file; the password is stored in the form of ToAES128Base64.</summary>
        public bool SaveAccountFile(string userName, string password)
        {
            try
            {
                File.WriteAllLines(AccountFilePath, new string[] { userName, Utility.ToAES128Base64(password) });
                return true;
            }
            catch (Exception ex)
            {
                Logger.Error(ex, "Account file not written");
                return false;
            }
        }

        /// <summary>Parses the definitions file, then the UI language's differential file when there is one.</summary>
        public ParameterDefinitions LoadParameterDefinitions()
        {
            ParameterDefinitions definitions = new ParameterDefinitions();
            definitions.Parse(new List<string>(File.ReadAllLines(DefinitionsFilePath)));
            string differential = Path.ChangeExtension(DefinitionsFilePath,
                CultureInfo.CurrentUICulture.TwoLetterISOLanguageName + Path.GetExtension(DefinitionsFilePath));
            if (File.Exists(differential))
            {
                definitions.ParseDifferential(new List<string>(File.ReadAllLines(differential)));
            }
            return definitions;
        }
    }
}
