/*
 * Holds one worksheet column's width and its saving state, and pushes changes to the column's
 * format down to cells that already exist in that column. When a left or right border value
 * changes, the adjacent cell's opposite border is reset as well. Before saving,
 * InitSerializationCache works out whether the column carries a collapse indicator and whether it
 * has data, and registers its format with the serialization manager when it does.
 */
namespace Infragistics.Excel
{
	using System;
	using System.Diagnostics;

	using Infragistics.Excel.Serialization;
	using Infragistics.Shared;

	/// <summary>
	/// Represents a column in a <see cref="Worksheet"/>.
	/// </summary>
	[DebuggerDisplay("Column: Index - {Index}")]
	public class WorksheetColumn : RowColumnBase
	{
		/// <summary>
		/// Set only by InitSerializationCache and read by HasDataIgnoreHidden, so it reflects the
		/// last serialization pass.
		/// </summary>
		private bool hasCollapseIndicator;
		private bool hasData;
		/// <summary>
		/// -1 means no width set; HasDataIgnoreHidden counts any value of 0 or more as data.
		/// </summary>
		private int width = -1;

		internal WorksheetColumn(Worksheet worksheet, int index)
			: base(worksheet, index)
		{
		}

		internal override int GetExtentInTwips(bool ignoreHidden)
		{
			return this.Worksheet.GetColumnWidthInTwips(this.Index, ignoreHidden);
		}

		internal override bool HasDataIgnoreHidden
		{
			get
			{
				if ( base.HasDataIgnoreHidden )
					return true;

				if ( this.width >= 0 )
					return true;

				if ( this.hasCollapseIndicator == true )
					return true;

				return false;
			}
		}

		/// <summary>
		/// Returns early when the column's new value equals its default, so resetting a column
		/// value is not copied to its cells.
		/// </summary>
		internal override void OnCellFormatValueChanged(CellFormatValue value)
		{
			if (this.CellFormatInternal.IsValueDefault(value))
				return;

			switch (value)
			{
				case CellFormatValue.LeftBorderColor:
				case CellFormatValue.LeftBorderStyle:
					// GetIfCreated only visits cells that already exist, so the loop never creates
					// cells. The column's value is copied to its own cell, and the cell to the
					// left has its opposite (right) border reset.
					foreach (WorksheetRow row in this.Worksheet.Rows)
					{
						WorksheetCell cell = row.Cells.GetIfCreated(this.Index);

						if (cell != null && cell.HasCellFormat)
							Utilities.CopyCellFormatValue(this.CellFormatInternal, cell.CellFormatInternal, value);

						if (this.Index > 0)
						{
							cell = row.Cells.GetIfCreated(this.Index - 1);

							if (cell != null && cell.HasCellFormat)
								cell.CellFormatInternal.ResetValue(Utilities.GetOppositeBorderValue(value));
						}
					}
					break;
				case CellFormatValue.RightBorderColor:
				case CellFormatValue.RightBorderStyle:
					int maxColumnCount = Workbook.GetMaxColumnCount(this.Worksheet.CurrentFormat);

					foreach (WorksheetRow row in this.Worksheet.Rows)
					{
						WorksheetCell cell = row.Cells.GetIfCreated(this.Index);

						if (cell != null && cell.HasCellFormat)
							Utilities.CopyCellFormatValue(this.CellFormatInternal, cell.CellFormatInternal, value);

						// For column 3, the cell in column 4 has its left border reset.
						if (this.Index < maxColumnCount)
						{
							cell = row.Cells.GetIfCreated(this.Index + 1);

							if (cell != null && cell.HasCellFormat)
								cell.CellFormatInternal.ResetValue(Utilities.GetOppositeBorderValue(value));
						}
					}
					break;

				// The default label sits before the top and bottom border cases; those end in an
				// empty break, so they are never copied to cells.
				default:
					foreach (WorksheetRow row in this.Worksheet.Rows)
					{
						WorksheetCell cell = row.Cells.GetIfCreated(this.Index);

						if (cell != null && cell.HasCellFormat)
							Utilities.CopyCellFormatValue(this.CellFormatInternal, cell.CellFormatInternal, value);
					}
					break;
				case CellFormatValue.BottomBorderColor:
				case CellFormatValue.BottomBorderStyle:
				case CellFormatValue.TopBorderColor:
				case CellFormatValue.TopBorderStyle:
					break;
			}
		}

		internal override void VerifyFormatLimits(FormatLimitErrors limitErrors, WorkbookFormat testFormat)
		{
			base.VerifyFormatLimits(limitErrors, testFormat);

			// If the test format allows 256 columns, the last valid index is 255, so column 256
			// reports an error.
			int maxIndex = Workbook.GetMaxColumnCount(testFormat) - 1;
			if (maxIndex < this.Index)
				limitErrors.AddError(string.Format(SR.GetString("LE_FormatLimitError_MaxColumnIndex"), this.Index, maxIndex));
		}

		/// <summary>
		/// The previous column counts only when it sits directly before this one. For example,
		/// hidden column 4 at outline level 2 followed by column 5 at level 1 gives a collapse
		/// indicator, but after a gap at column 4 the defaults of 0 and false give none.
		/// </summary>
		internal void InitSerializationCache(WorkbookSerializationManager serializationManager, WorksheetColumn previousColumn)
		{
			int previousOutlineLevel = 0;
			bool previousHidden = false;
			if (previousColumn != null && previousColumn.Index + 1 == this.Index)
			{
				previousOutlineLevel = previousColumn.OutlineLevel;
				previousHidden = previousColumn.Hidden;
			}

			// Must be set before hasData, because HasDataIgnoreHidden reads hasCollapseIndicator.
			this.hasCollapseIndicator = previousHidden && this.OutlineLevel < previousOutlineLevel;
			this.hasData = this.Hidden || this.HasDataIgnoreHidden;

			// Serialize format if column has text in it or is hidden - use internal HasDataIgnore hidden
			// which returns true when formatted exists.
			if (this.HasData)
				serializationManager.AddFormat(this.CellFormatInternal.Element);
		}

		/// <summary>
		/// Gets/Sets the width of the column.
		/// </summary>
		public int Width
		{
			get
			{
				return this.width;
			}
			set
			{
				// Check for early out
				if (value == this.width)
					return;

				// The clamp to the range -1 to 65535 runs after the equality check, so setting -5
				// while the width is already -1 still runs both resize notifications.
				if (value < -1)
					value = -1;

				if (value > 65535)
					value = 65535;

				this.Worksheet.OnBeforeWorksheetElementResize();
				// The old extent is read before width changes, ignoring Hidden, and is passed with
				// the current Hidden flag to the worksheet.
				int oldValue = this.GetExtentInTwips(true);
				this.width = value;
				this.Worksheet.OnAfterWorksheetElementResized(this, oldValue, this.Hidden);
			}
		}

		internal bool HasCollapseIndicator
		{
			get { return this.hasCollapseIndicator; }
		}

		internal bool HasData
		{
			get
			{
				return this.hasData;
			}
		}
	}
}
