// Stand-in for GARDENIASafeLib.SafeLib, the maker's hardware-key (dongle) licence check.
// No hardware key can be reached here, so it always refuses: no feature is licensed, the key
// counts as not connected, and the status report says so.
using System.IO;

namespace GARDENIASafeLib
{
    public class SafeLib
    {
        private readonly string m_strDriverFolder;
        private string m_strStatus = "";

        /// <param name="strDriverFolder">Folder of the key driver (the application's Bin folder).</param>
        public SafeLib(string strDriverFolder)
        {
            m_strDriverFolder = strDriverFolder ?? "";
        }

        /// <summary>Always False: no key is connected, so no feature is granted.</summary>
        public bool verifyLicensedFeature(int iFeature)
        {
            m_strStatus = "Feature " + iFeature + ": no hardware key found"
                + (Directory.Exists(m_strDriverFolder) ? "" : " (driver folder " + m_strDriverFolder + " not found)") + ".";
            return false;
        }

        /// <summary>True: there is no hardware key on this machine.</summary>
        public bool IsKeyNotConnected()
        {
            return true;
        }

        /// <summary>The result of the last check, in words.</summary>
        public string GetReportStatus()
        {
            return m_strStatus == "" ? "No hardware key found." : m_strStatus;
        }
    }
}
