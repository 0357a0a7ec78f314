// Stands in for the setup programs of the DTMs (parts 004, 005 and 014), which register their
// COM classes as regasm does and file the DTM classes under the FDT category that the frame's
// catalog (007 DeviceCatalog) scans for. Own code: it reads each class's Guid (VB ComClass) and
// ProgId attributes and writes into the registry that Mono keeps (~/.mono/registry).
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using Microsoft.Win32;

namespace DtmSetup
{
    public static class Program
    {
        /// <summary>The FDT DTM component category (CATID_FDT_DTM).</summary>
        public const string CatidFdtDtm = "{036d1490-387b-11d4-86e1-00e0987270b9}";

        /// <summary>The DTM assemblies set up when no file is named.</summary>
        private static readonly string[] DtmAssemblies =
        {
            "Draviria.InverterOperatorComm.dll", "Draviria.ModbusComm.dll", "Draviria.Inverter.dll"
        };

        /// <summary>
        /// Registers the COM classes of the named DTM assemblies (default: those of 004, 005 and
        /// 014 beside this program). An assembly not built yet is skipped. Returns 0.
        /// </summary>
        public static int Main(string[] args)
        {
            string folder = AppDomain.CurrentDomain.BaseDirectory;
            foreach (string file in args.Length > 0 ? args : DtmAssemblies)
            {
                string path = Path.Combine(folder, file);
                if (!File.Exists(path))
                {
                    Console.WriteLine(file + ": not found, skipped.");
                    continue;
                }
                foreach (Type type in LoadTypes(path))
                {
                    if (type != null && type.IsClass && type.IsPublic && !type.IsAbstract && type.IsDefined(typeof(GuidAttribute), false))
                    {
                        Console.WriteLine(Register(type));
                    }
                }
            }
            return 0;
        }

        private static Type[] LoadTypes(string path)
        {
            try
            {
                return Assembly.LoadFrom(path).GetTypes();
            }
            catch (ReflectionTypeLoadException e)
            {
                return e.Types;
            }
        }

        /// <summary>
        /// Writes HKCR\CLSID\{clsid} (ProgID, InprocServer32, and the FDT DTM category for a class
        /// that implements IDtm) and HKCR\ProgID\CLSID, as a DTM's setup does. CLSID key names are
        /// lower case. Returns a line that tells what was written.
        /// </summary>
        public static string Register(Type type)
        {
            string clsid = "{" + new Guid(((GuidAttribute)type.GetCustomAttributes(typeof(GuidAttribute), false)[0]).Value) + "}";
            object[] progIds = type.GetCustomAttributes(typeof(ProgIdAttribute), false);
            string progId = progIds.Length > 0 ? ((ProgIdAttribute)progIds[0]).Value : type.FullName;
            bool isDtm = type.GetInterface("Jigfdt.Fdt100.IDtm") != null;

            using (RegistryKey key = Registry.ClassesRoot.CreateSubKey("CLSID\\" + clsid))
            {
                key.SetValue("", type.FullName);
                using (RegistryKey sub = key.CreateSubKey("ProgID"))
                {
                    sub.SetValue("", progId);
                }
                using (RegistryKey sub = key.CreateSubKey("InprocServer32"))
                {
                    sub.SetValue("", "mscoree.dll");
                    sub.SetValue("Class", type.FullName);
                    sub.SetValue("Assembly", type.Assembly.FullName);
                    sub.SetValue("CodeBase", new Uri(type.Assembly.Location).AbsoluteUri);
                }
                if (isDtm)
                {
                    key.CreateSubKey("Implemented Categories\\" + CatidFdtDtm).Close();
                }
            }
            using (RegistryKey key = Registry.ClassesRoot.CreateSubKey(progId + "\\CLSID"))
            {
                key.SetValue("", clsid);
            }
            return clsid + " " + progId + (isDtm ? " (DTM)" : string.Empty);
        }
    }
}
