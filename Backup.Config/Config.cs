/*
 * Keeps one XDocument loaded for the object's lifetime. The root's attributes hold the general
 * settings, and each DataBase child holds one database, matched by DBName without regard to case.
 * Each Save method writes the whole document to the file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Backup.Config
{
    /// <summary>
    /// The backup settings shared by the administration window (004) and the nightly runner (010):
    /// the SQL server and its login, the company, the notice e-mail, and one entry per database.
    /// They live in Backup.Config.xml beside the program; a new Config reads the file (none yet:
    /// empty settings) and the Save methods write it back.
    /// </summary>
    public class Config
    {
        /// <summary>
        /// Resolved against the program's base directory rather than the current directory, so the
        /// path is the same wherever the program is started from.
        /// </summary>
        public static string FileName => Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Backup.Config.xml");

        private readonly XDocument document;

        public string Server { get; set; }
        public string Login { get; set; }
        public string Password { get; set; }
        public string Company { get; set; }
        public string EMail { get; set; }

        public Config()
        {
            // A missing file gives an empty Backup root held only in memory; nothing is written
            // until a Save call. A malformed file makes XDocument.Load throw.
            document = File.Exists(FileName) ? XDocument.Load(FileName) : new XDocument(new XElement("Backup"));
            XElement root = document.Root;
            // An absent attribute reads as an empty string, never as null.
            Server = (string)root.Attribute("Server") ?? "";
            Login = (string)root.Attribute("Login") ?? "";
            Password = (string)root.Attribute("Password") ?? "";
            Company = (string)root.Attribute("Company") ?? "";
            EMail = (string)root.Attribute("EMail") ?? "";
        }

        public IEnumerable<ConfigDB> GetAllConfigDB()
        {
            // ToList builds detached ConfigDB copies. Changing them does not touch the document;
            // only SaveConfigDataBase does that.
            return document.Root.Elements("DataBase").Select(ToConfigDB).ToList();
        }

        /// <summary>The settings of one database, or null when it has none.</summary>
        public ConfigDB GetConfigDB(string name)
        {
            XElement element = Find(name);
            return element == null ? null : ToConfigDB(element);
        }

        public void SaveConfigDataBase(string name, string backupName, string target, short days, bool enabled, bool sendMail)
        {
            // Matching ignores case, so saving "sales" updates an existing "SALES" entry and keeps
            // its stored DBName.
            XElement element = Find(name);
            if (element == null)
            {
                element = new XElement("DataBase", new XAttribute("DBName", name));
                document.Root.Add(element);
            }
            // SetAttributeValue removes the attribute when given null, so a null backupName or
            // target reads back later as an empty string.
            element.SetAttributeValue("BackupName", backupName);
            element.SetAttributeValue("Target", target);
            element.SetAttributeValue("Days", days);
            element.SetAttributeValue("Enabled", enabled);
            element.SetAttributeValue("SendMailErrorMsg", sendMail);
            // Root attributes are saved as they stand in the document. Changes to Server and the
            // other general properties reach the file only through SaveConfigGeneral.
            document.Save(FileName);
        }

        public void SaveConfigGeneral()
        {
            XElement root = document.Root;
            root.SetAttributeValue("Server", Server);
            root.SetAttributeValue("Login", Login);
            root.SetAttributeValue("Password", Password);
            root.SetAttributeValue("Company", Company);
            root.SetAttributeValue("EMail", EMail);
            document.Save(FileName);
        }

        public void RemoveConfigDB(string name)
        {
            // An unknown name removes nothing, but the file is still rewritten.
            Find(name)?.Remove();
            document.Save(FileName);
        }

        private XElement Find(string name)
        {
            // When several entries differ only in case, the first one in document order is
            // returned.
            return document.Root.Elements("DataBase").FirstOrDefault(e => string.Equals((string)e.Attribute("DBName"), name, StringComparison.OrdinalIgnoreCase));
        }

        private static ConfigDB ToConfigDB(XElement e)
        {
            // DBName stays null when its attribute is missing, unlike the other strings. Days,
            // Enabled and SendMailErrorMsg fall back to 0 and false when absent. A value
            // XmlConvert cannot parse, such as Days="ten", throws FormatException.
            return new ConfigDB
            {
                DBName = (string)e.Attribute("DBName"),
                BackupName = (string)e.Attribute("BackupName") ?? "",
                Target = (string)e.Attribute("Target") ?? "",
                Days = (short?)(int?)e.Attribute("Days") ?? 0,
                Enabled = (bool?)e.Attribute("Enabled") ?? false,
                SendMailErrorMsg = (bool?)e.Attribute("SendMailErrorMsg") ?? false
            };
        }
    }

    /// <summary>The backup settings of one database.</summary>
    public class ConfigDB
    {
        public string DBName { get; set; }
        public string BackupName { get; set; }
        public string Target { get; set; }
        public short Days { get; set; }
        public bool Enabled { get; set; }
        public bool SendMailErrorMsg { get; set; }
    }
}
