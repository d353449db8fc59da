/*
 * Holds the columns of one worksheet. The row/column collection base builds each column through
 * CreateValue, limits the count to the workbook's MaxColumnCount, and throws
 * InvalidOperationException through ThrowIndexOutOfRangeException when that limit is passed.
 */
namespace Infragistics.Excel
{
	using System;

	using Infragistics.Excel.Serialization;
	using Infragistics.Shared;

	/// <summary>
	/// Represents the collection of columns in a <see cref="Worksheet"/>.
	/// </summary>
	public class WorksheetColumnCollection : RowColumnCollectionBase<WorksheetColumn>
	{
		internal WorksheetColumnCollection(Worksheet parentWorksheet)
			: base(parentWorksheet)
		{
		}

		/// <summary>
		/// Unlike the cell collection, no extra index check is made here; the base's MaxCount limit
		/// governs instead.
		/// </summary>
		internal override WorksheetColumn CreateValue(int index)
		{
			return new WorksheetColumn(this.Worksheet, index);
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
			foreach (WorksheetColumn column in this)
				column.VerifyFormatLimits(limitErrors, testFormat);
		}

		public new WorksheetColumn this[int index]
		{
			get
			{
				return base.InternalIndexer(index);
			}
		}

		/// <summary>
		/// Sets Hidden on each column this collection enumerates from membership in the given set,
		/// so an enumerated column missing from it becomes visible.
		/// </summary>
		internal void InitializeFrom(HiddenColumnCollection hiddenColumns)
		{
			foreach (WorksheetColumn column in this)
				column.Hidden = hiddenColumns.Contains(column);
		}
	}
}
