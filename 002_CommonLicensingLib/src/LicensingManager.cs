/*
 * Client side of a licensing service: instance methods wrap HTTP calls to a remote API, and static
 * methods create, read, save and check license files on this machine. Every remote call goes
 * through CallAPI (GET) or PostAPI (POST). Each call builds a fresh HttpClient from GetClient,
 * using the instance's host, port and optional proxy, and turns JSON replies into model objects
 * and failures into ApplicationException. A license is tied to the machine through
 * MachineAuthorizationCode, a SHA-1 of the device GUID from the static GetDeviceGUIDMethod, the
 * machine name and the product code; that code names the license file and is checked inside it.
 * The callback must be set before constructing an instance or using the file methods, which
 * otherwise fail. License files hold fixed-width padded lines whose text before a '|' is either a
 * plain value or a hash that GetLicenseInformation recomputes.
 */
using Newtonsoft.Json;
using System;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security.Cryptography;
using System.Text;
using System.Collections.Generic;
using System.Diagnostics;
using CommonLicensing.Lib.Models;

namespace CommonLicensing.Lib
{
    public class LicensingManager : IDisposable
    {
        /// <summary>
        /// Length, '|' separator included, that MakePaddedString pads every license file line to.
        /// </summary>
        private const int PADDED_LINE_LENGTH = 400;
        /// <summary>
        /// Supplies the device GUID that goes into MachineAuthorizationCode; being static, one
        /// assignment serves all instances and the static file methods, and the constructors refuse
        /// to run while it is null.
        /// </summary>
        public static Func<string> GetDeviceGUIDMethod;

        /// <summary>
        /// Host and port that BaseURI, and through it every request, is built from; only the
        /// constructors set them.
        /// </summary>
        string _host;
        int _port;

        /// <summary>
        /// Serializes obj as indented JSON, POSTs it to routePrefix/sMethod relative to BaseURI,
        /// and deserializes a successful JSON reply into TResult. A failure status throws
        /// ApplicationException carrying the response body, and so does a success with another
        /// media type. Unlike CallAPI, it does not unwrap AggregateException from the blocking
        /// waits.
        /// </summary>
        protected TResult PostAPI<TInput, TResult>(string routePrefix, string sMethod, TInput obj)
        {
            TResult oResult = default;

            string strPayload = JsonConvert.SerializeObject(obj, Formatting.Indented);
            var oData = new StringContent(strPayload, Encoding.UTF8, "application/json");

            using (HttpClient oClient = GetClient())
            {
                // .Result blocks the calling thread until the request completes, and any failure
                // surfaces as AggregateException.
                HttpResponseMessage response = oClient.PostAsync(routePrefix + "/" + sMethod, oData).Result;
                // The body is read before the status check because it serves both as the JSON to
                // deserialize and as the error text.
                string sErrorContent = response.Content.ReadAsStringAsync().Result;

                if (response.IsSuccessStatusCode)
                {
                    if (response.Content.Headers.ContentType.MediaType == "application/json")
                    {
                        oResult = JsonConvert.DeserializeObject<TResult>(sErrorContent);
                    }
                    else
                    {
                        throw new ApplicationException("The call you made was successful but did not return a JSON Formatted response.");
                    }
                }
                else
                {
                    throw new ApplicationException(sErrorContent);
                }
            }
            return oResult;
        }

        /// <summary>
        /// GET counterpart of PostAPI with the same success and error rules. An AggregateException
        /// from the blocking waits becomes an ApplicationException whose message has one line per
        /// nested inner exception, outermost first, with the original kept as inner exception.
        /// </summary>
        protected TResult CallAPI<TResult>(string routePrefix, string sMethod)
        {
            TResult oResult = default;

            try
            {
                using (HttpClient oClient = GetClient())
                {
                    HttpResponseMessage response = oClient.GetAsync(routePrefix + "/" + sMethod).Result;
                    string sErrorContent = response.Content.ReadAsStringAsync().Result;

                    if (response.IsSuccessStatusCode)
                    {
                        if (response.Content.Headers.ContentType.MediaType == "application/json")
                        {
                            oResult = JsonConvert.DeserializeObject<TResult>(sErrorContent);
                        }
                        else
                        {
                            throw new ApplicationException("The call you made was successful but did not return a JSON Formatted response.");
                        }
                    }
                    else
                    {
                        throw new ApplicationException(sErrorContent);
                    }
                }
            }
            catch (AggregateException ag)
            {
                var sb = new StringBuilder();
                // Follows only the InnerException chain, not every member of InnerExceptions; for
                // example, an HttpRequestException wrapping a socket error gives two lines.
                for (Exception ex= ag.InnerException; ex != null; ex = ex.InnerException )
                {
                    sb.AppendLine(ex.Message);
                }
                throw new ApplicationException(sb.ToString(), ag);
            }
            return oResult;
        }

        /// <summary>
        /// Creates a new HttpClient for each call, optionally routed through an HTTP proxy with
        /// network credentials from ProxyInfo. It sets BaseURI as the base address, asks for JSON
        /// and adds the API_KEY header from Settings; the caller's using block disposes it.
        /// </summary>
        HttpClient GetClient()
        {
            HttpClient oClient = null;
            if (_proxyInfo == null)
            {
                oClient = new HttpClient();
            }
            else
            {
                var oHandler = new HttpClientHandler();
                // The proxy itself is always addressed over http.
                var strUri = string.Format("http://{0}:{1}", ProxyInfo.Host, ProxyInfo.Port);
                oHandler.Proxy = new System.Net.WebProxy(strUri);
                oHandler.Proxy.Credentials = new System.Net.NetworkCredential(ProxyInfo.UserName, ProxyInfo.Password, ProxyInfo.Domain);
                oHandler.UseProxy = true;
                oClient = new HttpClient(oHandler);
            }
            // Relative routes such as "licensing/mostrecent?count=5" are appended after the
            // trailing slash of BaseURI.
            oClient.BaseAddress = new Uri(BaseURI);
            oClient.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
            oClient.DefaultRequestHeaders.Add("API_KEY", Settings.API_KEY);
            return oClient;
        }

        /// <summary>
        /// Looks up one license by its numeric id, wrapped in the server's GenericResult.
        /// </summary>
        public GenericResult<LicenseInfo> GetLicenseInfo(int iId)
        {
            return CallAPI<GenericResult<LicenseInfo>>("licensing", "licenseinfobyid/?id=" + iId.ToString());
        }

        /// <summary>
        /// Returns every license with this serial number as a list, unlike the serial-plus-product
        /// overload below, which expects one.
        /// </summary>
        public GenericResult<List<LicenseInfo>> GetLicenseInfo(string sSerialNumber)
        {
            return CallAPI<GenericResult<List<LicenseInfo>>>("licensing", "licenseinfobyserno/?ser=" + sSerialNumber);
        }

        public GenericResult<LicenseInfo> GetLicenseInfo(string sSerialNumber, string sProductCode)
        {
            return CallAPI<GenericResult<LicenseInfo>>("licensing", "licenseinfobysernoproduct?ser=" + sSerialNumber + "&pc=" + sProductCode);
        }

        public List<LicenseInfo> FindLicenseInfo(string sMatch)
        {
            return CallAPI<List<LicenseInfo>>("licensing", "findlicenseinfo?match=" + sMatch);
        }

        public List<LicenseInfo> FindMostRecentLicenseInfo(int count)
        {
            return CallAPI<List<LicenseInfo>>("licensing", "mostrecent?count=" + count.ToString());
        }

        /// <summary>
        /// string.Format writes the bools as "True" or "False"; days 30, full true, trials false
        /// gives expiring?days=30&amp;full=True&amp;trials=False.
        /// </summary>
        public List<LicenseInfo> FindExpiringLicenseInfo(int days, bool full, bool trials)
        {
            return CallAPI<List<LicenseInfo>>("licensing", string.Format("expiring?days={0}&full={1}&trials={2}", days, full, trials));
        }

        /// <summary>
        /// Sends this machine's authorization code for the product, so deactivation refers to the
        /// current machine.
        /// </summary>
        public GenericResult<string> DeactivateLicense(string sSerialNumber, string sProductCode)
        {
            string strMac = MachineAuthorizationCode(sProductCode);
            return CallAPI<GenericResult<string>>("licensing", "deactivatelicense?ser=" + sSerialNumber + "&pc=" + sProductCode + "&mac=" + strMac);
        }

        /// <summary>
        /// Uses the caller's machine code instead of computing the current machine's.
        /// </summary>
        public GenericResult<byte[]> ActivateLicense(string sSerialNumber, string sProductCode, string sMAC)
        {
            return CallAPI<GenericResult<byte[]>>("licensing", "activatelicense?ser=" + sSerialNumber + "&pc=" + sProductCode + "&mac=" + sMAC);
        }

        /// <summary>
        /// Activates for the current machine by computing its MachineAuthorizationCode first.
        /// </summary>
        public GenericResult<byte[]> ActivateLicense(string sSerialNumber, string sProductCode)
        {
            string strMac = MachineAuthorizationCode(sProductCode);
            return CallAPI<GenericResult<byte[]>>("licensing", "activatelicense?ser=" + sSerialNumber + "&pc=" + sProductCode + "&mac=" + strMac);
        }

        public GenericResult<LicenseInfo> ResetActivations(string sSerialNumber, string sProductCode)
        {
            return CallAPI<GenericResult<LicenseInfo>>("licensing", "resetlicense?ser=" + sSerialNumber + "&pc=" + sProductCode);
        }

        public GenericResult<string> UpdateUsage(string sSerialNumber, string sProductCode, string sVersion)
        {
            return CallAPI<GenericResult<string>>("licensing", "updateusage?ser=" + sSerialNumber + "&pc=" + sProductCode + "&ver=" + sVersion);
        }

        /// <summary>
        /// The eight values fill the query placeholders in order; bools appear as True or False and
        /// null strings as empty text.
        /// </summary>
        public GenericResult<List<string>> CreateLicenses(string productCode, string fullName, string company, string email, int licenseCount, int numberOfDays, string productOptions, bool forceNewLicense)
        {
            string strQuery = "?pc={0}&fullname={1}&company={2}&email={3}&liccount={4}&numberofdays={5}&opts={6}&force={7}";
            return CallAPI<GenericResult<List<string>>>("licensing", "createlicenses" + string.Format(strQuery, productCode, fullName, company, email, licenseCount, numberOfDays, productOptions, forceNewLicense));
        }

        /// <summary>
        /// The only POST route: the whole LicenseInfo travels in the JSON body.
        /// </summary>
        public GenericResult<LicenseInfo> UpdateLicense(LicenseInfo licenceInfo)
        {
            return PostAPI<LicenseInfo, GenericResult<LicenseInfo>>("licensing", "updatelicense", licenceInfo);
        }

        public GenericResult<string> DeleteLicense(int iId)
        {
            return CallAPI<GenericResult<string>>("licensing", "deletelicense/?id=" + iId.ToString());
        }

        /// <summary>
        /// Usage statistics come from the "usage" route prefix rather than "licensing".
        /// </summary>
        public List<VersionCounts> VersionCounts()
        {
            return CallAPI<List<VersionCounts>>("usage", "getversioncounts");
        }

        public List<UsageInfo> FindUsageInfo(int count, bool byDate)
        {
            // byDate.ToString() writes "True" or "False" into the query.
            return CallAPI<List<UsageInfo>>("usage", "usageinfo?count=" + count.ToString() + "&bydate=" + byDate.ToString());
        }

        public List<ActivationInfo> FindActivationInfo(int count, bool isDeactivation)
        {
            // isDeactivation selects between activation and deactivation records on the server.
            return CallAPI<List<ActivationInfo>>("activation", string.Format("activationinfo?count={0}&deactivations={1}", count, isDeactivation.ToString()));
        }

        public List<Transaction> Transactions()
        {
            return CallAPI<List<Transaction>>("transaction", "gettransactions");
        }

        /// <summary>
        /// The transaction id goes into the query as given.
        /// </summary>
        public Transaction GetTransaction(string transactionId)
        {
            return CallAPI<Transaction>("transaction", "gettransaction?transactionId=" + transactionId);
        }

        /// <summary>
        /// Optional proxy that GetClient reads on every request, so a change affects later calls
        /// only.
        /// </summary>
        private ProxyInfo _proxyInfo = null;

        public ProxyInfo ProxyInfo
        {
            get { return _proxyInfo; }
            set { _proxyInfo = value; }
        }

        /// <summary>
        /// Takes host and port from Settings.LicensingBaseURL; a URL without a port gets its
        /// scheme's default, such as 80 for http.
        /// </summary>
        public LicensingManager(ProxyInfo oProxyInfo = null)
        {
            if(GetDeviceGUIDMethod == null)
                throw new Exception("A static callback for getting Device GUIDs has not been set.");

            var baseUri = new Uri(Settings.LicensingBaseURL);
            _host = baseUri.Host;
            _port = baseUri.Port;
            _proxyInfo = oProxyInfo;
            // The property is static, so constructing any instance replaces a product name the
            // caller set earlier, with null when there is no entry assembly.
            ImpersonatedProductName = CommonHelpers.GetVersionInfo()?.ProductName;
        }

        /// <summary>
        /// Same as the first constructor but with an explicit host and a port that defaults to 80.
        /// </summary>
        public LicensingManager(string sHost, int iPort = 80, ProxyInfo oProxyInfo = null)
        {
            if (GetDeviceGUIDMethod == null)
                throw new Exception("A static callback for getting Device GUIDs has not been set.");

            _host = sHost;
            _port = iPort;
            _proxyInfo = oProxyInfo;
            ImpersonatedProductName = CommonHelpers.GetVersionInfo()?.ProductName;
        }

        /// <summary>
        /// Product name GetLicensePath uses for the license folder; when null or empty, the entry
        /// assembly's product name is used instead.
        /// </summary>
        public static string ImpersonatedProductName { get; set; }

        public static string BaseURL { get; set; }

        /// <summary>
        /// Always http, with the constructor's host and port and a trailing slash so that relative
        /// routes append directly.
        /// </summary>
        public string BaseURI => string.Format("http://{0}:{1}/", _host, _port.ToString());

        /// <summary>
        /// The message helpers fill the LicensingStrings templates, with the serial number as {0}
        /// and the product code as {1}.
        /// </summary>
        public static string MultipleLicenseMessage(string sSerialNumber, string sProductCode)
        {
            return string.Format(LicensingStrings.MultipleLicenseForSerNoProduct, sSerialNumber, sProductCode);
        }

        public static string NoLicenseMessage(int iId)
        {
            return string.Format(LicensingStrings.NoLicenseForId, iId);
        }

        public static string NoLicenseMessage(string sSerialNumber, string sProductCode)
        {
            return string.Format(LicensingStrings.NoLicenseForSerNoProduct, sSerialNumber, sProductCode);
        }

        public static string NoLicenseMessage(string sSerialNumber)
        {
            return string.Format(LicensingStrings.NoLicenseForSerNo, sSerialNumber);
        }

        /// <summary>
        /// Returns the folder CompanyName/ProductName, creating it if needed. On Unix-like systems
        /// it sits under the per-user local application data, elsewhere under the machine-wide
        /// common application data. The company name comes from the entry assembly; the product
        /// name comes from ImpersonatedProductName when set.
        /// </summary>
        public static string GetLicensePath()
        {
            string strPath = null;
            string strCompanyName = null;
            string strProductName = null;

            System.Diagnostics.FileVersionInfo verInfo = CommonHelpers.GetVersionInfo();
            strCompanyName = verInfo.CompanyName;
            strProductName = string.IsNullOrEmpty(ImpersonatedProductName) ? verInfo.ProductName : ImpersonatedProductName;

            if (Environment.OSVersion.VersionString.ToLower().Contains("unix"))
                strPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
            else
                strPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            strPath = System.IO.Path.Combine(strPath, strCompanyName, strProductName);
            // CreateDirectory also creates any missing parent folders.
            if (!Directory.Exists(strPath))
                Directory.CreateDirectory(strPath);
            return strPath;
        }

        /// <summary>
        /// Only the SHA-1 hex of the value is kept, padded like any other line.
        /// </summary>
        private static string MakeEncryptedPaddedString(string sString)
        {
            return MakePaddedString(CommonHelpers.CreateSHAHash(sString));
        }

        /// <summary>
        /// Appends '|' and then random letters until the line reaches PADDED_LINE_LENGTH; a
        /// 40-character hash gets '|' at index 40 and 359 filler letters. A value of 399 characters
        /// or more gets only the '|'.
        /// </summary>
        private static string MakePaddedString(string sString)
        {
            string strRet = null;

            Random rnd = new Random();

            strRet = sString + "|";

            while (strRet.Length < PADDED_LINE_LENGTH)
            {
                // Random.Next excludes its upper bound, so filler letters run from 'A' to 'Y';
                // only the text before the first '|' is ever read back.
                strRet = strRet + Convert.ToChar(rnd.Next(65, 90));
            }

            return strRet;

        }

        /// <summary>
        /// Returns the text before the first '|'. It returns empty when there is no '|' or the line
        /// starts with one, so an empty value written by MakePaddedString reads back as empty, and
        /// a value that itself contains '|' is cut there. A null line at end of file throws, which
        /// GetLicenseInformation catches.
        /// </summary>
        private static string ExtractPaddedString(string sInfo)
        {
            string strResult = "";
            int pos = 0;

            pos = sInfo.IndexOf("|");

            if (pos > 0)
            {
                strResult = sInfo.Substring(0, pos);
            }
            return strResult;
        }

        /// <summary>
        /// Builds license file text of thirteen padded lines and a final empty line, or returns an
        /// empty string when sSerialNumber is null or empty. The order must match what
        /// GetLicenseInformation reads: hashed product code, hashed machine code, three hashed
        /// placeholders, the expiry day number hashed and then plain, hashed serial, then plain
        /// full name, company, email, serial and product options.
        /// </summary>
        public static string CreateLicenseString(string sProductCode, string sFullName, string sCompany, string sEmail, string sMachAuthCode, string sSerialNumber, DateTime dtExpiryDate, string sProductOptions)
        {
            StringWriter oWriter = new StringWriter();
            string strTemp = null;
            string strRet = "";

            try
            {
                if (!string.IsNullOrEmpty(sSerialNumber))
                {
                    oWriter.WriteLine(MakeEncryptedPaddedString(sProductCode.Trim()));
                    oWriter.WriteLine(MakeEncryptedPaddedString(sMachAuthCode.Trim()));

                    oWriter.WriteLine(MakeEncryptedPaddedString("NOTUSED"));
                    oWriter.WriteLine(MakeEncryptedPaddedString("NOTUSED"));

                    oWriter.WriteLine(MakeEncryptedPaddedString("NOTUSED"));
                    // Expiry is stored as the whole OLE Automation day number of the date, so a
                    // date whose OADate is 45000.0 gives "45000"; the reader turns it back with
                    // FromOADate.
                    strTemp = Convert.ToInt32(dtExpiryDate.Date.ToOADate()).ToString();
                    oWriter.WriteLine(MakeEncryptedPaddedString(strTemp));
                    // GetLicenseInformation accepts the file only if the hash on the line before
                    // equals the hash of this plain value.
                    oWriter.WriteLine(MakePaddedString(strTemp));
                    oWriter.WriteLine(MakeEncryptedPaddedString(sSerialNumber.Trim()));

                    oWriter.WriteLine(MakePaddedString(sFullName));
                    oWriter.WriteLine(MakePaddedString(sCompany));
                    oWriter.WriteLine(MakePaddedString(sEmail));
                    // This plain serial is the copy GetLicenseInformation reports as SerialNumber.
                    oWriter.WriteLine(MakePaddedString(sSerialNumber.Trim()));
                    // Null options become "" so that Trim works, and the options line is always
                    // written.
                    if (string.IsNullOrEmpty(sProductOptions))
                        sProductOptions = "";
                    oWriter.WriteLine(MakePaddedString(sProductOptions.Trim()));

                    oWriter.WriteLine("");
                    strRet = oWriter.ToString();
                }
            }
            catch(Exception ex)
            {
                throw ex;
            }
            finally
            {
                oWriter.Close();
            }
            return strRet;
        }

        #region Public Static Methods
        #region IDisposable Support
        /// <summary>
        /// Set once Dispose runs; the class keeps no disposable fields, so disposing only sets this
        /// flag.
        /// </summary>
        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                }
                disposedValue = true;
            }
        }
        public void Dispose()
        {
            Dispose(true);
        }
        #endregion

        /// <summary>
        /// Reads the installed license and, if it is valid, splits ProductOptions on ':', '|', ','
        /// and ';', then trims and lowercases each part and optionCode alike. For example, options
        /// "Pro, Export;Beta" contain "export" but not "ex". An invalid or missing license gives
        /// false.
        /// </summary>
        public static bool HasProductOption(string sProductCode, string optionCode)
        {
            bool bRet = false;
            var oInstalledLic = GetLicenseInformation(sProductCode);

            if (oInstalledLic.IsValid)
            {
                var lstOptions = oInstalledLic.ProductOptions.Split(":|,;".ToArray()).Select(o => o.ToLower().Trim()).ToList();
                bRet = lstOptions.Contains(optionCode.ToLower().Trim());
            }
            return bRet;
        }

        /// <summary>
        /// True when at least one of optionCodes is among the license's options, not only when all
        /// are; ["beta","gold"] against "Pro, Export;Beta" gives true.
        /// </summary>
        public static bool HasProductOptions(string sProductCode, string[] optionCodes)
        {
            bool bRet = false;
            var oInstalledLic = GetLicenseInformation(sProductCode);

            if (oInstalledLic.IsValid)
            {
                var lstOptions = oInstalledLic.ProductOptions.Split(":|,;".ToArray()).Select(o => o.ToLower().Trim()).ToList();
                var lstParams = optionCodes.Select(o => o.ToLower().Trim()).ToList();

                bRet = lstOptions.Intersect(lstParams).Any();
            }
            return bRet;
        }

        /// <summary>
        /// Deletes this machine's license file for the product; returns false only when no file
        /// existed.
        /// </summary>
        public static bool DeleteLicense(string sProductCode)
        {
            bool bRet = false;

            string strLicenceFile = GetFullLicenseFileName(sProductCode);
            if (System.IO.File.Exists(strLicenceFile))
            {
                System.IO.File.Delete(strLicenceFile);
                bRet = true;
            }
            return bRet;
        }

        /// <summary>
        /// Converts the code to bytes with Encoding.Default, the platform's default encoding,
        /// before writing it as the license file.
        /// </summary>
        public static bool SaveLicenseData(string sProductCode, string sManualActivationResponseCode, Func<string, bool> handleLicenseFileSecurity)
        {
            byte[] arrData = null;
            arrData = System.Text.Encoding.Default.GetBytes(sManualActivationResponseCode);
            return SaveLicenseData(sProductCode, arrData, handleLicenseFileSecurity);
        }

        /// <summary>
        /// Replaces any existing license file with byData, then passes its path to the optional
        /// callback. The callback's result is ignored, and the method returns true whenever nothing
        /// throws.
        /// </summary>
        public static bool SaveLicenseData(string sProductCode, byte[] byData, Func<string, bool> handleLicenseFileSecurity)
        {
            string strLicenceFile = GetFullLicenseFileName(sProductCode);
            if (System.IO.File.Exists(strLicenceFile))
                System.IO.File.Delete(strLicenceFile);
            System.IO.File.WriteAllBytes(strLicenceFile, byData);
            handleLicenseFileSecurity?.Invoke(strLicenceFile);
            return true;
        }

        /// <summary>
        /// Reads this machine's license file for the product into an InstalledLicense. The file is
        /// valid only if the first field equals the hash of sProductCode, the second the hash of
        /// the current machine code, the sixth the hash of the plain expiry in the seventh, and
        /// that expiry is today or later. A missing file, a mismatch, expiry or a read error leaves
        /// IsValid false and explains why in StatusMessage; the method catches every exception from
        /// these steps.
        /// </summary>
        public static InstalledLicense GetLicenseInformation(string sProductCode)
        {
            string sFullName = "Unknown";
            string sEmail = "Unknown";
            string sCompany = "Unknown";
            string sProducOptions = null;
            string sDisplayName = "";
            DateTime dt;
            var oLicense = new InstalledLicense();

            try
            {
                string strLicFile = GetFullLicenseFileName(sProductCode);

                if (File.Exists(strLicFile))
                {
                    using (var oReader = new StreamReader(strLicFile))
                    {
                        // Fields are read in the order CreateLicenseString writes them; the three
                        // placeholder fields go into strTemp only to skip them.
                        var strCode = ExtractPaddedString(oReader.ReadLine());
                        var strMach = ExtractPaddedString(oReader.ReadLine());
                        string strTemp = ExtractPaddedString(oReader.ReadLine());
                        strTemp = ExtractPaddedString(oReader.ReadLine());
                        strTemp = ExtractPaddedString(oReader.ReadLine());
                        var strExpiry = ExtractPaddedString(oReader.ReadLine());
                        // strNumDays receives the plain expiry day number that follows its hash.
                        var strNumDays = ExtractPaddedString(oReader.ReadLine());

                        // Later fields are optional: each is read only while data remains,
                        // otherwise the defaults above stay ("Unknown", empty or null); the hashed
                        // serial read here is not used.
                        if (!oReader.EndOfStream)
                        {
                            var strSer = ExtractPaddedString(oReader.ReadLine());
                        }

                        if (!oReader.EndOfStream)
                            sFullName = ExtractPaddedString(oReader.ReadLine());

                        if (!oReader.EndOfStream)
                            sCompany = ExtractPaddedString(oReader.ReadLine());

                        if (!oReader.EndOfStream)
                            sEmail = ExtractPaddedString(oReader.ReadLine());

                        // This field is the plain serial number, reported below as SerialNumber.
                        if (!oReader.EndOfStream)
                            sDisplayName = ExtractPaddedString(oReader.ReadLine());

                        if (!oReader.EndOfStream)
                            sProducOptions = ExtractPaddedString(oReader.ReadLine());


                        // Each check recomputes a hash and compares it with the stored text, so
                        // the file matches only on the machine and product it was made for, and an
                        // edited plain expiry fails the third comparison.
                        if ((strCode == CommonHelpers.CreateSHAHash(sProductCode)) && (strMach == CommonHelpers.CreateSHAHash(MachineAuthorizationCode(sProductCode))) && (strExpiry == CommonHelpers.CreateSHAHash(strNumDays)))
                        {
                            dt = DateTime.FromOADate(Convert.ToDouble(strNumDays));
                            oLicense.ExpiryDate = dt;
                            // Compared with today's date, so the license stays valid through its
                            // whole expiry day.
                            if (dt >= DateTime.Now.Date)
                            {
                                oLicense.IsValid = true;
                                oLicense.FullName = sFullName;
                                oLicense.Company = sCompany;
                                oLicense.Email = sEmail;
                                oLicense.SerialNumber = sDisplayName;
                                // The file name is "lic." plus the machine code, so its extension
                                // without the dot is that code.
                                oLicense.MachineAuthorizationCode = Path.GetExtension(strLicFile).Replace(".", "");
                                oLicense.ProductCode = sProductCode;
                                oLicense.ProductOptions = sProducOptions;
                                // DaysToExpiry rounds the remaining time to a whole number of
                                // days.
                                oLicense.StatusMessage = "Your License is Valid and expires in " + oLicense.DaysToExpiry.ToString() + " Days.";
                            }
                            else
                            {
                                oLicense.StatusMessage = "Your license Expired On " 
                                    + oLicense.ExpiryDate.Value.ToLongDateString() 
                                    + ".\nIf you have renewed your serial number Or aquired a New one you can simply reactivate it now, otherwise contact " 
                                    + Settings.CompanyName 
                                    + " support for help.";
                            }
                        }
                        else
                        {
                            oLicense.StatusMessage = "The details In your License File Do Not match those you used To License the Product.";
                        }
                    }
                }
                else
                {
                    oLicense.StatusMessage = "A License File could Not be found, this product Is Not Licensed.";
                }
            }
            catch (Exception ex)
            {
                // Reached for truncated or unreadable files, malformed numbers or an unset device
                // GUID callback; the exception text is appended to the message.
                oLicense.StatusMessage = "A License File was found, but it appeared To be invalid. The error was :" 
                    + Environment.NewLine 
                    + Environment.NewLine 
                    + ex.Message;
            }
            return oLicense;
        }

        /// <summary>
        /// Both the folder and the file name depend on the entry assembly and on
        /// GetDeviceGUIDMethod.
        /// </summary>
        public static string GetFullLicenseFileName(string sProductCode)
        {
            return System.IO.Path.Combine(GetLicensePath(), GetLicenseFileName(sProductCode));
        }

        public static string GetLicenseFileName(string sProductCode)
        {
            // One file per product and machine, since the machine code mixes in both.
            return "lic." + MachineAuthorizationCode(sProductCode);
        }

        /// <summary>
        /// SHA-1 of the device GUID, machine name and product code joined without separators;
        /// changing any of them, such as renaming the machine, yields a different code and thus a
        /// different license file name.
        /// </summary>
        public static string MachineAuthorizationCode(string sProductCode)
        {
            return CommonHelpers.CreateSHAHash(GetUUID() + Environment.MachineName + sProductCode);
        }

        /// <summary>
        /// Throws when the callback is unset; the constructors check it as well, but static callers
        /// reach this without constructing an instance.
        /// </summary>
        private static string GetUUID()
        {
            if (GetDeviceGUIDMethod == null)
                throw new Exception("A callback for getting Device GUIDs has not been set.");
            return GetDeviceGUIDMethod();
        }
        #endregion
    }

    /// <summary>
    /// Format templates for the message helpers; as public static fields they can be replaced, but
    /// replacements must keep the same placeholders.
    /// </summary>
    public static class LicensingStrings
    {
        public static string NoLicenseForId = "No Licenses were found for the requested License Id [{0}]";
        public static string NoLicenseForSerNoProduct = "No Licenses were found for the requested Serial Number [{0}] and Product [{1}]";
        public static string NoLicenseForSerNo = "No Licenses were found for the requested Serial Number [{0}]";
        public static string MultipleLicenseForSerNoProduct = "There are multiple Licenses for the Serial Number [{0}] for Product [{1}]";
    }
}
