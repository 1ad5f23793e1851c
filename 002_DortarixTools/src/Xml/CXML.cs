/*
 * Builds XML as plain text in a StringBuilder, one element per line, and turns it into a DOM, a
 * file or indented text on request. Callers open and close elements with BegTag and EndTag, or
 * write whole elements with Tag. They must keep the tags balanced under one root so that XMLasDOM,
 * Save and PrettyPrint can parse the text. Static helpers read an existing file's encoding, or its
 * content with an XML header.
 */
using System.IO;
using System.Security;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Collections.Specialized;

namespace Dortarix.Tools.Xml
{
	public class CXML
	{
		readonly StringBuilder m_oXML;

		public CXML() 
		{
			m_oXML = new StringBuilder();
		}
		
		public void BegTag(string Name, NameValueCollection Attributes)
		{
			// Element names are appended as given, without escaping.
			m_oXML.Append("<" + Name + GetAttributes(Attributes) + ">" + "\n");
		}
				
		public void BegTag(string Name)
		{
			m_oXML.Append("<" + Name + ">" + "\n");
		}

		static string GetAttributes(NameValueCollection Attributes)
		{
			string r = "";
			// Values are escaped and single-quoted. NameValueCollection.Get joins several values
			// under one key with commas, so a=1 and a=2 give a='1,2'. A null collection throws at
			// the foreach.
			foreach(string key in Attributes)
			{
				r = r + " " + key + "='" + SecurityElement.Escape(Attributes.Get(key)) + "'";
			}
			return r;
		}

		public void Tag(string Name, NameValueCollection Attributes, string Value, bool UseCDATA)
		{
			// CDATA keeps the text as it is; otherwise markup characters and quotes are escaped.
			if (UseCDATA) Value = "<![CDATA[" + Value + "]]>";
			else Value = SecurityElement.Escape(Value);
			m_oXML.Append("<" + Name + GetAttributes(Attributes) + ">" + Value + "</" + Name + ">" + "\n");
		}
		
		public void Tag(string Name, string Value, bool UseCDATA)
		{
			if (UseCDATA) Value = "<![CDATA[" + Value + "]]>";
			else Value = SecurityElement.Escape(Value);
			m_oXML.Append("<" + Name + ">" + Value + "</" + Name + ">" + "\n");
		}

		public void EndTag(string Name)
		{
			m_oXML.Append("</" + Name + ">" + "\n");
		}

		public string XML()
		{
			return m_oXML.ToString();
		}

		public XmlDocument XMLasDOM()
		{
			XmlDocument x = new XmlDocument();
			// LoadXml throws XmlException if the tags are unbalanced or there is more than one
			// root.
			x.LoadXml(m_oXML.ToString());
			return x;
		}

		public string XMLWithHeader()
		{
		    return XMLWithHeader(m_oXML.ToString());
		}

		protected static string XMLWithHeader(string xmlWithoutHeader)
		{
			// The declaration always says UTF-8, whatever encoding the text is later written in.
			return "<?xml version='1.0' encoding='UTF-8'?>\n" + xmlWithoutHeader;
		}

		public string XMLWithHeader(bool indented)
		{
			string r = XMLWithHeader();
			// If the text does not parse, PrettyPrint returns it unchanged.
			if (indented) r = PrettyPrint(r);
			return r;
		}

		public void Insert(string text)
		{
			m_oXML.Append(text);
		}
		
		public void Insert(XmlNode node)
		{
			// Only the node's inner markup is added: for <a><b/></a> this appends <b/>, without
			// <a>.
			m_oXML.Append(node.InnerXml);
		}

		public void Save(string filename)
		{
			XmlDocument xml = new XmlDocument();
			xml.LoadXml(m_oXML.ToString());
			xml.Save(filename);
		}

		public static Encoding getEncoding(string path)
		{
			using (var reader = new XmlTextReader(path))
			{
				// Ignoring DTDs lets files with a DOCTYPE be read. MoveToContent reads past the
				// declaration so that Encoding reflects it.
				reader.DtdProcessing = DtdProcessing.Ignore;
				reader.MoveToContent();
				Encoding enc = reader.Encoding;
				return enc;
			}
		}

	    public static string getContent(string path)
	    {
	        XmlDocument doc = new XmlDocument();
	        doc.Load(path);
	        return getContent(doc);
	    }

	    public static string getContent(XmlDocument document)
	    {
	        // XElement.ToString indents the markup and drops the declaration, which XMLWithHeader
	        // then adds back in its fixed form.
	        string str = XElement.Parse(document.OuterXml).ToString();
	        return XMLWithHeader(str);
	    }

		public static string PrettyPrint(string xml)
		{
		    try
		    {
		        // UTF-8 without a byte order mark, so the returned string has no leading BOM
		        // character.
		        var encoding = new UTF8Encoding(false);
		        var doc = new XmlDocument();
                doc.LoadXml(xml);

                using(var memoryStream = new MemoryStream())
                {
                    var xmlWriterSettings = new XmlWriterSettings
                    {
                        Indent = true,
                        Encoding = encoding
                    };
                    using (var xmlWriter = XmlWriter.Create(memoryStream, xmlWriterSettings))
                    {
                        doc.Save(xmlWriter);
                        return encoding.GetString(memoryStream.ToArray());
                    }
                }
		    }
		    catch
		    {
		        // Any parse or write failure returns the input unchanged.
		        return xml;
		    }
		}
	}
}
