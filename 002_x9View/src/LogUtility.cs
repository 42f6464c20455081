using System;
using System.IO;
using System.Diagnostics;
using System.Threading;
using System.Collections;

namespace x9View
{
	/// <summary>
	/// Singleton for writing a log.
	/// Provides static functions; the class handles instantiating a logger,
	/// depending on mode (debug, file, or null (do nothing)
	/// </summary>
	public abstract class Log
	{
		private static Log instance;
		// used to clean up properly
		private Thread thread;
		private bool exitThread;
    
		// queue of messages waiting to be written out,
		// and synchronized version of that Q
		private Queue messageQueue;
		private Queue syncQ;

		// subclasses must override this

		public abstract void Write(string message);


		/// <summary>
		/// Subclasses must use this constructor to set up their thread
		/// </summary>

		protected Log()
		{
			// initialize the queue
			messageQueue = new Queue();
			syncQ = Queue.Synchronized(messageQueue);
      
			exitThread = false;
			// The thread starts before the subclass constructor body runs, so Write can be called
			// before subclass fields are set.
			thread = new Thread(new ThreadStart(WriteMessages));
			thread.Start();
		}

		/// <summary>
		/// construct a new instance based on the mode option
		/// </summary>
        public static void Start(LogType logType)
        {
            Start(logType, "");
        }

		/// <summary>
        /// construct a new instance based on the requested logType
        /// (Debug, File or Null); any running instance is stopped first.
		/// </summary>

        public static void Start(LogType logType, string path)
		{
			if ( instance != null )
			{
				// Stopping first ensures only one writer thread is running before the replacement
				// is created.
				Stop();
			}
			switch ( logType )
			{
				// A LogType outside these cases leaves instance null, so later Print calls do
				// nothing.
				case LogType.Null:
					instance = new NullLog();
					break;
				case LogType.Debug:
					instance = new DebugLog();
					break;
				case LogType.File:
					instance = new FileLog(path);
					break;
			}
		}
		
		/// <summary>
		/// Stop writing the log and wait for the writer thread to finish
		/// </summary>

		public static void Stop()
		{
			if ( instance != null )
			{
				instance.exitThread = true;
				// Join blocks the caller for up to one 100 ms sleep plus whatever is still queued
				// at that moment.
				instance.thread.Join();
				instance = null;
			}
		}
		
		/// <summary>
		/// Print a formatted message to the log
		/// </summary>

		public static void Print(string format, params object[] args)
		{
			if ( instance != null )
			{
				// With no instance running, Print is a no-op and the arguments are never
				// formatted.
				string message = string.Format(format, args);
				// Formatting happens on the caller's thread, so a bad format string throws here
				// and nothing is queued.
				instance.syncQ.Enqueue(message);
			}
		}

		/// <summary>
		/// Print an exception to the log
		/// </summary>
		/// <param name="e"></param>
		public static void LogException(Exception e)
		{
			if (instance != null)
			{
				instance.syncQ.Enqueue("\nException ---\n" + 
					e.Message + "\n\nStack trace ---\n" +
					e.StackTrace + "\n" ); 
			}
		}


		// Thread function to write queued messages to the log
		// until Stop is called.

		private void WriteMessages()
		{
			bool exiting = false;
			while ( !exiting )
			{
				// exitThread is read before the queue is drained, so messages queued before Stop
				// are written.
				exiting = exitThread;
				while ( syncQ.Count > 0 )
				{
					// write something...
					string message = (string)syncQ.Dequeue();
					Write(message);
				}
				// wait a little...
				if ( !exiting ) Thread.Sleep(100);
			}
		}
	}


	/// <summary>
	/// Logger selected for file output; each message is appended to the file at its path.
	/// </summary>

	class FileLog : Log
	{
		private string path;

		// construct a logger based on a filePath

		public FileLog(string path)
		{
			this.path = path;
		}

		public override void Write(string message)
		{
			File.AppendAllText(path, message + Environment.NewLine);
		}
	}

	/// <summary>
	/// Logger selected for debug output; each message goes to the debug output.
	/// </summary>

	class DebugLog : Log
	{
		/// <summary>
		/// Constructor for the class
		/// </summary>

		public DebugLog()
		{
		}

		public override void Write(string message)
		{
			Debug.WriteLine(message);
		}
	}

	/// <summary>
	/// this logger just ignores the messages sent to the Log.
	/// </summary>

	public class NullLog : Log
	{
		public NullLog()
		{
		}

		public override void Write(string message)
		{
		}
	}

}
