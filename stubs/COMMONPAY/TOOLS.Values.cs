// Stand-in for COMMONPAY.TOOLS (continued): value checks, conversions, IBAN/BIC/ICS keys, XML and
// file helpers called by 001_PAYMENT, 003_MANDATE and 004_ADMIN. Plain stand-ins, as the maker's
// services can't be had: SendNotif drops the notification in a local outbox folder instead of
// mailing it, and VerifSession (the sign-in service) always answers "" (no session).
using System;
using System.Collections;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.XPath;
using System.Xml.Xsl;
using ADODB;

namespace COMMONPAY
{
    public partial class TOOLS
    {
        #region Amounts, numbers and dates

        /// <summary>An amount written with '.' or ',' as decimal separator (the last one; the other groups digits).</summary>
        static decimal ParseAmount(string s)
        {
            string t = (s ?? "").Trim().Replace(" ", "").Replace("\u00A0", "");
            if (t.Length == 0) return 0m;
            int dec = Math.Max(t.LastIndexOf('.'), t.LastIndexOf(','));
            if (dec >= 0) t = t.Substring(0, dec).Replace(".", "").Replace(",", "") + "." + t.Substring(dec + 1);
            return decimal.Parse(t, NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint, Inv);
        }

        public double AmountToDbl(string p_strAmount) => (double)ParseAmount(p_strAmount);

        /// <summary>A positive amount: up to 15 integer digits and 3 decimals, '.' or ',' as separator.</summary>
        public bool IsValidAmount(string p_strAmount) => Regex.IsMatch((p_strAmount ?? "").Trim(), @"^\d{1,15}([.,]\d{1,3})?$");

        public bool IsValidNumber(string p_strNumber) => Regex.IsMatch((p_strNumber ?? "").Trim(), @"^\d{1,18}$");

        /// <summary>An exchange rate: up to 12 integer digits, '.' as decimal separator.</summary>
        public bool IsValidRate(string p_strRate) => Regex.IsMatch((p_strRate ?? "").Trim(), @"^\d{1,12}(\.\d{1,8})?$");

        /// <summary>A real date written month first, MM/dd/yyyy or MM-dd-yyyy, with or without the time SetDataToHash adds.</summary>
        public bool IsValidDate(string p_strDate) =>
            DateTime.TryParseExact((p_strDate ?? "").Trim(), new[] { "MM/dd/yyyy", "MM-dd-yyyy", "MM/dd/yyyy HH:mm:ss", "MM-dd-yyyy HH:mm:ss" }, Inv, DateTimeStyles.None, out _);

        /// <summary>Dates as the code writes them: month first (with or without time), ISO, or the framework's invariant form.</summary>
        static DateTime ParseDate(string s)
        {
            string t = (s ?? "").Trim();
            string[] formats = { "MM/dd/yyyy HH:mm:ss", "MM/dd/yyyy", "MM-dd-yyyy", "MM-dd-yyyy HH:mm:ss", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "M/d/yyyy h:mm:ss tt" };
            return DateTime.TryParseExact(t, formats, Inv, DateTimeStyles.None, out DateTime d) ? d : DateTime.Parse(t, Inv);
        }

        /// <summary>A date typed by a user of locale p_iLcid: month first for 1033 (US English), day first otherwise; year first when it has 4 digits.</summary>
        public DateTime CStrToDate(string p_strDate, int p_iLcid, char p_chSep)
        {
            string t = (p_strDate ?? "").Trim();
            string datePart = t.Split(' ')[0], timePart = t.Length > datePart.Length ? t.Substring(datePart.Length).Trim() : "";
            string[] p = datePart.Split(p_chSep);
            if (p.Length == 3 && p.All(x => Regex.IsMatch(x, @"^\d{1,4}$")))
            {
                int a = int.Parse(p[0], Inv), b = int.Parse(p[1], Inv), c = int.Parse(p[2], Inv);
                DateTime d = p[0].Length == 4 ? new DateTime(a, b, c) : p_iLcid == (int)CLocaleId.CEnglish_United_States ? new DateTime(c, a, b) : new DateTime(c, b, a);
                return timePart.Length == 0 ? d : d + DateTime.Parse(timePart, Inv).TimeOfDay;
            }
            return DateTime.Parse(t, CultureInfo.GetCultureInfo(p_iLcid));
        }

        /// <summary>A date for a report: MM/dd/yyyy for locale 1033, dd/MM/yyyy otherwise, with the time when asked.</summary>
        public string GetDateForRpt(DateTime p_dtDate, int p_iLocale, bool p_blnTime = false) =>
            p_dtDate.ToString((p_iLocale == (int)CLocaleId.CEnglish_United_States ? "MM/dd/yyyy" : "dd/MM/yyyy") + (p_blnTime ? " HH:mm:ss" : ""), Inv);

        /// <summary>An amount with the number of decimals of its ISO currency.</summary>
        public string FormatISOAmount(string p_strCurrency, double p_dblAmount) => IsoData.FormatAmount(p_strCurrency, p_dblAmount);

        #endregion

        #region Text encodings

        public string XmlEncode(string p_strText) =>
            (p_strText ?? "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;").Replace("'", "&apos;");

        public string TxtToBase64(string p_strText) => Convert.ToBase64String(Encoding.UTF8.GetBytes(p_strText ?? ""));

        public string Base64ToTxt(string p_strBase64) =>
            string.IsNullOrWhiteSpace(p_strBase64) ? "" : Encoding.UTF8.GetString(Convert.FromBase64String(p_strBase64.Trim()));

        /// <summary>Base64 made safe for a URL or form field (escaped), as the dashboard pages send it back.</summary>
        public string TxtToBase64Enc(string p_strText) => Uri.EscapeDataString(TxtToBase64(p_strText));

        public string Base64ToTxtEnc(string p_strText) => Base64ToTxt(Uri.UnescapeDataString(p_strText ?? ""));

        /// <summary>A text key as an id usable in HTML and URLs (hex of its UTF-8 bytes); GetIdToStr reverses it.</summary>
        public string GetStrToId(string p_strText) => string.Concat(Encoding.UTF8.GetBytes(p_strText ?? "").Select(b => b.ToString("X2", Inv)));

        public string GetIdToStr(string p_strId)
        {
            string id = (p_strId ?? "").Trim();
            var bytes = new byte[id.Length / 2];
            for (int i = 0; i < bytes.Length; i++) bytes[i] = byte.Parse(id.Substring(2 * i, 2), NumberStyles.HexNumber, Inv);
            return Encoding.UTF8.GetString(bytes);
        }

        /// <summary>A status cause as text for a CDATA section (a "]]>" inside it is split).</summary>
        public string TranslateCause(string p_strCause) => (p_strCause ?? "").Trim().Replace("]]>", "]]]]><![CDATA[>");

        #endregion

        #region XML

        /// <summary>The value of the node p_strXPath selects under p_oNav, "" when none.</summary>
        public string GetTagValue(string p_strXPath, XPathNavigator p_oNav, XmlNamespaceManager p_oManager) =>
            p_oNav?.SelectSingleNode(p_strXPath, p_oManager)?.Value ?? "";

        /// <summary>
        /// Stores in p_hash under p_strKey the value of the node p_strXPath selects in the document ("" when
        /// none): overwriting the key when the hash is being reused (p_blnUpdate), adding it otherwise.
        /// </summary>
        public void SetTagValue(Hashtable p_hash, string p_strKey, string p_strXPath, XPathNavigator p_oNav, bool p_blnUpdate)
        {
            string value = p_oNav?.SelectSingleNode(p_strXPath)?.Value ?? "";
            if (p_blnUpdate) p_hash[p_strKey] = value;
            else p_hash.Add(p_strKey, value);
        }

        /// <summary>Applies the XSLT file to the XML file into p_strOutFile; False when the transformation fails.</summary>
        public bool XslCompiledTransformProcess(string p_strXsltFile, string p_strXmlFile, string p_strOutFile)
        {
            try
            {
                var xslt = new XslCompiledTransform();
                xslt.Load(p_strXsltFile, XsltSettings.TrustedXslt, new XmlUrlResolver());
                xslt.Transform(p_strXmlFile, p_strOutFile);
                return true;
            }
            catch (Exception e) when (e is XmlException || e is XsltException || e is IOException || e is UnauthorizedAccessException)
            {
                Trace.WriteLine(e.Message);
                return false;
            }
        }

        #endregion

        #region Countries, currencies, SEPA

        public bool IsCountryCode(string p_strCode) => IsoData.CountryName(p_strCode).Length > 0;

        public string GetCountryNameFromCountryCode(string p_strCode) => IsoData.CountryName(p_strCode);

        public string GetDeviseCodeFromCountryCode(string p_strCode) => IsoData.CountryCurrency(p_strCode);

        public bool IsCurrencyCode(string p_strCode) => IsoData.CurrencyName(p_strCode).Length > 0;

        public string GetNameFromIsoCurrencyCode(string p_strCode) => IsoData.CurrencyName(p_strCode);

        public bool IsCountryInSEPAZone(string p_strCode) => IsoData.SepaCountries.Contains((p_strCode ?? "").Trim().ToUpperInvariant());

        /// <summary>
        /// True when a payment from p_strCountry1 to p_strCountry2 is domestic: same country, or both in
        /// one group of the profile rules ("FR,MC,GP;BE,LU": groups separated by ';').
        /// </summary>
        public bool IsDomesticPayment(string p_strCountry1, string p_strCountry2, string p_strRules)
        {
            string a = (p_strCountry1 ?? "").Trim().ToUpperInvariant(), b = (p_strCountry2 ?? "").Trim().ToUpperInvariant();
            if (a.Length > 0 && a == b) return true;
            return (p_strRules ?? "").ToUpperInvariant().Split(';').Select(g => g.Split(new[] { ',', ':', '=', ' ' }, StringSplitOptions.RemoveEmptyEntries))
                                     .Any(g => g.Contains(a) && g.Contains(b));
        }

        /// <summary>Whether the BIC is mandatory for the party p_strParty given the profile's BIC control (flags: 1 debtor, 2 entity).</summary>
        public bool IsBicMandatory(int p_iBicControl, string p_strParty)
        {
            switch ((p_strParty ?? "").Trim().ToUpperInvariant())
            {
                case "DEBTOR": return (p_iBicControl & 1) != 0;
                case "ENTITY": return (p_iBicControl & 2) != 0;
                default: return p_iBicControl != 0;
            }
        }

        #endregion

        #region IBAN, BIC, creditor identifier

        /// <summary>ISO 7064 mod 97-10 remainder of a text whose letters count as 10 to 35.</summary>
        static int Mod97(string s)
        {
            int r = 0;
            foreach (char ch in s.ToUpperInvariant())
            {
                if (char.IsDigit(ch)) r = (r * 10 + (ch - '0')) % 97;
                else if (ch >= 'A' && ch <= 'Z') r = (r * 100 + (ch - 'A' + 10)) % 97;
                else throw new FormatException("Invalid character in account: " + ch);
            }
            return r;
        }

        /// <summary>The two IBAN check digits of a domestic account (BBAN); the country is taken from the BIC when not given.</summary>
        public string GetIBANKeyAccount(string p_strAccount, string p_strCountry, string p_strBic)
        {
            string country = (p_strCountry ?? "").Trim();
            if (country.Length == 0 && (p_strBic ?? "").Trim().Length >= 6) country = p_strBic.Trim().Substring(4, 2);
            string bban = Regex.Replace(p_strAccount ?? "", @"\s", "");
            return (98 - Mod97(bban + country + "00")).ToString("00", Inv);
        }

        /// <summary>Whether country + key + account is a valid IBAN (structure of the country and check digits).</summary>
        public bool IsValidIBANAccount(string p_strAccount, string p_strCountry, string p_strBic, string p_strKey)
        {
            string country = (p_strCountry ?? "").Trim();
            if (country.Length == 0 && (p_strBic ?? "").Trim().Length >= 6) country = p_strBic.Trim().Substring(4, 2);
            return IsoData.Validator.Validate(country + (p_strKey ?? "").Trim() + Regex.Replace(p_strAccount ?? "", @"\s", "")).IsValid;
        }

        /// <summary>The BICs of the bank the IBAN designates, from table BIC (BIC, COUNTRY, BANKID) of the financial database.</summary>
        static string[] BicsOfIban(Command cmd, string country, string iban)
        {
            string bankId = IsoData.BankId(country, iban);
            if (bankId.Length == 0) return new string[0];
            return Rows(cmd, "SELECT BIC FROM BIC WHERE COUNTRY = ? AND BANKID = ? ORDER BY BIC", country.Trim().ToUpperInvariant(), bankId)
                   .Select(r => Text(r[0]).Trim()).ToArray();
        }

        /// <summary>The BIC of the bank of the IBAN ("" when unknown); the IBAN's check digits may be "XX".</summary>
        public string DeduireBic(string p_strDsn, string p_strCountry, string p_strIban, Command p_oCmd = null) =>
            WithCommandOrDsn(p_oCmd, p_strDsn, c => BicsOfIban(c, p_strCountry, p_strIban).FirstOrDefault() ?? "");

        /// <summary>Whether the bank identifier of the IBAN belongs to a known bank.</summary>
        public bool ValIbanIdBank(string p_strDsn, string p_strCountry, string p_strIban, Command p_oCmd = null) =>
            WithCommandOrDsn(p_oCmd, p_strDsn, c => BicsOfIban(c, p_strCountry, p_strIban).Length > 0);

        /// <summary>Whether the BIC (its first 8 characters) is one of the bank the IBAN designates.</summary>
        public bool ValCombiBicIban(string p_strDsn, string p_strCountry, string p_strIban, string p_strBic, Command p_oCmd = null)
        {
            string bic = (p_strBic ?? "").Trim().ToUpperInvariant();
            bic = bic.Length >= 8 ? bic.Substring(0, 8) : bic;
            return bic.Length == 8 && WithCommandOrDsn(p_oCmd, p_strDsn, c => BicsOfIban(c, p_strCountry, p_strIban))
                                      .Any(b => b.ToUpperInvariant().StartsWith(bic, StringComparison.Ordinal));
        }

        /// <summary>The check digits of a SEPA creditor identifier (CCkkZZZid): mod 97 over the national id, country and "00".</summary>
        public string GetIcsKey(string p_strIcs)
        {
            string ics = Regex.Replace(p_strIcs ?? "", @"\s", "");
            return (98 - Mod97(ics.Substring(7) + ics.Substring(0, 2) + "00")).ToString("00", Inv);
        }

        #endregion

        #region Economic reasons, invoices, product codes

        /// <summary>A balance-of-payments reason: 3 digits, any 1 to 3 letters or digits when the profile leaves the list open.</summary>
        public bool IsEcomotif(string p_strValue, string p_strOpen) => EcoCode(p_strValue, p_strOpen, @"^\d{3}$", 3);

        /// <summary>A Spanish statistical code: 6 digits (open list: 1 to 6 letters or digits).</summary>
        public bool IsEcomotifES(string p_strValue, string p_strOpen) => EcoCode(p_strValue, p_strOpen, @"^\d{6}$", 6);

        /// <summary>A United Arab Emirates purpose code: 3 letters (open list: 1 to 3 letters or digits).</summary>
        public bool IsEcomotifAE(string p_strValue, string p_strOpen) => EcoCode(p_strValue, p_strOpen, "^[A-Z]{3}$", 3);

        /// <summary>A Belgian-Luxembourg reason: 3 digits.</summary>
        public bool IsEcomotifBLIC(string p_strValue) => Regex.IsMatch((p_strValue ?? "").Trim(), @"^\d{3}$");

        /// <summary>A German reporting code (Kennzahl): 3 digits.</summary>
        public bool IsEcomotifDE(string p_strValue) => Regex.IsMatch((p_strValue ?? "").Trim(), @"^\d{3}$");

        /// <summary>A Dutch reason: 2 letters.</summary>
        public bool IsEcomotifNL(string p_strValue) => Regex.IsMatch((p_strValue ?? "").Trim().ToUpperInvariant(), "^[A-Z]{2}$");

        static bool EcoCode(string value, string open, string closed, int max)
        {
            string v = (value ?? "").Trim().ToUpperInvariant();
            return string.Equals((open ?? "").Trim(), "YES", StringComparison.OrdinalIgnoreCase)
                ? Regex.IsMatch(v, "^[A-Z0-9]{1," + max + "}$") : Regex.IsMatch(v, closed);
        }

        /// <summary>A goods nomenclature code: 2 to 8 digits.</summary>
        public bool IsProductCode(string p_strValue) => Regex.IsMatch((p_strValue ?? "").Trim(), @"^\d{2,8}$");

        /// <summary>An invoice document type: a code from 351 to 402.</summary>
        public bool IsInvoiceType(string p_strValue) =>
            int.TryParse((p_strValue ?? "").Trim(), NumberStyles.None, Inv, out int t) && t >= 351 && t <= 402;

        /// <summary>
        /// Type and sign of an invoice line. The type is TYPE, else (XML types on) the document code of
        /// TYPE_XML (380 invoice, 381 credit note, 383 debit note), else 380 unless the profile controls
        /// types. The sign is SIGNE, else (unless the profile controls signs) 2 for a credit note, 1 otherwise.
        /// </summary>
        public void DeductFactTypeSign(ref string p_strType, ref string p_strSign, string p_strVirType, string p_strTypeCtrl, string p_strSignCtrl,
                                       string p_strXmlTypeCtrl, string p_strTypeValue, string p_strSignValue, string p_strXmlTypeValue)
        {
            string type = (p_strTypeValue ?? "").Trim(), sign = (p_strSignValue ?? "").Trim(), xml = (p_strXmlTypeValue ?? "").Trim().ToUpperInvariant();
            if (type.Length == 0 && p_strXmlTypeCtrl == "YES" && xml.Length > 0)
                type = xml == "CREN" || xml == "CMCN" ? "381" : xml == "DEBN" ? "383" : "380";
            if (type.Length == 0 && p_strTypeCtrl != "YES") type = "380";
            if (sign.Length == 0 && p_strSignCtrl != "YES") sign = type == "381" ? "2" : "1";
            p_strType = type;
            p_strSign = sign;
        }

        #endregion

        #region Files, event log, certificates, notifications, sessions

        public void WriteEventLog(string p_strSource, string p_strMessage, EventLogEntryType p_eType)
        {
            try { EventLog.WriteEntry(p_strSource, p_strMessage, p_eType); }
            catch (Exception e) when (e is InvalidOperationException || e is System.Security.SecurityException || e is ArgumentException || e is System.ComponentModel.Win32Exception)
            {
                Trace.WriteLine(p_strSource + " " + p_eType + ": " + p_strMessage);
            }
        }

        /// <summary>Creates an empty file with a new name prefix*.ext in the directory and returns its path.</summary>
        public string Get_TempFileName(string p_strDirectory, string p_strPrefix, string p_strExtension)
        {
            var rnd = new Random();
            while (true)
            {
                string path = Path.Combine(p_strDirectory, p_strPrefix + rnd.Next().ToString("x8", Inv) + "." + (p_strExtension ?? "").TrimStart('.'));
                try { using (new FileStream(path, FileMode.CreateNew)) { } return path; }
                catch (IOException) when (File.Exists(path)) { }
            }
        }

        /// <summary>The final name of an intermediary file: the same path without its last (intermediary) extension.</summary>
        public string GetFinalFileName_From_IntermediaryFileName(string p_strFileName, string p_strDsnFi) =>
            Path.Combine(Path.GetDirectoryName(p_strFileName) ?? "", Path.GetFileNameWithoutExtension(p_strFileName));

        /// <summary>The name a link shows for an intermediary file: the final file's name without its folder.</summary>
        public string GetLinkFileName_From_IntermediaryFileName(string p_strFileName) =>
            Path.GetFileNameWithoutExtension(p_strFileName);

        /// <summary>Drops the notification (and its attachment) into the outbox folder %TEMP%\COMMONPAY.outbox.</summary>
        public void SendNotif(string p_strNotifFile, string p_strAttachFile)
        {
            string outbox = Path.Combine(Path.GetTempPath(), "COMMONPAY.outbox");
            Directory.CreateDirectory(outbox);
            foreach (string f in new[] { p_strNotifFile, p_strAttachFile }.Where(x => !string.IsNullOrEmpty(x)))
                File.Copy(f, Path.Combine(outbox, DateTime.Now.ToString("yyyyMMddHHmmssfff", Inv) + "_" + Path.GetFileName(f)), true);
        }

        /// <summary>The sign-in service is not rebuilt: no session is ever verified ("").</summary>
        public string VerifSession(string p_strUrl, string p_strAuth, string p_strUser, string p_strWorkgroup) => "";

        static X509Certificate2 Certificate(string cn)
        {
            foreach (StoreLocation loc in new[] { StoreLocation.CurrentUser, StoreLocation.LocalMachine })
            {
                var store = new X509Store(StoreName.My, loc);
                store.Open(OpenFlags.ReadOnly);
                try
                {
                    X509Certificate2 c = store.Certificates.Cast<X509Certificate2>()
                        .FirstOrDefault(x => string.Equals(x.GetNameInfo(X509NameType.SimpleName, false), cn, StringComparison.OrdinalIgnoreCase));
                    if (c != null) return c;
                }
                finally { store.Close(); }
            }
            throw new CryptographicException("No certificate with CN=" + cn);
        }

        /// <summary>Decrypts Base64 data with the private RSA key of the certificate CN=p_strCn (PKCS#1 v1.5).</summary>
        public string GetRSADecrypt(string p_strData, string p_strCn)
        {
            RSA rsa = Certificate(p_strCn).PrivateKey as RSA ?? throw new CryptographicException("No private RSA key for CN=" + p_strCn);
            return Encoding.UTF8.GetString(rsa.Decrypt(Convert.FromBase64String(p_strData), RSAEncryptionPadding.Pkcs1));
        }

        /// <summary>The public RSA key of the certificate CN=p_strCn as &lt;RSAKeyValue&gt; XML.</summary>
        public string GetPublicKeyInfos(string p_strCn) => Certificate(p_strCn).PublicKey.Key.ToXmlString(false);

        #endregion
    }
}
