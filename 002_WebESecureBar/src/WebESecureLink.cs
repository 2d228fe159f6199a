/*
 * Holds the toolbar's shared static state for the current token and its site policy, plus the
 * routines that store and read saved web logins. IErest rebuilds the restricted, permitted and
 * excluded domain lists from XML files in the system folder, using TokenSerial and IsLoggedIn to
 * decide which entries apply; IsRestrictedSite, IsPermittedSite and IsCurrenTokenExcludedThisURL
 * then match host names or URLs against those lists. Logins live in two stores: encrypted XML
 * files under webEsecurePath\Meta\Data named after TokenSerial, and one encrypted object with a
 * fixed label on the token itself. Each save appends a Login element whose Serial is one above the
 * highest present. The file and token routines depend on TokenSerial, which IsRegisteredToken
 * sets, and on webEsecurePath, which readWEBeSECUREpath sets. TokenSerial is used as part of each
 * file name, as the root element name and as the CODEC key.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace WebESecureBar
{
    public class WebESecureLink
    {
        /// <summary>
        /// State variable for logged in status on token
        /// </summary>
        public static bool IsLoggedIn = false;

        /// <summary>
        /// State variable for Token Presence
        /// </summary>
        public static bool IsTokenPresent = false;

        /// <summary>
        /// common slot no variable for easy access that stores the current token slot location
        /// </summary>
        public static int Slot_No = -1;

        /// <summary>
        /// common token reader object for easy access
        /// </summary>
        public static NewTokenDLL.Info ET = new NewTokenDLL.Info();

        /// <summary>
        /// token serial number
        /// </summary>
        public static string TokenSerial = "";

        /// <summary>
        /// passswor given to login to token
        /// </summary>
        public static string PasswordGiven = "";

        /// <summary>
        /// application path variable where the binary is stored, read from the registry by readWEBeSECUREpath
        /// </summary>
        public static string webEsecurePath = "";

        /// <summary>
        /// index of current user data in common folders
        /// </summary>
        public static int TokenAccountIndex = -1;

        public static bool SettingsAskOnEveryLogin = false;
        public static bool SettingsSiteLockTokenAndPassword = true;
        public static bool SettingsDefaultProfileOnToken = false;
        public static bool SettingsGroupProfiles = false;



        /// <summary>
        /// state variable to say that the web esecure bar is to handle the direct login
        /// </summary>
        public static bool directLogin = false;

        /// <summary>
        /// direct login element
        /// </summary>
        public static WebESecureLink.loginElement directLE = new WebESecureLink.loginElement();

        /// <summary>
        /// login elemnt to hold details of captured login element
        /// </summary>
        public struct loginElement
        {
            /// <summary>
            /// The three save methods write accountName, siteUrl, userName, password and the three
            /// field names; the stored Domain is derived from siteUrl through getDomainFromURL, not
            /// taken from domainName.
            /// </summary>
            public string accountName;
            public string Serial;
            public string siteUrl;
            public string userName;
            public string password;
            public string userNameField;
            public string passwordField;
            public string submitField;
            public bool IsInToken;
            public string domainName;
        }

        /// <summary>
        /// RestrictedDomains and RestrictedDomainsBy are filled in step by IErest from the same XML
        /// node, so index i in one matches index i in the other, and an index returned by
        /// IsRestrictedSite can be looked up in RestrictedDomainsBy; the Permitted pair lines up
        /// the same way.
        /// </summary>
        public static System.Collections.ArrayList RestrictedDomains = new System.Collections.ArrayList();
        public static System.Collections.ArrayList RestrictedDomainsBy = new System.Collections.ArrayList();
        public static System.Collections.ArrayList PermittedDomains = new System.Collections.ArrayList();
        public static System.Collections.ArrayList PermittedDomainsBy = new System.Collections.ArrayList();
        /// <summary>
        /// Holds only entries whose TokenRegID equals the current TokenSerial;
        /// IsCurrenTokenExcludedThisURL matches them as substrings.
        /// </summary>
        public static System.Collections.ArrayList ExcludedDomains = new System.Collections.ArrayList();
        /// <summary>
        /// Set by IErest when IE/BlockAll/Value reads "true" in any letter case, with
        /// IsRestrictAllSitesBy taken from the sibling TokenID.
        /// </summary>
        public static bool IsRestrictAllSites = false;
        public static string IsRestrictAllSitesBy = "";
        
        /// <summary>
        /// Function to check if a URL's host is one of restricted sites or under one, returns -1 if not found, else returns the index
        /// </summary>
        /// <param name="thisURL">The host name of the URL for checking</param>
        /// <returns></returns>
        public static int IsRestrictedSite(String thisURL)
        { 
            string currEntry = "";
            // Lower-casing both sides makes the match case-insensitive; a null argument throws
            // here.
            thisURL = thisURL.ToLower();
            
            System.Collections.IEnumerator E = RestrictedDomains.GetEnumerator();
            int index = 0;

            while (E.MoveNext())
            {
                currEntry = (string)E.Current;
                currEntry = currEntry.ToLower();
                // Matches the exact host or any subdomain: for entry example.com, "example.com"
                // and "mail.example.com" both return its index, but "badexample.com" does not,
                // because the leading dot is required.
                if (thisURL == currEntry || thisURL.EndsWith("." + currEntry))
                    return index;
                index++;
            }

            // Reached when the list is empty or no entry matches.
            return -1;
        }

        /// <summary>
        /// Uses the same exact-or-subdomain match as IsRestrictedSite, run against
        /// PermittedDomains, and returns the first matching index or -1.
        /// </summary>
        public static int IsPermittedSite(String thisURL)
        {
            string currEntry = "";
            thisURL = thisURL.ToLower();

            System.Collections.IEnumerator E = PermittedDomains.GetEnumerator();
            int index = 0;

            while (E.MoveNext())
            {
                currEntry = (string)E.Current;
                currEntry = currEntry.ToLower();
                if (thisURL == currEntry || thisURL.EndsWith("." + currEntry))
                    return index;
                index++;
            }

            return -1;
        }

        /// <summary>
        /// Rebuilds the domain lists from two XML files in the system folder. If the first file is
        /// absent, the restricted and permitted lists keep their old contents. If it exists, they
        /// are cleared first, and any failure while parsing stops the fill silently and leaves the
        /// lists partly filled; a missing element is one such failure, because SelectSingleNode
        /// returns null.
        /// </summary>
        public static void IErest()
        {
            if (File.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) + "\\WINSdx11.dll"))
            {
                RestrictedDomains.Clear();
                RestrictedDomainsBy.Clear();
                PermittedDomains.Clear();
                PermittedDomainsBy.Clear();

                XmlDocument XDOC = new XmlDocument();
                // With a null resolver, the loader does not fetch external DTDs or entities named
                // in the file.
                XDOC.XmlResolver = null;

                try
                {
                    XDOC.Load(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) + "\\WINSdx11.dll");
                    XmlNodeList XNodeList;
                    XmlNode blockAllnode = XDOC.SelectSingleNode("IE/BlockAll/Value");
                    XmlNode blockAlltokenNode = XDOC.SelectSingleNode("IE/BlockAll/TokenID");
                    // If the Value element is absent, the resulting exception ends the whole load
                    // here, before any domain is added.
                    if (blockAllnode.InnerText.ToLower() == "true")
                    {
                        IsRestrictAllSitesBy = blockAlltokenNode.InnerText;
                        IsRestrictAllSites = true;
                    }
                    else
                    {
                        IsRestrictAllSites = false;
                        IsRestrictAllSitesBy = "";
                    }
                    // With a known token, other tokens' restricted domains always apply and this
                    // token's own entries apply only while it is not logged in. With no
                    // TokenSerial, every entry is restricted. PermittedDomains takes every entry
                    // in both branches.
                    if(TokenSerial.Length > 0)
                    {
                        XNodeList = XDOC.SelectNodes("IE/Domains");
                        foreach (XmlNode node in XNodeList)
                        {
                            if (node.SelectSingleNode("TokenRegID").InnerText.ToLower() == TokenSerial.ToLower())
                            {
                                if(!IsLoggedIn)
                                {
                                    RestrictedDomains.Add(node.SelectSingleNode("DomainName").InnerText.ToLower());
                                    RestrictedDomainsBy.Add(node.SelectSingleNode("TokenRegID").InnerText.ToLower());
                                }
                            }
                            else
                            {
                                RestrictedDomains.Add(node.SelectSingleNode("DomainName").InnerText.ToLower());
                                RestrictedDomainsBy.Add(node.SelectSingleNode("TokenRegID").InnerText.ToLower());
                            }
                        }
                        XNodeList = XDOC.SelectNodes("IE/PDomains");
                        foreach (XmlNode node in XNodeList)
                        {
                            PermittedDomains.Add(node.SelectSingleNode("DomainName").InnerText.ToLower());
                            PermittedDomainsBy.Add(node.SelectSingleNode("TokenRegID").InnerText.ToLower());
                        }

                        XmlDocument ExDoc = new XmlDocument();
                        ExDoc.XmlResolver = null;
                        try
                        {
                            ExDoc.Load(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) + "\\WINSax12.dll");
                            XmlNodeList Excludednodes = ExDoc.SelectNodes("IE/Domains");
                            foreach (XmlNode node in Excludednodes)
                            {
                                if (node.SelectSingleNode("TokenRegID").InnerText.ToLower() == TokenSerial.ToLower())
                                {
                                    ExcludedDomains.Add(node.SelectSingleNode("DomainName").InnerText.ToLower());
                                }
                            }
                        }
                        catch (Exception)
                        { }
                    }
                    else
                    {
                        XNodeList = XDOC.SelectNodes("IE/Domains");
                        foreach (XmlNode node in XNodeList)
                        {
                            RestrictedDomains.Add(node.SelectSingleNode("DomainName").InnerText.ToLower());
                            RestrictedDomainsBy.Add(node.SelectSingleNode("TokenRegID").InnerText.ToLower());
                        }
                        XNodeList = XDOC.SelectNodes("IE/PDomains");
                        foreach (XmlNode node in XNodeList)
                        {
                            PermittedDomains.Add(node.SelectSingleNode("DomainName").InnerText.ToLower());
                            PermittedDomainsBy.Add(node.SelectSingleNode("TokenRegID").InnerText.ToLower());
                        }
                    }

                }
                catch
                { }
            }

            // Clears and rebuilds ExcludedDomains from the second file, keeping only DomainName
            // entries whose TokenRegID equals TokenSerial, ignoring case. With no TokenSerial the
            // list is left empty; if the file is absent, the list keeps its previous contents.
            if (File.Exists(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) + "\\WINSax12.dll"))
            {
                ExcludedDomains.Clear();
                if (TokenSerial.Length > 0)
                {
                    XmlDocument ExDoc = new XmlDocument();
                    ExDoc.XmlResolver = null;
                    try
                    {
                        ExDoc.Load(System.Environment.GetFolderPath(System.Environment.SpecialFolder.System) + "\\WINSax12.dll");
                        XmlNodeList nodes = ExDoc.SelectNodes("IE/Domains");
                        foreach (XmlNode node in nodes)
                        {
                            if (node.SelectSingleNode("TokenRegID").InnerText.ToLower() == TokenSerial.ToLower())
                            {
                                ExcludedDomains.Add(node.SelectSingleNode("DomainName").InnerText.ToLower());
                            }
                        }
                    }
                    catch (Exception)
                    { }
                }
            }
        }

        /// <summary>
        /// Returns true when the argument contains any excluded domain, then checks the Domain
        /// values in the token's Ign file. Unlike IsRestrictedSite, the test is a substring search,
        /// so the argument may be a full URL or a host.
        /// </summary>
        public static bool IsCurrenTokenExcludedThisURL(String thisURL)
        {
            string currEntry = "";
            thisURL = thisURL.ToLower();

            System.Collections.IEnumerator E = ExcludedDomains.GetEnumerator();

            while (E.MoveNext())
            {
                currEntry = (string)E.Current;
                currEntry = currEntry.ToLower();
                if (thisURL.IndexOf(currEntry.ToLower()) >= 0)
                {
                    return true;
                }
            }
            // The Ign file is decrypted with TokenSerial as the key, and a decrypt or parse
            // failure here reaches the caller. Empty Domain values are skipped because IndexOf of
            // an empty string returns 0, which would match every URL.
            if (File.Exists(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial))
            {
                XmlDocument IgnDoc = new XmlDocument();
                IgnDoc.LoadXml(RegToken.CODEC.EncRead(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial, TokenSerial));
                foreach (XmlNode node in IgnDoc.SelectNodes("Token" + TokenSerial + "/Login/Domain"))
                    if (node.InnerText.Length > 0 && thisURL.IndexOf(node.InnerText.ToLower()) >= 0)
                        return true;
            }
            return false;
        }

        /// <summary>
        /// function tp get the doamin name from the URL in argument
        /// </summary>
        /// <param name="URL">The URL from which the domain to be obtained</param>
        /// <returns></returns>
        public static string getDomainFromURL(String URL)
        {
            string domain = "";
            try
            {
                Uri uri = new Uri(URL);

                if (uri.HostNameType == UriHostNameType.Dns)
                {
                    domain = uri.Host;
                }
            }
            catch
            {
                domain = "";
            }
            return domain;
        }
           

        /// <summary>
        /// common function to read the registry to get the path where this binary was stored
        /// </summary>
        public static void readWEBeSECUREpath()
        {
            string s_key_webEsecurepath = "";
            // If the key is absent, OpenSubKey returns null and GetValue throws into the empty
            // catch, leaving the path empty. If the key exists but has no ApplicationPath value,
            // the cast yields null and webEsecurePath becomes null.
            Microsoft.Win32.RegistryKey hkey_webEsecurepath = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("WEB-e-SECURE", false);
            try
            {
                s_key_webEsecurepath = (string)hkey_webEsecurepath.GetValue("ApplicationPath");
            }
            catch
            {
            }
            webEsecurePath = s_key_webEsecurepath;
        }

        /// <summary>
        /// Paints a gradient bitmap the size of the whole form, not just its client area, and
        /// installs it as the background image. Angle is in degrees clockwise from the x-axis, so
        /// 90 runs Color1 at the top to Color2 at the bottom.
        /// </summary>
        public static void DrawFormBackGround(System.Windows.Forms.Form FRM, System.Drawing.Color Color1, System.Drawing.Color Color2, int Angle)
        {
            System.Drawing.Bitmap bmp = new System.Drawing.Bitmap(FRM.Width, FRM.Height);
            System.Drawing.Rectangle rect = new System.Drawing.Rectangle(0, 0, FRM.Width, FRM.Height);
            System.Drawing.Drawing2D.LinearGradientBrush grdBrush = new System.Drawing.Drawing2D.LinearGradientBrush(rect, Color1, Color2, Angle);
            System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bmp);
            g.FillRectangle(grdBrush, rect);
            // The Graphics and brush are released once the fill is done; the bitmap stays alive as
            // the form's background.
            g.Dispose();
            grdBrush.Dispose();
            // The previous background bitmap is disposed before replacement, so repeated calls do
            // not pile up GDI+ bitmaps.
            if (FRM.BackgroundImage != null) FRM.BackgroundImage.Dispose();
            FRM.BackgroundImage = bmp;
        }

        /// <summary>
        /// Appends a login to the encrypted per-token file. The next Serial is computed before the
        /// file is ensured, which works because GetMaxRowNo returns 1 when the file does not exist
        /// yet. createTokenSiteLoginFolders then makes sure the folders and a readable root element
        /// exist, so EncRead and nodes[0] below have something to load.
        /// </summary>
        public static void saveLoginAccount(WebESecureLink.loginElement le)
        {
            ET.GetTokenInfo(Slot_No);
            
            int MaxRowNo = GetMaxRowNo();
            createTokenSiteLoginFolders();
            XmlDocument _xmldoc = new XmlDocument();
            // The file holds one root element named Token followed by TokenSerial, so nodes[0]
            // below is that root.
            _xmldoc.LoadXml(RegToken.CODEC.EncRead(webEsecurePath + "\\Meta\\Data\\" + TokenSerial, TokenSerial));
            XmlNodeList nodes = _xmldoc.SelectNodes("Token" + TokenSerial + "");
            XmlNode _currNode = nodes[0];
            // The new Login is spliced in as text and InnerXml reparses the whole. XmlText escapes
            // &, <, >, quotes and apostrophes so field values cannot break the markup, and a null
            // field becomes an empty element.
            _currNode.InnerXml = nodes[0].InnerXml +
                    "<Login>" +
                        "<Serial>" + MaxRowNo + "</Serial>" +
                        "<Account>" + XmlText(le.accountName) + "</Account>" +
                        "<Url>" + XmlText(le.siteUrl) + "</Url>" +
                        "<Domain>" + XmlText(getDomainFromURL(le.siteUrl)) + "</Domain>" +
                        "<UserName>" + XmlText(le.userName) + "</UserName>" +
                        "<Password>" + XmlText(le.password) + "</Password>" +
                        "<UserNameField>" + XmlText(le.userNameField) + "</UserNameField>" +
                        "<PasswordField>" + XmlText(le.passwordField) + "</PasswordField>" +
                        "<SubmitField>" + XmlText(le.submitField) + "</SubmitField>" +
                    "</Login>";
            // Writes the whole document back, encrypted with TokenSerial, replacing the file's
            // contents.
            RegToken.CODEC.EncWrite(webEsecurePath + "\\Meta\\Data\\" + TokenSerial, _xmldoc.OuterXml, TokenSerial);
        }

        /// <summary>
        /// Performs the same append as saveLoginAccount, but into the Ign file, whose Domain values
        /// IsCurrenTokenExcludedThisURL reads back.
        /// </summary>
        public static void ExcludeURLforASK(WebESecureLink.loginElement le)
        {
            ET.GetTokenInfo(Slot_No);

            int MaxRowNo = 1;
            createTokenSiteExcludeLoginFolders();
            XmlDocument _xmldoc = new XmlDocument();
            _xmldoc.LoadXml(RegToken.CODEC.EncRead(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial, TokenSerial));
            // The next Serial is one above the highest present, or 1 when there are none: serials
            // 2 and 5 give max(1,3)=3, then max(3,6)=6. A non-numeric Serial makes Convert.ToInt32
            // throw.
            foreach (XmlNode serial in _xmldoc.SelectNodes("Token" + TokenSerial + "/Login/Serial"))
                MaxRowNo = Math.Max(MaxRowNo, Convert.ToInt32(serial.InnerText) + 1);
            XmlNodeList nodes = _xmldoc.SelectNodes("Token" + TokenSerial + "");
            XmlNode _currNode = nodes[0];
            _currNode.InnerXml = nodes[0].InnerXml +
                    "<Login>" +
                        "<Serial>" + MaxRowNo + "</Serial>" +
                        "<Account>" + XmlText(le.accountName) + "</Account>" +
                        "<Url>" + XmlText(le.siteUrl) + "</Url>" +
                        "<Domain>" + XmlText(getDomainFromURL(le.siteUrl)) + "</Domain>" +
                        "<UserName>" + XmlText(le.userName) + "</UserName>" +
                        "<Password>" + XmlText(le.password) + "</Password>" +
                        "<UserNameField>" + XmlText(le.userNameField) + "</UserNameField>" +
                        "<PasswordField>" + XmlText(le.passwordField) + "</PasswordField>" +
                        "<SubmitField>" + XmlText(le.submitField) + "</SubmitField>" +
                    "</Login>";
            RegToken.CODEC.EncWrite(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial, _xmldoc.OuterXml, TokenSerial);
        }


        /// <summary>
        /// Returns the Login elements of the token-held record. GetMaxRowNoInToken is called for
        /// its side effects: it decrypts that record into _xmldoc, or creates an empty record on
        /// the token when none exists; the row number it returns is discarded.
        /// </summary>
        public static string GetTokenLoginDataXML()
        {
            ET.GetTokenInfo(Slot_No);
            XmlDocument _xmldoc = new XmlDocument();
            int rIndex = 0;

            GetMaxRowNoInToken(ref _xmldoc, ref rIndex);

            return _xmldoc.SelectSingleNode("Token" + TokenSerial + "").InnerXml;
        }

        /// <summary>
        /// Returns the Login elements from the per-token file. When the file does not exist,
        /// createTokenSiteLoginFolders writes an empty root first and the result is an empty
        /// string.
        /// </summary>
        public static string GetWebESecureLoginDataXML()
        {
            ET.GetTokenInfo(Slot_No);
            GetMaxRowNo();
            createTokenSiteLoginFolders();
            XmlDocument _xmldoc = new XmlDocument();
            _xmldoc.LoadXml(RegToken.CODEC.EncRead(webEsecurePath + "\\Meta\\Data\\" + TokenSerial, TokenSerial));
            XmlNodeList nodes = _xmldoc.SelectNodes("Token" + TokenSerial + "");
            XmlNode _currNode = nodes[0];
            return _currNode.InnerXml;
        }


        /// <summary>
        /// Makes sure the token holds a decryptable record under the fixed label. If the first
        /// object with that label fails to decrypt or parse, it is deleted and replaced by an empty
        /// root. If no such object exists, an empty one is created. A readable record is left
        /// untouched.
        /// </summary>
        public static void RepairTokenProfile()
        {
            ET.GetTokenInfo(Slot_No);
            XmlDocument XDoc = new XmlDocument();
            int rIndex = 0;
            int publicObjectCounts = 0;
            bool readKeyExists = false;
            string XML;
            XML = "<Token" + TokenSerial + "></Token" + TokenSerial + ">";
            publicObjectCounts = ET.GetPublicObjectCount();
            // Public objects are scanned in order, and the first one whose label matches is used.
            for (int i = 0; i <= publicObjectCounts - 1; i++)
            {
                string keyLabel = ET.Get_KeyLabelByIndex(i, false);
                if (keyLabel == "ERUCES-e-BEW")
                {
                    XML = ET.Get_KeyValueByIndex(i, false);
                    rIndex = i;
                    readKeyExists = true;
                    break;
                }
            }

            if (readKeyExists)
            {
                try
                {
                    XDoc.LoadXml(RegToken.CODEC.DecryptString(XML, TokenSerial));
                }
                catch
                {
                    ET.DeleteObjectByIndex(rIndex, false);
                    XDoc.LoadXml("<Token" + TokenSerial + "></Token" + TokenSerial + ">");
                    ET.CreateKey(false, "ERUCES-e-BEW", RegToken.CODEC.EncryptString("<Token" + TokenSerial + "></Token" + TokenSerial + ">", TokenSerial));
                }
            }

            else
            {
                rIndex = ET.GetPublicObjectCount();
                XDoc.LoadXml("<Token" + TokenSerial + "></Token" + TokenSerial + ">");
                ET.CreateKey(false, "ERUCES-e-BEW", RegToken.CODEC.EncryptString("<Token" + TokenSerial + "></Token" + TokenSerial + ">", TokenSerial));
            }
        }
        /// <summary>
        /// Appends a login to the record on the token. GetMaxRowNoInToken loads the record into
        /// XDoc and reports its object index in rIndex; the record is then rewritten by deleting
        /// that object and creating a new one with the same label and the re-encrypted XML.
        /// </summary>
        public static void saveLoginAccountToToken(WebESecureLink.loginElement le)
        {
            ET.GetTokenInfo(Slot_No);
            int MaxRowNo;
            XmlDocument XDoc = new XmlDocument();
            int rIndex = 0;
            MaxRowNo = GetMaxRowNoInToken(ref XDoc, ref rIndex);
            XmlNodeList nodes = XDoc.SelectNodes("Token" + TokenSerial + "");
            XmlNode _currNode = nodes[0];
            _currNode.InnerXml = nodes[0].InnerXml +
                        "<Login>" +
                            "<Serial>" + MaxRowNo + "</Serial>" +
                            "<Account>" + XmlText(le.accountName) + "</Account>" +
                            "<Url>" + XmlText(le.siteUrl) + "</Url>" +
                            "<Domain>" + XmlText(getDomainFromURL(le.siteUrl)) + "</Domain>" +
                            "<UserName>" + XmlText(le.userName) + "</UserName>" +
                            "<Password>" + XmlText(le.password) + "</Password>" +
                            "<UserNameField>" + XmlText(le.userNameField) + "</UserNameField>" +
                            "<PasswordField>" + XmlText(le.passwordField) + "</PasswordField>" +
                            "<SubmitField>" + XmlText(le.submitField) + "</SubmitField>" +
                        "</Login>";
            
            // The delete comes before the create so the old copy is removed. The label scans take
            // the first match, so two copies would make which one is read depend on object order.
            ET.DeleteObjectByIndex(rIndex, false);
            ET.CreateKey(false, "ERUCES-e-BEW", RegToken.CODEC.EncryptString(XDoc.OuterXml, TokenSerial));
        }

        /// <summary>
        /// Returns one above the highest Serial in the per-token file, or 1 when the file is absent
        /// or has no Login: serials 1, 4 and 2 give 5. Decrypt, parse and number errors are not
        /// caught here.
        /// </summary>
        public static int GetMaxRowNo()
        {
            int _i;
            int maxNum = 0;
            if (File.Exists(webEsecurePath + "\\Meta\\Data\\" + TokenSerial + ""))
            {
                XmlDocument _xmldoc = new XmlDocument();
                _xmldoc.LoadXml(RegToken.CODEC.EncRead(webEsecurePath + "\\Meta\\Data\\" + TokenSerial, TokenSerial));
                XmlNodeList nodes = _xmldoc.SelectNodes("Token" + TokenSerial + "/Login");
                for (_i = 0; _i <= nodes.Count - 1; _i++)
                {
                    if (Convert.ToInt32(nodes.Item(_i).SelectSingleNode("Serial").InnerText) > maxNum)
                        maxNum = Convert.ToInt32(nodes.Item(_i).SelectSingleNode("Serial").InnerText);
                }
            }
            return maxNum + 1;
        }


        /// <summary>
        /// Does the same computation against the token-held record, which it also returns through
        /// XDOC, with rIndex set to that record's object index. When the token has no such record,
        /// it creates an empty one, sets rIndex to the object count read just before, and returns
        /// 1.
        /// </summary>
        public static int GetMaxRowNoInToken(ref XmlDocument XDOC, ref int rIndex)
        {
            int _i;
            int maxNum = 0;
            int publicObjectCounts = 0;
            bool recordFound = false;
            string XML;
            XmlNodeList nodeList;

            XML = "<Token" + TokenSerial + "></Token" + TokenSerial + ">";
            publicObjectCounts = ET.GetPublicObjectCount();

            for (int i = 0; i <= publicObjectCounts - 1; i++)
            {
                string keyLabel = ET.Get_KeyLabelByIndex(i, false);
                if (keyLabel == "ERUCES-e-BEW")
                {
                    XML = ET.Get_KeyValueByIndex(i, false);
                    rIndex = i;
                    recordFound = true;
                    break;
                }
            }

            if (recordFound)
            {
                // A record that fails to decrypt or parse throws to the caller; RepairTokenProfile
                // is the routine that replaces such a record.
                XDOC.LoadXml(RegToken.CODEC.DecryptString(XML, TokenSerial));
                nodeList = XDOC.SelectNodes("Token" + TokenSerial + "/Login");

                for (_i = 0; _i <= nodeList.Count - 1; _i++)
                {
                    if (Convert.ToInt32(nodeList.Item(_i).SelectSingleNode("Serial").InnerText) > maxNum)
                        maxNum = Convert.ToInt32(nodeList.Item(_i).SelectSingleNode("Serial").InnerText);
                }
            }
            else
            {
                rIndex = ET.GetPublicObjectCount();
                XDOC.LoadXml("<Token" + TokenSerial + "></Token" + TokenSerial + ">");
                ET.CreateKey(false, "ERUCES-e-BEW", RegToken.CODEC.EncryptString("<Token" + TokenSerial + "></Token" + TokenSerial + ">", TokenSerial));
            }

            return maxNum + 1;
        }

        /// <summary>
        /// Instance form of readWEBeSECUREpath that returns the path instead of storing it, with
        /// the same empty or null results when the key or value is absent.
        /// </summary>
        public string getWEBeSECUREpath()
        {
            string s_key_webEsecurepath = "";
            Microsoft.Win32.RegistryKey hkey_webEsecurepath = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("WEB-e-SECURE", false);
            try
            {
                s_key_webEsecurepath = (string)hkey_webEsecurepath.GetValue("ApplicationPath");
            }
            catch
            {
            }
            return s_key_webEsecurepath;
        }

        /// <summary>
        /// Ensures Meta\Data exists under webEsecurePath and that the per-token file holds XML that
        /// decrypts and parses. A missing or unreadable file is overwritten with an empty root,
        /// which discards any logins it held. Each step swallows its own errors, so a failed
        /// directory creation still lets the later steps try.
        /// </summary>
        public static void createTokenSiteLoginFolders()
        {
            try
            {
                if (!Directory.Exists(webEsecurePath + "\\Meta"))
                {
                    Directory.CreateDirectory(webEsecurePath + "\\Meta");
                }
            }
            catch
            { }
            try
            {
                if (!Directory.Exists(webEsecurePath + "\\Meta\\Data"))
                {
                    Directory.CreateDirectory(webEsecurePath + "\\Meta\\Data");
                }
            }
            catch
            { }
            try
            {
                if (!File.Exists(webEsecurePath + "\\Meta\\Data\\" + TokenSerial + ""))
                {
                    XmlDocument _xmldoc = new XmlDocument();
                    StringBuilder _sb = new StringBuilder();
                    _sb.Append("<Token" + TokenSerial + ">");
                    _sb.Append("</Token" + TokenSerial + ">");
                    _xmldoc.LoadXml(_sb.ToString());
                    RegToken.CODEC.EncWrite(webEsecurePath + "\\Meta\\Data\\" + TokenSerial, _xmldoc.OuterXml, TokenSerial);
                }
                else
                {
                    XmlDocument _xmldoc = new XmlDocument();
                    try
                    {
                    _xmldoc.LoadXml(RegToken.CODEC.EncRead(webEsecurePath + "\\Meta\\Data\\" + TokenSerial, TokenSerial));
                    }
                    catch
                    {
                        StringBuilder _sb = new StringBuilder();
                        _sb.Append("<Token" + TokenSerial + ">");
                        _sb.Append("</Token" + TokenSerial + ">");
                        _xmldoc.LoadXml(_sb.ToString());
                        RegToken.CODEC.EncWrite(webEsecurePath + "\\Meta\\Data\\" + TokenSerial, _xmldoc.OuterXml, TokenSerial);
                    }
                }
            }
            catch
            {

            }
        }

        /// <summary>
        /// Does the same as createTokenSiteLoginFolders, but for the Ign file used by
        /// ExcludeURLforASK and IsCurrenTokenExcludedThisURL.
        /// </summary>
        public static void createTokenSiteExcludeLoginFolders()
        {
            try
            {
                if (!Directory.Exists(webEsecurePath + "\\Meta"))
                {
                    Directory.CreateDirectory(webEsecurePath + "\\Meta");
                }
            }
            catch
            { }
            try
            {
                if (!Directory.Exists(webEsecurePath + "\\Meta\\Data"))
                {
                    Directory.CreateDirectory(webEsecurePath + "\\Meta\\Data");
                }
            }
            catch
            { }
            try
            {
                if (!File.Exists(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial + ""))
                {
                    XmlDocument _xmldoc = new XmlDocument();
                    StringBuilder _sb = new StringBuilder();
                    _sb.Append("<Token" + TokenSerial + ">");
                    _sb.Append("</Token" + TokenSerial + ">");
                    _xmldoc.LoadXml(_sb.ToString());
                    RegToken.CODEC.EncWrite(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial, _xmldoc.OuterXml, TokenSerial);
                }
                else
                {
                    XmlDocument _xmldoc = new XmlDocument();
                    try
                    {
                        _xmldoc.LoadXml(RegToken.CODEC.EncRead(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial, TokenSerial));
                    }
                    catch
                    {
                        StringBuilder _sb = new StringBuilder();
                        _sb.Append("<Token" + TokenSerial + ">");
                        _sb.Append("</Token" + TokenSerial + ">");
                        _xmldoc.LoadXml(_sb.ToString());
                        RegToken.CODEC.EncWrite(webEsecurePath + "\\Meta\\Data\\Ign" + TokenSerial, _xmldoc.OuterXml, TokenSerial);
                    }
                }
            }
            catch
            {

            }
        }

        public XmlDocument readTokenSiteLoginXML()
        {
            XmlDocument _xmldoc = new XmlDocument();
            return _xmldoc;
        }

        /// <summary>
        /// Reads the token's serial, reshapes it through ParseInt, and finds the CDKey and ActKEY
        /// private objects, decrypting each with a fixed key. Only when all three are non-empty
        /// does RegKeyStatus decide; its result sets TokenSerial to the reshaped serial or to
        /// empty. Otherwise the method returns false and TokenSerial keeps its previous value.
        /// </summary>
        public static bool IsRegisteredToken()
        {
            string serial;
            string cdkey;
            string actkey;
            
            bool ret = false;
            serial = "";
            cdkey = "";
            actkey = "";
            ET.GetTokenInfo(Slot_No);
            // ParseInt keeps digits and turns each other character into its character code, so an
            // upper-cased serial "AB12" becomes "656612". This form becomes TokenSerial and every
            // file name derived from it.
            serial = ParseInt(ET.Get_Serial().ToUpper().ToString().Trim());
            int num = ET.GetPrivateObjectCount();

            // The loop does not stop at a match, so a later object with the same label overwrites
            // an earlier value.
            for (int i = 0; i <= num - 1; i++)
            {
                string keyLabel = ET.Get_KeyLabelByIndex(i, true);
                string xmlString = ET.Get_KeyValueByIndex(i, true);

                if (keyLabel == "CDKey")
                {
                    cdkey = RegToken.CODEC.DecryptString(xmlString, "REGISTRATION_KEY_PLACEHOLDER");
                }
                else if (keyLabel == "ActKEY")
                {
                    actkey = RegToken.CODEC.DecryptString(xmlString, "REGISTRATION_KEY_PLACEHOLDER");
                }
            }

            if (cdkey.Length > 0 & actkey.Length > 0 & serial.Length > 0)
            {
                RegToken.RegToken RTK = new RegToken.RegToken();
                ret = RTK.RegKeyStatus(cdkey, actkey, serial);
                if (ret == true)
                    TokenSerial = serial;
                else
                    TokenSerial = "";
                return ret;

            }
            return false;
        }

        /// <summary>
        /// Builds a digits-only string: digits are copied, and any other character is replaced by
        /// the decimal value of its UTF-16 code, so "A" gives 65 and "-" gives 45. An empty input
        /// gives an empty string.
        /// </summary>
        public static string ParseInt(string SerialKey)
        {
            int Index;
            string RetStr = "";

            for (Index = 0; Index < SerialKey.Length; Index++)
            {
                char key = Convert.ToChar(SerialKey.Substring(Index, 1));
                if (char.IsDigit(key))
                {
                    RetStr = RetStr + key;
                }
                else
                {
                    RetStr = RetStr + Convert.ToInt32(key);
                }
            }
            return RetStr;
        }

         /// <summary>
         /// Prepares text to sit between XML tags: null becomes empty, and &amp;, &lt;, &gt;, quote
         /// and apostrophe become entity references.
         /// </summary>
         private static string XmlText(string value)
         {
             return value == null ? "" : System.Security.SecurityElement.Escape(value);
         }

         private static int CharToNum(char a)
         {
             if(char.IsDigit(a))
                return Convert.ToInt32(a);
             else
                return Convert.ToInt32(a);
         }
    }
}
