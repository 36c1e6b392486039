// Stand-in for the demo-data library Aspose.DemoData: loads a small table of customers from the
// data file Customers.csv, which is built into this assembly.
using System;
using System.Data;
using System.Globalization;
using System.IO;

namespace Aspose.DemoData
{
	public class DD
	{
		/// <summary>Customers with FName, LName, Sex, dtPurchase, PurchaseAmt and dtFirstPurchase.</summary>
		public DataTable LoadDataTable()
		{
			DataTable dt = new DataTable("Customers");
			dt.Columns.Add("FName", typeof(string));
			dt.Columns.Add("LName", typeof(string));
			dt.Columns.Add("Sex", typeof(string));
			dt.Columns.Add("dtPurchase", typeof(DateTime));
			dt.Columns.Add("PurchaseAmt", typeof(decimal));
			dt.Columns.Add("dtFirstPurchase", typeof(DateTime));
			using (StreamReader reader = new StreamReader(typeof(DD).Assembly.GetManifestResourceStream("Customers.csv")))
			{
				reader.ReadLine();
				string line;
				while ((line = reader.ReadLine()) != null)
				{
					if (line.Trim() == "")
						continue;
					string[] cells = line.Split(',');
					dt.Rows.Add(cells[0], cells[1], cells[2],
						DateTime.Parse(cells[3], CultureInfo.InvariantCulture),
						decimal.Parse(cells[4], CultureInfo.InvariantCulture),
						DateTime.Parse(cells[5], CultureInfo.InvariantCulture));
				}
			}
			return dt;
		}
	}
}
