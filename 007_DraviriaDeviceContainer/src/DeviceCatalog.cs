/*
 * Builds and saves a catalog of installed DTM COM classes, along with a vendor list and a
 * bus-category map derived from it. UpdateCatalog and InstallerUpdateCatalog scan
 * HKEY_CLASSES_ROOT\CLSID and create each candidate class through the NetworkTopology. Each scan
 * reads the class's information XML, keeps entries that pass a version and vendor filter, and
 * downloads any schemas they list. It then rebuilds the vendor and protocol tables and writes all
 * three collections to a binary file. The constructor reads that file back. It prefers the
 * machine-wide copy unless a newer per-user copy exists or the machine-wide file's owner is not
 * accepted. The three collections are always written and read in the same fixed order.
 */
using System;
using System.Windows.Forms;
using Jigfdt.Fdt100;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Reflection;
using Draviria.DeviceContainer.Properties;
using System.Collections.Generic;
using Microsoft.Win32;
using System.Diagnostics;
using System.Security.AccessControl;
using System.Security.Principal;
using Draviria.DeviceSchema;
using System.Net;

namespace Draviria.DeviceContainer
{
     [Serializable]
    public class DeviceCatalog
    {
        /// <summary>
        /// A class becomes a DTM candidate when a subkey under its Implemented Categories key
        /// matches either of these two category keys. The registry name is lower-cased before
        /// comparing, so these values are kept in lower case.
        /// </summary>
        private const string CATID_FDT_DTM = "{036d1490-387b-11d4-86e1-00e0987270b9}";
        private const string CATID_FDT_DEVICE = "{036d1491-387b-11d4-86e1-00e0987270b9}";
        /// <summary>
        /// The same file name is used in both the machine-wide and the per-user application data
        /// folders, so the constructor can compare the two copies by their last write time.
        /// </summary>
        private const string CATALOG_FILE = "DeviceCatalog.bin";

        /// <summary>
        /// Supplies CreateDtm, the DtmProgressEventSync event and OutputMessage, which the scans
        /// below rely on.
        /// </summary>
        private NetworkTopology nwTopology;
        private IFdtContainer comIFdtContainer;
        internal IFdtContainer ComIFdtContainer
        {
            set { this.comIFdtContainer = value; }
        }

        /// <summary>
        /// Catalog entries keyed by the lower-cased CLSID string. The constructor replaces this
        /// dictionary with the deserialized one, and each scan clears it in place.
        /// </summary>
        private IDictionary<string, CatalogItem> catalogCollection = new Dictionary<string, CatalogItem>();
        /// <summary>
        /// Distinct vendor names, in the order they are first met while walking catalogCollection
        /// after a scan.
        /// </summary>
        private IList<string> vendors = new List<string>();
        /// <summary>
        /// Maps a bus category id to its display name. When several items share a category, the
        /// first name met is kept.
        /// </summary>
        private IDictionary<string, string> protocols = new Dictionary<string, string>();
        /// <summary>
        /// Chooses which catalog file to load and deserializes it. A user file written after an
        /// accepted common file wins. If there is no user file, userDate stays at its default and
        /// the accepted common file is read. If neither file exists, the three collections stay
        /// empty.
        /// </summary>
        public DeviceCatalog(NetworkTopology ntp)
        {
            nwTopology = ntp;
            string path = Path.Combine(Application.CommonAppDataPath, CATALOG_FILE);
            // The default DateTime is MinValue, so an absent or unaccepted common file loses any
            // date comparison against an existing user file.
            DateTime commonDate = new DateTime();
            bool commonAccepted = File.Exists(path) && HasAcceptedOwner(path);
            if (commonAccepted)
            {
                commonDate = File.GetLastWriteTime(path);
            }
            string userPath = Path.Combine(Application.LocalUserAppDataPath, CATALOG_FILE);
            DateTime userDate = new DateTime();
            if (File.Exists(userPath))
            {
                userDate = File.GetLastWriteTime(userPath);
            }
            // The code switches to the user path even when that file does not exist; the
            // File.Exists check below then simply skips loading.
            if (userDate.CompareTo(commonDate) > 0 || !commonAccepted)
            {
                path = userPath;
            }
            if (File.Exists(path))
            {
                try
                {
                    // The three objects are read back in the same order that TryWriteCatalogFile
                    // writes them: catalog, vendors, protocols.
                    BinaryFormatter bf = new BinaryFormatter();
                    using (FileStream fs = new FileStream(path, FileMode.Open, FileAccess.Read))
                    {
                        catalogCollection = bf.Deserialize(fs) as IDictionary<string, CatalogItem>;
                        vendors = bf.Deserialize(fs) as IList<string>;
                        protocols = bf.Deserialize(fs) as IDictionary<string, string>;
                    }
                }
                catch (System.Exception ex)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 2, "Catalog, " + ex.Message + "\n" + ex.StackTrace);
                    nwTopology.OutputMessage(Resources.CatalogFileErrorText);
                    // Only catalogCollection is emptied here. Vendors and protocols keep whatever
                    // was read before the failure, or their initial empty values.
                    catalogCollection.Clear();
                }
            }
        }

        /// <summary>
        /// Accepts a file whose owner SID is the current user, the built-in Administrators group or
        /// LocalSystem. A missing owner, or any exception while reading the ACL such as a missing
        /// file or denied access, gives false. A false result makes both the constructor and the
        /// scans use the per-user file.
        /// </summary>
        private static bool HasAcceptedOwner(string path)
        {
            try
            {
                FileSecurity security = File.GetAccessControl(path, AccessControlSections.Owner);
                SecurityIdentifier owner = security.GetOwner(typeof(SecurityIdentifier)) as SecurityIdentifier;
                if (owner == null)
                {
                    return false;
                }
                using (WindowsIdentity current = WindowsIdentity.GetCurrent())
                {
                    return owner.Equals(current.User)
                        || owner.IsWellKnown(WellKnownSidType.BuiltinAdministratorsSid)
                        || owner.IsWellKnown(WellKnownSidType.LocalSystemSid);
                }
            }
            catch (System.Exception ex)
            {
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 2, "Catalog, " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// The properties hand out these same collection objects, so any caller still holding one
        /// sees it emptied once this finalizer runs.
        /// </summary>
        ~DeviceCatalog()
        {
            this.nwTopology = null;
            this.comIFdtContainer = null;
            this.catalogCollection.Clear();
            this.catalogCollection = null;
            this.vendors.Clear();
            this.vendors = null;
            this.protocols.Clear();
            this.protocols = null;
        }

        /// <summary>
        /// Rescans the registry and rebuilds all three collections. Progress is reported through
        /// DtmProgressEventSync with a single FdtEventArgs instance: shown at 0, updated in steps
        /// of 10 percent, then hidden. Each candidate DTM is created, queried and terminated before
        /// the next one. The method returns true whether or not either catalog file could be
        /// written.
        /// </summary>
        public bool UpdateCatalog()
        {
            string uuid = string.Empty;
            string progId = string.Empty;
            string filePath = string.Empty;
            string svrPath = string.Empty;
            double prgpcnt = 0;
            FdtEventArgs arg = new FdtEventArgs("DeviceContainer");
            arg.ProgressTitle = Resources.UpdateCatalogTitle;
            arg.ProgressPercent = 0;
            arg.ProgressShow = true;
            this.nwTopology.FireEvent("DtmProgressEventSync", nwTopology, arg);

            // Clearing in place keeps the objects returned by the properties, so their holders see
            // the new contents.
            this.catalogCollection.Clear();
            this.vendors.Clear();
            this.protocols.Clear();
            string subKey = "CLSID";
            RegistryKey subRoot = Registry.ClassesRoot.OpenSubKey(subKey);
            // The total number of CLSID subkeys, used as the denominator for the progress
            // fraction.
            int sumCount = subRoot.SubKeyCount;
            int count = 0;
            string[] subRootKeyNames = subRoot.GetSubKeyNames();
            foreach (string subRootKeyName in subRootKeyNames)
            {
                try
                {
                    bool fdtDtm = false;
                    // Lower-cased so each class has one spelling for its catalog key and for
                    // CreateDtm. Registry lookups ignore case, so opening the key with this name
                    // still finds it.
                    uuid = subRootKeyName.ToLowerInvariant();
                    progId = string.Empty;
                    filePath = string.Empty;
                    svrPath = string.Empty;
                    // Incremented before any work that can fail, so progress advances for every
                    // subkey, including skipped or failed ones.
                    count++;

                    // If the key cannot be opened, the null result makes GetSubKeyNames throw. The
                    // outer catch then traces the error and the loop goes on.
                    RegistryKey uuidKey = subRoot.OpenSubKey(uuid);
                    try
                    {
                        string[] subUuidKeyNames = uuidKey.GetSubKeyNames();

                        foreach (string subUuidKeyName in subUuidKeyNames)
                        {
                            string key = subUuidKeyName.ToLowerInvariant();
                            // Only these three subkeys matter; their names are lower-cased so the
                            // match ignores case, and all other subkeys are ignored.
                            switch (key)
                            {
                                case "inprocserver32":
                                    RegistryKey inproc32Key = uuidKey.OpenSubKey(subUuidKeyName);
                                    try
                                    {
                                        // The empty name reads the key's default value, which
                                        // holds the in-process server path.
                                        object objValue = inproc32Key.GetValue("");
                                        if (objValue != null)
                                        {
                                            svrPath = objValue.ToString();
                                        }
                                    }
                                    finally
                                    {
                                        if (inproc32Key != null) inproc32Key.Dispose();
                                    }
                                    break;
                                case "implemented categories":
                                    RegistryKey implementedCategoriesKey = uuidKey.OpenSubKey(subUuidKeyName);
                                    try
                                    {
                                        string[] subImplementedCategoriesKeyNames = implementedCategoriesKey.GetSubKeyNames();
                                        foreach (string keyName in subImplementedCategoriesKeyNames)
                                        {
                                            // Matching either category is enough; the flag is
                                            // never reset once set for this class.
                                            if (keyName.ToLowerInvariant() == CATID_FDT_DTM || keyName.ToLowerInvariant() == CATID_FDT_DEVICE)
                                            {
                                                //DTM or Device
                                                fdtDtm = true;
                                            }
                                        }
                                    }
                                    finally
                                    {
                                        if (implementedCategoriesKey != null) implementedCategoriesKey.Dispose();
                                    }
                                    break;
                                case "progid":
                                    RegistryKey progIdKey = uuidKey.OpenSubKey(subUuidKeyName);
                                    try
                                    {
                                        // The default value of the ProgID key is the ProgID string
                                        // itself.
                                        object objValue = progIdKey.GetValue("");
                                        if (objValue != null)
                                        {
                                            progId = objValue.ToString();
                                        }
                                    }
                                    finally
                                    {
                                        if (progIdKey != null) progIdKey.Dispose();
                                    }
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                    finally
                    {
                        if (uuidKey != null) uuidKey.Dispose();
                    }
                    // Both conditions must hold: a DTM category and a ProgID containing the fixed
                    // vendor text. A class without a ProgID keeps the empty string and is skipped.
                    if (fdtDtm && progId.Contains("Draviria"))
                    {
                        // From here on, Terminate runs in the finally block whatever happens, so
                        // each created DTM is released before the next class is examined.
                        DtmProxy dtmProxy = this.nwTopology.CreateDtm(uuid, null);
                        try
                        {
                            string information = dtmProxy.GetInformation();
                            CatalogItem item = new CatalogItem();
                            item.Uuid = uuid;
                            item.ProgId = progId;
                            item.Assembly = svrPath;
                            // Fills the FdtVersion, DtmVersion, Information and Buses data read
                            // below from the information XML.
                            item.Deserialize(information);
                            // Accepts only FDT 1.2: major and minor must be present and equal 1
                            // and 2, and release must be absent or 0. So 1.2 and 1.2.0 pass, while
                            // 1.2.1 or 1.3 are dropped without a trace entry.
                            if ((item.FdtVersion.majorSpecified && item.FdtVersion.major == 1)
                                && (item.FdtVersion.minorSpecified && item.FdtVersion.minor == 2)
                                && ((!item.FdtVersion.releaseSpecified) || (item.FdtVersion.release == 0)))
                            {
                                if ((item.DtmVersion.vendor == "Draviria"))
                                {
                                    // Takes the first element of Information.Items as the FDT
                                    // information block. A different type there throws, the catch
                                    // below traces it, and the item is not added.
                                    DTMInformationSchemaFDT dtmInformation = (DTMInformationSchemaFDT)((object[])item.Information.Items)[0];
                                    // Schemas are fetched before Add, so a failed download keeps
                                    // the item out of the catalog.
                                    this.ComplementCatalog(dtmInformation);
                                    this.catalogCollection.Add(uuid, item);
                                }
                            }
                        }
                        catch (System.Exception ex)
                        {
                            // Traces the error and continues, so one failing DTM never aborts the
                            // scan.
                            NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 2, progId + "(" + uuid + "), " + ex.Message + "\n" + ex.StackTrace);
                        }
                        finally
                        {
                            // A false result only produces a user message. An exception thrown
                            // here escapes to the outer catch, which removes the entry added just
                            // above.
                            bool rc = dtmProxy.Terminate();
                            if (!rc)
                            {
                                //report failure to terminate the DTM
                                this.nwTopology.OutputMessage(progId + Resources.FailedToReleaseText);
                            }
                        }
                        dtmProxy = null;
                    }
                }
                catch (System.Exception ex)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 2, progId + "(" + uuid + "), " + ex.Message + "\n" + ex.StackTrace);
                    // Reached for registry failures and for exceptions from Terminate or
                    // OutputMessage. Removing the uuid keeps such a class out of the catalog even
                    // if it was already added.
                    if (catalogCollection.ContainsKey(uuid))
                        catalogCollection.Remove(uuid);
                }

                // Progress is rounded to tenths. With sumCount 250 and count 37, Round(1.48) gives
                // 1, which is 10 percent. The event fires only when that tenth changes, and the
                // last subkey gives 10, which is 100 percent.
                double dv = Math.Round(count * 10d / sumCount);
                if (prgpcnt != dv)
                {
                    prgpcnt = dv;
                    arg.ProgressPercent = (short)(dv*10d);
                    this.nwTopology.FireEvent("DtmProgressEventSync", nwTopology, arg);
                }
            }

            subRoot.Close();

            // The derived tables are rebuilt only from the entries that survived the scan.
            foreach (CatalogItem item in this.catalogCollection.Values)
            {
                if (this.vendors.IndexOf(item.DtmVersion.vendor) == -1)
                {
                    this.vendors.Add(item.DtmVersion.vendor);
                }
                //DTM_1.4.1
                foreach (Fdt_BusCategory protocol in item.Buses)
                {
                    if(!this.protocols.ContainsKey(protocol.busCategory))
                    {
                        this.protocols.Add(protocol.busCategory, protocol.busCategoryName);
                    }
                }
            }

            string commonPath = Path.Combine(Application.CommonAppDataPath, CATALOG_FILE);
            // A common file whose owner cannot be accepted is never read back, so the user file is
            // written then too.
            bool rtv = TryWriteCatalogFile(commonPath) && HasAcceptedOwner(commonPath);
            // When the common write succeeds and its owner is accepted, the user file is left
            // untouched. The constructor reads that user file only if it is newer than the common
            // one.
            if (!rtv)
            {
                //fallback to user level catalog file
                rtv = TryWriteCatalogFile(Path.Combine(Application.LocalUserAppDataPath, CATALOG_FILE));
            }
            arg.ProgressShow = false;
            this.nwTopology.FireEvent("DtmProgressEventSync", nwTopology, arg);
            // Always true; write failures show up only in the trace log.
            return true;
        }

        /// <summary>
        /// Creates or truncates the file and writes catalog, vendors and protocols as three
        /// consecutive BinaryFormatter objects, in the order the constructor reads them. Any
        /// exception, such as denied access to the machine-wide folder, is traced and returned as
        /// false, which triggers the per-user fallback in the callers.
        /// </summary>
        private bool TryWriteCatalogFile(string path)
        {
            bool ret = false;
            try
            {
                BinaryFormatter bf = new BinaryFormatter();
                using (FileStream fs = new FileStream(path, FileMode.Create, FileAccess.Write))
                {
                    bf.Serialize(fs, this.catalogCollection);
                    bf.Serialize(fs, this.vendors);
                    bf.Serialize(fs, this.protocols);
                }
                ret = true;
            }
            catch (System.Exception ex)
            {
                ret = false;
                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 2, ex.Message);
            }
            return ret;
        }

        /// <summary>
        /// Returns the live dictionary, not a copy; each scan clears and refills it.
        /// </summary>
        public IDictionary<string, CatalogItem> CatalogCollection
        {
            get { return this.catalogCollection; }
        }

        public IList<string> Vendors
        {
            get { return this.vendors; }
        }

        public IDictionary<string, string> Protocols
        {
            get { return this.protocols; }
        }

        /// <summary>
        /// A linear scan that returns a new list of entries whose vendor equals name exactly, using
        /// a case-sensitive ordinal comparison. An unknown or null name gives an empty list.
        /// </summary>
        public IList<CatalogItem> FindVendor(string name)
        {
            IList<CatalogItem> list = new List<CatalogItem>();
            foreach (CatalogItem item in this.catalogCollection.Values)
            {
                if (item.DtmVersion.vendor == name)
                {
                    list.Add(item);
                }
            }
            return list;
        }

        /// <summary>
        /// The same kind of scan, testing each entry's Protocols collection with Contains. A new
        /// list is returned on every call.
        /// </summary>
        public IList<CatalogItem> FindProtocol(string uuid)
        {
            IList<CatalogItem> list = new List<CatalogItem>();
            foreach (CatalogItem item in this.catalogCollection.Values)
            {
                if (item.Protocols.Contains(uuid))
                {
                    list.Add(item);
                }
            }
            return list;
        }

        /// <summary>
        /// Performs the same registry scan, filter, table rebuild and file write as UpdateCatalog,
        /// but raises no DtmProgressEventSync events. Progress goes instead to the caller's
        /// CatalogProgress through prgval, from 0 to 100 in steps of 10. A null progress skips
        /// reporting entirely. Like UpdateCatalog, it returns true whatever the outcome of the
        /// writes.
        /// </summary>
        public bool InstallerUpdateCatalog(CatalogProgress progress)
        {
            string uuid = string.Empty;
            string progId = string.Empty;
            string filePath = string.Empty;
            string svrPath = string.Empty;

            double prgpcnt = 0d;

            this.catalogCollection.Clear();
            this.vendors.Clear();
            this.protocols.Clear();
            string subKey = "CLSID";
            RegistryKey subRoot = Registry.ClassesRoot.OpenSubKey(subKey);
            int sumCount = subRoot.SubKeyCount;
            int count = 0;
            string[] subRootKeyNames = subRoot.GetSubKeyNames();
            foreach (string subRootKeyName in subRootKeyNames)
            {
                try
                {
                    bool fdtDtm = false;
                    uuid = subRootKeyName.ToLowerInvariant();
                    progId = string.Empty;
                    filePath = string.Empty;
                    svrPath = string.Empty;
                    count++;

                    RegistryKey uuidKey = subRoot.OpenSubKey(uuid);
                    try
                    {
                        string[] subUuidKeyNames = uuidKey.GetSubKeyNames();

                        foreach (string subUuidKeyName in subUuidKeyNames)
                        {
                            string key = subUuidKeyName.ToLowerInvariant();
                            switch (key)
                            {
                                case "inprocserver32":
                                    RegistryKey inproc32Key = uuidKey.OpenSubKey(subUuidKeyName);
                                    try
                                    {
                                        object objValue = inproc32Key.GetValue("");
                                        if (objValue != null)
                                        {
                                            svrPath = objValue.ToString();
                                        }
                                    }
                                    finally
                                    {
                                        if (inproc32Key != null) inproc32Key.Dispose();
                                    }
                                    break;
                                case "implemented categories":
                                    RegistryKey implementedCategoriesKey = uuidKey.OpenSubKey(subUuidKeyName);
                                    try
                                    {
                                        string[] subImplementedCategoriesKeyNames = implementedCategoriesKey.GetSubKeyNames();
                                        foreach (string keyName in subImplementedCategoriesKeyNames)
                                        {
                                            if (keyName.ToLowerInvariant() == CATID_FDT_DTM || keyName.ToLowerInvariant() == CATID_FDT_DEVICE)
                                            {
                                                fdtDtm = true;
                                            }
                                        }
                                    }
                                    finally
                                    {
                                        if (implementedCategoriesKey != null) implementedCategoriesKey.Dispose();
                                    }
                                    break;
                                case "progid":
                                    RegistryKey progIdKey = uuidKey.OpenSubKey(subUuidKeyName);
                                    try
                                    {
                                        object objValue = progIdKey.GetValue("");
                                        if (objValue != null)
                                        {
                                            progId = objValue.ToString();
                                        }
                                    }
                                    finally
                                    {
                                        if (progIdKey != null) progIdKey.Dispose();
                                    }
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                    finally
                    {
                        if (uuidKey != null) uuidKey.Dispose();
                    }
                    // Together with the nested check below, this is the same combined condition
                    // that UpdateCatalog tests.
                    if (fdtDtm)
                    {
                        if (progId.Contains("Draviria"))
                        {
                            DtmProxy dtmProxy = this.nwTopology.CreateDtm(uuid, null);
                            try
                            {
                                string information = dtmProxy.GetInformation();
                                CatalogItem item = new CatalogItem();
                                item.Uuid = uuid;
                                item.ProgId = progId;
                                item.Assembly = svrPath;
                                item.Deserialize(information);

                                if ((item.FdtVersion.majorSpecified && item.FdtVersion.major == 1)
                                    && (item.FdtVersion.minorSpecified && item.FdtVersion.minor == 2)
                                    && ((!item.FdtVersion.releaseSpecified) || (item.FdtVersion.release == 0)))
                                {
                                    if (item.DtmVersion.vendor == "Draviria")
                                    {
                                        DTMInformationSchemaFDT dtmInformation = (DTMInformationSchemaFDT)((object[])item.Information.Items)[0];
                                        this.ComplementCatalog(dtmInformation);
                                        this.catalogCollection.Add(uuid, item);
                                    }
                                }
                            }
                            catch (System.Exception ex)
                            {
                                NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 2, progId + "(" + uuid + "), " + ex.Message + "\n" + ex.StackTrace);
                            }
                            finally
                            {
                                bool rc = dtmProxy.Terminate();
                                if (!rc)
                                {
                                    //report failure to terminate the DTM
                                    this.nwTopology.OutputMessage(progId + Resources.FailedToReleaseText);
                                }
                            }
                            dtmProxy = null;
                        }
                    }
                }
                catch (Exception ex)
                {
                    NetworkTopology.Trace.TraceEvent(TraceEventType.Error, 2, progId + "(" + uuid + "), " + ex.Message + "\n" + ex.StackTrace);
                    if (catalogCollection.ContainsKey(uuid))
                        catalogCollection.Remove(uuid);
                }

                // The rounding to tenths matches UpdateCatalog, so prgval changes at most ten
                // times during a scan.
                if (progress != null)
                {
                    double dv = Math.Round(count * 10d / sumCount);
                    if (prgpcnt != dv)
                    {
                        prgpcnt = dv;
                        progress.prgval = (int)(dv * 10d);
                        Application.DoEvents();    // 進捗を更新する(テスト版でProgressBarをキャッシュしてしまう不具合の対策)
                    }
                }
            }

            subRoot.Close();

            foreach (CatalogItem item in this.catalogCollection.Values)
            {
                if (this.vendors.IndexOf(item.DtmVersion.vendor) == -1)
                {
                    this.vendors.Add(item.DtmVersion.vendor);
                }
                //DTM_1.4.1
                foreach (Fdt_BusCategory protocol in item.Buses)
                {
                    if (!this.protocols.ContainsKey(protocol.busCategory))
                    {
                        this.protocols.Add(protocol.busCategory, protocol.busCategoryName);
                    }
                }
            }

            string commonPath = Path.Combine(Application.CommonAppDataPath, CATALOG_FILE);
            // A common file whose owner cannot be accepted is never read back, so the user file is
            // written then too.
            bool rtv = TryWriteCatalogFile(commonPath) && HasAcceptedOwner(commonPath);
            if (!rtv)
            {
                //fallback to user level catalog file
                rtv = TryWriteCatalogFile(Path.Combine(Application.LocalUserAppDataPath, CATALOG_FILE));
            }
            // Always true, as in UpdateCatalog.
            return true;
        }

        /// <summary>
        /// Makes every schema path listed in the DTM information available locally. The local file
        /// name is the text after the last '/', joined to NetworkTopology.SchemaPath by plain
        /// string concatenation, so SchemaPath must already end with a separator. For example,
        /// a/b/Foo.xsd is stored as SchemaPath + "Foo.xsd", and a path with no '/' is used whole as
        /// the name. Existing files are never downloaded again. WebClient exceptions propagate to
        /// the scan, which then skips the item.
        /// </summary>
        internal void ComplementCatalog(DTMInformationSchemaFDT info)
        {
            // DTM processingでのschema指定の補完処理
            foreach (DTMInformationSchemaDtmSchemaPaths infoPath in info.DtmInfo.DtmSchemaPaths)
            {
                foreach (DTMInformationSchemaDtmSchemaPath path in infoPath.DtmSchemaPath)
                {
                    string dtmSchemaPath = path.path;
                    string[] strTmp = dtmSchemaPath.Split('/');
                    string schemaFile = NetworkTopology.SchemaPath + strTmp[strTmp.Length - 1];
                    if (!File.Exists(schemaFile))
                    {
                        using (WebClient wc = new WebClient())
                        {
                            wc.DownloadFile(dtmSchemaPath, schemaFile);
                        }
                    }
                }
            }
        }
    }
}
