/*
 * Posts a kit build to a DAO database. For the kit part on the current row of ps, it reads the Kit
 * rows that list the kit's components. It deducts each component's usage from Product and, when
 * consignment is on, from the store's ProdCsgn row. It adds that usage to the monthly ProdGrph and
 * CsgnGrph history and writes a KM row to Stktrans. The component costs gathered along the way set
 * the kit's last cost and a weighted average cost, then the kit's own stock is raised by the built
 * quantity and logged the same way. EditRec, AddNewRec and UpdateRec turn a failed record step
 * into false plus errorMessage, which UpdateProductKits rethrows and finally returns as a status
 * string. addCsgn rebuilds a part's total stock from its ProdCsgn rows, and GetDS copies any
 * query's rows into a DataSet.
 */
using DAO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Reflection;
using System.Runtime.CompilerServices;

namespace PeachDBServer
{

	public partial class PeachDB
	{

/// <summary>
/// Takes the store code, an open database and a recordset ps positioned on the posting row, where
/// Part names the kit and Supp the number of kits. Returns "Success", or "!" followed by the first
/// failure's message. The recordsets opened before the try block sit outside it, so an error
/// opening one of them reaches the caller as an exception, not as a status.
/// </summary>
private string UpdateProductKits(string StoreCode, Database pbsdb, Recordset ps)
		{
			Recordset csgnrst;
			string csgnWH = "";

			bool custCsgn;
			DAO.Recordset Info = pbsdb.OpenRecordset("Info", Missing.Value, Missing.Value, Missing.Value);
			Recordset kitsrst = null;
			double whqty;
			string cmonth;
			// VELVATIXInfo is read only for SupressKitTrn, again from its current record.
			DAO.Recordset VELVATIXInfo = pbsdb.OpenRecordset("VELVATIXInfo", Missing.Value, Missing.Value, Missing.Value);
			Recordset prodgrph;
			Recordset prodrst = pbsdb.OpenRecordset("Product", Missing.Value, Missing.Value, Missing.Value);
			Recordset prodcsgnrst = pbsdb.OpenRecordset("ProdCsgn", Missing.Value, Missing.Value, Missing.Value);
			Recordset stkTrnRst = pbsdb.OpenRecordset("Stktrans", Missing.Value, Missing.Value, Missing.Value);
			// Seek works on a table-type recordset with Index set. Product, ProdGrph and CsgnGrph
			// are searched on their Part index, with any extra key columns passed in each Seek
			// call.
			prodrst.Index = "Part";
			prodgrph = pbsdb.OpenRecordset("ProdGrph", Missing.Value, Missing.Value, Missing.Value);
			prodgrph.Index = "Part";
			csgnrst = pbsdb.OpenRecordset("CsgnGrph", Missing.Value, Missing.Value, Missing.Value);
			csgnrst.Index = "Part";
			float costtot;
			float inStkQty;
			float lastCost;
			string sql;
			float usageQty;
			string cpart;
			float csupp;
			string ckitpart;
			float ckitqty;
			string status;
			int month;
			int year;
			// kitCost starts at 0 so the kit's log entry has a Cost even when the kit row is never
			// edited.
			double kitCost = 0;
			try
			{
				// ProdCsgn is keyed by part plus area. The area is either the store code or the
				// consignment warehouse code held in csgnWH.
				prodcsgnrst.Index = "Part";
				// When consignment is on, csgnWH holds the trimmed CsgnWH code. It is later used as
				// the area key to find the warehouse row, whose quantity is recorded as whqty.
				if (Operators.ConditionalCompareObjectEqual(RuntimeHelpers.GetObjectValue(((_Field)Info.Fields["CsgnYN"]).Value), true, false))
				{
					custCsgn = true;
					csgnWH = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)Info.Fields["CsgnWH"]).Value), "")));
				}
				else
				{
					custCsgn = false;
					csgnWH = "";
				}

				// Pbsdate is formatted day/month/year, so characters 4-5 hold the month and 7-10
				// the year. The history updates below slice the string by these positions.
				cmonth = Strings.Format(RuntimeHelpers.GetObjectValue(((_Field)Info.Fields["Pbsdate"]).Value), "dd/MM/yyyy");

				// The concatenation with an empty string turns a Null into "". Val turns Supp, the
				// number of kits, into 0 when it is empty or not numeric.
				ckitpart = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["Part"]).Value), "")));
				csupp = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["Supp"]).Value), ""));
				// ckitqty is fixed at 1, so every quantity below reduces to usageQty * csupp. A
				// component with KitQty 3 in a posting of 2 kits moves 6 units.
				ckitqty = 1f;

				// Get the kit constitution
				sql = "SELECT * FROM Kit Where KitCode = '" + ckitpart.Replace("'", "''") + "'";
				// Single quotes in the code are doubled so the kit code stays one SQL string
				// literal.
				kitsrst = pbsdb.OpenRecordset(sql, Missing.Value, Missing.Value, Missing.Value);
				// lastCost collects the cost of one kit across all components, each non-ZeroStock
				// component adding its AveCost times its KitQty.
				lastCost = 0f;
				costtot = 0f;

				// With no Kit rows for the code, nothing is changed, the kit itself is neither
				// updated nor logged, and the result is still Success.
				if (kitsrst.RecordCount > 0)
				{
					kitsrst.MoveFirst();
					while (!kitsrst.EOF)
					{
						// Alter the product records
						cpart = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)kitsrst.Fields["KitPart"]).Value), "")));
						usageQty = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)kitsrst.Fields["KitQty"]).Value), ""));
						prodrst.Seek("=", cpart);
						// A component is processed only when it exists in Product and its trimmed
						// code sorts after twenty spaces under a binary compare, which an empty
						// code does not. A skipped row leaves no history and no log entry.
						if (!prodrst.NoMatch & Operators.CompareString(cpart, Strings.Space(20), false) > 0)
						{
							// EditRec returns false instead of throwing. Its stored message goes
							// into this exception, which the catch block turns into the returned
							// status.
							if (!EditRec(prodrst))
							{
								throw new Exception("Error-Edit Kit " + prodrst.Name + "-" + errorMessage);
							}

							// inStkQty ends up as the component's stock after deduction and is written
							// to the transaction log.
							inStkQty = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkQty"]).Value), ""));
							// Both are cleared for each component, so a ZeroStock component logs
							// WHQty 0 rather than the previous component's figure.
							whqty = 0;
							costtot = 0f;

							// A ZeroStock component keeps its stock, value and cost unchanged, and
							// it adds nothing to lastCost. Its monthly history, consignment
							// history and log entry (with Cost 0) are still written.
							if (Operators.ConditionalCompareObjectEqual(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["ZeroStock"]).Value), false, false))
							{

								((_Field)prodrst.Fields["InstkVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkqty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));
								((_Field)prodrst.Fields["UseQtyMtd"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["UseQtyMtd"]).Value), "")) + (usageQty * csupp * ckitqty);
								((_Field)prodrst.Fields["UseQtyYtd"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["UseQtyYtd"]).Value), "")) + (usageQty * csupp * ckitqty);

								// Under consignment, the store's ProdCsgn row takes the usage and
								// the stock deduction. The product's own InStkQty is then rebuilt
								// from all its ProdCsgn rows instead of being reduced directly.
								if (custCsgn)
								{
									prodcsgnrst.Seek("=", cpart, StoreCode);
									// A missing store row is added with only Part and Area set. If
									// its fields start empty or 0, a new row using 6 units ends
									// with InStkQty -6.
									if (!prodcsgnrst.NoMatch)
									{
										if (!EditRec(prodcsgnrst))
										{
											throw new Exception("Error-Edit Kit " + prodcsgnrst.Name + "-" + errorMessage);
										}
									}
									else
									{
										if (!AddNewRec(prodcsgnrst))
										{
											throw new Exception("Error-AddNew Kit " + prodcsgnrst.Name + "-" + errorMessage);
										}
										((_Field)prodcsgnrst.Fields["Part"]).Value = cpart;
										((_Field)prodcsgnrst.Fields["Area"]).Value = StoreCode;
									}

									((_Field)prodcsgnrst.Fields["UseQtyMtd"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["UseQtyMtd"]).Value), "")) + (usageQty * csupp * ckitqty);
									((_Field)prodcsgnrst.Fields["UseQtyYtd"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["UseQtyYtd"]).Value), "")) + (usageQty * csupp * ckitqty);
									((_Field)prodcsgnrst.Fields["InStkQty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkQty"]).Value), "")) - (usageQty * csupp * ckitqty);
									// A store row with no AveCost copies the product's when that
									// one is positive, and LastCost does the same below. For
									// example, 0 on the row and 5 on the product gives 5, which
									// then prices InStkVal and LocalVal.
									if (Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["AveCost"]).Value), "")) == 0d & Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), "")) > 0d)
									{
										((_Field)prodcsgnrst.Fields["AveCost"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));
									}

									if (Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["LastCost"]).Value), "")) == 0d & Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["LastCost"]).Value), "")) > 0d)
									{
										((_Field)prodcsgnrst.Fields["LastCost"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["LastCost"]).Value), ""));
									}

									((_Field)prodcsgnrst.Fields["InStkVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["AveCost"]).Value), ""));
									((_Field)prodcsgnrst.Fields["LocalQty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkQty"]).Value), "")) - Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["CustOrdQty"]).Value), ""));
									((_Field)prodcsgnrst.Fields["LocalVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["LocalQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["AveCost"]).Value), ""));




									// The store row is saved before addCsgn runs, because addCsgn
									// reads ProdCsgn through its own recordset and so sees only
									// stored values.
									if (!UpdateRec(prodcsgnrst))
									{
										throw new Exception("Error-UpdateRec " + prodcsgnrst.Name + "-" + errorMessage);
									}
									// The same recordset moves to the warehouse row for this part.
									// With no such row, whqty is 0 and the product's LocalQty
									// becomes just minus CustOrdQty.
									prodcsgnrst.Seek("=", cpart, csgnWH);
									if (!prodcsgnrst.NoMatch)
									{
										whqty = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkqty"]).Value), ""));
									}
									else
									{
										whqty = 0;
									}
									((_Field)prodrst.Fields["InStkQty"]).Value = addCsgn(cpart, pbsdb);
								}
								else
								{
									// Not Customer Consignment
									((_Field)prodrst.Fields["Instkqty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["Instkqty"]).Value), "")) - (usageQty * csupp * ckitqty);
									// Without consignment, whqty is the product's stock after the
									// deduction, so LocalQty below is that stock less CustOrdQty.
									whqty = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InstkQty"]).Value), ""));
								}

								((_Field)prodrst.Fields["LocalQty"]).Value = whqty - Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["CustOrdQty"]).Value), ""));
								((_Field)prodrst.Fields["LocalVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["LocalQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));
								((_Field)prodrst.Fields["InStkVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));
								// costtot is the component's cost for one kit: AveCost times
								// KitQty, without csupp. With AveCost 4 and KitQty 2 it is 8,
								// which is logged as this component's Cost and added to lastCost.
								costtot = (float)(Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), "")) * usageQty);
								lastCost = lastCost + costtot;
								// Read back after either update path, so under consignment the log
								// shows the summed ProdCsgn stock.
								inStkQty = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkQty"]).Value), ""));

								((_Field)prodrst.Fields["LastModified"]).Value = RuntimeHelpers.GetObjectValue(((_Field)Info.Fields["VelvatixDate"]).Value);
								// The row is saved with LastModified taken from Info's
								// VelvatixDate, while the history below is filed under the month
								// of Pbsdate.
								if (!UpdateRec(prodrst))
								{
									throw new Exception("Error-UpdateRec Kit" + prodrst.Name + "-" + errorMessage);
								}
							}

							// Update the group's sales
							month = (int)Math.Round(Conversion.Val(Strings.Mid(cmonth, 4, 2)));
							year = (int)Math.Round(Conversion.Val(Strings.Mid(cmonth, 7, 4)));
							// The monthly ProdGrph row for the part, year and month is found, or
							// added with those keys, and then its UsageQty grows by the full
							// usage.
							prodgrph.Seek("=", cpart, year, month);
							if (!prodgrph.NoMatch)
							{
								if (!EditRec(prodgrph))
								{
									throw new Exception("Error-UpdateRec Kit " + prodgrph.Name + "-" + errorMessage);
								}
							}
							else
							{
								if (!AddNewRec(prodgrph))
								{
									throw new Exception("Error-UpdateRec Kit " + prodgrph.Name + "-" + errorMessage);
								}
								((_Field)prodgrph.Fields["Part"]).Value = cpart;
								((_Field)prodgrph.Fields["Year"]).Value = year;
								((_Field)prodgrph.Fields["Month"]).Value = month;
							}
							((_Field)prodgrph.Fields["UsageQty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodgrph.Fields["UsageQty"]).Value), "")) + (usageQty * csupp * ckitqty);
							if (!UpdateRec(prodgrph))
							{
								throw new Exception("Error-UpdateRec Kit " + prodgrph.Name + "-" + errorMessage);
							}

							// Update the consignment group sales
							month = (int)Math.Round(Conversion.Val(Strings.Mid(cmonth, 4, 2)));
							year = (int)Math.Round(Conversion.Val(Strings.Mid(cmonth, 7, 4)));
							// CsgnGrph adds the store code to the key and is updated for every
							// processed component, whether or not consignment is on.
							csgnrst.Seek("=", cpart, StoreCode, year, month);
							if (!csgnrst.NoMatch)
							{
								if (!EditRec(csgnrst))
								{
									throw new Exception(" Error-UpdateRec Kit " + csgnrst.Name + "-" + errorMessage);
								}
							}
							else
							{
								if (!AddNewRec(csgnrst))
								{
									throw new Exception("Error-UpdateRec Kit " + csgnrst.Name + "-" + errorMessage);
								}
								((_Field)csgnrst.Fields["Part"]).Value = cpart;
								((_Field)csgnrst.Fields["Area"]).Value = StoreCode;
								((_Field)csgnrst.Fields["Year"]).Value = year;
								((_Field)csgnrst.Fields["Month"]).Value = month;
							}

							((_Field)csgnrst.Fields["UsageQty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)csgnrst.Fields["UsageQty"]).Value), "")) + (usageQty * csupp * ckitqty);
							if (!UpdateRec(csgnrst))
							{
								throw new Exception("Error-UpdateRec " + csgnrst.Name + "-" + errorMessage);
							}
							if (Operators.ConditionalCompareObjectEqual(VELVATIXInfo.Fields["SupressKitTrn"].Value, false, false))
							{
								// A component's log row carries a negative Supp for the units
								// taken out and costtot for one kit as its Cost. ID is the
								// posting's InvNo with a KM prefix.
								if (!AddNewRec(stkTrnRst))
								{
									throw new Exception("Error-AddNew Kit " + stkTrnRst.Name + "-" + errorMessage);
								}
								((_Field)stkTrnRst.Fields["ID"]).Value = "KM" + Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["InvNo"]).Value), "")));
								((_Field)stkTrnRst.Fields["Reference"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["Reference"]).Value), "")));
								((_Field)stkTrnRst.Fields["FromArea"]).Value = StoreCode;
								((_Field)stkTrnRst.Fields["InvNo"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["InvNo"]).Value), "")));
								((_Field)stkTrnRst.Fields["DueDate"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["DueDate"]).Value), "")));
								((_Field)stkTrnRst.Fields["TrnType"]).Value = "KM";
								((_Field)stkTrnRst.Fields["Part"]).Value = cpart;
								((_Field)stkTrnRst.Fields["Supp"]).Value = -(usageQty * csupp * ckitqty);
								((_Field)stkTrnRst.Fields["Cost"]).Value = costtot;
								((_Field)stkTrnRst.Fields["InStkQty"]).Value = inStkQty;
								((_Field)stkTrnRst.Fields["WHQty"]).Value = whqty;
								((_Field)stkTrnRst.Fields["BatchNo"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["BatchNo"]).Value), "")));
								((_Field)stkTrnRst.Fields["Source"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["Source"]).Value), "")));
								// Record the transaction in stktrans
								if (!UpdateRec(stkTrnRst))
								{
									throw new Exception("Error-UpdateRec Kit " + stkTrnRst.Name + "-" + errorMessage);
								}
							}
						}
						// Get the next product in the kit
						kitsrst.MoveNext();

					}

					// Update the main kit now
					prodrst.Seek("=", ckitpart);
					// If the kit code is not in Product, the component changes stay saved and
					// neither the kit update nor its log entry happens.
					if (!prodrst.NoMatch)
					{
						// whqty and inStkQty are reset so the kit's log entry does not carry values
						// left over from the last component.
						whqty = 0;
						// Read before any change, so a ZeroStock kit logs its stock as it stands.
						inStkQty = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkQty"]).Value), ""));

						// A ZeroStock kit is not changed, but its KM log entry is still written,
						// with the Cost taken from kitCost.
						if (Operators.ConditionalCompareObjectEqual(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["ZeroStock"]).Value), false, false))
						{

							if (!EditRec(prodrst))
							{
								throw new Exception("Error-EditRec Kit " + prodrst.Name + "-" + errorMessage);
							}

							double curCost;
							// trnStkQty is the stock before the build, and newStkQty adds the kits
							// being built. The old stock is weighted against the new cost: for 10
							// units at 11 plus 2 built at 12, the result is (110 + 24) / 12 ≈ 11.17.
							float trnStkQty = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkQty"]).Value), ""));
							float newStkQty = trnStkQty + (csupp * ckitqty);

							// curCost is the kit's average cost before this build.
							curCost = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));

							prodrst.Fields["LastCost"].Value = lastCost;
							// The weighted average is used only when the old cost is non-zero,
							// more than one unit was on hand and the new stock is at least one.
							// Otherwise the kit's cost resets to the component total; with one
							// unit on hand, for example, AveCost becomes lastCost.
							if ((curCost == 0) | trnStkQty <= 1 | newStkQty < 1)
							{
								prodrst.Fields["AveCost"].Value = lastCost;
							}
							else
							{
								prodrst.Fields["AveCost"].Value = (trnStkQty * curCost + (csupp * ckitqty) * lastCost) / newStkQty;
							}

							// This InstkVal uses the stock before the build. It is computed again
							// further down, after InStkQty changes.
							prodrst.Fields["InstkVal"].Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(prodrst.Fields["InStkqty"].Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(prodrst.Fields["AveCost"].Value), ""));

							// Under consignment, the kit's store row gets the built units and its
							// own weighted average, using the same rule and the same lastCost as
							// the product row.
							if (custCsgn)
							{
								prodcsgnrst.Seek("=", ckitpart, StoreCode);
								if (!prodcsgnrst.NoMatch)
								{
									if (!EditRec(prodcsgnrst))
									{
										throw new Exception("Error-Edit Kit " + prodcsgnrst.Name + "-" + errorMessage);
									}
								}
								else
								{
									if (!AddNewRec(prodcsgnrst))
									{
										throw new Exception("Error-AddNew Kit " + prodcsgnrst.Name + "-" + errorMessage);
									}
									((_Field)prodcsgnrst.Fields["Part"]).Value = ckitpart;
									((_Field)prodcsgnrst.Fields["Area"]).Value = StoreCode;
								}
								// Cost and stock are read before the stock is raised on the next
								// lines, so the average weighs the row's earlier stock against the
								// new units.
								double csgnCost = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["AveCost"]).Value), ""));
								float csgnStkQty = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkQty"]).Value), ""));
								float newCsgnStkQty = csgnStkQty + (csupp * ckitqty);
								((_Field)prodcsgnrst.Fields["InStkQty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkQty"]).Value), "")) + (csupp * ckitqty);

								((_Field)prodcsgnrst.Fields["LastCost"]).Value = lastCost;
								if ((csgnCost == 0) | csgnStkQty <= 1 | newCsgnStkQty < 1)
								{
									((_Field)prodcsgnrst.Fields["AveCost"]).Value = lastCost;
								}
								else
								{
									((_Field)prodcsgnrst.Fields["AveCost"]).Value = ((csgnStkQty * csgnCost) + ((csupp * ckitqty) * lastCost)) / newCsgnStkQty;
								}

								((_Field)prodcsgnrst.Fields["InStkVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["AveCost"]).Value), ""));
								((_Field)prodcsgnrst.Fields["LocalQty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkQty"]).Value), "")) - Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["CustOrdQty"]).Value), ""));
								((_Field)prodcsgnrst.Fields["LocalVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["LocalQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["AveCost"]).Value), ""));

								// Saved before addCsgn so the rebuilt product stock includes the
								// units just added to this row.
								if (!UpdateRec(prodcsgnrst))
								{
									throw new Exception("Error-UpdateRec Kit " + prodcsgnrst.Name + "-" + errorMessage);
								}
								// whqty becomes the warehouse row's stock for the kit, or 0 when
								// there is no such row.
								prodcsgnrst.Seek("=", ckitpart, csgnWH);
								if (!prodcsgnrst.NoMatch)
								{
									whqty = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodcsgnrst.Fields["InStkqty"]).Value), ""));
								}
								else
								{
									whqty = 0;
								}

								((_Field)prodrst.Fields["InStkQty"]).Value = addCsgn(ckitpart, pbsdb);


							}
							else
							{
								((_Field)prodrst.Fields["Instkqty"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["Instkqty"]).Value), "")) + (csupp * ckitqty);
								// Without consignment, the kit's stock rises directly and whqty
								// mirrors it for LocalQty and the log.
								whqty = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InstkQty"]).Value), ""));
							}

							((_Field)prodrst.Fields["LocalQty"]).Value = whqty - Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["CustOrdQty"]).Value), ""));
							((_Field)prodrst.Fields["LocalVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["LocalQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));
							((_Field)prodrst.Fields["InStkVal"]).Value = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkQty"]).Value), "")) * Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));
							// kitCost holds the kit's new AveCost and is logged as the transaction
							// Cost. It stays 0 when the kit is ZeroStock.
							kitCost = Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["AveCost"]).Value), ""));
							// inStkQty is refreshed so the log entry reports the stock after the
							// build.
							inStkQty = (float)Conversion.Val(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)prodrst.Fields["InStkQty"]).Value), ""));

							((_Field)prodrst.Fields["LastModified"]).Value = RuntimeHelpers.GetObjectValue(((_Field)Info.Fields["VelvatixDate"]).Value);
							if (!UpdateRec(prodrst))
							{
								throw new Exception("Error-UpdateRec Kit " + prodrst.Name + "-" + errorMessage);
							}
						}

						// Record the transaction in stktrans
						if (Operators.ConditionalCompareObjectEqual(VELVATIXInfo.Fields["SupressKitTrn"].Value, false, false))
						{
							// The kit's log row records the built quantity as a positive Supp and
							// kitCost as its Cost, with the same ID, reference and batch fields as
							// its component rows.
							if (!AddNewRec(stkTrnRst))
							{
								throw new Exception("Error-AddNew Kit " + stkTrnRst.Name + "-" + errorMessage);
							}
							((_Field)stkTrnRst.Fields["ID"]).Value = "KM" + Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["InvNo"]).Value), "")));
							((_Field)stkTrnRst.Fields["Reference"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["Reference"]).Value), "")));
							((_Field)stkTrnRst.Fields["FromArea"]).Value = StoreCode;
							((_Field)stkTrnRst.Fields["InvNo"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["InvNo"]).Value), "")));
							((_Field)stkTrnRst.Fields["DueDate"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["DueDate"]).Value), "")));
							((_Field)stkTrnRst.Fields["TrnType"]).Value = "KM";
							((_Field)stkTrnRst.Fields["Part"]).Value = ckitpart;
							((_Field)stkTrnRst.Fields["Supp"]).Value = (csupp * ckitqty);
							((_Field)stkTrnRst.Fields["Cost"]).Value = kitCost;
							((_Field)stkTrnRst.Fields["InStkQty"]).Value = inStkQty;
							((_Field)stkTrnRst.Fields["WHQty"]).Value = whqty;
							((_Field)stkTrnRst.Fields["BatchNo"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["BatchNo"]).Value), "")));
							((_Field)stkTrnRst.Fields["Source"]).Value = Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(RuntimeHelpers.GetObjectValue(((_Field)ps.Fields["Source"]).Value), "")));

							if (!UpdateRec(stkTrnRst))
							{
								throw new Exception("Error-UpdateRec Kit " + stkTrnRst.Name + "-" + errorMessage);
							}
						}
					}

				}

				// kitsrst cannot be null here because the Kit query has already run.
				Info.Close();
				VELVATIXInfo.Close();
				prodrst.Close();
				prodgrph.Close();
				csgnrst.Close();
				prodcsgnrst.Close();
				stkTrnRst.Close();
				kitsrst.Close();
				status = "Success";
			}
			catch (Exception ex)
			{
				// SetProjectError records the exception in the VB runtime error state, and
				// ClearProjectError resets it before returning. The failure leaves this method
				// only through the status string.
				ProjectData.SetProjectError(ex);
				Info.Close();
				VELVATIXInfo.Close();
				prodrst.Close();
				prodgrph.Close();
				csgnrst.Close();
				prodcsgnrst.Close();
				stkTrnRst.Close();
				// kitsrst is still null when the failure came before the Kit query opened.
				kitsrst?.Close();
				// This method does not undo rows already saved before the failure.
				status = "!" + ex.Message;
				ProjectData.ClearProjectError();
			}
			return status;
		}

		// The message of the last record step that failed.
		string errorMessage = "";

		// Each record step answers true, or false with the exception's message in errorMessage.
		bool EditRec(Recordset rst)
		{
			// Edit needs a current row, so callers call it only after a Seek that matched.
			return RecStep(rst.Edit);
		}

		bool AddNewRec(Recordset rst)
		{
			// AddNew opens a blank row, and the caller fills its key fields before UpdateRec saves
			// it.
			return RecStep(rst.AddNew);
		}

		bool UpdateRec(Recordset rst)
		{
			// Update writes the pending edit or new row. Other recordsets see the change only
			// after this.
			return RecStep(rst.Update);
		}

		bool RecStep(Action step)
		{
			try
			{
				// Any exception from the step is caught, so callers must test the result.
				// errorMessage is overwritten on each failure and left alone on success, so it can
				// hold an older message.
				step();
				return true;
			}
			catch (Exception ex)
			{
				errorMessage = ex.Message;
				return false;
			}
		}

		// The part's stock summed over all its ProdCsgn rows, which is what the product's InStkQty
		// becomes under consignment.
		double addCsgn(string part, Database pbsdb)
		{
			// Starts at 0, which is also the result when the part has no ProdCsgn rows.
			double total = 0;
			Recordset csgn = pbsdb.OpenRecordset("ProdCsgn", Missing.Value, Missing.Value, Missing.Value);
			csgn.Index = "Part";
			// Seek with only the part key lands on the first index entry for that part, and its
			// other area rows follow in index order.
			csgn.Seek("=", part);
			if (!csgn.NoMatch)
			{
				// The loop stops at the end of the table or at the first row whose trimmed Part
				// differs under a case-insensitive compare. Rows holding 5 at the store and 20 at
				// the warehouse give 25.
				while (!csgn.EOF && Operators.CompareString(Strings.Trim(Conversions.ToString(Operators.ConcatenateObject(((_Field)csgn.Fields["Part"]).Value, ""))), part, true) == 0)
				{
					total += Conversion.Val(Operators.ConcatenateObject(((_Field)csgn.Fields["InStkQty"]).Value, ""));
					csgn.MoveNext();
				}
			}
			// Only this method's own recordset is closed, so the caller's ProdCsgn position is not
			// moved.
			csgn.Close();
			return total;
		}

		// -------------------------------------------------------------- GetDS
		// The rows of the query sql on the database file db, as a DataSet table named tbl.
		public DataSet GetDS(string sql, string db, string tbl)
		{
			// A new DBEngine opens the file named by db, and the finally block closes it even when
			// the query or the copy fails.
			Database pbsdb = new DBEngine().OpenDatabase(db);
			try
			{
				Recordset rst = pbsdb.OpenRecordset(sql, Missing.Value, Missing.Value, Missing.Value);
				DataSet ds = new DataSet();
				DataTable table = ds.Tables.Add(tbl);
				// Each column is named after its field and typed object, so values keep their DAO
				// types. Two fields with the same name would make Columns.Add throw.
				for (int i = 0; i < rst.Fields.Count; i++)
				{
					table.Columns.Add(rst.Fields[i].Name, typeof(object));
				}
				// An empty result still gives a table with its columns and no rows.
				while (!rst.EOF)
				{
					DataRow row = table.NewRow();
					for (int i = 0; i < rst.Fields.Count; i++)
					{
						row[i] = rst.Fields[i].Value;
					}
					table.Rows.Add(row);
					rst.MoveNext();
				}
				rst.Close();
				return ds;
			}
			finally
			{
				pbsdb.Close();
			}
		}

	}
}
