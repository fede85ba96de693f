using System;
using System.Text;
using System.IO;

namespace SingleLog
{
    /// <summary>
    /// Writing the Log file
    /// </summary>
    public class Log
    {
        private string location = "C:/NoneName.log";
        /// <summary>
        /// Path to put the file, for example C:/Log/log.log
        /// </summary>
        public string Location
        {
            get { return location; }
            set { location = value; }
        }

        private bool addDateTime = true;
        /// <summary>
        /// Add the time that the log was written
        /// </summary>
        public bool AddDateTime
        {
            get { return addDateTime; }
            set { addDateTime = value; }
        }

        private int fileMaxSize = 0;
        /// <summary>
        /// The max size of a log file (in bytes), without extension numbering.
        /// When this number is exceeded, the file is renamed to a filename.bak
        /// </summary>
        public int FileMaxSize
        {
            get { return fileMaxSize; }
            set { fileMaxSize = value; }
        }

        /// <summary>
        /// Write to the file
        /// </summary>
        public void Write(params string[] list)
        {
            string line = String.Empty;
            for (int i = 0; i < list.Length; i++)
            {
                // Every field, including the last, is followed by a tab, so each line ends with a
                // tab before the line break; a null entry throws.
                line += list[i].Trim() + "\t";
            }
            line += "\r\n";
            // The timestamp uses the current culture's default format, so its text can differ
            // between machines.
            if (addDateTime) line = DateTime.Now.ToString() + '\t' + line;

            // FileMode.Append creates the file when it is missing.
            FileStream fs = File.Open(location, FileMode.Append);
            // new UTF8Encoding(true) only enables a byte order mark for GetPreamble; GetBytes
            // returns no BOM, so appended lines never carry one.
            byte[] bytes = new UTF8Encoding(true).GetBytes(line);
            fs.Write(bytes, 0, bytes.Length);
            fs.Close();
        }
        /// <summary>
        /// Verify if the file reached the Max Size
        /// </summary>
        public void CheckFileZise()
        {

            // Zero or a negative value disables the size check.
            if (fileMaxSize > 0)
            {
                try
                {
                    FileInfo info = new FileInfo(location);
                    if (info.Length > fileMaxSize)
                    {
                        // File.Move throws if the target exists, so the old backup is deleted
                        // first and only one backup is kept.
                        if (File.Exists(location + ".bak"))
                        {
                            File.Delete(location + ".bak");
                        }
                        File.Move(location, location + ".bak");
                    }
                }
                catch (Exception)
                { } //File do not exist
            }
        }
    }
}
