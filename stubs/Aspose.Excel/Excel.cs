// Stand-in for the spreadsheet library Aspose.Excel: a thin layer over NPOI's HSSF, so a workbook
// saved here is a real Excel .xls file.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace Aspose.Excel
{
	/// <summary>
	/// Sheets, cells and Save all work on the one HSSFWorkbook that Excel creates and hands down.
	/// Every Add, rename, fill and autofit therefore lands in the single .xls that Save writes.
	/// </summary>
	public enum FileFormatType { Excel2000, Excel2003 }

	public class Excel
	{
		private readonly HSSFWorkbook workbook = new HSSFWorkbook();
		public readonly Worksheets Worksheets;

		public Excel()
		{
			Worksheets = new Worksheets(workbook);
		}

		/// <summary>Writes the workbook as .xls; both formats are the BIFF8 file that Excel 97 to 2003 read.</summary>
		public void Save(Stream stream, FileFormatType format)
		{
			workbook.Write(stream);
		}
	}

	public class Worksheets
	{
		private readonly HSSFWorkbook workbook;
		private readonly List<Worksheet> sheets = new List<Worksheet>();

		internal Worksheets(HSSFWorkbook workbook)
		{
			this.workbook = workbook;
		}

		public int Add()
		{
			sheets.Add(new Worksheet(workbook, workbook.CreateSheet()));
			return sheets.Count - 1;
		}

		public Worksheet this[int index]
		{
			get { return sheets[index]; }
		}
	}

	public class Worksheet
	{
		private readonly HSSFWorkbook workbook;
		private readonly ISheet sheet;
		public readonly Cells Cells;

		internal Worksheet(HSSFWorkbook workbook, ISheet sheet)
		{
			this.workbook = workbook;
			this.sheet = sheet;
			Cells = new Cells(workbook, sheet);
		}

		public string Name
		{
			get { return sheet.SheetName; }
			set { workbook.SetSheetName(workbook.GetSheetIndex(sheet), value); }
		}

		public void AutoFitColumn(int column)
		{
			sheet.AutoSizeColumn(column);
		}
	}

	public class Cells
	{
		private readonly HSSFWorkbook workbook;
		private readonly ISheet sheet;

		internal Cells(HSSFWorkbook workbook, ISheet sheet)
		{
			this.workbook = workbook;
			this.sheet = sheet;
		}

		/// <summary>Writes the table from firstRow, firstColumn; with isFieldNameShown the column names come first.</summary>
		public void ImportDataTable(DataTable dataTable, bool isFieldNameShown, int firstRow, int firstColumn)
		{
			ICellStyle dateStyle = workbook.CreateCellStyle();
			dateStyle.DataFormat = workbook.CreateDataFormat().GetFormat("yyyy-mm-dd");
			int r = firstRow;
			if (isFieldNameShown)
			{
				IRow header = sheet.CreateRow(r++);
				for (int c = 0; c < dataTable.Columns.Count; c++)
					header.CreateCell(firstColumn + c).SetCellValue(dataTable.Columns[c].ColumnName);
			}
			foreach (DataRow dataRow in dataTable.Rows)
			{
				IRow row = sheet.CreateRow(r++);
				for (int c = 0; c < dataTable.Columns.Count; c++)
				{
					object value = dataRow[c];
					ICell cell = row.CreateCell(firstColumn + c);
					if (value is DateTime)
					{
						cell.SetCellValue((DateTime) value);
						cell.CellStyle = dateStyle;
					}
					else if (value is decimal || value is double || value is float || value is int || value is short || value is long || value is byte)
						cell.SetCellValue(Convert.ToDouble(value));
					else if (value is bool)
						cell.SetCellValue((bool) value);
					else if (value != DBNull.Value)
						cell.SetCellValue(value.ToString());
				}
			}
		}
	}
}
