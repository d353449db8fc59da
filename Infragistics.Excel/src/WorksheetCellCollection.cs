/*
 * Holds the cells of one worksheet row. The shared row/column collection base asks CreateValue to
 * build a cell for a column index, limits the count to the workbook's MaxColumnCount, and reports
 * overflow through ThrowIndexOutOfRangeException. Format-limit checks are passed on to every cell
 * the collection enumerates.
 */
namespace Infragistics.Excel
{
	using System;
	using Infragistics.Shared;

	public class WorksheetCellCollection : RowColumnCollectionBase<WorksheetCell>
	{
		private WorksheetRow row;

		internal WorksheetCellCollection(WorksheetRow row)
			: base(row.Worksheet)
		{
			this.row = row;
		}

		internal override WorksheetCell CreateValue(int index)
		{
			// A cell stores its column as a short, so no cell is built for indexes above 32767,
			// the largest short value.
			if (32767 < index)
				return null;

			return new WorksheetCell(this.Worksheet, this.row.Index, (short)index);
		}

		protected override int MaxCount
		{
			get
			{
				return this.Worksheet.Workbook.MaxColumnCount;
			}
		}

		internal override void ThrowIndexOutOfRangeException(int index)
		{
			throw new InvalidOperationException(SR.GetString("LE_InvalidOperationException_MaxColumns", this.Worksheet.Workbook.MaxColumnCount));
		}

		internal override void VerifyFormatLimits(FormatLimitErrors limitErrors, WorkbookFormat testFormat)
		{
			foreach(WorksheetCell cell in this)
				cell.VerifyFormatLimits(limitErrors, testFormat);
		}

		public new WorksheetCell this[int index]
		{
			get
			{
				return base.InternalIndexer(index);
			}
		}
	}
}
