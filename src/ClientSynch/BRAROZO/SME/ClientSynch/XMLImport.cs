/*
 * Rebuilds business objects from an XML document and hands each one to listeners through events.
 * Import walks the root element's children, reads a source application number from any
 * HeaderDetails node and passes every other node to BuildObject, taking the element name as a full
 * type name. BuildObject creates an instance, then uses the shared TypeCodeLookup table to choose
 * a type-specific Build method, ConstructChildList or the generic ConstructChildObject.
 * ConstructChildObject matches child elements to property names and calls back into BuildObject
 * for nested business types, so nested objects raise their events before the parent does.
 */
using System;
using System.Xml;
using System.Collections;
using System.Reflection;
using System.Runtime.Remoting;
using System.Windows.Forms;
using BRAROZO.SME.Codes;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Ledger;
using BRAROZO.SME.Invoice;
using BRAROZO.SME.Stock;
using BRAROZO.SME.Functions;
using System.Xml.Schema;

namespace BRAROZO.SME.ClientSynch
{
	public partial class XMLImport
	{
		
		// Locals
		private const string _nsroot = "BRAROZO.SME";
		private const string _nscodes = "BRAROZO.SME.Codes";
		private const string _nscontact = "BRAROZO.SME.Contact";
		private const string _nsstock = "BRAROZO.SME.Stock";
		private const string _nsledger = "BRAROZO.SME.Ledger";
		private const string _nsinvoice = "BRAROZO.SME.Invoice";
        /// <summary>
        /// Used twice: as the TypeCodeLookup key with code 14, and as a substring isTypedCollection
        /// looks for in property type names.
        /// </summary>
        private const string _nsnarrative = "BRAROZO.SME.cNarrative";

		private const string _root="";
		/// <summary>
		/// Substrings CreateInstanceHandle looks for in a type name to choose the assembly name.
		/// </summary>
		private const string _codes = "Codes";
		private const string _stock="Stock";
		private const string _contact="Contact";
		private const string _ledger="Ledger";
		private const string _invoice="Invoice";

		/// <summary>
		/// Full type names in the form Type.ToString() returns; they serve as TypeCodeLookup keys
		/// and are compared with element names, so a renamed class stops matching.
		/// </summary>
		private const string _contactClass="BRAROZO.SME.Contact.cContact";
		private const string _supplier="BRAROZO.SME.Contact.cSupplier";
		private const string _customer="BRAROZO.SME.Contact.cCustomer";
		private const string _bank="BRAROZO.SME.Contact.cBank";
		private const string _bankAcct="BRAROZO.SME.Contact.cBankAccount";
		private const string _purchInvoice="BRAROZO.SME.Invoice.cPurchaseInvoice";
		private const string _salesInvoice="BRAROZO.SME.Invoice.cSalesInvoice";
		private const string _receipt="BRAROZO.SME.Invoice.cReceipt";
		private const string _remittance="BRAROZO.SME.Invoice.cRemittance";
		private const string _quote="BRAROZO.SME.Invoice.cQuote";
		private const string _ledgEntry="BRAROZO.SME.Ledger.cLedgerItem";
		private const string _address="BRAROZO.SME.Contact.cAddress";
		private const string _transLine="BRAROZO.SME.Invoice.cTransactionLine";
		private const string _note="BRAROZO.SME.cNote";
		private const string _nominalAcct="BRAROZO.SME.Codes.cNominalAccount";
        private const string _addressList = "BRAROZO.SME.Contact.cAddressList";
        private const string _transLineList = "BRAROZO.SME.Invoice.cTransactionLineList";
        private const string _stockTrans = "BRAROZO.SME.Stock.stockTrans";
        /// <summary>
        /// ConstructChildObject sets this type from element text as a simple value, even though its
        /// name carries the BRAROZO.SME prefix.
        /// </summary>
        private const string _VATType = "BRAROZO.SME.VATType";

		// Messages.
		public event EventHandler ImportPurchaseInvoice;
		/// <summary>
		/// These object events are raised by the Build methods with the rebuilt object as sender
		/// and new EventArgs, after the object is filled.
		/// </summary>
		public event EventHandler ImportSalesInvoice;
		public event EventHandler ImportCustomer;
		public event EventHandler ImportSupplier;
		public event EventHandler ImportBank;
		public event EventHandler ImportBankAccount;
		public event EventHandler ImportReceipt;
		public event EventHandler ImportRemittance;
		public event EventHandler ImportQuote;
		public event EventHandler ImportLedgerEntry;
		public event EventHandler ImportNominalAccount;
        public event EventHandler ImportStockTrans;
        /// <summary>
        /// Raised once at the start of each Import, with a new plain object as sender, before any
        /// node is built.
        /// </summary>
        public event EventHandler ImportResetList;


		// Presentation
		private fmClientSynch _clientSynchForm = new fmClientSynch();

        // Business application
        private int m_SourceApp = 0;

		// Constructor.
		public XMLImport()
		{
		}


		// XML Commands.
		public void Import(XmlDocument xmlImport, string connectString)
		{
            // Expects a loaded document with a root element; the root's child nodes are handled in
            // document order, and an exception while reading the header goes to the caller.
            string sApp="";
            if (ImportResetList != null) ImportResetList(new Object(), new EventArgs());
            string sNodeName = "";
		
            for (int i = 0; i < xmlImport.DocumentElement.ChildNodes.Count; i++)
            {
                sNodeName = xmlImport.DocumentElement.ChildNodes[i].Name;
                //if first node is HeaderDetails then get data of interest and go to the next object 
                if (sNodeName == "HeaderDetails")
                {
                    // Reads the value of the first child of the header's first child; e.g.
                    // <HeaderDetails><App>3</App></HeaderDetails> gives "3". A header without that
                    // nesting throws and ends the import.
                    sApp = xmlImport.DocumentElement.ChildNodes[i].ChildNodes[0].ChildNodes[0].Value;
                    // A non-numeric value leaves m_SourceApp unchanged; it starts at 0 and is kept
                    // across Import calls on the same instance.
                    if (Functions.Functions.IsNumber(sApp)) { m_SourceApp = System.Convert.ToInt32(sApp); }
                    continue;
                }
                //if we're here then build the object
                BuildObject(xmlImport.DocumentElement.ChildNodes[i], sNodeName);
            }
		}

		/// <summary>
		/// Chooses the assembly name by substring tests in a fixed order, each match overwriting
		/// the last, so the last of Codes, Contact, Stock, Ledger, Invoice to match wins; e.g.
		/// BRAROZO.SME.Invoice.cTransactionLine gives BRAROZO.SME.Invoice, while BRAROZO.SME.cNote
		/// matches none and gets BRAROZO.SME.
		/// </summary>
		private ObjectHandle CreateInstanceHandle( string typeName)
		{
			string nameSpace="";
			if (typeName.IndexOf(_codes)>=0)
				nameSpace=_nscodes;
			if (typeName.IndexOf(_contact)>=0)
				nameSpace=_nscontact;
			if (typeName.IndexOf(_stock)>=0)
				nameSpace=_nsstock;
			if (typeName.IndexOf(_ledger)>=0)
				nameSpace=_nsledger;
			if (typeName.IndexOf(_invoice)>=0)
				nameSpace=_nsinvoice;
			if (nameSpace=="")
				nameSpace=_nsroot;

			// Activator.CreateInstance(assemblyName, typeName) loads the assembly and runs the
			// parameterless constructor; the object comes out through Unwrap, and a missing
			// assembly or type throws to the caller.
			return Activator.CreateInstance(nameSpace, typeName);
		}

		/// <summary>
		/// Returns the filled object, or null when the name lacks the BRAROZO.SME. prefix, the type
		/// can't be created, or filling throws; these failures are written to the console, not
		/// rethrown.
		/// </summary>
		private object BuildObject(XmlNode elementRoot, string typeName)
		{
			// Built on the first call and stored in the static LookupTables, so every XMLImport
			// instance from then on shares one table.
			if (LookupTables.TypeCodeLookup == null)
			{
				// Keys are full type names and values are codes for the switch below; e.g.
				// BRAROZO.SME.Stock.stockTrans maps to 11, and the two list types and cNarrative
				// (12 to 14) share one branch.
				Hashtable hashTable = new Hashtable(32, 0.5f);
				hashTable.Add(_supplier, 0); 
				hashTable.Add(_customer, 1); 
				hashTable.Add(_bank, 2); 
				hashTable.Add(_bankAcct, 3); 
				hashTable.Add(_purchInvoice, 4); 
				hashTable.Add(_salesInvoice, 5); 
				hashTable.Add(_ledgEntry, 6); 
				hashTable.Add(_quote, 7); 
				hashTable.Add(_receipt, 8); 
				hashTable.Add(_remittance, 9); 
				hashTable.Add(_nominalAcct, 10); 
                hashTable.Add(_stockTrans, 11);
                hashTable.Add(_transLineList, 12);
                hashTable.Add(_addressList, 13);
                hashTable.Add(_nsnarrative, 14);
                
				LookupTables.TypeCodeLookup = hashTable;
			}

			Type objectType;
			object resultObject=null;
			// Only the application's own business types are rebuilt from the file.
			if (typeName == null || !typeName.StartsWith(_nsroot + ".", StringComparison.Ordinal))
				return null;
			// A type name with no registered ProgID gives null here, and the code then falls back
			// to loading it from the business assemblies by name. Where there is no COM (Mono on
			// Linux throws on the lookup) there is no ProgID either.
			objectType=Environment.OSVersion.Platform==PlatformID.Win32NT ? Type.GetTypeFromProgID(typeName) : null;
			try
			{
				if(objectType==null)
				{
					// If object could not be found in Assemblies, attempt to create.
					ObjectHandle  handle = CreateInstanceHandle(typeName);
					resultObject = handle.Unwrap();
					objectType = resultObject.GetType();
				}
				else
				{
					// If object could be found in Assemblies. Create.
					resultObject=Activator.CreateInstance(objectType);
				}
			}
			catch(Exception err1)
			{
				// A creation error is only logged. On the assembly path objectType stays null, so
				// the method returns null below; on the ProgID path objectType is already set
				// while resultObject is still null.
				Console.WriteLine(err1.Message);
			}


			try
			{
				if(objectType!=null)
				{
					System.Diagnostics.Trace.WriteLine(String.Format("**SL:BuildObject: {0}: {1}", objectType.Name, elementRoot.OuterXml));

					// A type with no lookup entry is filled generically and raises no event; e.g.
					// BRAROZO.SME.Contact.cAddress has no key, so an address element goes to
					// ConstructChildObject.
					switch (LookupTables.TypeCodeLookup[objectType.ToString()]==null)
					{
						case true:
							// must be a child entity so process as is.
							ConstructChildObject(resultObject, elementRoot);
							break;
						default:
							// Codes 0 to 11 each call one Build method, which fills the object and
							// raises its event; the cast matches the boxed int values stored
							// above.
							switch ((int)LookupTables.TypeCodeLookup[objectType.ToString()])
							{
								case 0:
									BuildSupplier(resultObject, elementRoot);
									break;
								case 1:
									BuildCustomer(resultObject, elementRoot);
									break;
								case 2:
									BuildBank(resultObject, elementRoot);
									break;
								case 3:
									BuildBankAccount(resultObject, elementRoot);
									break;
								case 4:
									BuildPurchaseInvoice(resultObject, elementRoot);
									break;
								case 5:
									BuildSalesInvoice(resultObject, elementRoot);
									break;
								case 6:
									BuildLedgerEntry(resultObject, elementRoot);
									break;
								case 7:
									BuildQuote(resultObject, elementRoot);
									break;
								case 8:
									BuildReceipt(resultObject, elementRoot);
									break;
								case 9:
									BuildRemittance(resultObject, elementRoot);
									break;
								case 10:
									BuildNominalAccount(resultObject, elementRoot);
									break;
                                case 11:
				                    BuildStockTrans(resultObject, elementRoot);
				                    break;
                                case 12:
                                case 13:
                                case 14:
                                    // These codes go to ConstructChildList instead of a Build
                                    // method, so this switch raises no event for them.
                                    ConstructChildList(resultObject, elementRoot);
                                    break;
								default:
									ConstructChildObject(resultObject, elementRoot);
									break;
							
							}
				
							break;
					}

	
					return resultObject;
				}
			}
			catch(Exception err2)
			{
                Console.WriteLine(err2.Message);
				return null;
			}
			return null;
		}
        /// <summary>
        /// Returns childObject with properties set from same-named child elements, or null when
        /// objectRoot has no children. Only properties that isTypedCollection accepts are read; for
        /// each one the scan starts at the first child and stops after the first match.
        /// </summary>
        private object ConstructChildObject(object childObject, XmlNode objectRoot)
        {
            // If no children, plain object.
            if (!objectRoot.HasChildNodes)
                return null;

            XmlNode currentNode = objectRoot.FirstChild;
            PropertyInfo[] objectProperties = childObject.GetType().GetProperties();

            object objLogChild=null;
            // Check if Array then loop else build single instance.
            foreach (PropertyInfo objectProperty in objectProperties)
            {
                try
                {
                    // Restarting at the first child for every property costs properties times
                    // child elements, and means the order of elements in the file doesn't matter.
                    currentNode = objectRoot.FirstChild;
                    if (objectProperty.Name == "VatType") 
                        Console.WriteLine("VatType");

                    if (isTypedCollection(objectProperty))
                    {
                        do
                        {
                            // Property types whose names don't contain BRAROZO.SME, plus VATType,
                            // are simple values parsed from element text; any other BRAROZO.SME
                            // type is a nested object built from the element.
                            if (objectProperty.PropertyType.ToString().IndexOf(_nsroot) < 0 || objectProperty.PropertyType.ToString() == _VATType)
                            {

                                // Assign property if property name is the same.
                                if (objectProperty.Name == currentNode.Name)
                                {
                                    // Conversions use the current culture, so whether "1.5" or
                                    // "1,5" parses as a Double or DateTime text reads correctly
                                    // depends on machine settings; text that doesn't parse throws
                                    // and skips this property.
                                    if (objectProperty.PropertyType == typeof(Boolean))
                                        objectProperty.SetValue(childObject, Convert.ToBoolean(currentNode.InnerText), new object[] { });

                                    if (objectProperty.PropertyType == typeof(Int16))
                                        objectProperty.SetValue(childObject, Convert.ToInt16(currentNode.InnerText), new object[] { });

                                    if (objectProperty.PropertyType == typeof(Int32))
                                        objectProperty.SetValue(childObject, Convert.ToInt32(currentNode.InnerText), new object[] { });

                                    if (objectProperty.PropertyType == typeof(Int64))
                                        objectProperty.SetValue(childObject, Convert.ToInt64(currentNode.InnerText), new object[] { });

                                    if (objectProperty.PropertyType == typeof(System.DateTime))
                                        objectProperty.SetValue(childObject, Convert.ToDateTime(currentNode.InnerText), new object[] { });

                                    if (objectProperty.PropertyType == typeof(System.Double))
                                        objectProperty.SetValue(childObject, Convert.ToDouble(currentNode.InnerText), new object[] { });

                                    // Only text equal to the name of VATType.Exempt gives Exempt;
                                    // any other text, including an empty element, gives NotExempt.
                                    if (objectProperty.PropertyType == typeof(VATType))
                                        if (currentNode.InnerText == VATType.Exempt.ToString())
                                            objectProperty.SetValue(childObject, VATType.Exempt, new object[] { });
                                        else
                                            objectProperty.SetValue(childObject, VATType.NotExempt, new object[] { });

                                    // Strings take InnerText unchanged, so an empty element yields
                                    // an empty string, not null.
                                    if (objectProperty.PropertyType == "".GetType())
                                        objectProperty.SetValue(childObject, currentNode.InnerText, null);

                                    // Moving to the last child lets the NextSibling step below end
                                    // the loop, so a repeated element sets the property once, from
                                    // its first occurrence.
                                    currentNode = objectRoot.LastChild;
                                }
                            }
                            else
                            {
                                // Handle Nested Objects. 
                                // If node name is same as property i.e should call object, call.
                                if (objectProperty.PropertyType.ToString() == currentNode.Name ||
                                    (objectProperty.PropertyType.ToString() == _contactClass && (currentNode.Name == _supplier || currentNode.Name == _customer || currentNode.Name == _bank)))
                                {
                                    // A cContact property also accepts supplier, customer and bank
                                    // elements. Building through BuildObject means a nested type
                                    // with a lookup code, e.g. a supplier inside an invoice,
                                    // raises its own import event before the parent does.
                                    objLogChild = BuildObject(currentNode, currentNode.Name);
                                    // If the nested build returned null the property stays unset
                                    // and the scan goes on to later siblings.
                                    if (objLogChild != null && isTypedCollection(objectProperty))
                                    {
                                        objectProperty.SetValue(childObject, objLogChild, null);

                                        currentNode = objectRoot.LastChild;
                                    }
                                }
                            }

                            XmlNode nextNode = currentNode.NextSibling;
                            currentNode = nextNode;
                        }
                        while (currentNode != null);
                    }
                }
                catch (Exception err)
                {
                    // An exception here abandons only the current property; the loop carries on
                    // with the rest.
                    Console.WriteLine(err.Message);
                }
            }

            return childObject;

        }

        /// <summary>
        /// True when the property carries TypedCollectionAttribute, or when its type name contains
        /// the Contact, Invoice or cNarrative namespace and a new instance of that type is a
        /// cSMEBindingList.
        /// </summary>
        private bool isTypedCollection(PropertyInfo property)
        {
            if (property != null)
            {
                object[] attrs = property.GetCustomAttributes(true);

                foreach (object attr in attrs)
                    if (attr is TypedCollectionAttribute)
                        return true;
            }

            if (property.PropertyType.ToString().IndexOf(_nscontact) >= 0 ||
                property.PropertyType.ToString().IndexOf(_nsinvoice) >= 0 ||
                property.PropertyType.ToString().IndexOf(_nsnarrative) >= 0)
            {
                // Each check builds a throwaway instance and runs the type's constructor; a type
                // that can't be created throws, and ConstructChildObject's catch then skips the
                // property.
                ObjectHandle handle= CreateInstanceHandle(property.PropertyType.ToString());
                object resultObj = handle.Unwrap();
                if (resultObj is cSMEBindingList)
                    return true;
            } 

            return false;
        }

		/// <summary>
		/// Each Build method fills the object only when it has the expected type and the node has
		/// children, but raises its event in every case, with the object as sender.
		/// </summary>
		private object BuildNominalAccount(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Codes.cNominalAccount)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportNominalAccount != null) ImportNominalAccount(newObject, new EventArgs());
			return newObject;
		}
        /// <summary>
        /// Raises ImportNominalAccount rather than an event of its own, so VAT codes reach the
        /// nominal account listeners.
        /// </summary>
        private object BuildVATCode(object newObject, XmlNode objectRoot)
        {
            if (newObject is BRAROZO.SME.Codes.cVATCode)
            {
                if (objectRoot.HasChildNodes)
                    ConstructChildObject(newObject, objectRoot);
            }
            if (ImportNominalAccount != null) ImportNominalAccount(newObject, new EventArgs());
            return newObject;
        }
        private object BuildStockTrans(object newObject, XmlNode objectRoot)
        {
            if (newObject is BRAROZO.SME.Stock.stockTrans)
            {
                if (objectRoot.HasChildNodes)
                    ConstructChildObject(newObject, objectRoot);
            }
            if (ImportStockTrans != null) ImportStockTrans(newObject, new EventArgs());
            return newObject;
        }
		private object BuildSupplier(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Contact.cSupplier)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			// Suppliers nested under a cContact property also reach this method through
			// BuildObject, so the event fires for them too, before their parent object is
			// announced.
			if (ImportSupplier != null) ImportSupplier(newObject, new EventArgs());
			return newObject;
		}

		private object BuildCustomer(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Contact.cCustomer)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportCustomer != null) ImportCustomer(newObject, new EventArgs());
			return newObject;
		}

		private object BuildBank(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Contact.cBank)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportBank != null) ImportBank(newObject, new EventArgs());
			return newObject;
		}

		private object BuildBankAccount(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Contact.cBankAccount)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportBankAccount != null) ImportBankAccount(newObject, new EventArgs());
			return newObject;
		}

		private object BuildPurchaseInvoice(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Invoice.cPurchaseInvoice)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportPurchaseInvoice != null) 
				ImportPurchaseInvoice(newObject, new EventArgs());
			return newObject;
		}

		private object BuildSalesInvoice(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Invoice.cSalesInvoice)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			// By the time this fires, any nested objects in the invoice that have lookup codes
			// have already raised their own events.
			if (ImportSalesInvoice != null) ImportSalesInvoice(newObject, new EventArgs());
			return newObject;
		}

		private object BuildReceipt(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Invoice.cReceipt)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportReceipt != null) ImportReceipt(newObject, new EventArgs());
			return newObject;
		}

		private object BuildRemittance(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Invoice.cRemittance)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportRemittance != null) ImportRemittance(newObject, new EventArgs());
			return newObject;
		}

		private object BuildQuote(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Invoice.cQuote)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportQuote != null) ImportQuote(newObject, new EventArgs());
			return newObject;
		}

		private object BuildLedgerEntry(object newObject, XmlNode objectRoot)
		{
			if (newObject is BRAROZO.SME.Ledger.cLedgerItem)
			{
				if (objectRoot.HasChildNodes)
					ConstructChildObject(newObject, objectRoot);
			}
			if (ImportLedgerEntry != null) ImportLedgerEntry(newObject, new EventArgs());
			return newObject;
		}
	}
}
