using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Security.Principal;
using System.Text;
using System.Xml.Serialization;

namespace BRAROZO.Torlator.Diagnostics
{
    /// <summary>
    /// Pubilc interface abstracting the diagnostic logging capabilities of the system
    /// </summary>
    public  sealed class Logging
    {
        #region Public methods
        public enum Configuration
        {
            Debug,
            Trace
        }

        /// <summary>
        /// Writes a message to the logging mechanism
        /// </summary>
        /// <param name="message">Mesage to be written to the log</param>
        /// <param name="category">Log event category</param>
        /// <param name="configuration">Configures the target trace source for the message.
        /// With Debug the message goes to Debug, and with Trace the message 
        /// goes to Trace</param>
        public static void WriteLine(string message, string category, Configuration configuration)
        {
            StackTrace StackTraceObj = new StackTrace();
            // Frame 0 is WriteLine itself, so frame 1 is its direct caller. When reached through
            // Assert, the class and method recorded are Logging.Assert, not the code that
            // asserted.
            StackFrame FrameObj = StackTraceObj.GetFrame(1);
            StringBuilder Caller = new StringBuilder();
            // This is the assembly of the method that called WriteLine. Like frame 1, it is
            // Logging's own assembly when reached through Assert.
            string AssemblyName = Assembly.GetCallingAssembly().FullName;
            string TimeStamp = DateTime.Now.ToString() + "." + DateTime.Now.Millisecond.ToString();
            string UserName = WindowsIdentity.GetCurrent().Name;
            string CallingMethod = FrameObj.GetMethod().ToString();
            string CallingClass = FrameObj.GetMethod().DeclaringType.Name;

            // the same value, to be compatible with existing parse scripts
            Caller.Append(DateTime.Now.ToString());
            Caller.Append(".");
            Caller.Append(DateTime.Now.Millisecond.ToString());
            Caller.Append(LOG_DELIMITER);
            Caller.Append(UserName);
            Caller.Append(LOG_DELIMITER);
            Caller.Append(AssemblyName);
            Caller.Append(LOG_DELIMITER);
            Caller.Append(CallingClass);
            Caller.Append(LOG_DELIMITER);
            Caller.Append(CallingMethod);
            Caller.Append(LOG_DELIMITER);
            Caller.Append(category);
            Caller.Append(LOG_DELIMITER);

            if (configuration == Configuration.Debug)
            {
                // The category overload writes "category: message", so the whole delimited prefix
                // goes in front of the message. Debug calls only run in builds with DEBUG defined,
                // and Trace calls only with TRACE defined.
                Debug.WriteLine(message, Caller.ToString());
                Debug.Flush();
            }
            else if (configuration == Configuration.Trace)
            {
                Trace.WriteLine(message, Caller.ToString());
                Trace.Flush();
            }

            Caller = null;
        }

        internal static void Write(string message, Configuration configuration)
        {
            if (configuration == Configuration.Debug)
            {
                Debug.Write(message);
                Debug.Flush();
            }
            else if (configuration == Configuration.Trace)
            {
                Trace.Write(message);
                Trace.Flush();
            }
        }

        /// <summary>
        /// The message is always logged once, then again with a pass or fail line. A dialog or
        /// break happens only when the condition fails and stop is true.
        /// </summary>
        public static void Assert(bool condition, string message, string detailMessage, bool stop, Configuration configuration)
        {
            WriteLine(message, "Assert", configuration);

            if (!condition)
            {
                WriteLine("Assert failed! " + message + ": " + detailMessage, "Assert", configuration);

                // Any configuration other than Debug falls through to Trace.Assert, which also
                // works in release builds.
                if (configuration == Configuration.Debug)
                {
                    if (stop)
                        Debug.Assert(condition, message, detailMessage);
                }
                else if (stop)
                    Trace.Assert(condition, message, detailMessage);
            }
            else
                WriteLine("Assert passed", "Assert", configuration);
        }

        public static void WriteCallStack(Configuration configuration)
        {
            // Passing true gathers file and line data. These are only filled in when symbol files
            // are present, and are otherwise null and 0.
            StackTrace CallStack = new StackTrace(true);
            string Tabs = "";

            Write("\n----------------------------------------------------------", configuration);

            // For each frame in the call stack
            for (int i = 0; i < CallStack.FrameCount; i++)
            {
                StackFrame Frame = CallStack.GetFrame(i);

                Write("\n" + Tabs + " Method: " + Frame.GetMethod(), configuration);
                Write("\n" + Tabs + " File: " + Frame.GetFileName(), configuration);
                Write("\n" + Tabs + " Line Number: " + Frame.GetFileLineNumber(), configuration);

                Tabs += "  ";
            }

            Write("\n----------------------------------------------------------", configuration);
        }

        /// <summary>
        /// Convinience method to start logging to file, identifying the target file and its maximum size for truncation
        /// </summary>
        /// <param name="TraceLogFilePath"></param>
        /// <param name="TraceLogFileMaxSize"></param>
        public static void StartupLoggingTraceToFile(string TraceLogFilePath, string TraceLogFileMaxSize)
        {
            // This line goes out before the file listener is added, so it never reaches the log
            // file.
            WriteLine("Logging started", "General", Configuration.Trace);

            // Path and size are stored before the started check. A second call throws but still
            // replaces both values.
            _TraceLogFilePath = TraceLogFilePath;
            _TraceLogFileMaxSize = TraceLogFileMaxSize;

            // check if trace to file isn't already started
            if (!LoggingTraceToFileStarted)
            {
                // start by truncating the log file, in case it had grow too much
                TruncateLogFile();

                // then initialize it, by adding the filer as a Listener
                InitializeTraceLogWriter();

                _LoggingTraceToFileStarted = true;
            }
            else
                throw new ApplicationException("Logging already started!");

        }

        public static void ShutdownLoggingTraceToFile()
        {
            WriteLine("", "", Configuration.Trace);

            if (LoggingTraceToFileStarted)
            {
                // The flag must be cleared before TruncateLogFile, because truncation is skipped
                // while logging is marked as started.
                _LoggingTraceToFileStarted = false;

                // release the file
                DestroyTraceLogWriter();

                // truncate it again, in case it has grown with unnecessary
                // instrumentation during the last execution
                TruncateLogFile();
            }
            else
                throw new ApplicationException("Logging to file hasn't started!");
        }






        #endregion // Logging public methods


        #region Non-public

        // flag to indicate is trace is logging to file
        static bool _LoggingTraceToFileStarted = false;

        // name of the trace listener that writes the log
        // entries to the text file.
        private const string LISTENER_NAME = "LogWriterListener";

        // full path to the trace log file used by the trace listener
        private static string _TraceLogFilePath = string.Empty;

        // maximum size (in Kbytes) of the trace log file
        private static string _TraceLogFileMaxSize = string.Empty;


        // properties
        private const string LOG_DELIMITER = ";";



        public static bool LoggingTraceToFileStarted
        {
            get { return _LoggingTraceToFileStarted; }
        }

        public static String TraceLogFilePath
        {
            get { return _TraceLogFilePath; }
        }

        public static int TraceLogFileMaxSize
        {
            get
            {
                // The stored text is a size in kilobytes. An empty string throws FormatException,
                // and null converts to 0.
                return System.Convert.ToInt32(_TraceLogFileMaxSize);
            }
        }

        public static String LogFileTraceListenerName
        {
            get
            {
                return LISTENER_NAME;
            }
        }

        /// <summary>
        /// Called at the beginning of the application to start logging
        /// to file
        /// </summary>
        static void InitializeTraceLogWriter()
        {
            WriteLine("", "", Configuration.Trace);

            if (!LoggingTraceToFileStarted)
            {
                // A listener already registered under this name but of another type makes this
                // cast throw InvalidCastException.
                TextWriterTraceListener listener
                    = (TextWriterTraceListener)Trace.Listeners[LISTENER_NAME];

                // An existing listener with this name is reused, so its file keeps its earlier
                // path.
                if (null == listener)
                {
                    listener = new TextWriterTraceListener(TraceLogFilePath, LISTENER_NAME);
                    Trace.Listeners.Add(listener);
                }
            }
        }

        /// <summary>
        /// Called at the end of the application to stop logging
        /// to file
        /// </summary>
        static void DestroyTraceLogWriter()
        {
            WriteLine("", "", Configuration.Trace);

            // Close the trace listener
            TextWriterTraceListener listener = Trace.Listeners[LISTENER_NAME] as TextWriterTraceListener;

            if (null != listener)
            {
                // Close flushes and releases the file. The file must be released before it can be
                // reopened with FileShare.None during truncation.
                Trace.Listeners[LISTENER_NAME].Close();
                Trace.Listeners[LISTENER_NAME].Dispose();
                Trace.Listeners.Remove(LISTENER_NAME);

                _LoggingTraceToFileStarted = false;
            }
        }

        /// <summary>
        /// To change the log file on the-fly, without having to restart
        /// the process
        /// </summary>
        /// <param name="path"></param>
        public static void ChangeTraceLogFilePath(string path)
        {
            WriteLine("", "", Configuration.Trace);

            bool wasStarted = LoggingTraceToFileStarted;
            _TraceLogFilePath = path;
            DestroyTraceLogWriter();
            _LoggingTraceToFileStarted = false;
            InitializeTraceLogWriter();
            _LoggingTraceToFileStarted = wasStarted;
        }

        /// <summary>
        /// Truncates the log file, so that it never grows too much.
        /// </summary>
        static void TruncateLogFile()
        {
            WriteLine("", "", Configuration.Trace);

            // Truncation only runs while no listener holds the file open.
            if (!LoggingTraceToFileStarted)
            {
                // check if the log file exists
                if (File.Exists(TraceLogFilePath))
                {
                    FileInfo file = new FileInfo(TraceLogFilePath);

                    // check if the file hasn't grown past the maximum size of its length
                    long maxBytes = TraceLogFileMaxSize * 1024;

                    if (file.Length > maxBytes)
                    {
                        long seekOffset = file.Length - maxBytes;

                        // The buffer is as large as the whole file, but only the tail is read into
                        // it. The zero bytes left unfilled at the end are dropped by the loop
                        // below.
                        byte[] b = new byte[(int)file.Length];
                        FileStream fs = new FileStream(file.FullName, FileMode.Open,
                            FileAccess.ReadWrite, FileShare.None, (int)file.Length, false);
                        fs.Seek((int)seekOffset, SeekOrigin.Begin);
                        fs.Read(b, 0, ((int)file.Length) - (int)seekOffset);

                        // create a string from the bytes
                        StringBuilder str = new StringBuilder();

                        // Each byte becomes one char with the same code, and zero bytes are
                        // skipped.
                        foreach (byte ch in b)
                            if (ch != 0x00)
                                str.Append(Convert.ToChar(ch));

                        fs.Close();

                        // Passing false overwrites the file with only the kept tail.
                        StreamWriter sw = new StreamWriter(file.FullName, false);
                        sw.Write(str.ToString());

                        sw.Flush();
                        sw.Close();
                    }
                }
            }
        }
        #endregion // Non-public
    }
}
