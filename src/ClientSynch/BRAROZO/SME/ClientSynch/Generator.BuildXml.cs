using System;
using System.Collections;
using System.Reflection;
using System.Xml;

namespace BRAROZO.SME.ClientSynch
{
	public partial class Generator
	{
		private const string _nsroot = "BRAROZO.SME";

		/// <summary>
		/// Writes one child element per readable property, in the form XMLImport reads back: plain
		/// values as text under the property's name; the application's own objects as an element
		/// named after the object's full type name, filled the same way; the application's lists
		/// as an element named after the list type holding one element per item. Other values
		/// (connections, handlers) are not written. An object whose type is already being written
		/// further up is not written again, so objects that point back at their owner end.
		/// </summary>
		private void BuildXml(XmlElement parent, object passingObject, PropertyInfo[] objectProperties)
		{
			BuildXml(parent, passingObject, objectProperties, new ArrayList());
		}

		private void BuildXml(XmlElement parent, object passingObject, PropertyInfo[] objectProperties, ArrayList typesAbove)
		{
			typesAbove.Add(passingObject.GetType());

			foreach (PropertyInfo objectProperty in objectProperties)
			{
				if (!objectProperty.CanRead || objectProperty.GetIndexParameters().Length > 0)
					continue;

				object value;
				try
				{
					value = objectProperty.GetValue(passingObject, null);
				}
				catch (Exception)
				{
					// A property that cannot be read for this object (no data behind it) is left
					// out.
					continue;
				}
				if (value == null)
					continue;

				Type valueType = value.GetType();
				if (valueType.IsValueType || value is string)
				{
					XmlElement element = xmlStream.CreateElement(objectProperty.Name);
					element.InnerText = Convert.ToString(value);
					parent.AppendChild(element);
				}
				else if (valueType.ToString().StartsWith(_nsroot + ".") && !typesAbove.Contains(valueType))
				{
					XmlElement element = xmlStream.CreateElement(valueType.ToString());
					if (value is cSMEBindingList)
					{
						foreach (object item in (IEnumerable)value)
						{
							if (item == null || typesAbove.Contains(item.GetType()))
								continue;
							XmlElement itemElement = xmlStream.CreateElement(item.GetType().ToString());
							BuildXml(itemElement, item, item.GetType().GetProperties(), typesAbove);
							element.AppendChild(itemElement);
						}
					}
					else
						BuildXml(element, value, valueType.GetProperties(), typesAbove);
					parent.AppendChild(element);
				}
			}

			typesAbove.RemoveAt(typesAbove.Count - 1);
		}
	}
}
