using System;
using System.Text;
using System.Runtime.Serialization;

namespace BRAROZO.SME.Financials.CustomExceptions
{
    /// <summary>
    /// All three stored values are optional and stay null unless the chosen constructor takes them.
    /// They are protected so that subclasses can build their own user message from them.
    /// </summary>
    public class UpgradeException : FinancialsException, ISerializable
    {
        #region Member vars
        // The version of the Datafile that was trying to be opened.
        protected string m_datafileVersion = null;
        // The version of the Application that was trying to open the Datafile.
        protected string m_applicationVersion = null;
        // The file from which a Datafile was trying to be opened.
        protected string m_fileName = null;
        #endregion Member vars

        #region Properties
        /// <summary>
        /// The version of the Datafile that was attempting to be opened.
        /// </summary>
        public string DatafileVersion
        {
            // Read-only; set only by constructors and by deserialization.
            get
            {
                return m_datafileVersion;
            }
        }
        /// <summary>
        /// The version of the Application that is attempting to open a Datafile.
        /// </summary>
        public string ApplicationVersion
        {
            get
            {
                return m_applicationVersion;
            }
        }
        /// <summary>
        /// The filename of the Datafile that was attempting to be opened.
        /// </summary>
        public string FileName
        {
            get
            {
                return m_fileName;
            }
        }
        /// <summary>
        /// A string describing the error to the person using the application.  
        /// </summary>
        public override string UserFriendlyErrorMessage
        {
            get
            {

                // Lines whose value is null are left out. For example, file "Books.mdb",
                // application "2.1" and no datafile version give the opening sentence, a blank
                // line, one version line, a blank line and then the restart advice.
                StringBuilder builder = new StringBuilder();
                builder.Append("Sorry,");
                // Without a file name the sentence refers to "this datafile" instead of naming it.
                if (m_fileName != null)
                {
                    builder.Append(" datafile \"");
                    builder.Append(m_fileName);
                    builder.Append("\"");
                }
                else
                    builder.Append(" this datafile");
                // The double newline leaves a blank line between the sentence and the version
                // lines.
                builder.Append(" has failed to upgrade successfully.\n\n");
                if (m_applicationVersion != null)
                {
                    builder.Append("Bookkeping version ");
                    builder.Append(m_applicationVersion);
                    builder.Append("\n");
                }
                if (m_datafileVersion != null)
                {
                    builder.Append("Datafile version ");
                    builder.Append(m_datafileVersion);
                    builder.Append("\n");
                }
                // The leading newline adds a blank line before the advice even when no version
                // line was written.
                builder.Append("\nPlease restart Bookkeeping and try again.");

                return builder.ToString();
            }
        }
        #endregion Properties

        #region Constructors

        /// <summary>
        /// Creates a new instance of UpgradeException with a generic error message.
        /// </summary>
        public UpgradeException()
            : base("Datafile failed to upgrade.") { }
        /// <summary>
        /// Creates a new instance of UpgradeException with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public UpgradeException(string message)
            : base(message) { }
        /// <summary>
        /// Creates a new instance of UpgradeException with a specified error message and the inner exception
        /// that caused the error.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="inner">The exception that caused the error.</param>
        public UpgradeException(string message, Exception inner)
            : base(message, inner) { }

        /// <summary>
        /// Creates a new instance of UpgradeException with an error message naming the file.
        /// </summary>
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>
        public UpgradeException(string datafileVersion, string applicationVersion, string fileName)
            : base("Datafile \"" + fileName + "\" failed to upgrade.")
        {
            // The file name is embedded in Message exactly as given.
            // ExtractFilenameFromConnectionString can reduce a full path to the bare name first.
            m_datafileVersion = datafileVersion;
            m_applicationVersion = applicationVersion;
            m_fileName = fileName;
        }
        /// <summary>
        /// Creates a new instance of UpgradeException with a specified error message, and also
        /// stores information about the file version and the application version.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>
        public UpgradeException(string message, string datafileVersion, string applicationVersion, 
                string fileName)
            : base(message)
        {
            m_datafileVersion = datafileVersion;
            m_applicationVersion = applicationVersion;
            m_fileName = fileName;
        }

        /// <summary>
        /// Creates a new instance of UpgradeException with a generic error message, and
        /// also stores information about the file version
        /// and the application version.
        /// </summary>
        /// <param name="inner">The exception that caused the error.</param>        
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>
        public UpgradeException(Exception inner, string datafileVersion, 
                string applicationVersion, string fileName)
            : base("Datafile failed to upgrade.", inner)
        {
            // This message does not name the file, unlike the three-string constructor. The file
            // name still appears in UserFriendlyErrorMessage when it is given.
            m_datafileVersion = datafileVersion;
            m_applicationVersion = applicationVersion;
            m_fileName = fileName;
        }
        /// <summary>
        /// Creates a new instance of UpgradeException with a specified error message, and
        /// also stores information about the file version
        /// and the application version.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="inner">The exception that caused the error.</param>        
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>
        public UpgradeException(string message, Exception inner, string datafileVersion, 
                string applicationVersion, string fileName)
            : base(message, inner)
        {
            m_datafileVersion = datafileVersion;
            m_applicationVersion = applicationVersion;
            m_fileName = fileName;
        }

        /// <summary>
        /// Initializes a new instance from serialized data.
        /// </summary>
        /// <param name="info">Holds the serialized object data about the exception being thrown.</param>
        /// <param name="context">Contains contextual information about the source or destination.
        /// </param>

        protected UpgradeException(SerializationInfo info, StreamingContext context)
            : base(info, context) 
        {
            // These keys must match the names written in GetObjectData.
            // SerializationInfo.GetString throws SerializationException when a key is absent, so
            // data written without these entries cannot be read back. Null values written there
            // come back as null, which keeps the null checks in the message builders meaningful.
            m_datafileVersion = info.GetString("m_datafileVersion");
            m_applicationVersion = info.GetString("m_applicationVersion");
            m_fileName = info.GetString("m_fileName");
        }
        #endregion Constructors

        /// <summary>
        /// Overridden so the three extra values survive serialization alongside Exception's own
        /// state. Without it, the serialization constructor above would find no entries and throw.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // This call must run so that Message, the inner exception and the other Exception
            // fields are stored. The serialization constructor reads them back through base(info,
            // context).
            base.GetObjectData(info, context);
            // The key names are the field names. Renaming one here needs the same change in the
            // serialization constructor.
            info.AddValue("m_datafileVersion", m_datafileVersion);
            info.AddValue("m_applicationVersion", m_applicationVersion);
            info.AddValue("m_fileName", m_fileName);
        }
    }

    /// <summary>
    /// Exception thrown when a version of a datafile is too recent for the program to open.
    /// </summary>
    public class DatafileFromLaterVersionException : UpgradeException, ISerializable
	{
        #region Properties
        /// <summary>
        /// A string describing the error to the person using the application.  
        /// </summary>
        public override string UserFriendlyErrorMessage
        {
            // This class adds no fields, so its serialization relies entirely on
            // UpgradeException's GetObjectData and serialization constructor.
            get
            {

                // Same layout and null handling as UpgradeException's message; only the middle
                // sentence and the closing advice differ. With only the file name set, the
                // sentence naming the file is followed by two blank lines and then the upgrade
                // advice.
                StringBuilder builder = new StringBuilder();
                builder.Append("Sorry,");
                if (m_fileName != null)
                {
                    builder.Append(" datafile \"");
                    builder.Append(m_fileName);
                    builder.Append("\"");
                }
                else
                    builder.Append(" this datafile");
                // The two appends form one sentence; the trailing space here joins them.
                builder.Append(" was created in a more recent version ");
                builder.Append("of Bookkeeping and cannot be opened in this version.\n\n");
                if (m_applicationVersion != null)
                {
                    builder.Append("Bookkeping version ");
                    builder.Append(m_applicationVersion);
                    builder.Append("\n");
                }
                if (m_datafileVersion != null)
                {
                    builder.Append("Datafile version ");
                    builder.Append(m_datafileVersion);
                    builder.Append("\n");
                }
                // Advises upgrading the application, where the base message advises restarting.
                builder.Append("\nPlease upgrade your version of Bookkeeping to open this file.");

                return builder.ToString();
            }
        }
        #endregion Properties

        #region Constructors
        /// <summary>
        /// Creates a new instance of DatafileFromLaterVersionException with a generic error message.
        /// </summary>
        public DatafileFromLaterVersionException()
            : base("Datafile created in later version of bookkeeping.") { }
        /// <summary>
        /// Creates a new instance of DatafileFromLaterVersionException with a specified error 
        /// message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public DatafileFromLaterVersionException(string message)
            : base(message) { }
        /// <summary>
        /// Creates a new instance of DatafileFromLaterVersionException with a specified error 
        /// message and the inner exception that caused the error.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="inner">The exception that caused the error.</param>
        public DatafileFromLaterVersionException(string message, Exception inner)
            : base(message, inner) { }

        /// <summary>
        /// Creates a new instance of DatafileFromLaterVersionException with an error message
        /// naming the file.
        /// </summary>
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>

        public DatafileFromLaterVersionException(string datafileVersion, 
                string applicationVersion, string fileName)
            : base("Datafile \"" + fileName + "\" created in later version of bookkeeping.",
                    datafileVersion, applicationVersion, fileName) { }
        /// <summary>
        /// Creates a new instance of DatafileFromLaterVersionException with a specified error
        /// message, and also stores information about the file version and the application version.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>
        public DatafileFromLaterVersionException(string message, string datafileVersion, 
                string applicationVersion, string fileName)
            : base(message, datafileVersion, applicationVersion, fileName)
        { }

        /// <summary>
        /// Creates a new instance of DatafileFromLaterVersionException with a generic error message, and
        /// also stores information about the file version
        /// and the application version.
        /// </summary>
        /// <param name="inner">The exception that caused the error.</param>        
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>
        public DatafileFromLaterVersionException(Exception inner, string datafileVersion, 
                string applicationVersion, string fileName)
            : base("Datafile created in later version of bookkeeping.", inner, datafileVersion, 
                    applicationVersion, fileName) { }
        /// <summary>
        /// Creates a new instance of DatafileFromLaterVersionException with a specified error message, and
        /// also stores information about the file version
        /// and the application version.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="inner">The exception that caused the error.</param>        
        /// <param name="datafileVersion">The version of the datafile that is failing to open.</param>
        /// <param name="applicationVersion">The version of the application trying to open the
        /// datafile.</param>
        /// <param name="fileName">The filename of the datafile that is failing to open.</param>
        public DatafileFromLaterVersionException(string message, Exception inner, 
                string datafileVersion, string applicationVersion, string fileName)
            : base(message, inner, datafileVersion, applicationVersion, fileName) { }

        /// <summary>
        /// Initializes a new instance from serialized data.
        /// </summary>
        /// <param name="info">Holds the serialized object data about the exception being thrown.</param>
        /// <param name="context">Contains contextual information about the source or destination.
        /// </param>
        protected DatafileFromLaterVersionException(SerializationInfo info, StreamingContext context)
            : base(info, context) { }
        #endregion Constructors
    }
}
