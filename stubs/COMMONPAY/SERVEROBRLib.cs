// Stand-in for the SERVEROBRLib COM library (FastXmlFile, currency), which can't be had: the calls
// 001_PAYMENT makes, over System.Xml.
using System;
using System.Linq;
using System.Text;
using System.Xml;

namespace SERVEROBRLib
{
    /// <summary>Reads an XML file element by element: the elements of one tag name in document order.</summary>
    public class FastXmlFile
    {
        XmlDocument m_doc;
        XmlNodeList m_nodes;
        int m_pos;

        /// <summary>Loads the file; a file that can't be parsed leaves no document (GetNumberofXMLTag then gives -1).</summary>
        public void SetDoc(string p_strPath)
        {
            m_nodes = null;
            m_doc = new XmlDocument { PreserveWhitespace = true };
            try { m_doc.Load(p_strPath); }
            catch (XmlException) { m_doc = null; }
        }

        /// <summary>The number of elements named p_strTag (a prefixed name matches as written); -1 when the file was not parsed.</summary>
        public int GetNumberofXMLTag(string p_strTag) => m_doc == null ? -1 : m_doc.GetElementsByTagName(p_strTag).Count;

        /// <summary>The first element named p_strTag as XML text ("" when none); NextXMLValue continues from it.</summary>
        public string FirstXMLValue(string p_strTag)
        {
            m_nodes = m_doc?.GetElementsByTagName(p_strTag);
            m_pos = 0;
            return NextXMLValue();
        }

        /// <summary>The next element of the tag FirstXMLValue named, "" at the end.</summary>
        public string NextXMLValue() => m_nodes != null && m_pos < m_nodes.Count ? m_nodes[m_pos++].OuterXml : "";

        /// <summary>The XML declaration of the document (a UTF-8 one when the file has none).</summary>
        public string XMLHeader() =>
            (m_doc?.FirstChild as XmlDeclaration)?.OuterXml ?? "<?xml version=\"1.0\" encoding=\"UTF-8\"?>";

        /// <summary>The attributes of the first element named p_strTag as name="value" text.</summary>
        public string FirstAttributesValue(string p_strTag)
        {
            XmlNode node = m_doc?.GetElementsByTagName(p_strTag).Cast<XmlNode>().FirstOrDefault();
            if (node?.Attributes == null) return "";
            return string.Join(" ", node.Attributes.Cast<XmlAttribute>().Select(a => a.Name + "=\"" + SecurityEscape(a.Value) + "\""));
        }

        static string SecurityEscape(string s) => s.Replace("&", "&amp;").Replace("<", "&lt;").Replace("\"", "&quot;");

        public void CloseDoc()
        {
            m_doc = null;
            m_nodes = null;
        }
    }

    public class FastXmlFileClass : FastXmlFile { }

    /// <summary>ISO currency helpers.</summary>
    public class currency
    {
        /// <summary>The amount with the number of decimals of the ISO currency.</summary>
        public string FormatIsoAmount(string p_strIsoCode, double p_dblAmount) => COMMONPAY.IsoData.FormatAmount(p_strIsoCode, p_dblAmount);

        /// <summary>The ISO currencies as HTML options (code as value, code and English name as text), by code.</summary>
        public string GetIsoSmallHtmlList(uint p_iLcid, string p_strSelected)
        {
            var sb = new StringBuilder();
            foreach (var c in COMMONPAY.IsoData.CurrencyList())
                sb.Append("<option value=\"").Append(c.Key).Append('"').Append(c.Key == p_strSelected ? " selected" : "").Append('>')
                  .Append(c.Key).Append(" - ").Append(c.Value.Replace("&", "&amp;").Replace("<", "&lt;")).Append("</option>");
            return sb.ToString();
        }
    }

    public class currencyClass : currency { }
}
