// Stand-in for the Microsoft DAO library and its Jet database engine, which are COM and Windows
// only. It keeps the database in a SQLite file, through Mono.Data.Sqlite, and holds only the
// members that PeachDBServer calls. A table name opens a table-type recordset (Index, Seek, Edit,
// AddNew, Update); any other name is SQL and opens the rows it selects.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using Mono.Data.Sqlite;

namespace DAO
{
    public class DBEngine
    {
        /// <summary>
        /// DAO's OpenDatabase also takes Options, ReadOnly and Connect. This stub takes only the
        /// name and always opens the file for reading and writing.
        /// </summary>
        public Database OpenDatabase(string Name)
        {
            var connection = new SqliteConnection("Data Source=" + FindFile(Name) + ";FailIfMissing=True");
            connection.Open();
            return new Database(connection);
        }

        // Jet on Windows takes either separator and ignores case, so each part of the path is
        // matched without case; a missing file is an error, never a new database.
        static string FindFile(string name)
        {
            string path = name.StartsWith("/") || name.StartsWith("\\") ? "/" : ".";
            foreach (string part in name.Split('/', '\\').Where(p => p != ""))
            {
                string exact = Path.Combine(path, part);
                if (File.Exists(exact) || Directory.Exists(exact))
                {
                    path = exact;
                    continue;
                }
                path = Directory.Exists(path)
                    ? Directory.GetFileSystemEntries(path).FirstOrDefault(e => string.Equals(Path.GetFileName(e), part, StringComparison.OrdinalIgnoreCase))
                    : null;
                if (path == null)
                    throw new FileNotFoundException("Could not find file '" + name + "'.");
            }
            if (!File.Exists(path))
                throw new FileNotFoundException("Could not find file '" + name + "'.");
            return path;
        }
    }

    public class Database
    {
        readonly SqliteConnection connection;

        internal Database(SqliteConnection connection)
        {
            this.connection = connection;
        }

        /// <summary>
        /// Type, Options and LockEdit are ignored here, unlike DAO, where Type picks a table,
        /// dynaset or snapshot recordset. The stub picks table-type only when the name matches a
        /// table, and opens anything else as read-only SQL rows.
        /// </summary>
        public Recordset OpenRecordset(string Name, object Type, object Options, object LockEdit)
        {
            return new Recordset(connection, Name);
        }

        public void Close()
        {
            connection.Close();
        }
    }

    public interface _Field
    {
        object Value { get; set; }
        string Name { get; }
    }

    public class Field : _Field
    {
        readonly Recordset recordset;
        readonly int ordinal;

        internal Field(Recordset recordset, int ordinal)
        {
            this.recordset = recordset;
            this.ordinal = ordinal;
        }

        public object Value
        {
            get { return recordset.Get(ordinal); }
            set { recordset.Set(ordinal, value); }
        }

        public string Name
        {
            get { return recordset.Columns[ordinal]; }
        }
    }

    public class Fields
    {
        readonly Recordset recordset;

        internal Fields(Recordset recordset)
        {
            this.recordset = recordset;
        }

        public int Count
        {
            get { return recordset.Columns.Count; }
        }

        public Field this[int Item]
        {
            get { return new Field(recordset, Item); }
        }

        // Field names compare without case, as in Jet.
        public Field this[string Item]
        {
            get
            {
                int ordinal = recordset.Columns.FindIndex(c => string.Equals(c, Item, StringComparison.OrdinalIgnoreCase));
                if (ordinal < 0)
                    throw new ArgumentException("Item not found in this collection: " + Item);
                return new Field(recordset, ordinal);
            }
        }
    }

    public class Recordset
    {
        readonly SqliteConnection connection;
        readonly string table;          // the table of a table-type recordset; null for SQL
        internal List<string> Columns;
        List<object[]> rows;
        List<long> rowids;
        int position;
        string index;
        List<string> indexColumns = new List<string>();
        Dictionary<int, object> buffer; // the pending values of Edit or AddNew
        bool adding;

        internal Recordset(SqliteConnection connection, string name)
        {
            this.connection = connection;
            Name = name;
            using (var command = Command("SELECT name FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", name))
                table = (string)command.ExecuteScalar();
            if (table == null)
                Load(name);
            else
                LoadTable();
        }

        public string Name { get; private set; }

        public Fields Fields
        {
            get { return new Fields(this); }
        }

        public bool NoMatch { get; private set; }

        /// <summary>
        /// This is always the number of rows read when the recordset was opened or reloaded. In
        /// DAO, a dynaset or snapshot counts only the records accessed so far until MoveLast.
        /// </summary>
        public int RecordCount
        {
            get { return rows.Count; }
        }

        public bool EOF
        {
            get { return position >= rows.Count; }
        }

        // The index "X" of table T is the SQLite index T_X; setting it orders the records by it.
        public string Index
        {
            get { return index; }
            set
            {
                indexColumns.Clear();
                using (var command = Command("SELECT name FROM pragma_index_info(@p0)", table + "_" + value))
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                        indexColumns.Add(reader.GetString(0));
                if (indexColumns.Count == 0)
                    throw new ArgumentException("'" + value + "' isn't an index in this table.");
                index = value;
                LoadTable();
            }
        }

        // Finds the first record, in index order, whose leading index fields equal the keys given;
        // keys left out are Missing.Value, as the optional ones of DAO's Seek.
        public void Seek(string Comparison, object Key1, [Optional] object Key2, [Optional] object Key3, [Optional] object Key4, [Optional] object Key5, [Optional] object Key6, [Optional] object Key7, [Optional] object Key8, [Optional] object Key9, [Optional] object Key10, [Optional] object Key11, [Optional] object Key12, [Optional] object Key13)
        {
            // DAO's Seek also accepts "<", "<=", ">=" and ">"; this stub throws for anything but
            // "=".
            if (Comparison != "=")
                throw new NotSupportedException("Seek " + Comparison);
            object[] keys = new[] { Key1, Key2, Key3, Key4, Key5, Key6, Key7, Key8, Key9, Key10, Key11, Key12, Key13 }.TakeWhile(k => k != Missing.Value).ToArray();
            string where = string.Join(" AND ", keys.Select((k, i) => "[" + indexColumns[i] + "] = @p" + i));
            object found;
            using (var command = Command("SELECT rowid FROM [" + table + "] WHERE " + where + OrderBy() + " LIMIT 1", keys))
                found = command.ExecuteScalar();
            LoadTable();
            NoMatch = found == null;
            position = NoMatch ? rows.Count : rowids.IndexOf((long)found);
        }

        /// <summary>
        /// On an empty recordset this sets no error, unlike DAO, which raises "No current record".
        /// </summary>
        public void MoveFirst()
        {
            Move(0);
        }

        public void MoveNext()
        {
            if (EOF)
                throw new InvalidOperationException("No current record.");
            Move(position + 1);
        }

        public void MoveLast()
        {
            Move(rows.Count - 1);
        }

        public void Edit()
        {
            Current();
            Updatable();
            buffer = new Dictionary<int, object>();
            adding = false;
        }

        public void AddNew()
        {
            Updatable();
            buffer = new Dictionary<int, object>();
            adding = true;
        }

        // Writes the buffer of Edit or AddNew; the current record stays the one it was before.
        public void Update()
        {
            if (buffer == null)
                throw new InvalidOperationException("Update or CancelUpdate without AddNew or Edit.");
            var set = buffer.ToList();
            object[] values = set.Select(p => p.Value).ToArray();
            if (adding)
            {
                string sql = set.Count == 0
                    ? "INSERT INTO [" + table + "] DEFAULT VALUES"
                    : "INSERT INTO [" + table + "] (" + string.Join(", ", set.Select(p => "[" + Columns[p.Key] + "]")) + ") VALUES (" + string.Join(", ", set.Select((p, i) => "@p" + i)) + ")";
                using (var command = Command(sql, values))
                    command.ExecuteNonQuery();
                using (var command = Command("SELECT last_insert_rowid()"))
                    rowids.Add((long)command.ExecuteScalar());
                rows.Add(null);
                Refresh(rows.Count - 1);
            }
            else if (set.Count > 0)
            {
                string sql = "UPDATE [" + table + "] SET " + string.Join(", ", set.Select((p, i) => "[" + Columns[p.Key] + "] = @p" + i)) + " WHERE rowid = " + rowids[position];
                using (var command = Command(sql, values))
                    command.ExecuteNonQuery();
                Refresh(position);
            }
            buffer = null;
        }

        public void Close()
        {
            rows.Clear();
            rowids.Clear();
            buffer = null;
        }

        internal object Get(int ordinal)
        {
            object value;
            if (buffer != null && buffer.TryGetValue(ordinal, out value))
                return value;
            return adding && buffer != null ? DBNull.Value : Current()[ordinal];
        }

        internal void Set(int ordinal, object value)
        {
            if (buffer == null)
                throw new InvalidOperationException("Update or CancelUpdate without AddNew or Edit.");
            buffer[ordinal] = value ?? DBNull.Value;
        }

        object[] Current()
        {
            if (EOF)
                throw new InvalidOperationException("No current record.");
            return rows[position];
        }

        void Updatable()
        {
            if (table == null)
                throw new InvalidOperationException("Cannot update. Database or object is read-only.");
        }

        // Moving off a record drops a pending Edit or AddNew, as in DAO.
        void Move(int to)
        {
            buffer = null;
            position = to;
        }

        string OrderBy()
        {
            return " ORDER BY " + string.Join(", ", indexColumns.Select(c => "[" + c + "]").Concat(new[] { "rowid" }));
        }

        void Refresh(int at)
        {
            using (var command = Command("SELECT * FROM [" + table + "] WHERE rowid = " + rowids[at]))
            using (var reader = command.ExecuteReader())
            {
                reader.Read();
                rows[at] = Enumerable.Range(0, reader.FieldCount).Select(reader.GetValue).ToArray();
            }
        }

        void LoadTable()
        {
            Load("SELECT rowid, * FROM [" + table + "]" + OrderBy());
        }

        // Reads the records of sql; a table's rowid comes first and is kept apart.
        void Load(string sql)
        {
            int skip = table == null ? 0 : 1;
            Columns = new List<string>();
            rows = new List<object[]>();
            rowids = new List<long>();
            buffer = null;
            position = 0;
            using (var command = Command(sql))
            using (var reader = command.ExecuteReader())
            {
                for (int i = skip; i < reader.FieldCount; i++)
                    Columns.Add(reader.GetName(i));
                while (reader.Read())
                {
                    if (table != null)
                        rowids.Add(reader.GetInt64(0));
                    rows.Add(Enumerable.Range(skip, reader.FieldCount - skip).Select(reader.GetValue).ToArray());
                }
            }
        }

        SqliteCommand Command(string sql, params object[] values)
        {
            var command = new SqliteCommand(sql, connection);
            for (int i = 0; i < values.Length; i++)
                command.Parameters.AddWithValue("@p" + i, values[i]);
            return command;
        }
    }
}
