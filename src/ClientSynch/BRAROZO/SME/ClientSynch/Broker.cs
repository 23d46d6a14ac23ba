/*
 * Exports a database file to a folder the user picks in a wizard, can zip the result, and can save
 * an edited cover letter as an RTF file beside it. Broker reports the outcome to callers by
 * raising its public EventHandler fields. ExportDatabase shows the wizard, and expWizardFinished
 * does the work once the user finishes. When a letter is included, the final event is raised later
 * by TextEditSave or TextEditCancelled. ExportAdjustments is a separate path that hands the work
 * to XMLService. EnumerationAdapter lets a Java-style Enumeration, fetched through a delegate, be
 * walked with foreach.
 */
using System;
using System.Windows.Forms;
using System.Collections;
using java.util;

using jay.utils.zipping;

using BRAROZO.SME.Functions;


namespace BRAROZO.SME.ClientSynch
{
	public class Broker
	{
		public Broker() {}
		/// <summary>
		/// This constructor creates _expAdjustments. With the parameterless one it stays null, so
		/// ExportAdjustments and the NominalList getter need this constructor or the setter to run
		/// first.
		/// </summary>
		public Broker( string standardLetterContent, string companyName)
		{
			_standardLetter = standardLetterContent;
			_companyName = companyName;
			_expAdjustments = new XMLService("");
		}

		public BRAROZO.SME.Codes.cNominalList NominalList
		{
			get { return _expAdjustments.NominalList; }
			set
			{ 
				// The setter creates the service if it is missing, so it works whichever
				// constructor was used.
				if (_expAdjustments == null) _expAdjustments = new XMLService("");
				_expAdjustments.NominalList = value;
			}
		}

		/// <summary>
		/// Each ExportDatabase call replaces this instance with a fresh one.
		/// </summary>
		private ExportWizard	_expWizard		= new ExportWizard();
		private XMLService		_expAdjustments	= null;
		private TextEditor		_textEditor		= null;
		private string          _sourceFile     = "";
		private string          _destFile       = "";
		private string          _standardLetter = "";
		/// <summary>
		/// Copied from the wizard in expWizardFinished, because TextEditSave runs after the wizard
		/// step and uses it to choose between the cancel and finish events.
		/// </summary>
		private bool            _noAmendments   = false;

		private string          _companyName    = "";
		
		/// <summary>
		/// Callers subscribe by assigning these fields, and each one is checked for null before it
		/// is raised.
		/// </summary>
		public EventHandler     onExportFinish  = null;
		public EventHandler     onExportCancel  = null;
		public EventHandler     onExportFailed  = null;

		public EventHandler     onImportFinish  = null;
		public EventHandler     onImportFailed  = null;

		private const string    _extension = ".acr";
		private const string    _letterName = " Cover Letter.rtf";
		private const string	_archiveExtension = ".zip";

		private System.Threading.Thread						progressThread;
		private System.Threading.ThreadStart				threadDelegate	= new System.Threading.ThreadStart(Worker.StartThread);


		/// <summary>
		/// Single quotes are removed from both paths. If the source file does not exist, nothing
		/// happens and no event is raised. An empty export path leaves the wizard's own default
		/// folder.
		/// </summary>
		public void ExportDatabase(string sourceFilePath, string exportFilePath)
		{
			sourceFilePath = sourceFilePath.Replace("'", "");
			exportFilePath = exportFilePath.Replace("'", "");
	
			if(System.IO.File.Exists(sourceFilePath))
			{
				_sourceFile = sourceFilePath;

				if (_expWizard != null) _expWizard = null;
				_expWizard = new ExportWizard();

				_expWizard.onCancelled += new EventHandler(expWizardCancelled);
				_expWizard.onFinished  += new EventHandler(expWizardFinished);

				if (exportFilePath != "") _expWizard.ExportFolder = exportFilePath;

				_expWizard.Show();
			}
		}

		public void CloseWizard()
		{
			if (_expWizard != null)
			{
				_expWizard.Close();
				if (_expWizard != null) _expWizard = null;
			}
		}

		/// <summary>
		/// Any existing destination file is deleted first. The connection string is the provider
		/// prefix, then the source path, then ";". An exception is only written to the console and
		/// is reported through onExportFailed.
		/// </summary>
		public void ExportAdjustments(string sourceFile, string destFile, string guid, DateTime reviewStart)
		{
			if(System.IO.File.Exists(destFile))
				System.IO.File.Delete(destFile);

			_expAdjustments.ExportPath = destFile;
			_expAdjustments.GUID = guid;

			_expAdjustments.ConnectBroker = Core.DataAccess.GLOBALS.DBProvider + sourceFile + ";";

			try
			{
				_expAdjustments.ExportAdjustments(reviewStart);
				if (onExportFinish != null) onExportFinish(this, new EventArgs());
			}
			catch(Exception ex)
			{
				Console.WriteLine(ex.Message);
				if (onExportFailed != null) onExportFailed(this, new EventArgs());
			}
		}

		private void expWizardCancelled(object sender, EventArgs e)
		{
			if (onExportCancel != null) onExportCancel(this, new EventArgs());
		}
				
		/// <summary>
		/// Creates an editor if none exists, loads the standard letter into it, and hooks up save
		/// and cancel. Both handlers hide the editor and clear this field.
		/// </summary>
		private void DisplayLetter()
		{
			if (_textEditor == null) _textEditor = new TextEditor();
			_textEditor.Content = _standardLetter;
			_textEditor.onCancel += new EventHandler(TextEditCancelled);
			_textEditor.onSave += new EventHandler(TextEditSave);
			_textEditor.Show();
		}

		/// <summary>
		/// Cancelling the letter still counts as a completed export, so onExportFinish is raised.
		/// </summary>
		private void TextEditCancelled(object sender, EventArgs e)
		{
			_textEditor.Hide();
			_textEditor = null;

			if (onExportFinish != null) onExportFinish(this, new EventArgs());
		}

		private void TextEditSave(object sender, EventArgs e)
		{
			string letterPath = "";
			string letterContent = "";
			
			// The letter goes in the folder of _destFile. If that gives an empty string, the
			// wizard's export folder is used instead.
			if (_destFile != "") letterPath = IOFunctions.FileDirectory(_destFile);
			if (letterPath == "" && _expWizard != null) letterPath = _expWizard.ExportFolder;
			
			letterContent = _textEditor.Content;

			// The name is the culture-dependent long date, an underscore, the company name, then
			// "_ Cover Letter.rtf". It is written as ASCII and replaces any file of the same name.
			string letterName = letterPath + "\\" + DateTime.Now.ToLongDateString() + "_" + _companyName + "_ Cover Letter.rtf";
			
			if(System.IO.File.Exists(letterName))
				System.IO.File.Delete(letterName);

			System.IO.StreamWriter fs = new System.IO.StreamWriter(letterName, false, System.Text.Encoding.ASCII);
			fs.Write(letterContent);
			fs.Flush();
			fs.Close();

			_textEditor.Hide();
			_textEditor = null;

			// The No Amendments choice recorded by expWizardFinished turns this completion into a
			// cancel event.
			if (_noAmendments)
			{
				if (onExportCancel != null) onExportCancel(this, new EventArgs());
			}
			else
			{
				if (onExportFinish != null) onExportFinish(this, new EventArgs());
			}
		}

		/// <summary>
		/// Runs when the wizard finishes. It builds the destination name, handles an existing file,
		/// calls the data layer export, optionally zips, then either shows the letter editor or
		/// raises the final event.
		/// </summary>
		private void expWizardFinished(object sender, System.EventArgs e)
		{
			// Form our destination file name
			string fileName = IOFunctions.FileName(_sourceFile);
			bool suppress = false;
			// The last four characters are replaced, so "Accounts.mdb" becomes "Accounts.acr".
			// Names of four characters or fewer are kept unchanged.
			if (fileName.Length > 4) fileName = fileName.Substring(0, fileName.Length - 4) + _extension;
			_destFile = fileName;

			// The as-exported file (if compression enabled) will be different
			string archPath = "";
			// With compression on, the file checked for is "Accounts.acr.zip" rather than
			// "Accounts.acr".
			if(_expWizard.Compress)
				archPath = _destFile + _archiveExtension;
			else
				archPath = _destFile;

			// Check the destination doesn't already exist
			if(System.IO.File.Exists(_expWizard.ExportFolder + "\\" + archPath))
			{
				if(MessageBox.Show("The file '" + archPath + "' already exists in '" + _expWizard.ExportFolder + "\\'. Overwrite the file?", "File Exists", 
					MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					try
					{
						System.IO.File.Delete(_expWizard.ExportFolder + "\\" + archPath);
					}
					catch(Exception ex)
					{
						Console.WriteLine(ex.Message);
						// If the delete fails, a subfolder named from the current date and time is
						// created instead. Slashes and colons are replaced by hyphens so the name
						// is a valid folder name.
						fileName = "";

						// Format a string from today's date and time
						fileName = System.DateTime.Now.ToString();
						fileName = fileName.Replace("/", "-");
						fileName = fileName.Replace(":", "-");

						fileName = _expWizard.ExportFolder + "\\" + fileName;
						System.IO.Directory.CreateDirectory(fileName);
						// Switching the wizard's folder makes the export and zip steps below
						// target the new subfolder.
						_expWizard.ExportFolder = fileName;
							
						// Now try to copy the file to this new location
						try
						{
							// If this copy fails, the error is only logged and no message is
							// shown.
							System.IO.File.Copy(_sourceFile, fileName + "\\" + _destFile);
							MessageBox.Show("The file '" + archPath + "' is being used by another process and cannot be deleted. Your file will be copied over to a new subfolder instead ('" + fileName + ")'.",
								"File Cannot Be Deleted", MessageBoxButtons.OK);
						}
						catch(Exception exCopy)
						{
							Console.WriteLine(exCopy.Message);
						}
					}
				}
				else
					suppress = true;
			}

			// suppress is set only when the user declines to overwrite. In that case cancel is
			// raised, the wizard is closed and the export stops.
			if (suppress == false)
			{
				_expWizard.Cursor = Cursors.WaitCursor;
				_expWizard.Hide();
			}
			else
			{
				if (onExportCancel != null) onExportCancel(this, new EventArgs());
				if (_expWizard != null) _expWizard.Close();
				return;
			}

			// We can now attempt the copy...
			try
			{
				// We need to use the local Connect copy to prevent confliting with other people working on it!
				Core.DataAccess.dataLayer.ExportDatabase(_sourceFile, _expWizard.ExportFolder + "\\", _destFile, true);
			}
			catch(Exception ex)
			{
				// After a failure the handler returns with the wizard hidden and its cursor still
				// set to waiting.
				Console.WriteLine(ex.Message);
				if (onExportFailed != null)
				{
					onExportFailed(this, new EventArgs());
				}
				return;
			}

			// At this point we can reset the wizard's cursor
			_expWizard.Cursor = Cursors.Default;
            
			// The archive holds just the exported file and is named with ".zip" added to its full
			// path.
			if(_expWizard.Compress)
			{
				string[] zipPath = new string[1];
				zipPath[0] = _expWizard.ExportFolder + "\\" + _destFile;
				java.util.zip.ZipFile zipFile = ZipUtils.CreateEmptyZipFile((_expWizard.ExportFolder + "\\" + _destFile) + _archiveExtension);
				ZipUtils.UpdateZipFile(zipFile, null, zipPath);
			}
			
			// With a letter included, the editor's save or cancel handler raises the closing event
			// instead of this method.
			if (_expWizard.IncludeLetter)
				DisplayLetter();

			// We're done here; check for No Amendments option.
			// Note that if we are including a cover letter, the wizard finish event will be raised later.
			if (_expWizard.NoAmendments && !_expWizard.IncludeLetter)
			{
				// Neither a cover letter or Amendments is being generated, so internally raise cancel event
				if (onExportCancel != null) onExportCancel(this, new EventArgs());
			}
			else
			{
				_noAmendments = _expWizard.NoAmendments;
				// Once zipped, the unzipped copy is deleted. An IOException here is logged and
				// does not stop the finish event.
				if (_expWizard.Compress)
				{
					try
					{
						System.IO.File.Delete(_expWizard.ExportFolder + "\\" + _destFile);
					}
					catch(System.IO.IOException ex)
					{
						Console.WriteLine(ex.Message);
					}
				}
                
				if (!_expWizard.IncludeLetter)
					if (onExportFinish != null) onExportFinish(this, new EventArgs());
			}
		}

		/// <summary>
		/// Runs Worker.StartThread on a background STA thread, which shows the progress dialog
		/// modally. HideProgressBar hides the dialog through Worker and then suspends the thread if
		/// it is still alive.
		/// </summary>
		private void ShowProgressBar()
		{
			progressThread	= new System.Threading.Thread(threadDelegate);

			progressThread.IsBackground = true;
			progressThread.Priority		= System.Threading.ThreadPriority.Highest;
			progressThread.ApartmentState = System.Threading.ApartmentState.STA;

			progressThread.Start();
		}

		private void HideProgressBar()
		{
			Worker.EndThread();

			if (progressThread.IsAlive)
				progressThread.Suspend();
			
			progressThread = null;
		}
	}

	/// <summary>
	/// Holds one static dialog shared by the thread that shows it and the thread that hides it.
	/// StartThread replaces it, and EndThread hides it and clears the reference.
	/// </summary>
	class Worker
	{

		private static Progress progressBarDialog = new Progress();

		public static void StartThread()
		{
			progressBarDialog = new Progress();
			progressBarDialog.ShowDialog();
		}

		public static void EndThread()
		{
			progressBarDialog.Hide();
			progressBarDialog = null;
		}

	}

	/// <summary>
	/// Enumeration Adapter
	/// </summary>
	public class EnumerationAdapter : System.Collections.IEnumerable
	{
		private EnumerationMethod	m_Method;

		/// <summary>
		/// EnumerationAdapter constructor
		/// </summary>
		/// <param name="method">Method call by Enumeration.NET</param>
		public EnumerationAdapter(EnumerationMethod method)
		{
			// A null delegate is rejected at construction rather than at the first enumeration.
			if (method == null) throw new System.ArgumentException();

			m_Method = method;
		}

		/// <summary>
		/// IEnumerable Implementation
		/// </summary>
		/// <returns>IEnumerator implementation</returns>
		public System.Collections.IEnumerator GetEnumerator()
		{
			// Each call creates a new wrapper, so every foreach calls the delegate again and gets
			// a fresh Enumeration.
			return new EnumerationWrapper(m_Method);
		}
		
		/// <summary>
		/// Implementation of IEnumerator
		/// </summary>
		private class EnumerationWrapper : System.Collections.IEnumerator
		{
			private EnumerationMethod	m_Method;
			private Enumeration			m_Wrapped;
			private object				m_Current;

			/// <summary>
			/// EnumerationWrapper constructor
			/// </summary>
			public EnumerationWrapper(EnumerationMethod method)
			{
				m_Method = method;
			}

			/// <summary>
			/// IEnumerator.Current implementation
			/// </summary>
			public object Current		{ get {return m_Current; } }
			
			/// <summary>
			/// IEnumerator.Reset implementation
			/// </summary>
			public void Reset()			
			{ 
				// Calls the delegate for a new Enumeration, which restarts iteration. A null
				// result throws InvalidOperationException.
				m_Wrapped = m_Method();

				if (m_Wrapped == null) throw new System.InvalidOperationException();
			}

			/// <summary>
			/// IEnumerator.MoveNext implementation
			/// </summary>
			public bool MoveNext()
			{
				// The first MoveNext fetches the Enumeration lazily through Reset.
				if (m_Wrapped == null) Reset();

				bool bMoreElements = m_Wrapped.hasMoreElements();

				// Current changes only when an element is read, so after the end it still returns
				// the last element.
				if (bMoreElements == true) m_Current = m_Wrapped.nextElement();

				return bMoreElements;
			}

		}
	}
}
