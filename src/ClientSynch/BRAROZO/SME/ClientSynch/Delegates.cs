/*
 * Declares the callback shapes used by client synchronisation: enumeration and zip-entry
 * filtering, import notifications, a no-amendments notice and a factory returning an
 * ExceptionQueue.
 */
using System;
using BRAROZO.SME.Codes;
using System.Net.Sockets;
using BRAROZO.SME.ClientSynch;
using BRAROZO.SME.Contact;
using BRAROZO.SME.Ledger;
using java.util.zip;
using BRAROZO.SME;
using BRAROZO.SME.Invoice;

namespace BRAROZO.SME.ClientSynch
{
	public delegate java.util.Enumeration EnumerationMethod();
	public delegate bool FilterEntryMethod(ZipEntry e);
	public delegate void ImportEvent(object selection);
	public delegate void ImportEventHandler(object sender, ImportEventArgs e);
    /// <summary>
    /// Besides sender and event arguments, this handler carries a no-amendments flag and a source
    /// application number, so every invoker must supply both.
    /// </summary>
    public delegate void NoAmendmentsEventHandler(object sender, System.EventArgs e, bool bNoAmendments, int SourceAppID);
    public delegate ExceptionQueue ImportEventHandlerExceptionReport();
    public delegate void ImportEventHandlerClientSync(object listName,object sender, ImportEventArgs e);
	
}
