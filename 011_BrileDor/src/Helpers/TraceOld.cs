/*
 * Appends one comma-separated trace line per call to a text file whose path joins a directory and
 * a file name. The constructor records whether the directory exists and, if it does, creates an
 * empty file there when none is present. LogTrace extends the message with optional data and
 * formatted error text, WriteToLog prefixes a timestamp, session and location, and WriteTextToFile
 * appends the result. Any exception raised while writing is swallowed.
 */
using System;
using System.IO;
using System.Text;

namespace BrileDor.Helpers
{


    public class TraceOld
    {
        private string TraceFileName
        {
            get;
            set;
        }

        private string FullTraceFilePath
        {
            get;
            set;
        }

        private bool FolderExists
        {
            get;
            set;
        }

        private bool OutputData { get; set; }


        public TraceOld(string directoryLocation, string fileName, int maxFileSizeMB, Boolean outputData = false)
        {
            OutputData = outputData;
            TraceFileName = fileName;
            // A backslash is added so the plain concatenation below lands inside the directory,
            // e.g. "C:\logs" and "trace.txt" give "C:\logs\trace.txt".
            if (directoryLocation.EndsWith(@"\") == false)
                directoryLocation += @"\";

            FullTraceFilePath = directoryLocation + TraceFileName;
            
            if (Directory.Exists(directoryLocation))
            {
                FolderExists = true;
                if (File.Exists(FullTraceFilePath) == false)
                {
                    // The using block disposes the stream from File.Create at once, leaving an
                    // empty file and no open handle to block later appends.
                    using (File.Create(FullTraceFilePath))
                    {
                    }
                }
            }
            else
            {
                FolderExists = false;
                return;
            }
        }

        public void LogTrace(string sessionID, string journeyLocation, string trace, String data = "", Exception appError = null)
        {
            // Data is added only when outputData was true at construction, while error text is
            // added whenever an exception is passed.
            if (this.OutputData)
                trace += ",Data: " + data;

            if (appError != null)
                trace += ",Error: " + ErrorHelper.FormatErrorString(appError);

            if (File.Exists(FullTraceFilePath))
            {
                WriteToLog(sessionID, journeyLocation, trace);
            }
            else if (FolderExists)
            {
                // Recreates the file if it was deleted after construction; the write is skipped
                // when the folder was missing at construction.
                using (File.Create(FullTraceFilePath))
                {
                }
                WriteToLog(sessionID, journeyLocation, trace);
            }
        }

        private void WriteToLog(String sessionID, String codeLocation, String trace)
        {
            var traceBuilder = new StringBuilder();
            // DateTime.Now.ToString() gives local time in the current culture's format, so the
            // timestamp text depends on machine settings.
            traceBuilder.Append("DateTime: " + DateTime.Now.ToString() + ", ");
            traceBuilder.Append("SessionId: " + sessionID + ", ");
            traceBuilder.Append("Code Location: " + codeLocation + ", ");
            traceBuilder.Append("Stage: " + trace);

            WriteTextToFile(traceBuilder.ToString());
        }

        private string WriteTextToFile(string traceMessage)
        {
            if (File.Exists(FullTraceFilePath))
            {
                try
                {
                    // Passing true opens the file in append mode, and the writer is disposed after
                    // each line.
                    using (StreamWriter tw = new StreamWriter(FullTraceFilePath, true))
                    {
                        tw.WriteLine(traceMessage);
                    }
                }
                catch (Exception)
                {
                }
            }
            else
            {
                return null; //if we cant find the text file then we cant write to it.
            }

            return null;
        }

        /// <summary>
        /// Truncates the trace file to zero length in place, only when it exists.
        /// </summary>
        private void FlushTraceFile() 
        {
            if (File.Exists(FullTraceFilePath))
            {
                File.WriteAllText(FullTraceFilePath, "");
            }
        }
    }
}
