// Stand-in for the schema-compare engine (ZalriLio.SQLCompare.Engine) that 013_PelneVex calls:
// a database's tables (columns with type, nullability and default, and the primary key) read
// from a live server or from a snapshot file, compared, and turned into a change script.
//
// Snapshot file format (this stand-in's own, XML):
//   <Snapshot Database="name">
//     <Table Schema="dbo" Name="Clientes" PrimaryKey="PK_Clientes" PrimaryKeyColumns="Codigo">
//       <Column Name="Codigo" Type="int" Nullable="false" />
//       <Column Name="Nombre" Type="varchar(50)" Nullable="true" Default="('')" />
//     </Table>
//   </Snapshot>
// A snapshot of a live database: new Database(), Register(...), SaveToDisk(file).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Xml.Linq;
using ZalriLio.Shared.SQL.ExecutionBlock;
using ZalriLio.Shared.Utils;

namespace ZalriLio.SQLCompare.Engine
{
    public enum ObjectType
    {
        Table,
        View,
        StoredProcedure,
        Function,
        Trigger,
        Index,
        Schema,
        User,
        Role,
        Permission
    }

    public enum DifferenceType
    {
        Equal,
        OnlyIn1,
        OnlyIn2,
        Different
    }

    /// <summary>How to reach one database: a SQL login, or integrated security.</summary>
    public partial class ConnectionProperties
    {
        public ConnectionProperties(string serverName, string databaseName)
        {
            ServerName = serverName;
            DatabaseName = databaseName;
            IntegratedSecurity = true;
        }

        public ConnectionProperties(string serverName, string databaseName, string userName, string password)
        {
            ServerName = serverName;
            DatabaseName = databaseName;
            UserName = userName;
            Password = password;
        }

        public string ServerName { get; set; }
        public string DatabaseName { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public bool IntegratedSecurity { get; set; }

        public string ConnectionString
        {
            get
            {
                var builder = new SqlConnectionStringBuilder { DataSource = ServerName, InitialCatalog = DatabaseName, IntegratedSecurity = IntegratedSecurity };
                if (!IntegratedSecurity)
                {
                    builder.UserID = UserName;
                    builder.Password = Password;
                }
                return builder.ConnectionString;
            }
        }
    }

    public partial class SqlCompareException : Exception
    {
        public SqlCompareException(string message, Exception inner = null) : base(message, inner)
        {
        }
    }

    /// <summary>A warning about the change script.</summary>
    public class Message
    {
        public Message(string text)
        {
            Text = text;
        }

        public string Text { get; }
    }

    public class Column
    {
        public string Name;
        public string Type;
        public bool Nullable;
        public string Default;

        public bool SameAs(Column other) =>
            string.Equals(Type, other.Type, StringComparison.OrdinalIgnoreCase) && Nullable == other.Nullable && (Default ?? "") == (other.Default ?? "");

        public string Definition(string table) =>
            "[" + Name + "] " + Type + (Nullable ? " NULL" : " NOT NULL") + (string.IsNullOrEmpty(Default) ? "" : " CONSTRAINT [" + DefaultName(table) + "] DEFAULT " + Default);

        public string DefaultName(string table) => "DF_" + table + "_" + Name;
    }

    public class Table
    {
        public string Schema = "dbo";
        public string Name;
        public string PrimaryKey;
        public List<string> PrimaryKeyColumns = new List<string>();
        public List<Column> Columns = new List<Column>();

        public string QualifiedName => "[" + Schema + "].[" + Name + "]";

        public Column Column(string name) => Columns.FirstOrDefault(c => c.Name.Equals(name, StringComparison.OrdinalIgnoreCase));

        public bool SameKey(Table other) => string.Join(",", PrimaryKeyColumns).Equals(string.Join(",", other.PrimaryKeyColumns), StringComparison.OrdinalIgnoreCase);

        public bool SameAs(Table other) =>
            Columns.Count == other.Columns.Count && Columns.All(c => other.Column(c.Name)?.SameAs(c) == true) && SameKey(other);
    }

    /// <summary>The schema of one database, from a live server (Register) or a snapshot file.</summary>
    public class Database : IDisposable
    {
        public StatusEventHandler Status;
        public string Name { get; private set; }
        public List<Table> Tables { get; } = new List<Table>();

        private void Report(string message) => Status?.Invoke(this, new StatusEventArgs(message, -1));

        /// <summary>Reads the tables of a live database. The options and the progress object are
        /// taken as the engine takes them: this stand-in models nothing they leave out.</summary>
        public void Register(ConnectionProperties connection, Options options, object progress)
        {
            Tables.Clear();
            Name = connection.DatabaseName;
            try
            {
                using (var cn = new SqlConnection(connection.ConnectionString))
                {
                    cn.Open();
                    Report("Registrando " + Name);
                    foreach (object[] row in Rows(cn, "SELECT TABLE_SCHEMA, TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME"))
                        Tables.Add(new Table { Schema = (string)row[0], Name = (string)row[1] });
                    foreach (object[] row in Rows(cn, "SELECT TABLE_NAME, COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, IS_NULLABLE, COLUMN_DEFAULT " +
                                                      "FROM INFORMATION_SCHEMA.COLUMNS ORDER BY TABLE_NAME, ORDINAL_POSITION"))
                        Find((string)row[0])?.Columns.Add(new Column { Name = (string)row[1], Type = TypeText((string)row[2], row[3], row[4], row[5]), Nullable = (string)row[6] == "YES", Default = row[7] as string });
                    foreach (object[] row in Rows(cn, "SELECT tc.TABLE_NAME, tc.CONSTRAINT_NAME, k.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS tc " +
                                                      "INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE k ON k.CONSTRAINT_NAME = tc.CONSTRAINT_NAME AND k.TABLE_NAME = tc.TABLE_NAME " +
                                                      "WHERE tc.CONSTRAINT_TYPE = 'PRIMARY KEY' ORDER BY tc.TABLE_NAME, k.ORDINAL_POSITION"))
                    {
                        Table table = Find((string)row[0]);
                        if (table == null) continue;
                        table.PrimaryKey = (string)row[1];
                        table.PrimaryKeyColumns.Add((string)row[2]);
                    }
                }
            }
            catch (SqlException e)
            {
                throw new SqlCompareException("No se pudo registrar la base de datos " + Name + ": " + e.Message, e);
            }
        }

        private static List<object[]> Rows(SqlConnection cn, string sql)
        {
            var rows = new List<object[]>();
            using (SqlDataReader r = new SqlCommand(sql, cn).ExecuteReader())
                while (r.Read())
                {
                    var row = new object[r.FieldCount];
                    r.GetValues(row);
                    rows.Add(row.Select(v => v is DBNull ? null : v).ToArray());
                }
            return rows;
        }

        private static string TypeText(string type, object length, object precision, object scale)
        {
            switch (type.ToLowerInvariant())
            {
                case "char":
                case "nchar":
                case "varchar":
                case "nvarchar":
                case "binary":
                case "varbinary":
                    return type + "(" + (Convert.ToInt32(length) == -1 ? "max" : length.ToString()) + ")";
                case "decimal":
                case "numeric":
                    return type + "(" + precision + "," + scale + ")";
                default:
                    return type;
            }
        }

        public Table Find(string name) => Tables.FirstOrDefault(t => t.Name.Equals(name, StringComparison.OrdinalIgnoreCase));

        /// <summary>Reads a snapshot file (format at the top of this file).</summary>
        public void LoadFromDisk(string fileName, bool readOnly)
        {
            Report("Leyendo " + fileName);
            XElement root;
            try
            {
                root = XDocument.Load(fileName).Root;
            }
            catch (System.Xml.XmlException e)
            {
                throw new SqlCompareException("El fichero " + fileName + " no es una instantánea: " + e.Message, e);
            }
            Tables.Clear();
            Name = (string)root.Attribute("Database");
            foreach (XElement t in root.Elements("Table"))
                Tables.Add(new Table
                {
                    Schema = (string)t.Attribute("Schema") ?? "dbo",
                    Name = (string)t.Attribute("Name"),
                    PrimaryKey = (string)t.Attribute("PrimaryKey"),
                    PrimaryKeyColumns = ((string)t.Attribute("PrimaryKeyColumns") ?? "").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).ToList(),
                    Columns = t.Elements("Column").Select(c => new Column { Name = (string)c.Attribute("Name"), Type = (string)c.Attribute("Type"), Nullable = (bool)c.Attribute("Nullable"), Default = (string)c.Attribute("Default") }).ToList()
                });
            Report(null);
            Status?.Invoke(this, new StatusEventArgs(null, 100));
        }

        /// <summary>Writes this schema as a snapshot file.</summary>
        public void SaveToDisk(string fileName)
        {
            new XElement("Snapshot", new XAttribute("Database", Name ?? ""),
                Tables.Select(t => new XElement("Table", new XAttribute("Schema", t.Schema), new XAttribute("Name", t.Name),
                    t.PrimaryKey == null ? null : new XAttribute("PrimaryKey", t.PrimaryKey),
                    t.PrimaryKeyColumns.Count == 0 ? null : new XAttribute("PrimaryKeyColumns", string.Join(",", t.PrimaryKeyColumns)),
                    t.Columns.Select(c => new XElement("Column", new XAttribute("Name", c.Name), new XAttribute("Type", c.Type), new XAttribute("Nullable", c.Nullable),
                        c.Default == null ? null : new XAttribute("Default", c.Default)))))).Save(fileName);
        }

        /// <summary>This database (1) against another (2), table by table.</summary>
        public Differences CompareWith(Database other, Options options)
        {
            // In this stub only tables are compared and options is never read, so flags such as
            // IgnoreNullability or IgnoreWhiteSpace change no result. The engine also compares the
            // other kinds of object that ObjectType names, such as views and stored procedures,
            // and it applies its options.
            var result = new Differences(this, other);
            foreach (Table t in Tables)
            {
                Table o = other.Find(t.Name);
                result.Add(new Difference(t.Name, ObjectType.Table, o == null ? DifferenceType.OnlyIn1 : t.SameAs(o) ? DifferenceType.Equal : DifferenceType.Different, t, o));
            }
            foreach (Table o in other.Tables.Where(o => Find(o.Name) == null))
                result.Add(new Difference(o.Name, ObjectType.Table, DifferenceType.OnlyIn2, null, o));
            return result;
        }

        public void Dispose()
        {
            Tables.Clear();
        }
    }

    /// <summary>One object compared: where it is and whether it goes into the script.</summary>
    public class Difference
    {
        public Difference(string name, ObjectType objectType, DifferenceType type, Table objectIn1, Table objectIn2)
        {
            Name = name;
            DatabaseObjectType = objectType;
            Type = type;
            ObjectIn1 = objectIn1;
            ObjectIn2 = objectIn2;
            Selected = type != DifferenceType.Equal;
        }

        public string Name { get; }
        public ObjectType DatabaseObjectType { get; }
        public DifferenceType Type { get; }
        public Table ObjectIn1 { get; }
        public Table ObjectIn2 { get; }
        public bool Selected { get; set; }
    }

    public class Differences : IEnumerable<Difference>
    {
        private readonly List<Difference> items = new List<Difference>();

        public Differences(Database database1, Database database2)
        {
            Database1 = database1;
            Database2 = database2;
        }

        public Database Database1 { get; }
        public Database Database2 { get; }
        public bool AreAllEqual => items.All(d => d.Type == DifferenceType.Equal);

        internal void Add(Difference difference) => items.Add(difference);

        public IEnumerator<Difference> GetEnumerator() => items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    /// <summary>Builds the change script of the selected differences, with its warnings.</summary>
    public class Work
    {
        public List<Message> Warnings { get; } = new List<Message>();
        public ExecutionBlock ExecutionBlock { get; private set; }

        /// <summary>With runOnSecond the script makes database 2 like database 1; otherwise the
        /// other way round.</summary>
        public void BuildFromDifferences(Differences differences, Options options, bool runOnSecond)
        {
            // In this stub options is never read and the script holds only table statements
            // (CREATE, ALTER and DROP TABLE), whereas the engine also scripts the other object
            // kinds and shapes the script by its options.
            Warnings.Clear();
            var block = new ExecutionBlock();
            var drops = new List<string>();
            foreach (Difference d in differences.Where(x => x.Selected && x.Type != DifferenceType.Equal))
            {
                Table source = runOnSecond ? d.ObjectIn1 : d.ObjectIn2, target = runOnSecond ? d.ObjectIn2 : d.ObjectIn1;
                if (target == null)
                    block.Batches.Add("CREATE TABLE " + source.QualifiedName + " (" + string.Join(", ", source.Columns.Select(c => c.Definition(source.Name))) +
                                      (source.PrimaryKeyColumns.Count == 0 ? "" : ", CONSTRAINT [" + source.PrimaryKey + "] PRIMARY KEY (" + Names(source.PrimaryKeyColumns) + ")") + ")");
                else if (source == null)
                {
                    drops.Add("DROP TABLE " + target.QualifiedName);
                    Warnings.Add(new Message("Se eliminará la tabla " + target.QualifiedName + " y se perderán sus datos."));
                }
                else
                    AlterTable(block, source, target);
            }
            block.Batches.AddRange(drops);
            ExecutionBlock = block;
        }

        private static string Names(IEnumerable<string> columns) => string.Join(", ", columns.Select(c => "[" + c + "]"));

        private void AlterTable(ExecutionBlock block, Table source, Table target)
        {
            string alter = "ALTER TABLE " + target.QualifiedName;
            bool keyChanges = !source.SameKey(target);
            if (keyChanges && target.PrimaryKey != null) block.Batches.Add(alter + " DROP CONSTRAINT [" + target.PrimaryKey + "]");
            foreach (Column c in target.Columns.Where(c => source.Column(c.Name) == null))
            {
                if (!string.IsNullOrEmpty(c.Default)) block.Batches.Add(alter + " DROP CONSTRAINT [" + c.DefaultName(target.Name) + "]");
                block.Batches.Add(alter + " DROP COLUMN [" + c.Name + "]");
                Warnings.Add(new Message("Se eliminará la columna [" + c.Name + "] de " + target.QualifiedName + " y se perderán sus datos."));
            }
            foreach (Column c in source.Columns)
            {
                Column old = target.Column(c.Name);
                if (old == null)
                {
                    block.Batches.Add(alter + " ADD " + c.Definition(target.Name));
                    continue;
                }
                if (old.SameAs(c)) continue;
                bool defaultChanges = (old.Default ?? "") != (c.Default ?? "");
                if (defaultChanges && !string.IsNullOrEmpty(old.Default)) block.Batches.Add(alter + " DROP CONSTRAINT [" + old.DefaultName(target.Name) + "]");
                if (!string.Equals(old.Type, c.Type, StringComparison.OrdinalIgnoreCase) || old.Nullable != c.Nullable)
                {
                    block.Batches.Add(alter + " ALTER COLUMN [" + c.Name + "] " + c.Type + (c.Nullable ? " NULL" : " NOT NULL"));
                    if (!string.Equals(old.Type, c.Type, StringComparison.OrdinalIgnoreCase))
                        Warnings.Add(new Message("La columna [" + c.Name + "] de " + target.QualifiedName + " pasa de " + old.Type + " a " + c.Type + ": pueden perderse datos."));
                }
                if (defaultChanges && !string.IsNullOrEmpty(c.Default)) block.Batches.Add(alter + " ADD CONSTRAINT [" + c.DefaultName(target.Name) + "] DEFAULT " + c.Default + " FOR [" + c.Name + "]");
            }
            if (keyChanges && source.PrimaryKeyColumns.Count > 0) block.Batches.Add(alter + " ADD CONSTRAINT [" + source.PrimaryKey + "] PRIMARY KEY (" + Names(source.PrimaryKeyColumns) + ")");
        }
    }
}
