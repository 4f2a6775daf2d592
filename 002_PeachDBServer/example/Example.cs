// The library's caller in brief: reads a customer order from an XML file into a DataSet and
// prints what PeachDB.UpdateCustomerOrderDS answers for the database folder given.
// Usage: mono Example.exe order.xml <folder holding Velvatix.mdb>
using System;
using System.Data;
using PeachDBServer;

class Example
{
    static void Main(string[] args)
    {
        DataSet ds = new DataSet();
        ds.ReadXml(args[0], XmlReadMode.InferSchema);
        Console.WriteLine(new PeachDB().UpdateCustomerOrderDS(ds, args[1]));
    }
}
