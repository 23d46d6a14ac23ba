/*
 * Builds an XML document in memory and writes it to the file path given at construction.
 * Construction creates the root element, optionally with a first child holding the supplied
 * identifier. Each Add appends one element named by the object's full type name, which BuildXml
 * fills from the object's public properties. Save overwrites the file with the document's markup.
 */
using System;
using System.IO;
using System.Xml;
using System.Reflection;
using java.util;
using java.util.zip;

// -----------------------------------------------------------------------------------
// Generator, caters for XML genrationation.
// -----------------------------------------------------------------------------------

namespace BRAROZO.SME.ClientSynch
{
	public partial class Generator
	{
		private const string _guidName="CompanyID";

		private XmlDocument xmlStream;
		private XmlElement elementRoot=null;
		/// <summary>
		/// RootElement only changes this field; the constructors create the root element, so
		/// setting it afterwards leaves the document unchanged.
		/// </summary>
		private string _rootElement="root";
		private string _path="";

		public Generator(string path)
		{
			xmlStream=new XmlDocument();
             elementRoot=xmlStream.CreateElement(_rootElement);
			 xmlStream.AppendChild(elementRoot);
			 _path=path;
		}

		public Generator(string path, string guid)
		{
			xmlStream=new XmlDocument();
			elementRoot=xmlStream.CreateElement(_rootElement);
			xmlStream.AppendChild(elementRoot);
			elementRoot.AppendChild(xmlStream.CreateElement(_guidName));
			elementRoot.FirstChild.InnerText=guid;
			_path=path;
		}

		public string RootElement
		{
			get {return _rootElement;}
			set {_rootElement=value;}
		}

		public System.Xml.XmlDocument Document
		{
			get{return xmlStream;}
		}

		public void Save()
		{
			if(File.Exists(_path))	
				File.Delete(_path);

			StreamWriter xmlfile=new StreamWriter(_path);
			xmlfile.Write(xmlStream.InnerXml);
			xmlfile.Close();
		}

		public void Add(object mPassingObject)
		{
			if(mPassingObject==null)
				return;

			Type objectType= mPassingObject.GetType();
			PropertyInfo[] objectProperties=objectType.GetProperties();

			// Type.ToString() gives the full name, e.g. BRAROZO.SME.Contact.cCustomer, the same
			// form XMLImport treats as a type name when reading elements back.
			XmlElement child=xmlStream.CreateElement(objectType.ToString());
			BuildXml(child, mPassingObject, objectProperties);

			xmlStream.DocumentElement.AppendChild(child);
		}


	}
}
