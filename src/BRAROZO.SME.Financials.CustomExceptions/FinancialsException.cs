using System;
using System.Runtime.Serialization;

namespace BRAROZO.SME.Financials.CustomExceptions
{
    /// <summary>
    /// Root of the application's exceptions. Each concrete subclass must supply a message for the
    /// user that is separate from Message. The serialization constructor only chains to Exception,
    /// so subclasses that add fields must store and restore those fields themselves.
    /// </summary>
    public abstract class FinancialsException : Exception, ISerializable
    {
        /// <summary>
        /// A string describing the error to the person using the application.
        /// </summary>
        public abstract string UserFriendlyErrorMessage { get; }
        #region Constructors
        /// <summary>
        /// Initializes the FinancialsException base class (and Exception).
        /// </summary>
        public FinancialsException()
            : base() { }
        /// <summary>
        /// Initializes a new instance of the FinancialsException class with a specified error message.
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        public FinancialsException(string message)
            : base(message) { }
        /// <summary>
        /// Initializes a new instance of the FinancialsException class with a specified error message and
        /// a reference to the inner exception that is the cause of this exception. 
        /// </summary>
        /// <param name="message">The message that describes the error.</param>
        /// <param name="inner">The exception that is the cause of the current exception. If the inner 
        /// parameter is not null, the current exception is raised in a catch block that handles the 
        /// inner exception.</param>
        public FinancialsException(string message, Exception inner)
            : base(message, inner) { }

        /// <summary>
        /// Initializes a new instance of the class from
        /// serialized data.
        /// </summary>
        /// <param name="info">Holds the serialized object data about the exception being thrown.</param>
        /// <param name="context">Contains contextual information about the source or destination.</param>
        protected FinancialsException(SerializationInfo info, StreamingContext context)
            : base(info, context) { }
        #endregion Constructors

        #region Static Methods
        /// <summary>
        /// Returns just the filename portion of an entire file path/connection string for an
        /// access database.
        /// </summary>
        /// <param name="connectionString">
        /// An entire path and filename for a file on the disk.
        /// </param>
        /// <returns>
        /// Returns the filename at the end of the connection string.
        /// </returns>
        public static string ExtractFilenameFromConnectionString(string connectionString)
        {
            string filename = null;
            // The filename is whatever follows the last backslash or colon, so "C:\Data\Books.mdb"
            // gives "Books.mdb". A forward slash is not treated as a separator. A path ending in a
            // separator yields an empty result, and a null argument throws.
            int slashLoc = connectionString.LastIndexOfAny(new char[] { '\\', ':' });
            if (slashLoc < 0)
                // The connectionString contains no '\' or ':', odd, but the filename is then the 
                // entire connectionString.
                filename = connectionString;
            else
                filename = connectionString.Substring(slashLoc + 1);
            return filename;
        }
        #endregion Static methods
    }
}
