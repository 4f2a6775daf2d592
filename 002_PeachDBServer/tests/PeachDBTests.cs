/*
 * Each test builds a SQLite database in a new temporary folder from the Velvatix.sql schema plus
 * its own seed statements. It then posts an order through PeachDB.UpdateCustomerOrderDS and reads
 * the changed rows back through PeachDB.GetDS. Post builds a one-line order for store S1, and
 * Query and Number read results, so the assertions compare stock, cost, transaction and usage rows
 * with hand-worked figures. The cases cover kit building, cost averaging, consignment stores, the
 * ZeroStock and SupressKitTrn flags, failure answers and GetDS itself.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using Mono.Data.Sqlite;
using PeachDBServer;
using Xunit;

public class PeachDBTests
{
    // A folder holding a Velvatix.mdb made from the schema, with the seed rows run after it.
    static string Database(string seed)
    {
        // A random folder name gives each test a database of its own, so no test sees another's
        // rows.
        string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        Directory.CreateDirectory(folder);
        using (var connection = new SqliteConnection("Data Source=" + Path.Combine(folder, "Velvatix.mdb")))
        {
            connection.Open();
            // Schema and seed go as one command text, so the seed statements run after the tables
            // they fill exist.
            new SqliteCommand(File.ReadAllText("Velvatix.sql") + seed, connection).ExecuteNonQuery();
        }
        return folder;
    }

    static DataTable Query(string folder, string sql)
    {
        // The backslash and lower-case file name still reach Velvatix.mdb because the DAO stub's
        // FindFile splits on either separator and matches each part without case.
        return new PeachDB().GetDS(sql, folder + "\\velvatix.mdb", "T").Tables[0];
    }

    static double Number(string folder, string sql)
    {
        // Takes the first column of the first row, so the SQL must return at least one row.
        return Convert.ToDouble(Query(folder, sql).Rows[0][0]);
    }

    // An order of one line a part, for store S1.
    static string Post(string folder, string part, int supp)
    {
        var line = new DataTable("Line");
        foreach (string column in new[] { "StoreCode", "InvNo", "Reference", "Part", "Supp", "DueDate", "BatchNo", "Source" })
            line.Columns.Add(column);
        // Every column holds text, including Supp, which is the quantity posted.
        line.Rows.Add("S1", "7", "Ref", part, supp.ToString(), "20/12/2026", "B1", "WEB");
        var ds = new DataSet();
        ds.Tables.Add(line);
        return new PeachDB().UpdateCustomerOrderDS(ds, folder);
    }

    /// <summary>
    /// A KIT takes 2 of C1. C1 starts with 10 in stock at cost 6, and KIT starts with 12 at cost
    /// 11, so posting 2 kits should take 4 of C1 and cost 2 x 6 = 12 a kit.
    /// </summary>
    const string Kit = "INSERT INTO Kit VALUES ('KIT', 'C1', 2);" +
        "INSERT INTO Product (Part, InStkQty, AveCost) VALUES ('C1', 10, 6), ('KIT', 12, 11);";

    [Fact]
    public void TheExampleOrderStoresItsLinesAndBuildsTheKit()
    {
        string folder = Database(File.ReadAllText("kit.sql"));
        var ds = new DataSet();
        ds.ReadXml("order.xml", XmlReadMode.InferSchema);

        Assert.Equal("Success", new PeachDB().UpdateCustomerOrderDS(ds, folder));

        Assert.Equal(2, Number(folder, "SELECT COUNT(*) FROM CustOrd WHERE InvNo = '1001' AND StoreCode = 'S1'"));
        // BOLT should fall by 12 from 100, NUT by 6 from 50, KIT1 should end at 3, and PLAIN
        // should keep its 10.
        Assert.Equal(100 - 4 * 3, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'BOLT'"));
        Assert.Equal(50 - 2 * 3, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'NUT'"));
        Assert.Equal(3, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'KIT1'"));
        Assert.Equal(10, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'PLAIN'"));
        // The KM transaction lists each component with a negative quantity, then the built kit
        // with a positive one.
        Assert.Equal("BOLT -12 NUT -6 KIT1 3", string.Join(" ", Query(folder, "SELECT Part, Supp FROM Stktrans WHERE TrnType = 'KM' AND ID = 'KM1001'")
            .Select().SelectMany(r => new[] { r[0], Convert.ToInt32(r[1]) })));
        Assert.Equal(12, Number(folder, "SELECT UsageQty FROM ProdGrph WHERE Part = 'BOLT'"));
        Assert.Equal(12, Number(folder, "SELECT UsageQty FROM CsgnGrph WHERE Part = 'BOLT' AND Area = 'S1'"));
    }

    [Theory]
    [InlineData(11, 156.0 / 14)] // (12 x 11 + 2 x 12) / 14
    [InlineData(0, 12)]          // no cost yet: the components' cost a kit
    public void TheKitsCostIsAveragedOverItsStock(double aveCost, double expected)
    {
        // With AveCost 0 the expected cost is 12, the new LastCost, and not the weighted (12 x 0 +
        // 2 x 12) / 14, which is about 1.71.
        string folder = Database(Kit + "UPDATE Product SET AveCost = " + aveCost + " WHERE Part = 'KIT';");

        Assert.Equal("Success", Post(folder, "KIT", 2));

        Assert.Equal(14, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'KIT'"));
        Assert.Equal(12, Number(folder, "SELECT LastCost FROM Product WHERE Part = 'KIT'"));
        Assert.Equal(expected, Number(folder, "SELECT AveCost FROM Product WHERE Part = 'KIT'"), 4);
    }

    [Fact]
    public void UnderConsignmentTheStoresRowsMoveAndTheProductSumsThem()
    {
        // Consignment is on with WH as the warehouse area, so C1 has stock in both S1 and WH, and
        // KIT has 4 in S1 at cost 10.
        string folder = Database(Kit + "UPDATE Info SET CsgnYN = 1, CsgnWH = 'WH';" +
            "INSERT INTO ProdCsgn (Part, Area, InStkQty, AveCost) VALUES ('C1', 'S1', 10, 6), ('C1', 'WH', 5, 6), ('KIT', 'S1', 4, 10);");

        Assert.Equal("Success", Post(folder, "KIT", 2));

        Assert.Equal(6, Number(folder, "SELECT InStkQty FROM ProdCsgn WHERE Part = 'C1' AND Area = 'S1'"));
        // The product's stock becomes the sum of its store rows: 6 in S1 plus 5 in WH.
        Assert.Equal(6 + 5, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'C1'"));
        Assert.Equal(5, Number(folder, "SELECT LocalQty FROM Product WHERE Part = 'C1'"));
        Assert.Equal(5, Number(folder, "SELECT WHQty FROM Stktrans WHERE Part = 'C1'"));
        Assert.Equal(6, Number(folder, "SELECT InStkQty FROM ProdCsgn WHERE Part = 'KIT' AND Area = 'S1'"));
        // The S1 kit cost is averaged over the store's stock: (4 x 10 + 2 x 12) / 6, which is
        // about 10.67.
        Assert.Equal((4 * 10 + 2 * 12) / 6.0, Number(folder, "SELECT AveCost FROM ProdCsgn WHERE Part = 'KIT' AND Area = 'S1'"), 4);
        // KIT's product stock becomes 6, its S1 row, not 12 + 2, because under consignment the
        // product total comes from the store rows.
        Assert.Equal(6, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'KIT'"));
    }

    [Fact]
    public void AZeroStockComponentKeepsItsStockButIsStillLogged()
    {
        string folder = Database(Kit + "UPDATE Product SET ZeroStock = 1 WHERE Part = 'C1';");

        Assert.Equal("Success", Post(folder, "KIT", 2));

        // With ZeroStock set, C1 keeps its 10, while usage (4) and a -4 transaction are still
        // written.
        Assert.Equal(10, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'C1'"));
        Assert.Equal(4, Number(folder, "SELECT UsageQty FROM ProdGrph WHERE Part = 'C1'"));
        Assert.Equal(-4, Number(folder, "SELECT Supp FROM Stktrans WHERE Part = 'C1'"));
    }

    [Fact]
    public void AKitMissingFromProductStillTakesItsComponents()
    {
        string folder = Database(Kit + "DELETE FROM Product WHERE Part = 'KIT';");

        Assert.Equal("Success", Post(folder, "KIT", 2));

        // C1 still falls from 10 to 6, yet no Stktrans row is written for the absent kit.
        Assert.Equal(6, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'C1'"));
        Assert.Equal(0, Number(folder, "SELECT COUNT(*) FROM Stktrans WHERE Part = 'KIT'"));
    }

    [Fact]
    public void SupressKitTrnLeavesStktransEmpty()
    {
        string folder = Database(Kit + "UPDATE VELVATIXInfo SET SupressKitTrn = 1;");

        Assert.Equal("Success", Post(folder, "KIT", 2));

        // The kit stock still rises to 14, but no transaction rows are written at all.
        Assert.Equal(14, Number(folder, "SELECT InStkQty FROM Product WHERE Part = 'KIT'"));
        Assert.Equal(0, Number(folder, "SELECT COUNT(*) FROM Stktrans"));
    }

    [Fact]
    public void FailuresAnswerBangAndTheMessage()
    {
        // A trigger that aborts every ProdGrph insert makes the kit's usage write fail with the
        // message "disk full".
        string folder = Database(Kit + "CREATE TRIGGER Full BEFORE INSERT ON ProdGrph BEGIN SELECT RAISE(ABORT, 'disk full'); END;");
        string answer = Post(folder, "KIT", 2);
        Assert.StartsWith("!Error-UpdateRec Kit ProdGrph-", answer);
        Assert.Contains("disk full", answer);

        string empty = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        Directory.CreateDirectory(empty);
        Assert.StartsWith("!Could not find file", Post(empty, "KIT", 2));
        // The empty folder is left empty, so a missing database file is answered with an error and
        // no new file is created.
        Assert.Empty(Directory.GetFileSystemEntries(empty));
    }

    [Fact]
    public void GetDSAnswersTheRowsAsTheNamedTable()
    {
        string folder = Database(Kit);

        // Upper-case SQL and file name, and the lower-case 'kit', are expected to find the stored
        // 'KIT' row.
        DataSet ds = new PeachDB().GetDS("SELECT PART, INSTKQTY FROM PRODUCT WHERE PART = 'kit'", folder + "\\VELVATIX.MDB", "PRODUCT");

        Assert.Equal("PRODUCT", ds.Tables[0].TableName);
        // InStkQty comes back as a double.
        Assert.Equal(new object[] { "KIT", 12.0 }, ds.Tables[0].Rows[0].ItemArray);
        Assert.Single(ds.Tables[0].Rows);
        // A table that does not exist makes GetDS throw, not answer.
        Assert.ThrowsAny<Exception>(() => new PeachDB().GetDS("SELECT * FROM NOSUCH", folder + "\\velvatix.mdb", "NOSUCH"));
    }
}
