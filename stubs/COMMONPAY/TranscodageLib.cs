// Stand-in for the TranscodageLib COM library (code translation tables), which can't be had. Its
// tables are read from an XML file: %TRANSCODAGE_FILE%, else Transcodage.xml beside the program:
// <transcodage><table name="CATTRNFLUX"><code in="12" out="FLUX1"/></table></transcodage>
using System;
using System.IO;
using System.Xml;

namespace TranscodageLib
{
    public class CTranscodage
    {
        /// <summary>The code that p_strCode translates to in table p_strTable; "" when the table has none.</summary>
        public string translate(string p_strTable, string p_strCode)
        {
            string file = Environment.GetEnvironmentVariable("TRANSCODAGE_FILE");
            if (string.IsNullOrEmpty(file)) file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Transcodage.xml");
            if (!File.Exists(file)) return "";
            var doc = new XmlDocument();
            doc.Load(file);
            foreach (XmlElement t in doc.GetElementsByTagName("table"))
                if (t.GetAttribute("name") == p_strTable)
                    foreach (XmlElement c in t.GetElementsByTagName("code"))
                        if (c.GetAttribute("in") == (p_strCode ?? "").Trim()) return c.GetAttribute("out");
            return "";
        }
    }
}
