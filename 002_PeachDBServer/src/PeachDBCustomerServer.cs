/*
 * Holds helpers that round amounts, build quoted JSON fragments and pad text fields, plus the path
 * that writes an order DataSet into the CustOrd table of a DAO database. UpdateCustomerOrderDS may
 * first merge rows from an XML file into the DataSet, then hands it to UpdateCustomerOrder. That
 * method appends one record per row, padding text with fnPad and converting Supp with Val, then
 * calls UpdateProductKits on the stored record. A status starting with "!" marks failure and stops
 * the loop.
 */
using DAO;
using System;
using System.IO;
using System.Data;
using System.Windows;
using System.Windows.Forms;
using System.Drawing.Printing;
using System.Reflection;
using Microsoft.VisualBasic;

namespace PeachDBServer
{
    public partial class PeachDB
    {
        // -------------------------------------------  Rounding
        double Rounding(double Temp, double RoundTo)
        {
            // Any RoundTo other than exactly .01 or .05 returns Temp unchanged.
            double rounding = Temp;
            if (RoundTo == .01)
            {
                // Adds half a cent and floors: 2.346 becomes 2.351, then 235.1, then 235, then
                // 2.35.
                rounding = Conversion.Int((Temp + .005) * 100) / 100;
            }
            if (RoundTo == .05)
            {
                // Adds half a step and floors to twentieths: 2.33 becomes 2.355, then 47.1, then
                // 47, then 2.35.
                rounding = Conversion.Int((Temp + .025) * 20) / 20;
            }
            return rounding;
        }

        // -------------------------------------------  JSON BUILD STRING
        string f(string s)
        {
            // Makes a JSON key with its colon, so f("Part") gives "Part": and a value from v can
            // follow.
            return "\"" + s + "\":";
        }

        // -------------------------------------------  JSON BUILD VAL
        string v(string s)
        {
            return "\"" + s + "\"";
        }

        // -------------------------------------------  fnPad
        string fnPad(string fld)
        {
            if (Information.IsDBNull(fld))
            {
                fld = "";
            }
            string fnPad = Strings.Trim(fld);
            // A null or empty value becomes a single space, which is what Convert.ToString yields
            // for DBNull too.
            if (fld == null || fld == "")
            {
                fnPad = " ";
            }
            return fnPad;
        }

        // -------------------------------------------------------------- Start UpdateCustomerOrderDS
        public string UpdateCustomerOrderDS(DataSet ds, string DBLocation)
        {
            // testing code
            if (System.IO.File.Exists(@"c:\pbsvb\peachordertest4.xml"))
            {
                StreamReader reader = System.IO.File.OpenText(@"c:\pbsvb\peachordertest4.xml");
                string fileContents = reader.ReadToEnd();
                reader.Close();
                System.IO.StringReader stringreader = new System.IO.StringReader(fileContents);
                // Rows read from the file are merged into ds with an inferred schema before the
                // update.
                ds.ReadXml(stringreader, XmlReadMode.InferSchema);
            }
            return this.UpdateCustomerOrder(ds, DBLocation);
        }

        // -------------------------------------------------------------- Start UpdateCustomerOrder
        // Stores each line of the order (the first table of ds) in CustOrd and builds the kit on
        // it, if its part is one. Answers "Success", or "!" and the message.
        string UpdateCustomerOrder(DataSet ds, string DBLocation)
        {
            string status = "Success";
            Database pbsdb = null;
            Recordset ps = null;
            try
            {
                pbsdb = new DBEngine().OpenDatabase(DBLocation + "\\Velvatix.mdb");
                ps = pbsdb.OpenRecordset("CustOrd", Missing.Value, Missing.Value, Missing.Value);
                foreach (DataRow line in ds.Tables[0].Rows)
                {
                    if (!AddNewRec(ps))
                    {
                        // The message carries errorMessage as left by AddNewRec.
                        throw new Exception("Error-AddNew " + ps.Name + "-" + errorMessage);
                    }
                    foreach (string name in new[] { "StoreCode", "InvNo", "Reference", "Part", "DueDate", "BatchNo", "Source" })
                    {
                        ((_Field)ps.Fields[name]).Value = fnPad(Convert.ToString(line[name]));
                    }
                    ((_Field)ps.Fields["Supp"]).Value = Conversion.Val(Convert.ToString(line["Supp"]));
                    if (!UpdateRec(ps))
                    {
                        throw new Exception("Error-UpdateRec " + ps.Name + "-" + errorMessage);
                    }
                    // The line just stored is the table's last record.
                    ps.MoveLast();
                    // Passes the padded StoreCode as it was stored, together with the open
                    // database and recordset.
                    status = UpdateProductKits(Convert.ToString(((_Field)ps.Fields["StoreCode"]).Value), pbsdb, ps);
                    if (status.StartsWith("!"))
                    {
                        // Lines stored before the failing one stay in the table.
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                status = "!" + ex.Message;
            }
            finally
            {
                if (ps != null)
                {
                    // The recordset is closed before its database, on success and on failure
                    // alike.
                    ps.Close();
                }
                if (pbsdb != null)
                {
                    pbsdb.Close();
                }
            }
            return status;
        }
    }
}
