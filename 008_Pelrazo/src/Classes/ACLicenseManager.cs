/*
 * Decides whether the add-in may run by sending a license GUID, the public IP returned by a lookup
 * service and the Windows user name to a license server, which must reply exactly "1". The result
 * is cached in static flags shared by all instances. Once any reply arrives,
 * IsValidApplicationLicense returns the cached result without a new request. A GUID the server
 * accepts is written to a .dat file beside the add-in DLL, and an uncached check reads it back
 * from there.
 */
#region Namespaces
using System;
using System.IO;
using System.Net;
using System.Security.Principal;
using Pelrazo.Forms;
using System.Windows.Forms;
#endregion

namespace Pelrazo.Classes
{
    public class ACLicenseManager
    {
        #region Data members
        private const string LICENSE_FILE_NAME = "License_Fi2Xml.dat";

        /// <summary>
        /// Result of the last server check, shared process-wide because it is static.
        /// </summary>
        public static bool IsApplicationLicensed{ get; set;}
        /// <summary>
        /// Set once the server returns any reply, accepted or not. Network failures leave it false,
        /// so the next check tries again.
        /// </summary>
        public static bool IsApplicationLicenseValidated{ get; set;}
        #endregion
        public ACLicenseManager()
        {
        }

        #region Methods
        /// <summary>
        /// The return value is the result from before the dialog opens, so a license entered in the
        /// dialog does not change what this call returns.
        /// </summary>
        public bool IsValidApplicationLicense_ElseShowMessageShowSettings()
        {
            var isValid = IsValidApplicationLicense();
            if (!isValid)
            {
                ACHelper.ShowLicenseMessageYouAreNotAuthorized();
                var frmLinenseSettings = new FrmLicenseSettings();
                frmLinenseSettings.StartPosition = FormStartPosition.CenterScreen;
                frmLinenseSettings.ShowDialog();
            }
            return isValid;
        } 
        /// <summary>
        /// Always contacts the server with the given GUID, ignoring the cache, and saves the GUID
        /// to the file if it is accepted.
        /// </summary>
        public bool ValidateApplicationLicenseForSettings(string guid)
        {
            return ValidateLicense(guid);
        } 
        public bool IsValidApplicationLicense()
        {
            if (IsApplicationLicenseValidated)
            {
                return IsApplicationLicensed;
            }
            return ValidateLicenseFromDATFile();
        }  
        private bool ValidateLicenseFromDATFile()
        {
            // Cleared first so that a missing file or rejected GUID leaves the cached state
            // unlicensed.
            IsApplicationLicensed = false;

            string licenseFilePath = GetLicensePathFile();
            if (File.Exists(licenseFilePath))
            {
                string guidNumber = GetLicenseGUID();
                return ValidateLicense(guidNumber);
            }
            return false;
        }
        private bool ValidateLicense(string guid)
        {
            // Both lookups handle their own errors. A failed IP lookup shows a message and sends
            // an empty ip value.
            var ipAddress = GetUserIPAddress();
            var userId = GetUserName();

            if (IsValidLicenseInfo(guid, ipAddress, userId))
            {
                IsApplicationLicensed = true;
                writeLicenseInfoToFile(guid);
            }
            else
            {
                IsApplicationLicensed = false;
            }
            return IsApplicationLicensed;
        }
        private bool IsValidLicenseInfo(string guid, string ipAddress, string userId)
        {
            var isValid = "0";
            string server = ACSettings.Instance.LicenseServerAddress;
            // An empty server setting falls back to the built-in address. The query values are
            // concatenated as they are, without encoding.
            string requestStr = (server == "" ? @"http://www.license-server.example/fi2/scripts/validate_license.php" : server) + "?guid=" + guid + "&ip=" + ipAddress+ "&username=" + userId;
            try
            {
                WebClient client = new WebClient();
                // Marked validated as soon as any reply arrives, even a rejection. If the request
                // throws, isValid stays "0".
                isValid = client.DownloadString(requestStr);
                IsApplicationLicenseValidated = true;
            }
            catch
            {
                ShowThrowInternetConnectionErrorMessage();
            }

            // Exact comparison, so a reply with surrounding whitespace or a newline counts as
            // invalid.
            return isValid == "1";
        } 
        private string GetUserIPAddress()
        {
            string userIPAddress = "";
            try
            {
                using (WebClient client = new WebClient())
                {
                    const string IP_ADDRESS_URL = @"http://icanhazip.com"; 
                    string lookup = ACSettings.Instance.IpAddressLookupAddress;
                    // An empty lookup setting falls back to the constant. The response is used
                    // verbatim, including any trailing newline.
                    userIPAddress = client.DownloadString(lookup == "" ? IP_ADDRESS_URL : lookup);
                }
            }
            catch
            {
                ShowThrowInternetConnectionErrorMessage();
            }
            return userIPAddress;
        }  
        private string GetUserName()
        {
            string userId = System.Security.Principal.WindowsIdentity.GetCurrent().Name;
            return userId;
        }  
        /// <summary>
        /// Overwrites the file so the GUID is its only line.
        /// </summary>
        private void writeLicenseInfoToFile(string guid)
        {
            string licenseFilePath = GetLicensePathFile();
            using (StreamWriter outputFile = new StreamWriter(licenseFilePath))
            {
                outputFile.WriteLine(guid);
                outputFile.Close();
            }
        }
        /// <summary>
        /// Returns only the first line. An empty file gives null from ReadLine, and a missing file
        /// gives an empty string.
        /// </summary>
        private string GetLicenseGUID()
        {
            string licenseGUID = "";
            string licenseFilePath = GetLicensePathFile();
            if (File.Exists(licenseFilePath))
            {
                using (StreamReader reader = new StreamReader(licenseFilePath))
                {
                    licenseGUID = reader.ReadLine();
                    reader.Close();
                }
            }
            return licenseGUID;
        }
        private string GetLicensePathFile()
        {
            string dllPath = ACHelper.GetDllPath();
            string filePath = dllPath + Path.DirectorySeparatorChar + LICENSE_FILE_NAME;
            return filePath;
        }
        /// <summary>
        /// Reports the error through ACHelper instead of throwing, so callers continue with their
        /// default values.
        /// </summary>
        private void ShowThrowInternetConnectionErrorMessage()
        {
            var e = new Exception("ERROR CODE: 00001, Please check your internet connection and try again!");
            ACHelper.ShowExceptionInfo(e);
        }
        #endregion
    }
}
